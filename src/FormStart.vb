''' <summary>
''' Dialog where the player picks a stage and a question count with radio buttons, both remembered
''' in My.Settings. On Load it places itself from saved coordinates. On Shown it stacks the controls
''' with fixed padding, sizes itself to fit and checks the buttons that match the saved settings. OK
''' copies the checked choices into the public fields and settings and closes with DialogResult.OK,
''' so callers read Stage, StageName and QuestionCount after ShowDialog returns.
''' </summary>
Public Class FormStart
    Public Stage As Integer
    Public QuestionCount As Integer
    Public StageName As String

    Private Sub FormStart_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        FormBorderStyle = FormBorderStyle.FixedSingle

        '水平方向座標設定　（親フォームの中央）
        Dim pForm As FormMain = My.Forms.FormMain
        ' Offsets the saved left position by half the width difference; a parent width of 800 and
        ' a dialog width of 300 give 250.
        Left = My.Settings.Left + (pForm.Width - Width) \ 2

        '垂直方向座標設定　（親フォーム上端）
        Top = My.Settings.Top
    End Sub
    Private Sub FormStart_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim Padding As Integer = 12

        'ラベル座標設定
        With LblPrompt
            .Location = New Point(Padding, Padding)
        End With

        'ステージグループボックス座標設定
        With GbStage
            .Location = New Point(Padding, LblPrompt.Location.Y + LblPrompt.Height + Padding)
        End With

        '問題数グループボックス座標設定
        With GbQuestionCount
            .Location = New Point(Padding, GbStage.Location.Y + GbStage.Height + Padding)
        End With

        'ＯＫボタン座標設定
        With BtnOK
            .Location = New Point(Padding + GbStage.Width - BtnOK.Width, GbQuestionCount.Location.Y + GbQuestionCount.Height - BtnOK.Height)
        End With

        'フォームサイズ設定
        ClientSize = New Size(Padding + GbStage.Width + Padding, BtnOK.Location.Y + BtnOK.Height + Padding)

        'ユーザー設定からデフォルト設定
        For Each rb As RadioButton In GbStage.Controls
            ' Buttons are matched by name, so setting 3 checks "rbStage3"; with no match, none is
            ' checked, and the loop's cast needs each group to hold only RadioButtons.
            If rb.Name = "rbStage" & My.Settings.Stage Then
                rb.Checked = True
            End If
        Next
        For Each rb As RadioButton In GbQuestionCount.Controls
            If rb.Name = "RBtnQ" & My.Settings.QuestionCount Then
                rb.Checked = True
            End If
        Next

        '既定のボタン設定
        AcceptButton = BtnOK

    End Sub
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        'ステージ
        For Each rb As RadioButton In GbStage.Controls
            If rb.Checked Then
                ' Letters are stripped from the name, so "rbStage3" becomes "3", which is
                ' converted to Integer.
                Stage = System.Text.RegularExpressions.Regex.Replace(rb.Name, "[a-zA-z]", "")

                'ユーザー設定に追加
                My.Settings.Stage = Stage

                '親コントロールに返す
                StageName = rb.Text
            End If
        Next

        '問題数
        For Each rb As RadioButton In GbQuestionCount.Controls
            If rb.Checked Then
                Dim tmp As String = rb.Text
                tmp = tmp.Replace("問", "")
                ' The count comes from the caption rather than the name, so "10問" gives 10.
                QuestionCount = tmp

                'ユーザー設定に設定
                My.Settings.QuestionCount = QuestionCount
            End If
        Next

        'ダイアログを閉じる
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
