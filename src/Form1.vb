' Runs a puzzle game in which the player writes VBScript that steers one or more bots across a 14
' by 12 walled grid to cover goal cells. A level file supplies bot starts, goals, wall codes, text
' and line limits. The player's code is wrapped with a fixed VBScript library and run once per bot
' through the script control, and each run yields a string of move letters. A timer then replays
' those strings in lockstep, alternating a step tick that consumes one letter per bot with eased
' animation ticks, and it removes goals the bots occupy. Clearing every goal unlocks the next
' level through the saved progress setting, and helper buttons insert code snippets into whichever
' editor box last had focus.
Imports System.IO

Public Class Form1
    ''' <summary>
    ''' Script engine that runs the player's code. Form1_Load replaces it with a configured
    ''' instance, and Button1_Click resets and reloads it for every bot so no script globals carry
    ''' over from one bot to the next.
    ''' </summary>
    Dim sc As New MSScriptControl.ScriptControl
    ''' <summary>
    ''' VBScript library text, built once by LoadText and placed in front of the player's code on
    ''' every run.
    ''' </summary>
    Dim preamble As String

    'Instructions for the CodeBot will all be stored in here, to be processed in timer1
    Dim allInstructions As New List(Of String)

    'botCoordinate will contain list of all bot coordinate.  For each index, allInstructions will contain corresponding instructions to be processed
    Dim botCoordinate As New List(Of Point)

    'activeBotPoint will contain all points that requires drawing of bot.  It will be updated for each iteration in timer1
    Dim activeBotPoint As New List(Of Point)

    ''' <summary>
    ''' Pixel position each bot had when the current step began. Timer1_Tick interpolates from here
    ''' to targetBotPoint, then copies the target back once the step finishes.
    ''' </summary>
    Dim startingBotPoint As New List(Of Point)

    'targetBotPoint will contain the point to move the bot, will be used in coordination with activeBotPoint to achieve animation
    Dim targetBotPoint As New List(Of Point)

    'This is the width of the bot in terms of pixel, that's it.
    Private botWidth As Integer = 15

    'Botmargin tells us the gap between each bot
    Private botMargin As Integer = 7

    'This gives horizontal and vertical displacement of the briefer
    Private hShift As Integer = -12
    Private vShift As Integer = 10

    'If true, the timer knows all bots are in the required position.  If false, the timer knows it just need to move everything 1 step
    'This keeps track of the animation
    Private botReached As Boolean = True
    ''' <summary>
    ''' Progress of the current step from 0 to 1, raised by 0.08 per animation tick. A step
    ''' therefore takes 13 ticks (12 ticks give 0.96, the 13th gives 1.04) before the bots snap to
    ''' their targets.
    ''' </summary>
    Private animationPercentage As Double = 0

    'loadPoint will contain all coordinates of the starting position while goalPoints be a dictionary of x:y (y being the true value) coordinates that need to be achieved via program
    Dim loadPoint As New List(Of Point)
    ''' <summary>
    ''' Each goal is stored as the single key 14 * y + x, which is unique because x only runs 0 to
    ''' 13. A bot at x = 5, y = 1 clears key 19.
    ''' </summary>
    Dim goalPoints As New HashSet(Of Integer)

    'Defines the wall, 2 variables are used to avoid walls overwrapping each other when drawn.
    Dim walls(13, 11)
    ''' <summary>
    ''' Limits read from the end of the level file: non-blank lines in the main box, non-blank lines
    ''' in the function box, and Sub/Function headers as counted by countWords.
    ''' </summary>
    Private maxLines As Integer
    Private maxFunctionLines As Integer
    Private maxFunctions As Integer

    'Another way to make additional buttons better
    Private mainBoxLastFocused As Boolean = True

    ''' <summary>
    ''' Fill colour per bot, parallel to the other bot lists. A bot turns red when its drive hits a
    ''' wall, and makeAllBotsBlue restores it.
    ''' </summary>
    Private botBrush As New List(Of Brush)

    ''' <summary>
    ''' Highest level number. Progress stops unlocking at this level, and clearing it shows the
    ''' final message.
    ''' </summary>
    Private maxLevels As Integer = 25

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Builds the script library, configures the engine as VBScript with a 1000 ms timeout so
    ''' runaway loops abort, and loads the level currently shown in NumericUpDown1.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadText()
        sc = New MSScriptControl.ScriptControl
        sc.Language = "VBScript"
        sc.UseSafeSubset = True
        sc.Timeout = 1000
        LoadLevel()

        For cube = 0 To loadPoint.Count - 1
            activeBotPoint.Add(New Point(((botWidth + botMargin) * loadPoint(cube).X) + hShift + 4, ((botWidth + botMargin) * (11 - loadPoint(cube).Y)) + vShift + 4))
            botCoordinate.Add(loadPoint(cube))
        Next

        ' Restores saved progress as the highest selectable level and jumps to it. When this
        ' changes Value, ValueChanged reloads that level and clears the editors, which rebuilds
        ' the bot lists from scratch.
        NumericUpDown1.Maximum = My.Settings.progress
        NumericUpDown1.Value = NumericUpDown1.Maximum

    End Sub

    ''' <summary>
    ''' Stops any running replay and resets animation state before rereading the file. Button1_Click
    ''' also uses it as the reset before every run.
    ''' </summary>
    Private Sub LoadLevel()
        'This function will load a level and set the level file name, goalpoints, and loadpoints
        Timer1.Enabled = False
        ' Goals are refilled from the file, so goals cleared by an earlier run come back.
        goalPoints.Clear()
        loadPoint.Clear()
        botReached = True
        animationPercentage = 0
        Button1.Text = "Start CodeBot!"

        ' Reads Levels\<n>.txt relative to the working directory, so level 4 opens Levels\4.txt.
        Dim levelnum As Integer = NumericUpDown1.Value
        Dim filename As String = "Levels\" & levelnum.ToString & ".txt"
        ' File layout in order: bot count, one tab-separated x and y line per bot, goal count and
        ' goal lines, twelve wall rows, a title line, a description line, and the three limits.
        Dim sr As New StreamReader(filename)
        Dim bot_num, goal_num As Integer

        ' Val reads the leading number and yields 0 for blank or non-numeric text, so a malformed
        ' count gives no bots or goals rather than an exception.
        bot_num = Val(sr.ReadLine)
        For i = 1 To bot_num
            Dim row() As String = Split(sr.ReadLine, vbTab)
            loadPoint.Add(New Point(Val(row(0)), Val(row(1))))
        Next

        goal_num = Val(sr.ReadLine)
        For i = 1 To goal_num
            Dim row() As String = Split(sr.ReadLine, vbTab)
            goalPoints.Add(14 * Val(row(1)) + Val(row(0)))
        Next

        ' Rows are read from y = 11 down to 0, so the first wall row in the file is the top of the
        ' board. Each value says which edges of its cell are walls: 1 for top, 2 for right, 3 for
        ' both. A cell's bottom and left edges come from the neighbour below or to the left, so
        ' each shared edge is stored once.
        For i = 11 To 0 Step -1
            Dim row() As String = Split(sr.ReadLine, vbTab)
            For j = 0 To 13
                ' walls is declared without a type, so each cell keeps the text read from the
                ' file, and the drawing code and the script compare it against numbers.
                walls(j, i) = row(j)
            Next
        Next

        ' Label1 gets "Level n: " plus the title, then a blank line, then the description.
        Label1.Text = "Level " & NumericUpDown1.Value.ToString & ": " & sr.ReadLine & Environment.NewLine & Environment.NewLine & sr.ReadLine

        maxLines = Val(sr.ReadLine)
        maxFunctionLines = Val(sr.ReadLine)
        maxFunctions = Val(sr.ReadLine)
        sr.Close()

        ' Called after the limits are read so the counter shows this level's maxima.
        updateLabel3()
        ' Every helper button is hidden first and then revealed by level below, so a level only
        ' offers the commands introduced by then.
        btnDrive.Visible = False
        btnElse.Visible = False
        btnElseIf.Visible = False
        btnFeelwall.Visible = False
        btnFor.Visible = False
        btnIf.Visible = False
        btnTurn.Visible = False
        btnVar.Visible = False
        btnWhile.Visible = False
        Button11.Visible = False

        TextBox2.Visible = False
        TextBox1.Height = 433


        ' Levels 1 to 20 unlock helpers cumulatively: drive and clear at 1, turn at 2, the
        ' function box at 4, For at 9, feel and If at 11, the Else forms at 12, While at 13 and
        ' variables at 14. Above 20 only the function box comes back, and the board shifts left.
        If NumericUpDown1.Value <= 20 Then
            PictureBox1.Left = 498
            If NumericUpDown1.Value >= 1 Then
                Button11.Visible = True
                btnDrive.Visible = True
            End If
            If NumericUpDown1.Value >= 2 Then
                btnTurn.Visible = True
            End If
            If NumericUpDown1.Value >= 4 Then
                TextBox2.Visible = True
                TextBox1.Height = 277
            End If
            If NumericUpDown1.Value >= 9 Then
                btnFor.Visible = True
            End If
            If NumericUpDown1.Value >= 11 Then
                btnFeelwall.Visible = True
                btnIf.Visible = True
            End If
            If NumericUpDown1.Value >= 12 Then
                btnElseIf.Visible = True
                btnElse.Visible = True
            End If
            If NumericUpDown1.Value >= 13 Then
                btnWhile.Visible = True
            End If
            If NumericUpDown1.Value >= 14 Then
                btnVar.Visible = True
            End If
        Else
            TextBox2.Visible = True
            TextBox1.Height = 277
            PictureBox1.Left = 446
        End If

        ' All per-bot lists are rebuilt in the same order as loadPoint, so index n in each list
        ' refers to the same bot.
        activeBotPoint.Clear()
        botCoordinate.Clear()
        targetBotPoint.Clear()
        startingBotPoint.Clear()
        botBrush.Clear()
        allInstructions.Clear()

        For cube = 0 To loadPoint.Count - 1
            botCoordinate.Add(loadPoint(cube))
            ' Grid to pixel: the cell pitch is botWidth + botMargin = 22, and y is flipped so
            ' larger y appears higher on screen. A bot at x = 1, y = 1 is drawn at (22 - 12 + 4,
            ' 22 * 10 + 10 + 4) = (14, 234).
            activeBotPoint.Add(New Point(((botWidth + botMargin) * loadPoint(cube).X) + hShift + 4, ((botWidth + botMargin) * (11 - loadPoint(cube).Y)) + vShift + 4))
            ' Target and start both equal the current position, so the first step animates from
            ' rest.
            targetBotPoint.Add(activeBotPoint(cube))
            startingBotPoint.Add(activeBotPoint(cube))
            botBrush.Add(Brushes.Blue)
        Next

    End Sub

    ''' <summary>
    ''' Shows used/allowed line counts and turns red when over a limit. Levels up to 3 have no
    ''' function box, so only the main count is shown there. It runs on every edit of either box.
    ''' </summary>
    Private Sub updateLabel3()
        If NumericUpDown1.Value <= 3 Then
            Label3.Text = getLineCount().ToString() & "/" & maxLines.ToString()
            If getLineCount() > maxLines Then
                Label3.ForeColor = Color.Red
            Else
                Label3.ForeColor = Color.Black
            End If
        Else
            Label3.Text = getLineCount().ToString() & "/" & maxLines.ToString & Environment.NewLine & getOtherLineCount().ToString() & "/" & maxFunctionLines.ToString()
            If getLineCount() > maxLines Or getOtherLineCount() > maxFunctionLines Then
                Label3.ForeColor = Color.Red
            Else
                Label3.ForeColor = Color.Black
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only spaces are stripped, so a line holding just a tab still counts as code.
    ''' </summary>
    Private Function getLineCount() As Integer
        'Return the number of occupied code lines, excluding blank lines
        Dim total As Integer = 0
        For Each line As String In TextBox1.Lines
            If line.Replace(" ", "") <> "" Then
                total += 1
            End If
        Next
        Return total

    End Function

    ''' <summary>
    ''' Applies the same rule as getLineCount to the function box.
    ''' </summary>
    Private Function getOtherLineCount() As Integer
        'Return the number of occupied code lines, excluding blank lines
        Dim total As Integer = 0
        For Each line As String In TextBox2.Lines
            If line.Replace(" ", "") <> "" Then
                total += 1
            End If
        Next
        Return total

    End Function

    Private Sub LoadText()

        preamble = "x_value_s = 1" & Environment.NewLine &
            "y_value_s = 1" & Environment.NewLine &
            "direction_value_s = " & Chr(34) & "N" & Chr(34) & Environment.NewLine &
            "instructionArray = " & Chr(34) & Chr(34) & Environment.NewLine &
            "L = -1" & Environment.NewLine &
            "R = 1" & Environment.NewLine &
            "F = 0" & Environment.NewLine &
            "B = 2" & Environment.NewLine &
            "Dim wallArray(13, 11)" & Environment.NewLine & Environment.NewLine

        ' getInstructions is how the host reads the recorded moves back after mainCodeSegment
        ' ends.
        preamble += "Public Function getInstructions()" & Environment.NewLine &
            "getInstructions = instructionArray" & Environment.NewLine &
            "End Function" & Environment.NewLine & Environment.NewLine

        preamble += "Public Sub drive()" & Environment.NewLine &
                "isFacing = facingWall()" & Environment.NewLine &
                "If Len(instructionArray) <= 2000 and isFacing = false Then" & Environment.NewLine &
                    "If direction_value_s = " & Chr(34) & "N" & Chr(34) & " Then" & Environment.NewLine &
                        "y_value_s = y_value_s + 1" & Environment.NewLine &
                    "ElseIf direction_value_s = " & Chr(34) & "S" & Chr(34) & " Then" & Environment.NewLine &
                        "y_value_s = y_value_s - 1" & Environment.NewLine &
                    "ElseIf direction_value_s = " & Chr(34) & "E" & Chr(34) & " Then" & Environment.NewLine &
                        "x_value_s = x_value_s + 1" & Environment.NewLine &
                    "ElseIf direction_value_s = " & Chr(34) & "W" & Chr(34) & " Then" & Environment.NewLine &
                        "x_value_s = x_value_s - 1" & Environment.NewLine &
                    "End If" & Environment.NewLine &
                    "instructionArray = instructionArray + direction_value_s" & Environment.NewLine &
                "ElseIf Len(instructionArray) <= 2000 and isFacing = true Then" & Environment.NewLine &
                    "instructionArray = instructionArray + " & Chr(34) & "I" & Chr(34) & "" & Environment.NewLine &
                "ElseIf Len(instructionArray) > 2000 Then" & Environment.NewLine & Environment.NewLine &
                "End If" & Environment.NewLine &
                "End Sub" & Environment.NewLine & Environment.NewLine

        ' feel turns toward the requested direction, tests for a wall, then turns back the
        ' opposite way, so the facing is unchanged afterwards. F skips both turns and tests
        ' straight ahead. Example: facing N, feel(L) turns to W, tests, then turn(R) returns to N.
        preamble += "Public Function feel(dir)" & Environment.NewLine &
                "If dir = L Then" & Environment.NewLine &
                    "turn(L)" & Environment.NewLine &
                "ElseIf dir = R Then" & Environment.NewLine &
                    "turn(R)" & Environment.NewLine &
                "ElseIf dir = B Then" & Environment.NewLine &
                    "turn(R)" & Environment.NewLine &
                    "turn(R)" & Environment.NewLine &
                "End If" & Environment.NewLine &
                "result = facingWall()" & Environment.NewLine &
                "If dir = L Then" & Environment.NewLine &
                    "turn(R)" & Environment.NewLine &
                "ElseIf dir = R Then" & Environment.NewLine &
                    "turn(L)" & Environment.NewLine &
                "ElseIf dir = B Then" & Environment.NewLine &
                    "turn(R)" & Environment.NewLine &
                    "turn(R)" & Environment.NewLine &
                "End If" & Environment.NewLine &
                "feel = result" & Environment.NewLine &
                "End Function" & Environment.NewLine & Environment.NewLine

        ' Uses the same wall encoding as the host. North and east look at this cell's own top and
        ' right edges, while south and west look at the top edge of the cell below and the right
        ' edge of the cell to the left.
        preamble += "Public Function facingWall()" & Environment.NewLine &
            "If direction_value_s = " & Chr(34) & "N" & Chr(34) & " Then" & Environment.NewLine &
            "If wallArray(x_value_s, y_value_s) = 1 or wallArray(x_value_s, y_value_s) = 3 Then" & Environment.NewLine &
                "facingWall = true" & Environment.NewLine &
            "Else" & Environment.NewLine &
                    "facingWall = false" & Environment.NewLine &
            "End If" & Environment.NewLine &
            "ElseIf direction_value_s = " & Chr(34) & "E" & Chr(34) & " Then" & Environment.NewLine &
            "If wallArray(x_value_s, y_value_s) = 2 or wallArray(x_value_s, y_value_s) = 3 Then" & Environment.NewLine &
                    "facingWall = true" & Environment.NewLine &
            "Else" & Environment.NewLine &
                    "facingWall = false" & Environment.NewLine &
            "End If" & Environment.NewLine &
            "ElseIf direction_value_s = " & Chr(34) & "S" & Chr(34) & " Then" & Environment.NewLine &
            "If wallArray(x_value_s, y_value_s - 1) = 1 or wallArray(x_value_s, y_value_s - 1) = 3 Then" & Environment.NewLine &
                    "facingWall = true" & Environment.NewLine &
            "Else" & Environment.NewLine &
                    "facingWall = false" & Environment.NewLine &
            "End If" & Environment.NewLine &
            "ElseIf direction_value_s = " & Chr(34) & "W" & Chr(34) & " Then" & Environment.NewLine &
            "If wallArray(x_value_s - 1, y_value_s) = 2 or wallArray(x_value_s - 1, y_value_s) = 3 Then" & Environment.NewLine &
                    "facingWall = true" & Environment.NewLine &
            "Else" & Environment.NewLine &
                    "facingWall = false" & Environment.NewLine &
            "End If" & Environment.NewLine &
            "End If" & Environment.NewLine &
            "End Function" & Environment.NewLine & Environment.NewLine

        ' R rotates clockwise (N to E to S to W), L rotates anticlockwise, and B reverses. Any
        ' other value matches no branch and leaves the facing unchanged.
        preamble += "Public Sub turn(dir)" & Environment.NewLine &
            "If (direction_value_s = " & Chr(34) & "N" & Chr(34) & " And dir = R) Or (direction_value_s = " & Chr(34) & "S" & Chr(34) & " And dir = L) Or (direction_value_s = " & Chr(34) & "W" & Chr(34) & " And dir = B) Then" & Environment.NewLine &
                "direction_value_s = " & Chr(34) & "E" & Chr(34) & Environment.NewLine &
            "ElseIf (direction_value_s = " & Chr(34) & "S" & Chr(34) & " And dir = R) Or (direction_value_s = " & Chr(34) & "N" & Chr(34) & " And dir = L) Or (direction_value_s = " & Chr(34) & "E" & Chr(34) & " And dir = B) Then" & Environment.NewLine &
                "direction_value_s = " & Chr(34) & "W" & Chr(34) & Environment.NewLine &
            "ElseIf (direction_value_s = " & Chr(34) & "E" & Chr(34) & " And dir = R) Or (direction_value_s = " & Chr(34) & "W" & Chr(34) & " And dir = L) Or (direction_value_s = " & Chr(34) & "N" & Chr(34) & " And dir = B) Then" & Environment.NewLine &
                "direction_value_s = " & Chr(34) & "S" & Chr(34) & Environment.NewLine &
            "ElseIf (direction_value_s = " & Chr(34) & "W" & Chr(34) & " And dir = R) Or (direction_value_s = " & Chr(34) & "E" & Chr(34) & " And dir = L) Or (direction_value_s = " & Chr(34) & "S" & Chr(34) & " And dir = B) Then" & Environment.NewLine &
                "direction_value_s = " & Chr(34) & "N" & Chr(34) & Environment.NewLine &
            "End If" & Environment.NewLine &
            "End Sub" & Environment.NewLine & Environment.NewLine

        ' The host calls this before mainCodeSegment to copy the board into the script and place
        ' this bot at its start cell.
        preamble += "Public Sub LoadWalls(allWalls, x, y)" & Environment.NewLine &
            "x_value_s = x" & Environment.NewLine &
            "y_value_s = y" & Environment.NewLine &
            "For i = 0 to 13" & Environment.NewLine &
                "For j = 0 to 11" & Environment.NewLine &
                    "wallArray(i, j) = allWalls(i, j)" & Environment.NewLine &
                "Next" & Environment.NewLine &
            "Next" & Environment.NewLine &
            "End Sub"

    End Sub

    ''' <summary>
    ''' Counts non-overlapping, case-insensitive matches by restarting the search just past each
    ''' hit. Button1_Click uses it with "Sub " and "Function ", and the trailing space means "End
    ''' Sub" at a line end is not matched, so the template "Sub f1()" ... "End Sub" counts as 1.
    ''' </summary>
    Private Function countWords(TextSearched As String, word As String) As Integer
        'Return the number of times a word appears in a text.  Case insensitive.
        countWords = 0

        Dim result As Integer = 0
        While result <> -1

            result = TextSearched.IndexOf(word, result, StringComparison.OrdinalIgnoreCase)

            If Not result = -1 Then
                countWords = countWords + 1
                result = result + word.Length

            End If

        End While

    End Function

    ''' <summary>
    ''' Draws goals, then bots, then walls, all on the same 22-pixel grid offset by hShift and
    ''' vShift.
    ''' </summary>
    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        'PictureBox1 draw all contents of the board, including goal, bots, and walls
        Me.DoubleBuffered = True

        Dim drawWalls = New Pen(Brushes.Black, 1)

        'Draw goals
        For Each goalPoint In goalPoints
            ' Key 31 gives 31 Mod 14 = 3 for the column and Floor(31 / 14) = 2 for the row.
            Dim column As Integer = goalPoint Mod 14
            Dim row As Double = Math.Floor(goalPoint / 14)
            ' The goal square is 9 pixels wide at offset 7 inside the cell, which centres it in
            ' the 15-pixel bot drawn at offset 4 (both centres sit 11.5 pixels in), so a bot
            ' standing on a goal covers it.
            e.Graphics.FillRectangle(Brushes.Black, New Rectangle(column * (botWidth + botMargin) + hShift + 7, (11 - row) * (botWidth + botMargin) + vShift + 7, botWidth - 6, botWidth - 6))
        Next

        e.Graphics.FillRectangle(Brushes.Black, New Rectangle())

        'Draw code bot
        For cube = 0 To loadPoint.Count - 1
            ' Bots are drawn at activeBotPoint, their animated pixel position, not at their grid
            ' cells.
            e.Graphics.FillRectangle(botBrush(cube), New Rectangle(activeBotPoint(cube).X, activeBotPoint(cube).Y, botWidth, botWidth))
        Next

        'Now drawing walls
        'Char code 185 is the top left corner to bottom right corner of a box... for wall[n, m] to represent the top left corner and for it to be the same for all different type of wall, use that as the basis to define coordinate
        'This is important as it will determine whether bot will go in or out of certain cell.
        For i = 0 To 13
            For j = 0 To 11

                ' Cell (i, j) has its top-left pixel corner at (22i - 12, 22(11 - j) + 10). Code 1
                ' draws its top edge, 2 draws its right edge down to the next row, and 3 draws
                ' both.
                If walls(i, j) = 1 Then
                    'This wall is up
                    e.Graphics.DrawLine(drawWalls, (i * (botWidth + botMargin)) + hShift, (11 - j) * (botWidth + botMargin) + vShift, ((i + 1) * (botWidth + botMargin) + hShift), (11 - j) * (botWidth + botMargin) + vShift)

                ElseIf walls(i, j) = 2 Then
                    'This wall is right
                    e.Graphics.DrawLine(drawWalls, (i + 1) * (botWidth + botMargin) + hShift, (11 - j) * (botWidth + botMargin) + vShift, ((i + 1) * (botWidth + botMargin) + hShift), (12 - j) * (botWidth + botMargin) + vShift)

                ElseIf walls(i, j) = 3 Then
                    'This wall is both up and right
                    e.Graphics.DrawLine(drawWalls, (i * (botWidth + botMargin)) + hShift, (11 - j) * (botWidth + botMargin) + vShift, ((i + 1) * (botWidth + botMargin) + hShift), (11 - j) * (botWidth + botMargin) + vShift)
                    e.Graphics.DrawLine(drawWalls, (i + 1) * (botWidth + botMargin) + hShift, (11 - j) * (botWidth + botMargin) + vShift, ((i + 1) * (botWidth + botMargin) + hShift), (12 - j) * (botWidth + botMargin) + vShift)

                End If

            Next

        Next

        ' The pen is created on every paint, so it is disposed here.
        drawWalls.Dispose()
    End Sub

    ''' <summary>
    ''' Inserts a For loop skeleton at the caret of the last-focused editor and puts the caret on
    ''' the empty body line.
    ''' </summary>
    Private Sub btnFor_Click(sender As Object, e As EventArgs) Handles btnFor.Click
        'Add for loop code
        Dim selectedTextBox As TextBox

        ' mainBoxLastFocused records which box last had focus. The helper buttons take focus when
        ' clicked, so the box cannot be read from the focus at that moment.
        If mainBoxLastFocused = False Then
            selectedTextBox = TextBox2
        Else
            selectedTextBox = TextBox1
        End If

        Dim newTxt As String = "For i = 1 To 5" &
                Environment.NewLine & Environment.NewLine &
                "Next"

        Dim initialStartPoint As Integer = selectedTextBox.SelectionStart

        ' Replacing Text resets the caret, which is why the start point is saved first.
        selectedTextBox.Text = selectedTextBox.Text.Insert(initialStartPoint, newTxt)

        ' Focus raises GotFocus, which keeps mainBoxLastFocused pointing at this box.
        selectedTextBox.Focus()
        ' Subtracting 6 backs up over a two-character newline and "Next", landing at the start of
        ' the blank line inside the loop. This relies on Environment.NewLine being two characters.
        selectedTextBox.SelectionStart = initialStartPoint + newTxt.Length - 6
        selectedTextBox.SelectionLength = 0
        selectedTextBox.ScrollToCaret()

    End Sub

    Private Sub btnWhile_Click(sender As Object, e As EventArgs) Handles btnWhile.Click
        'Add while loop code
        Dim selectedTextBox As TextBox

        If mainBoxLastFocused = False Then
            selectedTextBox = TextBox2
        Else
            selectedTextBox = TextBox1
        End If

        Dim newTxt As String = "While False" &
                Environment.NewLine & Environment.NewLine &
                "Wend"

        Dim initialStartPoint As Integer = selectedTextBox.SelectionStart

        selectedTextBox.Text = selectedTextBox.Text.Insert(initialStartPoint, newTxt)

        selectedTextBox.Focus()
        ' 6 covers "Wend" plus one newline, leaving the caret on the blank body line.
        selectedTextBox.SelectionStart = initialStartPoint + newTxt.Length - 6
        selectedTextBox.SelectionLength = 0
        selectedTextBox.ScrollToCaret()

    End Sub

    Private Sub btnIf_Click(sender As Object, e As EventArgs) Handles btnIf.Click
        'Add if statement code
        Dim selectedTextBox As TextBox

        If mainBoxLastFocused = False Then
            selectedTextBox = TextBox2
        Else
            selectedTextBox = TextBox1
        End If

        Dim newTxt As String = "If True Then" &
            Environment.NewLine & Environment.NewLine &
            "End If"

        Dim initialStartPoint As Integer = selectedTextBox.SelectionStart

        selectedTextBox.Text = selectedTextBox.Text.Insert(initialStartPoint, newTxt)

        selectedTextBox.Focus()
        ' 8 covers "End If" plus one newline.
        selectedTextBox.SelectionStart = initialStartPoint + newTxt.Length - 8
        selectedTextBox.SelectionLength = 0
        selectedTextBox.ScrollToCaret()

    End Sub

    Private Sub btnDrive_Click(sender As Object, e As EventArgs) Handles btnDrive.Click
        'Add drive code
        Dim selectedTextBox As TextBox

        If mainBoxLastFocused = False Then
            selectedTextBox = TextBox2
        Else
            selectedTextBox = TextBox1
        End If

        Dim newTxt As String = "drive" & Environment.NewLine

        Dim initialStartPoint As Integer = selectedTextBox.SelectionStart

        selectedTextBox.Text = selectedTextBox.Text.Insert(initialStartPoint, newTxt)

        selectedTextBox.Focus()
        ' The caret goes after the inserted newline so the next command starts on a fresh line.
        selectedTextBox.SelectionStart = initialStartPoint + newTxt.Length
        selectedTextBox.SelectionLength = 0
        selectedTextBox.ScrollToCaret()

    End Sub

    Private Sub btnElse_Click(sender As Object, e As EventArgs) Handles btnElse.Click
        'Add if-else code
        Dim selectedTextBox As TextBox

        If mainBoxLastFocused = False Then
            selectedTextBox = TextBox2
        Else
            selectedTextBox = TextBox1
        End If

        Dim newTxt As String = "If True Then" & Environment.NewLine &
            Environment.NewLine &
            "Else" & Environment.NewLine &
            Environment.NewLine &
            "End If"

        Dim initialStartPoint As Integer = selectedTextBox.SelectionStart

        selectedTextBox.Text = selectedTextBox.Text.Insert(initialStartPoint, newTxt)

        selectedTextBox.Focus()
        ' 16 backs over "End If", two newlines, "Else" and another newline, leaving the caret on
        ' the blank line under "If True Then".
        selectedTextBox.SelectionStart = initialStartPoint + newTxt.Length - 16
        selectedTextBox.SelectionLength = 0
        selectedTextBox.ScrollToCaret()

    End Sub

    Private Sub btnElseIf_Click(sender As Object, e As EventArgs) Handles btnElseIf.Click
        'Add if-elseif-else code
        Dim selectedTextBox As TextBox

        If mainBoxLastFocused = False Then
            selectedTextBox = TextBox2
        Else
            selectedTextBox = TextBox1
        End If

        Dim newTxt As String = "If True Then" & Environment.NewLine &
            Environment.NewLine &
            "ElseIf True Then" & Environment.NewLine &
            Environment.NewLine &
            "Else" & Environment.NewLine &
            Environment.NewLine &
            "End If"

        Dim initialStartPoint As Integer = selectedTextBox.SelectionStart

        selectedTextBox.Text = selectedTextBox.Text.Insert(initialStartPoint, newTxt)

        selectedTextBox.Focus()
        ' 36 backs over everything after the first body line: newline, "ElseIf True Then", two
        ' newlines, "Else", two newlines and "End If" (2 + 16 + 2 + 2 + 4 + 2 + 2 + 6).
        selectedTextBox.SelectionStart = initialStartPoint + newTxt.Length - 36
        selectedTextBox.SelectionLength = 0
        selectedTextBox.ScrollToCaret()

    End Sub

    Private Sub btnTurn_Click(sender As Object, e As EventArgs) Handles btnTurn.Click
        'Add turn code
        Dim selectedTextBox As TextBox

        If mainBoxLastFocused = False Then
            selectedTextBox = TextBox2
        Else
            selectedTextBox = TextBox1
        End If

        ' Inserts a right turn. L and B are the other constants the library's turn accepts.
        Dim newTxt As String = "turn(R)" & Environment.NewLine

        Dim initialStartPoint As Integer = selectedTextBox.SelectionStart

        selectedTextBox.Text = selectedTextBox.Text.Insert(initialStartPoint, newTxt)

        selectedTextBox.Focus()
        selectedTextBox.SelectionStart = initialStartPoint + newTxt.Length
        selectedTextBox.SelectionLength = 0
        selectedTextBox.ScrollToCaret()

    End Sub

    Private Sub btnVar_Click(sender As Object, e As EventArgs) Handles btnVar.Click
        'Add variable code
        Dim selectedTextBox As TextBox

        If mainBoxLastFocused = False Then
            selectedTextBox = TextBox2
        Else
            selectedTextBox = TextBox1
        End If

        Dim newTxt As String = "var = 1" & Environment.NewLine

        Dim initialStartPoint As Integer = selectedTextBox.SelectionStart

        selectedTextBox.Text = selectedTextBox.Text.Insert(initialStartPoint, newTxt)

        selectedTextBox.Focus()
        selectedTextBox.SelectionStart = initialStartPoint + newTxt.Length
        selectedTextBox.SelectionLength = 0
        selectedTextBox.ScrollToCaret()

    End Sub

    Private Sub btnFeelwall_Click(sender As Object, e As EventArgs) Handles btnFeelwall.Click
        'Add feel code
        Dim selectedTextBox As TextBox

        If mainBoxLastFocused = False Then
            selectedTextBox = TextBox2
        Else
            selectedTextBox = TextBox1
        End If

        ' No newline is added because feel returns a value and is meant to sit inside a condition.
        Dim newTxt As String = "feel(F)"

        Dim initialStartPoint As Integer = selectedTextBox.SelectionStart

        selectedTextBox.Text = selectedTextBox.Text.Insert(initialStartPoint, newTxt)

        selectedTextBox.Focus()
        selectedTextBox.SelectionStart = initialStartPoint + newTxt.Length
        selectedTextBox.SelectionLength = 0
        selectedTextBox.ScrollToCaret()

    End Sub

    ''' <summary>
    ''' Keeps the line counter current while typing.
    ''' </summary>
    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        updateLabel3()
    End Sub

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged
        updateLabel3()
    End Sub

    ''' <summary>
    ''' These two handlers track which editor the snippet buttons should write into.
    ''' </summary>
    Private Sub TextBox1_GotFocus(sender As Object, e As EventArgs) Handles TextBox1.GotFocus
        mainBoxLastFocused = True
    End Sub

    Private Sub TextBox2_GotFocus(sender As Object, e As EventArgs) Handles TextBox2.GotFocus
        mainBoxLastFocused = False
    End Sub

    ''' <summary>
    ''' Button1's caption doubles as its state. After a clear it advances the level; otherwise it
    ''' validates the code and either starts or stops the replay.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If Button1.Text = "Proceed to the next level" Then
            ' Changing the level raises ValueChanged, which loads the new level and clears both
            ' editors.
            NumericUpDown1.Value += 1
            Button1.Text = "Start CodeBot!"
        ElseIf getLineCount() = 0 Then
            MsgBox("You don't have any code!  How is CodeBot supposed to know what to do?")
        ElseIf ((NumericUpDown1.Value <= 3 And getLineCount() > maxLines) Or (NumericUpDown1.Value > 3 And (getLineCount() > maxLines Or getOtherLineCount() > maxFunctionLines))) And chkIgnore.Checked = False Then
            MsgBox("Your code may work, but it's overloading poor CodeBot!  Find a way to shorten your code.")
        ElseIf (countWords(TextBox2.Text, "Sub ") + countWords(TextBox2.Text, "Function ") > maxFunctions) And NumericUpDown1.Value > 3 Then
            MsgBox("You're only allowed to create " & maxFunctions.ToString & " function(s) on this level!")
        Else
            If Timer1.Enabled = False Then

                ' Reloading first resets goals, wall data and bot positions, so every run starts
                ' from the level's initial state.
                LoadLevel()

                ' The main box becomes the body of mainCodeSegment. From level 4 the function box
                ' is appended after it as top-level code, so its Subs can be called from the main
                ' body.
                Dim finalCode As String = preamble & Environment.NewLine &
                    "Public Sub mainCodeSegment()" & Environment.NewLine &
                    TextBox1.Text & Environment.NewLine &
                    "End Sub" & Environment.NewLine

                If NumericUpDown1.Value > 3 Then
                    finalCode += TextBox2.Text & Environment.NewLine
                End If
                'This loop handles the insertion and execution for code and instruction for each individual bot

                For bot = 0 To loadPoint.Count - 1
                    Try
                        ' Reset discards the previous bot's script and globals. Re-adding the code
                        ' restarts the position, the north facing and an empty record.
                        sc.Reset()
                        sc.AddCode(finalCode)
                        ' Passes the wall grid and this bot's start cell. botCoordinate still
                        ' holds start cells here because LoadLevel just rebuilt it.
                        sc.Run("LoadWalls", walls, botCoordinate(bot).X, botCoordinate(bot).Y)
                        sc.Run("mainCodeSegment")

                    Catch ex As Exception
                        ' The engine's error text decides the message. The timeout text comes from
                        ' the 1000 ms limit set in Form1_Load.
                        If sc.Error.Description = "The script was aborted because execution exceeded the specified timeout period." Then
                            MsgBox("You have an infinite loop in your code.  Watch out for those!")
                        ElseIf sc.Error.Description.StartsWith("Wrong number of arguments") Then
                            MsgBox("You code contains things in parenthesis that probably don't belong.")
                        ElseIf sc.Error.Description = "Division by zero" Then
                            MsgBox("Error!  Dividing by zero is a bad idea!")
                        Else
                            MsgBox("Your code has produced an error.  Maybe you want to look it over once more.")

                        End If

                        ' Leaving here keeps the timer off, so a failure in any bot cancels the
                        ' whole run, and the next LoadLevel clears any partial instructions.
                        Exit Sub

                    End Try
                    ' Each bot's record is stored at the same index as its bot.
                    allInstructions.Add(sc.Run("getInstructions"))

                Next

                'Making sure all instruction will end at the same time
                Dim longest As Integer = 0
                ' Shorter records are padded with F, which Timer1_Tick matches to no branch, so
                ' that bot stands still while the others finish. This lets the timer stop by
                ' checking only the first record. Example: lengths 3 and 5 give the first record
                ' two F.
                For Each instruction As String In allInstructions
                    If longest < instruction.Length Then
                        longest = instruction.Length
                    End If
                Next

                Dim gap As Integer

                For bot = 0 To allInstructions.Count - 1
                    gap = longest - allInstructions(bot).Length
                    allInstructions(bot) += New String("F"c, gap)
                Next

                ' Starting the timer hands control to Timer1_Tick, which consumes allInstructions.
                Timer1.Enabled = True

                Button1.Text = "Stop CodeBot"
            Else
                ' Stopping only pauses. Bots stay where they are until the next start calls
                ' LoadLevel.
                Timer1.Enabled = False
                Button1.Text = "Start CodeBot"

            End If

        End If

    End Sub

    ''' <summary>
    ''' Clears red wall-hit marks so the board is shown at rest in blue.
    ''' </summary>
    Private Sub makeAllBotsBlue()
        For i = 0 To botBrush.Count - 1
            botBrush(i) = Brushes.Blue
        Next
    End Sub

    ''' <summary>
    ''' Each tick is one of three cases: records exhausted with bots at rest ends the run, bots at
    ''' rest start the next step, and otherwise the current step is animated. Goals are checked
    ''' after every case.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Checking only record 0 works because Button1_Click padded every record to the same
        ' length.
        If allInstructions(0).Length = 0 And botReached = True Then
            Timer1.Enabled = False
            makeAllBotsBlue()
            Button1.Text = "Start CodeBot!"

            'removing goal
            For bot = 0 To loadPoint.Count - 1
                ' Final cells are checked here because the step branch removes a goal before
                ' moving, so the last move's destination would otherwise never count.
                If goalPoints.Contains((14 * botCoordinate(bot).Y) + botCoordinate(bot).X) Then
                    goalPoints.Remove((14 * botCoordinate(bot).Y) + botCoordinate(bot).X)
                End If
            Next

            PictureBox1.Refresh()

        Else
            If botReached = True Then
                'If botReached is True, then the timer knows bot is in position for next instruction to be carried out
                botReached = False

                ' A goal is cleared at the cell the bot stands on when the step starts, before the
                ' letter is applied.
                For bot = 0 To loadPoint.Count - 1
                    'removing goal
                    If goalPoints.Contains((14 * botCoordinate(bot).Y) + botCoordinate(bot).X) Then
                        goalPoints.Remove((14 * botCoordinate(bot).Y) + botCoordinate(bot).X)
                    End If

                    'After taking instructions, extraction just need the first character, because the rest will be processed slowly frame by frames
                    Dim firstchar As String = allInstructions(bot).Substring(0, 1)
                    ' The letter is removed from the front, so the record shrinks by one per step.
                    allInstructions(bot) = allInstructions(bot).Substring(1, allInstructions(bot).Length - 1)

                    'If instruction is drive, then change stuff here
                    If firstchar = "N" Then

                        'Bot points to move toward are updated
                        targetBotPoint(bot) = New Point(targetBotPoint(bot).X, targetBotPoint(bot).Y - (botWidth + botMargin))
                        ' Grid y grows northward while pixel y grows downward, hence the opposite
                        ' signs.
                        botCoordinate(bot) = New Point(botCoordinate(bot).X, botCoordinate(bot).Y + 1)

                        'Everything set and ready to animate
                        botBrush(bot) = Brushes.Blue

                    ElseIf firstchar = "E" Then

                        'Bot points to move toward are updated
                        targetBotPoint(bot) = New Point(targetBotPoint(bot).X + (botWidth + botMargin), targetBotPoint(bot).Y)
                        botCoordinate(bot) = New Point(botCoordinate(bot).X + 1, botCoordinate(bot).Y)

                        'Everything set and ready to animate
                        botBrush(bot) = Brushes.Blue

                    ElseIf firstchar = "S" Then

                        'Bot points to move toward are updated
                        targetBotPoint(bot) = New Point(targetBotPoint(bot).X, targetBotPoint(bot).Y + (botWidth + botMargin))
                        botCoordinate(bot) = New Point(botCoordinate(bot).X, botCoordinate(bot).Y - 1)

                        'Everything set and ready to animate
                        botBrush(bot) = Brushes.Blue

                    ElseIf firstchar = "W" Then

                        'Bot points to move toward are updated
                        targetBotPoint(bot) = New Point(targetBotPoint(bot).X - (botWidth + botMargin), targetBotPoint(bot).Y)
                        botCoordinate(bot) = New Point(botCoordinate(bot).X - 1, botCoordinate(bot).Y)

                        'Everything set and ready to animate
                        botBrush(bot) = Brushes.Blue

                    ElseIf firstchar = "I" Then
                        'Nothing really happens here, but color of bot changed to red
                        botBrush(bot) = Brushes.Red

                        ' From level 7 a wall hit ends the run at once. Goals still present keep
                        ' the level uncleared, and the bot stays red.
                        If NumericUpDown1.Value >= 7 Then
                            'Animation will stop immediately and exit without removing goal
                            Timer1.Enabled = False
                            Button1.Text = "Start CodeBot!"
                        End If

                    End If
                Next

            Else
                'If the bots are not in position, add 0.08 of animation until 1, each animation will move part of the distance till complete
                animationPercentage += 0.08
                'r is a percentage that starts at 0 and eases into 1 when animationPercentage is 1.  It will be use to change the coordinate of the bots
                Dim r As Double = (-Math.Cos(animationPercentage * Math.PI) + 1) / 2

                ' Positions are interpolated between start and target using the eased fraction r =
                ' (1 - cos(p * pi)) / 2. For example, p = 0.08 gives about 0.016 and p = 0.5 gives
                ' 0.5, so motion starts and ends slowly. Point converts the Double results to
                ' Integer.
                For bot = 0 To loadPoint.Count - 1
                    activeBotPoint(bot) = New Point(startingBotPoint(bot).X + ((targetBotPoint(bot).X - startingBotPoint(bot).X) * r), startingBotPoint(bot).Y + ((targetBotPoint(bot).Y - startingBotPoint(bot).Y) * r))
                Next

                ' Snapping to the exact target removes the overshoot from p reaching 1.04 and any
                ' rounding, and it resets the step for the next letter.
                If animationPercentage >= 1 Then
                    'All bots have reached their target
                    botReached = True
                    For bot = 0 To loadPoint.Count - 1
                        activeBotPoint(bot) = targetBotPoint(bot)
                        startingBotPoint(bot) = targetBotPoint(bot)
                    Next
                    animationPercentage = 0
                End If

            End If
            PictureBox1.Refresh()
        End If

        ' Runs after every tick, so the level clears on the tick that removes the last goal, even
        ' in the middle of a replay.
        If goalPoints.Count = 0 Then

            'Level clear and everything is done
            Timer1.Enabled = False
            makeAllBotsBlue()

            ' Only clearing the highest unlocked level raises the limit and the saved progress;
            ' replaying an earlier level just offers to move on. On the last level no next-level
            ' caption is set.
            If (NumericUpDown1.Value = NumericUpDown1.Maximum And NumericUpDown1.Maximum < maxLevels) Then
                NumericUpDown1.Maximum += 1
                My.Settings.progress += 1
                Button1.Text = "Proceed to the next level"

            ElseIf NumericUpDown1.Value = maxLevels Then
                MsgBox("You've completed the last level.  Congratulations!")
            Else
                Button1.Text = "Proceed to the next level"
            End If

            Label1.Text = "Level " & NumericUpDown1.Value.ToString & " cleared!" & Environment.NewLine & Environment.NewLine & "Go on to the next level!"

            PictureBox1.Refresh()

        End If

    End Sub

    ''' <summary>
    ''' Two-click clear: the first click arms it through Tag, and the second wipes the main editor
    ''' and stops the replay. Leaving the button disarms it.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click

        If Button11.Tag = 0 Then
            Button11.Tag = 1
            Button11.Text = "Confirm clear"
        Else
            Button11.Tag = 0
            Button11.Text = "Clear text"
            TextBox1.Text = ""
            TextBox1.Focus()
            Timer1.Enabled = False

        End If

    End Sub

    Private Sub Button11_MouseLeave(sender As Object, e As EventArgs) Handles Button11.MouseLeave
        Button11.Tag = 0
        Button11.Text = "Clear text"
    End Sub

    ''' <summary>
    ''' Switching level loads it and replaces both editors. The main box empties, and the function
    ''' box gets one empty Sub per allowed function, f1 to fn. With maxFunctions = 2 it holds "Sub
    ''' f1()" and "Sub f2()" templates.
    ''' </summary>
    Private Sub NumericUpDown1_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown1.ValueChanged
        LoadLevel()
        TextBox1.Text = ""
        TextBox2.Text = ""
        For i = 1 To maxFunctions
            TextBox2.Text += "Sub f" & i.ToString & "()" & Environment.NewLine & Environment.NewLine & "End Sub" & Environment.NewLine & Environment.NewLine

        Next

        PictureBox1.Refresh()

    End Sub

    ''' <summary>
    ''' Stops the replay without changing the caption or the bot state.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs)
        Timer1.Enabled = False
    End Sub
End Class
