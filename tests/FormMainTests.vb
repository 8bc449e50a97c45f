Imports 平方根指南.My

''' <summary>The jobs of the main window, each driven through its buttons, keys and menus.</summary>
Public Class FormMainTests
    Implements IDisposable

    ''' <summary>
    ''' Set by each test; Dispose closes it unless the test already closed it or it was disposed, so
    ''' no main window outlives its test.
    ''' </summary>
    Private main As FormMain

    Public Sub Dispose() Implements IDisposable.Dispose
        If main IsNot Nothing AndAlso Not main.IsDisposed Then main.Close()
    End Sub

    Private Function Steps() As List(Of String)
        ' Processes holds the drawn lines of the current question; entry 0 is the numbered
        ' instruction.
        Return Field(Of List(Of String))(main, "Processes")
    End Function

    Private Function RightAnswer(Optional ahead As Integer = 0) As String
        ' RightAns indexed by Odr is the expected answer for the current step; ahead 1 reads the
        ' next entry, which is "end" when the current step is the last.
        Return Field(Of String())(main, "RightAns")(Field(Of Integer)(main, "Odr") + ahead)
    End Function

    Private Sub Judge(answer As String)
        ' Setting Text bypasses the key mapping that TypeKeys goes through, so the answer must
        ' already be in its mapped form.
        main.TxtMyAns.Text = answer
        main.BtnJudge.PerformClick()
    End Sub

    ''' <summary>Works the next question through to its answer, every step right.</summary>
    Private Sub Solve()
        main.BtnSetQuestion.PerformClick()
        Do
            Judge(RightAnswer())
            ' A right answer on the last step leaves BtnNext disabled, which ends the loop.
            If Not main.BtnNext.Enabled Then Exit Do
            main.BtnNext.PerformClick()
        Loop
    End Sub

    <Fact>
    Sub ARightAnswerReplacesTheMaskAndTheLastStepAddsTheAnswer()
        main = OpenMain(1, 3)
        Assert.Equal("平方根指南     ステージ 1  平方根の定義", main.Text)
        Assert.Equal("問題数  3", main.TsslQCount.Text)
        main.BtnSetQuestion.PerformClick()
        Assert.Equal("問1 次の数の平方根をいいなさい。", Steps(0))
        Assert.Equal("  ⇒~~", Steps(2))
        ' The number under the instruction is a perfect square, e.g. "49" gives 7, and the "\" key
        ' maps to "±".
        Dim root As Integer = CInt(Math.Sqrt(CInt(Steps(1))))
        TypeKeys(main.TxtMyAns, "\" & root)
        main.BtnJudge.PerformClick()
        ' The right answer replaces the "~~" mask, followed by a blank line and the answer line.
        Assert.Equal({"  ⇒±" & root, " ", "     答 ±" & root}, Steps.Skip(2))
        Assert.Equal("正答数  1", main.TsslCorrect.Text)
        Assert.True(main.BtnSetQuestion.Enabled)
    End Sub

    <Fact>
    Sub WrongAnswersWarnThenShowTheStepAndAtTheLastStepCountAsWrong()
        main = OpenMain(5, 3)
        main.BtnSetQuestion.PerformClick()
        Dim tips As New List(Of String)
        ' Tool tips are caught as they draw; Pump lets the tip appear before the check.
        AddHandler main.ToolTip1.Draw, Sub(s, e) tips.Add(e.ToolTipText)
        Judge("")
        Pump()
        Assert.Contains("式を入れてください。", tips)

        Dim shown As String = RightAnswer()
        For i = 1 To 3
            ' Three wrong tries on a step that is not the last reveal that step in colour "ó" and
            ' enable Next, but the wrong count stays unchanged.
            Judge("1")
        Next
        Assert.Equal("  =ó" & shown, Steps.Last)
        Assert.True(main.BtnNext.Enabled)
        Assert.Equal("誤答数...", main.TsslIncorrect.Text)

        main.BtnNext.PerformClick()
        ' Steps through until the next entry is "end", so the current step is the last.
        Do Until RightAnswer(1) = "end"
            Judge(RightAnswer())
            main.BtnNext.PerformClick()
        Loop
        Dim last As String = RightAnswer()
        For i = 1 To 3
            ' Three wrong tries on the last step show the right answer, count one wrong and
            ' disable judging.
            Judge("1")
        Next
        Assert.Equal("ó正解は " & last & " です。", Steps.Last)
        Assert.Equal("誤答数  1", main.TsslIncorrect.Text)
        Assert.False(main.BtnJudge.Enabled)
    End Sub

    <Fact>
    Sub AnswerBoxKeysMapCloseAndRemoveTheirSigns()
        main = OpenMain(1, 3)
        main.BtnSetQuestion.PerformClick()
        Dim box As TextBox = main.TxtMyAns
        ' The keys r, \, * and | map to the four signs shown, and "a" is discarded. The remaining
        ' count then reads -2.
        TypeKeys(box, "r\*|a")
        Assert.Equal("¡±×÷", box.Text)
        Assert.Equal("(残り -2 文字)", main.LblRemain.Text)

        box.Text = ""
        TypeKeys(box, "[")
        ' "[" inserts a pair with the caret between them. Backspace on an empty pair removes both,
        ' as it does for "()".
        Assert.Equal("[]", box.Text)
        Assert.Equal(1, box.SelectionStart)
        TypeKeys(box, "2" & vbBack & vbBack)
        Assert.Equal("", box.Text)
        TypeKeys(box, "(")
        Assert.Equal("()", box.Text)
        TypeKeys(box, vbBack)
        Assert.Equal("", box.Text)
    End Sub

    <Fact>
    Sub TheLastQuestionEndsTheStageAndStoresIt()
        main = OpenMain(2, 3)
        ' Reset to 0 so the check proves that finishing stage 2 stored it.
        MySettings.Default.Stage = 0
        ' The message box is modal, so its answer must be armed before the clicks that open it.
        Dim message = AnswerMessage()
        For q = 1 To 3
            Solve()
        Next
        Assert.Equal("このステージは終了しました。", message())
        Assert.Equal(2, MySettings.Default.Stage)
        Assert.Equal("正答数  3", main.TsslCorrect.Text)
        Assert.False(main.BtnSetQuestion.Enabled)
    End Sub

    <Fact>
    Sub ChoosingAStageAgainReplacesTheSetAndStartsTheCountsAgain()
        main = OpenMain(1, 3)
        Solve()
        ' Armed before the menu click, since FormStart opens modally from that click.
        ChooseStage(3, 5)
        main.ステージ選択SToolStripMenuItem.PerformClick()
        Assert.Equal("平方根指南     ステージ 3  平方因数を根号の外に出す", main.Text)
        Assert.Equal("問題数  5", main.TsslQCount.Text)
        Assert.Equal("正答数...", main.TsslCorrect.Text)
        main.BtnSetQuestion.PerformClick()
        Assert.StartsWith("問1 次の数の平方因数を根号の外に出しなさい。", Steps(0))
    End Sub

    <Fact>
    Sub TallStepsEnableTheBarAndTheBarAndWheelMoveTheDrawing()
        main = OpenMain(1, 3)
        ' A 60-pixel-high picture forces the steps to overflow it.
        main.PicProcess.Height = 60
        main.BtnSetQuestion.PerformClick()
        Dim maxOY As Single = Field(Of Single)(main, "MaxOY")
        Assert.True(main.VSBProcess.Enabled)
        Assert.True(maxOY < 0)
        ' MaxOY is negative and OY starts there, so the bottom of the drawing is shown.
        Assert.Equal(maxOY, Field(Of Single)(main, "OY"))

        main.VSBProcess.Value = 0
        Raise(main.VSBProcess, "OnScroll", New ScrollEventArgs(ScrollEventType.ThumbPosition, 0))
        Assert.Equal(0, Field(Of Single)(main, "OY"))
        ' A wheel delta of -120 moves the bar by 5, and OY follows linearly as Value times MaxOY
        ' over Maximum.
        Raise(main.PicProcess, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 0, 0, -120))
        Assert.Equal(5, main.VSBProcess.Value)
        Assert.Equal(5 * maxOY / main.VSBProcess.Maximum, Field(Of Single)(main, "OY"))
    End Sub

    <Fact>
    Sub DraggingOnThePadDrawsAndTheNextStepClearsIt()
        main = OpenMain(5, 3)
        main.BtnSetQuestion.PerformClick()
        Raise(main.PicNote, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0))
        Raise(main.PicNote, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 60, 10, 0))
        Raise(main.PicNote, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 60, 10, 0))
        ' A drag from (10,10) to (60,10) marks the midpoint (35,10). Moving on to the next step
        ' makes that pixel fully transparent again.
        Assert.NotEqual(0, CType(main.PicNote.Image, Bitmap).GetPixel(35, 10).A)
        Judge(RightAnswer())
        main.BtnNext.PerformClick()
        Assert.Equal(0, CType(main.PicNote.Image, Bitmap).GetPixel(35, 10).A)
    End Sub

    <Fact>
    Sub ClosingStoresTheWindowPosition()
        main = OpenMain(1, 3)
        main.Left = 123
        main.Top = 45
        main.Close()
        Assert.Equal(123, MySettings.Default.Left)
        Assert.Equal(45, MySettings.Default.Top)
    End Sub

    <Fact>
    Sub VersionDialogShowsProductAndVersionAndOkClosesIt()
        main = OpenMain(1, 3)
        Dim shown As String() = Nothing
        ' Showing the dialog blocks inside the menu click, so it is answered from the timer.
        Answer(Of AboutBox1)(Sub(f)
                                 shown = {f.LabelProductName.Text, f.LabelVersion.Text}
                                 f.OKButton.PerformClick()
                             End Sub)
        main.バージョン情報ToolStripMenuItem.PerformClick()
        Assert.Equal({"平方根指南", "バージョン 1.0.0.0"}, shown)
        Assert.Empty(Application.OpenForms.OfType(Of AboutBox1))
    End Sub

    <Fact>
    Sub KeyboardStartsAtTheMainWindowsRightEdge()
        main = OpenMain(1, 3)
        main.ソフトウェアキーボードKToolStripMenuItem.PerformClick()
        ' A /proc cmdline separates its arguments with NUL characters, so this matches the program
        ' followed by its "left,top" argument at the main window's right edge.
        Dim wanted As String = "SKSqRt.exe" & vbNullChar & (main.Left + main.Width) & "," & main.Top & vbNullChar
        Dim pid As Integer = 0
        ' The keyboard starts asynchronously, so the check polls up to 50 times, 100 ms apart.
        ' IOException is ignored because a process may exit during the scan.
        For tries = 1 To 50
            For Each procDir As String In IO.Directory.GetDirectories("/proc")
                Dim n As Integer
                If Not Integer.TryParse(IO.Path.GetFileName(procDir), n) Then Continue For
                Try
                    If IO.File.ReadAllText(procDir & "/cmdline").Contains(wanted) Then pid = n
                Catch ex As IO.IOException
                End Try
            Next
            If pid <> 0 Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.NotEqual(0, pid)
        Process.GetProcessById(pid).Kill()
    End Sub

    <Fact>
    Sub ASolverFailureWarnsAndDisablesTheQuestionButton()
        main = OpenMain(2, 3)
        Solve()
        Dim questions = Field(Of List(Of String))(main, "Question")
        ' Making the second question "x" makes solving it fail. The result should be a warning, a
        ' disabled question button and no steps.
        questions(1) = "x"
        Dim message = AnswerMessage()
        main.BtnSetQuestion.PerformClick()
        Assert.Equal("申し訳ありません。エラーです。" & vbCrLf & "連絡をお願いします。", message())
        Assert.False(main.BtnSetQuestion.Enabled)
        Assert.Empty(Steps())
    End Sub

    <Fact>
    Sub TwoWrongTriesOnAStepDoNotCountTowardsTheNextStep()
        main = OpenMain(5, 3)
        Field(Of List(Of String))(main, "Question")(0) = "3/r3"
        main.BtnSetQuestion.PerformClick()
        Judge("1")
        Judge("1")
        Judge(RightAnswer())
        main.BtnNext.PerformClick()
        Judge("1")
        ' After two wrong tries, a right answer and a move to the next step, one wrong try shows
        ' only the mask. Tries therefore start again at each step.
        Assert.Equal("  =~~~~~", Steps.Last)
    End Sub

    <Fact>
    Sub ClosingTheStageDialogAtStartClosesTheMainWindow()
        ' Clearing the default instance makes a new FormMain. FormStart is closed without OK, and
        ' any exception during Show is collected from ThreadException.
        MyProject.Forms.FormMain = Nothing
        Answer(Of FormStart)(Sub(f) f.Close())
        Dim errors As New List(Of Exception)
        Dim onError As Threading.ThreadExceptionEventHandler = Sub(s, e) errors.Add(e.Exception)
        AddHandler Windows.Forms.Application.ThreadException, onError
        main = MyProject.Forms.FormMain
        main.Show()
        RemoveHandler Windows.Forms.Application.ThreadException, onError
        Assert.Empty(errors)
        Assert.True(main.IsDisposed)
    End Sub
End Class
