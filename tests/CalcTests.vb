''' <summary>
''' Each case builds Calc from a stage and a question. It checks that ResultRightAns is the
''' comma-separated steps followed by "end", that the last message is "答 " plus the final step, and
''' that there is one message per right answer.
''' </summary>
Public Class CalcTests
    <Theory>
    <InlineData(1, "次の数の平方根をいいなさい。" & vbCr & "   49", "\7")>
    <InlineData(2, "(-r8)*r2", "-r16,-4")>
    <InlineData(3, "r20", "2r5")>
    <InlineData(4, "r7*r8", "r7*2r2,2r14")>
    <InlineData(5, "3/2r3", "[3*r3]/[2r3*r3],3r3/6,r3/2")>
    <InlineData(6, "r27|r12", "3r3|2r3,3r3/2r3,3/2")>
    <InlineData(7, "-r45-r5-r20", "-3r5-r5-2r5,-6r5")>
    <InlineData(8, "r6(-r6+r30)", "-r6*r6+r6*r30,-6+6r5")>
    <InlineData(9, "(r3-1)(r3+2)", "3+r3-2,1+r3")>
    <InlineData(10, "(r5-r2)²+r5(r5-r2)", "5-2r10+2+5-r10,12-3r10")>
    <InlineData(2, "(-r2)*(-r8)", "r16,4")>
    <InlineData(4, "2r6*3r10", "2r[2*3]*3r[2*5],12r15")>
    <InlineData(6, "r8|r32", "2r2|4r2,2r2/4r2,1/2")>
    <InlineData(7, "2r8+r2", "4r2+r2,5r2")>
    <InlineData(9, "(r2+3)(2r2+3)", "r2*2r2+r2*3+3*2r2+3*3,4+3r2+6r2+9,13+9r2")>
    Sub EachStageSolvesStepByStepToItsAnswer(stage As Integer, question As String, steps As String)
        Dim c As New Calc(stage, question)
        ' The steps are split on commas, so no step may hold one. For example, "r7*r8" expects
        ' "r7*2r2", then "2r14", then "end".
        Dim expected = steps.Split(","c)
        Assert.Equal(expected.Concat({"end"}), c.ResultRightAns)
        Assert.Equal("答 " & expected.Last, c.ResultMsg.Last)
        Assert.Equal(c.ResultRightAns.Count, c.ResultMsg.Count)
    End Sub
End Class
