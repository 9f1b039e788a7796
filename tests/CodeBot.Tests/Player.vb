Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Plays Form1 as a player does: opens it, types into its boxes, clicks its buttons, watches the
''' board and reads the message boxes it shows, pumping the window's events meanwhile.
''' </summary>
Friend Module Player

    ''' <summary>
    ''' The texts of the message boxes shown since the last click, each closed once read.
    ''' </summary>
    Friend Shown As New List(Of String)
    Private closer As Timer

    ''' <summary>
    ''' Opens the game window with levels 1 to progress unlocked.
    ''' </summary>
    Function Open(Optional progress As Integer = 1) As Form1
        IO.Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
        If closer Is Nothing Then
            closer = New Timer With {.Interval = 50}
            AddHandler closer.Tick, AddressOf CloseMessageBoxes
            closer.Start()
        End If
        Global.CodeBot.My.MySettings.Default.progress = progress
        Dim game As New Form1()
        game.Show()
        Application.DoEvents()
        Return game
    End Function

    Private Sub CloseMessageBoxes()
        For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If box.GetType().Name = "MessageBoxForm" Then
                Shown.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                box.Close()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Chooses a level in the Level: box.
    ''' </summary>
    Sub ChooseLevel(game As Form1, level As Integer)
        game.NumericUpDown1.Value = level
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The program as typed, one line each.
    ''' </summary>
    Function Lines(ParamArray typed() As String) As String
        Return String.Join(Environment.NewLine, typed)
    End Function

    ''' <summary>
    ''' Clicks the button and returns the texts of the message boxes that the click showed.
    ''' </summary>
    Function Click(button As Button) As List(Of String)
        Shown.Clear()
        button.PerformClick()
        Application.DoEvents()
        Return Shown
    End Function

    ''' <summary>
    ''' Lets the bots move until the run ends, calling watch after each step of the window's events.
    ''' </summary>
    Sub WatchRun(game As Form1, Optional watch As Action = Nothing)
        Dim deadline As Date = Now.AddSeconds(60)
        While game.Timer1.Enabled And Now < deadline
            Threading.Thread.Sleep(5)
            Application.DoEvents()
            watch?.Invoke()
        End While
    End Sub

    ''' <summary>
    ''' The colour that the board shows in the middle of a cell.
    ''' </summary>
    Function ColorAt(game As Form1, column As Integer, row As Integer) As Color
        Using board As New Bitmap(game.PictureBox1.Width, game.PictureBox1.Height)
            game.PictureBox1.DrawToBitmap(board, New Rectangle(0, 0, board.Width, board.Height))
            Return board.GetPixel(22 * column - 12 + 11, 22 * (11 - row) + 10 + 11)
        End Using
    End Function
End Module
