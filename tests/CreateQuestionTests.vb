''' <summary>
''' Checks the question sets that CreateQuestion generates, judging each question by its text before
''' vbCr. Stage 1 with 3 questions gives one exercise under each instruction in a fixed order, and
''' stage 8 gives ten distinct questions.
''' </summary>
Public Class CreateQuestionTests
    <Fact>
    Sub StageOneGivesOneExerciseUnderEachInstructionAndOthersGiveDistinctExercises()
        Dim stage1 = New CreateQuestion(1, 3).ResultQuestion
        Assert.Equal({"次の数の平方根をいいなさい。", "次の数の平方根を、根号を使って表しなさい。", "次の数を、根号を使わずに表しなさい。"},
                     stage1.Select(Function(q) q.Split(vbCr)(0)))
        Dim stage8 = New CreateQuestion(8, 10).ResultQuestion
        Assert.Equal(10, stage8.Count)
        Assert.Equal(10, stage8.Distinct().Count)
    End Sub

    <Fact>
    Sub StageOneWithFiveAddsTheSquaredForms()
        Dim q = New CreateQuestion(1, 5).ResultQuestion
        Assert.Equal(5, q.Count)
        ' With five questions, stage 1 adds a squared negative under the root at index 3 and a
        ' squared root at index 4.
        Assert.Matches("^次の数を、根号を使わずに表しなさい。" & vbCr & " +r\[\(-\d+\)²\]$", q(3))
        Assert.Matches("^次の数を求めなさい。" & vbCr & " +\(-?r\d+\)²$", q(4))
    End Sub
End Class
