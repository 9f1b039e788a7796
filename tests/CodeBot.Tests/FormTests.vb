Imports System.Reflection

''' <summary>
''' The window: starting, choosing a level, the helper buttons, the line counter, Clear text and
''' the checks made before a run.
''' </summary>
Public Class FormTests
    ''' <summary>
    ''' Expected texts join their lines with Environment.NewLine, which is what the form's labels
    ''' and boxes hold.
    ''' </summary>
    Private ReadOnly nl As String = Environment.NewLine

    <Fact>
    Sub StartOpensTheHighestUnlockedLevel()
        ' Open(4) saves progress as 4, so the level box starts at level 4 and can go no higher.
        Using game = Open(4)
            Assert.Equal(4D, game.NumericUpDown1.Value)
            Assert.Equal(4D, game.NumericUpDown1.Maximum)
            Assert.Equal("Level 4: Functions" & nl & nl & "Put drives inside Sub f1() in the lower box, then type f1 in the upper box to run them.", game.Label1.Text)
            ' The counter shows used/limit for the main box, then for the function box: an empty
            ' main box gives 0/2, and the starter Sub f1() ... End Sub gives 2/7 because blank
            ' lines are not counted.
            Assert.Equal("0/2" & nl & "2/7", game.Label3.Text)
            Assert.Equal("Sub f1()" & nl & nl & "End Sub" & nl & nl, game.TextBox2.Text)
            Assert.True(game.TextBox2.Visible)
        End Using
    End Sub

    <Fact>
    Sub ChoosingALevelLoadsItAndClearsBothBoxes()
        Using game = Open(25)
            game.TextBox1.Text = "drive"
            game.TextBox2.Text = "steps = 1"
            ' A level chosen while the bot moves stops the run.
            Click(game.Button1)
            Assert.True(game.Timer1.Enabled)
            ChooseLevel(game, 2)
            Assert.False(game.Timer1.Enabled)
            Assert.StartsWith("Level 2: Take a Turn", game.Label1.Text)
            Assert.Equal("", game.TextBox1.Text)
            Assert.Equal("", game.TextBox2.Text)
            ' Level 2 hides the function box that level 4 showed.
            Assert.False(game.TextBox2.Visible)
            ' Every level file opens.
            For level = 1 To 25
                ChooseLevel(game, level)
                Assert.Matches("^Level " & level & ": \w", game.Label1.Text)
            Next
        End Using
    End Sub

    <Fact>
    Sub HelperButtonsInsertAtTheCaretOfTheLastBoxAndUnlockByLevel()
        Using game = Open(25)
            ChooseLevel(game, 14)
            game.TextBox1.Text = "drive"
            ' Focusing TextBox2 makes it the last box used, and the caret sits just before End
            ' Sub, so turn(R) and a line break go in there.
            game.TextBox2.Focus()
            game.TextBox2.SelectionStart = game.TextBox2.Text.IndexOf("End Sub")
            Click(game.btnTurn)
            Assert.Equal("Sub f1()" & nl & nl & "turn(R)" & nl & "End Sub" & nl & nl, game.TextBox2.Text)
            game.TextBox1.Focus()
            game.TextBox1.SelectionStart = 0
            ' In the main box the caret at 0 puts feel(F) in front of drive, with no line break.
            Click(game.btnFeelwall)
            Assert.Equal("feel(F)drive", game.TextBox1.Text)

            ' These are the visible button texts for each level, in tab order; level 21 shows none
            ' at all, not even Clear text.
            Dim unlocked As New Dictionary(Of Integer, String) From {
                {1, "DRIVE Clear text"}, {2, "DRIVE TURN() Clear text"}, {9, "FOR DRIVE TURN() Clear text"},
                {11, "IF FOR DRIVE TURN() Clear text FEEL()"}, {12, "IF FOR DRIVE TURN() ELSE EL/IF Clear text FEEL()"},
                {13, "IF FOR WHILE DRIVE TURN() ELSE EL/IF Clear text FEEL()"},
                {14, "IF FOR WHILE DRIVE TURN() ELSE EL/IF Clear text VAR FEEL()"}, {21, ""}}
            For Each level In unlocked
                ChooseLevel(game, level.Key)
                Dim buttons = game.Controls.OfType(Of Button)().Where(Function(b) b.Visible And b IsNot game.Button1)
                Assert.Equal(level.Value, String.Join(" ", buttons.OrderBy(Function(b) b.TabIndex).Select(Function(b) b.Text)))
            Next
        End Using
    End Sub

    <Fact>
    Sub LineCounterCountsCodeLinesAndTurnsRedOverTheLimit()
        Using game = Open(4)
            ' The whitespace-only middle line is not counted, so these three lines give 2/2, which
            ' is within the limit and stays black.
            game.TextBox1.Text = Lines("f1", "   ", "f1")
            Assert.Equal("2/2" & nl & "2/7", game.Label3.Text)
            Assert.Equal(Color.Black, game.Label3.ForeColor)
            ' Six drives added to the starter text make eight non-blank lines against a limit of
            ' 7, so the counter reads 8/7 and turns red.
            game.TextBox2.Text &= Lines("drive", "drive", "drive", "drive", "drive", "drive")
            Assert.Equal("2/2" & nl & "8/7", game.Label3.Text)
            Assert.Equal(Color.Red, game.Label3.ForeColor)

            ' Up to level 3 only the main box counts.
            ChooseLevel(game, 1)
            game.TextBox1.Text = Lines("drive", "drive", "drive", "drive", "drive")
            ' Only one figure shows because the function box is not counted here: five drives
            ' against a limit of 4.
            Assert.Equal("5/4", game.Label3.Text)
            Assert.Equal(Color.Red, game.Label3.ForeColor)
        End Using
    End Sub

    <Fact>
    Sub ClearTextClearsOnTheSecondClickOnly()
        Using game = Open()
            game.TextBox1.Text = "drive"
            ' The first click only arms the button and changes its text, leaving the box as it
            ' was.
            Click(game.Button11)
            Assert.Equal("Confirm clear", game.Button11.Text)
            Assert.Equal("drive", game.TextBox1.Text)
            ' Leaving the button disarms it.
            GetType(Control).GetMethod("OnMouseLeave", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(game.Button11, {EventArgs.Empty})
            Assert.Equal("Clear text", game.Button11.Text)
            Click(game.Button11)
            Click(game.Button11)
            Assert.Equal("", game.TextBox1.Text)
            Assert.Equal("Clear text", game.Button11.Text)
        End Using
    End Sub

    <Fact>
    Sub StartChecksTheProgramBeforeRunningIt()
        Using game = Open(4)
            ' Click returns the texts of the message boxes shown, so each check is read from the
            ' one message it raises.
            Assert.Equal({"You don't have any code!  How is CodeBot supposed to know what to do?"}, Click(game.Button1))
            game.TextBox1.Text = Lines("f1", "f1", "f1")
            ' Three f1 lines are over the main box limit of 2.
            Assert.Equal({"Your code may work, but it's overloading poor CodeBot!  Find a way to shorten your code."}, Click(game.Button1))
            game.TextBox1.Text = "f1"
            game.TextBox2.Text &= Lines("Sub f2()", "End Sub")
            ' The function box now holds two Subs, one more than level 4 allows.
            Assert.Equal({"You're only allowed to create 1 function(s) on this level!"}, Click(game.Button1))

            game.TextBox2.Text = ""
            game.TextBox1.Text = Lines("drive", "drive", "drive")
            ' With chkIgnore checked, three lines over the limit of 2 show no message and the run
            ' starts.
            game.chkIgnore.Checked = True
            Assert.Empty(Click(game.Button1))
            Assert.True(game.Timer1.Enabled)
        End Using
    End Sub
End Class
