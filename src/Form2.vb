' Takes the checked stage button's number, then fifty times builds questions for that stage and
' writes each question's answer steps into the text box, ending with a finish line.
Imports System.Text.RegularExpressions

Public Class Form2
    Private Sub BtnStart_Click(sender As Object, e As EventArgs) Handles BtnStart.Click
        Dim Stage As Integer = 0

        For Each ck As RadioButton In Me.GbStage.Controls
            If ck.Checked = True Then
                ' The pattern is a character class, so it strips every r, b, S, t, a, g and e:
                ' "rbStage3" leaves "3"; Stage stays 0 if nothing is checked.
                Dim myRegex As New Regex("[rbStage]")
                Stage = myRegex.Replace(ck.Name, "")
            End If
        Next

        'テストなので50問
        For i = 0 To 49
            Dim creator As New CreateQuestion(Stage, 100)
            Dim Qlist As List(Of String)
            Qlist = creator.ResultQuestion()

            For Each v As String In Qlist
                Dim keisan As New Calc(Stage, v)
                Dim ans As List(Of String) = keisan.ResultRightAns()

                For Each Ansステップ As String In ans
                    ' Setting SelectedText inserts at the caret, so each step follows the previous
                    ' output.
                    TextBox1.SelectedText = Ansステップ & vbCrLf
                Next
            Next
        Next
        TextBox1.SelectedText = "終了！" & vbCrLf
    End Sub
End Class
