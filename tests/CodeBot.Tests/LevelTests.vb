Imports System.Reflection
Imports Microsoft.VisualBasic.ApplicationServices

''' <summary>
''' Runs on the board: clearing a level, a bump that ends the run, stopping, and keeping progress.
''' </summary>
Public Class LevelTests

    <Fact>
    Sub ClearingALevelRaisesProgressAndOffersTheNextLevel()
        Using game = Open()
            ' Three drives are enough to clear level 1.
            game.TextBox1.Text = Lines("drive", "drive", "drive")
            Click(game.Button1)
            WatchRun(game)
            Assert.StartsWith("Level 1 cleared!", game.Label1.Text)
            ' Clearing level 1 raises the saved progress from 1 to 2, which unlocks level 2.
            Assert.Equal(2, Global.CodeBot.My.MySettings.Default.progress)
            Assert.Equal("Proceed to the next level", game.Button1.Text)
            ' The same button now loads the next level instead of starting a run.
            Click(game.Button1)
            Assert.StartsWith("Level 2: Take a Turn", game.Label1.Text)
        End Using
    End Sub

    <Fact>
    Sub FromLevelSevenABumpEndsTheRun()
        ' Level 7: the fifth drive north bumps into a wall; the rest of the program would clear the level.
        Using game = Open(7)
            ' chkIgnore keeps the line limit from rejecting this long program before it runs.
            game.chkIgnore.Checked = True
            game.TextBox2.Text = Lines("Sub f1()", "drive", "drive", "drive", "drive", "End Sub")
            game.TextBox1.Text = Lines("f1", "drive", "turn(R)", "f1", "turn(L)", "f1")
            Click(game.Button1)
            WatchRun(game)
            ' After the bump the level title shows instead of a cleared message, and the button is
            ' back to its starting text.
            Assert.StartsWith("Level 7: Careful Now", game.Label1.Text)
            Assert.Equal("Start CodeBot!", game.Button1.Text)
        End Using
    End Sub

    <Fact>
    Sub ClickingWhileTheBotsMoveStopsThem()
        Using game = Open(9)
            ' Ten drives keep the run going long enough for the second click to find the bots
            ' still moving.
            game.TextBox1.Text = Lines("For i = 1 To 10", "drive", "Next")
            Click(game.Button1)
            Assert.Equal("Stop CodeBot", game.Button1.Text)
            Click(game.Button1)
            Assert.False(game.Timer1.Enabled)
            Assert.Equal("Start CodeBot", game.Button1.Text)
        End Using
    End Sub

    <Fact>
    Sub ProgressIsSavedWhenTheApplicationShutsDown()
        Dim settings = Global.CodeBot.My.MySettings.Default
        ' Progress is saved as 1 first, so only a save made during shutdown can make the reloaded
        ' value 2.
        settings.progress = 1
        settings.Save()
        Using game = Open()
            game.TextBox1.Text = Lines("drive", "drive", "drive")
            Click(game.Button1)
            WatchRun(game)
        End Using
        ' What closing the main window leads to.
        GetType(WindowsFormsApplicationBase).GetMethod("OnShutdown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Global.CodeBot.My.MyProject.Application, Nothing)
        ' Reload drops the in-memory value and reads what was stored; OnShutdown was called
        ' through reflection because it is protected.
        settings.Reload()
        Assert.Equal(2, settings.progress)
    End Sub
End Class
