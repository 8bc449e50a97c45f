''' <summary>
''' Runs Form2 on stage 4 and checks its text box: one "end" line per question of fifty sets, and
''' "終了！" as the last line.
''' </summary>
Public Class Form2Tests
    <Fact>
    Sub StartWritesEveryStepOfFiftySetsAndEnds()
        Dim f As New Form2
        f.Show()
        f.rbStage4.Checked = True
        f.BtnStart.PerformClick()
        Dim lines = f.TextBox1.Text.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal("終了！", lines.Last)
        Assert.Equal(50 * New CreateQuestion(4).ResultQuestion.Count, lines.Count(Function(l) l = "end"))
        f.Close()
    End Sub
End Class
