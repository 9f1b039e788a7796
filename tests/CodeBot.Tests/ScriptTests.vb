''' <summary>
''' Programs typed into the form, run through the Script Control stand-in.
''' </summary>
Public Class ScriptTests

    <Fact>
    Sub FeelTurnDriveAndTheFunctionBoxMoveTheBot()
        ' Level 9: the bot starts in the bottom-left corner, facing north; the goals are the top corners.
        Using game = Open(9)
            game.chkIgnore.Checked = True
            game.TextBox2.Text = Lines("steps = 10", "Sub f1(n)", "For i = 1 To n", "drive", "Next", "End Sub")
            game.TextBox1.Text = Lines("If feel(L) And feel(B) And Not feel(R) And Not feel(F) Then", "f1(steps)", "turn(R)", "f1(steps + 2)", "End If")
            Assert.Empty(Click(game.Button1))
            WatchRun(game)
            Assert.StartsWith("Level 9 cleared!", game.Label1.Text)
        End Using
    End Sub

    <Fact>
    Sub EveryBotRunsTheWhileLoopAfresh()
        ' Level 13: four bots, each with its wall at another height.
        Using game = Open(13)
            game.TextBox1.Text = Lines("While Not feel(F)", "drive", "Wend")
            Click(game.Button1)
            WatchRun(game)
            Assert.StartsWith("Level 13 cleared!", game.Label1.Text)
        End Using
    End Sub

    <Fact>
    Sub ABumpTurnsTheBotRedAndBeforeLevelSevenTheRunGoesOn()
        ' Level 3: a wall stands east of the bot's second square.
        Using game = Open(3)
            game.chkIgnore.Checked = True
            game.TextBox1.Text = Lines("turn(R)", "drive", "drive", "turn(L)", "drive", "drive", "drive", "turn(R)", "drive", "drive", "drive", "turn(R)", "drive", "drive", "drive")
            Click(game.Button1)
            Dim bumped As Boolean = False
            WatchRun(game, Sub() bumped = bumped Or ColorAt(game, 3, 2).ToArgb() = Color.Red.ToArgb())
            Assert.True(bumped)
            Assert.StartsWith("Level 3 cleared!", game.Label1.Text)
        End Using
    End Sub

    <Fact>
    Sub EachScriptErrorShowsItsOwnMessage()
        Dim mistakes As New Dictionary(Of String, String) From {
            {Lines("While True", "Wend"), "You have an infinite loop in your code.  Watch out for those!"},
            {"drive(1)", "You code contains things in parenthesis that probably don't belong."},
            {"x = 1 / 0", "Error!  Dividing by zero is a bad idea!"},
            {"drive drive(", "Your code has produced an error.  Maybe you want to look it over once more."}}
        Using game = Open()
            For Each mistake In mistakes
                game.TextBox1.Text = mistake.Key
                Assert.Equal({mistake.Value}, Click(game.Button1))
                Assert.False(game.Timer1.Enabled)
            Next
        End Using
    End Sub
End Class
