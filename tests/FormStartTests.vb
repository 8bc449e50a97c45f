Imports 平方根指南.My

Public Class FormStartTests
    <Fact>
    Sub OkHandsBackTheChosenStageAndCountAndStoresThem()
        Dim f As New FormStart
        ' The form is shown and pumped rather than run modally. OK then sets Stage, StageName and
        ' QuestionCount and stores the stage and the count in the settings.
        f.Show()
        Pump()
        f.rbStage3.Checked = True
        f.RBtnQ5.Checked = True
        f.BtnOK.PerformClick()
        Assert.Equal(3, f.Stage)
        Assert.Equal(" 3  平方因数を根号の外に出す", f.StageName)
        Assert.Equal(5, f.QuestionCount)
        Assert.Equal(3, MySettings.Default.Stage)
        Assert.Equal(5, MySettings.Default.QuestionCount)
    End Sub
End Class
