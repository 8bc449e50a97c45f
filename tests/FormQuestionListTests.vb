Imports 平方根指南.My

Public Class FormQuestionListTests
    <Fact>
    Sub TheListNumbersTheQuestionsBesideTheMainWindowAndDisablesItsMenuItem()
        Dim main = OpenMain(1, 3)
        Try
            ' Opening the File menu sets the list item's enabled state: enabled while the list is
            ' closed, disabled once it is open.
            main.ファイルFToolStripMenuItem.PerformClick()
            Assert.True(main.問題一覧LToolStripMenuItem.Enabled)
            main.問題一覧LToolStripMenuItem.PerformClick()
            Pump()
            Dim list As FormQuestionList = MyProject.Forms.FormQuestionList
            Assert.Equal({"問 1  次の数の平方根をいいなさい。", "問 2  次の数の平方根を、根号を使って表しなさい。", "問 3  次の数を、根号を使わずに表しなさい。"},
                         list.Question.Select(Function(q) q.Split(vbCr)(0)))
            ' The three questions give six paint rows.
            Assert.Equal(6, Field(Of List(Of String))(list, "PaintData").Count)
            ' The list opens at the main window's right edge.
            Assert.Equal(main.Left + main.Width, list.Left)
            main.ファイルFToolStripMenuItem.PerformClick()
            Assert.False(main.問題一覧LToolStripMenuItem.Enabled)
            list.Close()
        Finally
            main.Close()
        End Try
    End Sub
End Class
