' Runs the main window of a program that walks the user through math exercises step by step, with
' answers that use root signs. A start dialog picks a stage and a question count, and
' CreateQuestion supplies the questions. For each question, Calc supplies the step messages,
' advice and expected answers. Lines collected in Processes, plus a one-line advice list, go
' through BuildPaintData into words joined by "#", each holding fields joined by "@" (text, font
' tag, colour code, x, y), and the two Paint handlers draw them. Per question,
' BtnSetQuestion_Click runs first, then BtnNext_Click and BtnJudge_Click alternate on the step
' index Odr until the next expected answer is "end"; EndHandling or LastHandling then closes the
' question. A transparent memo bitmap lies over the process box and is cleared at every step.
Imports System.ComponentModel

Public Class FormMain
    Private Const BRU As String = "¬" '▄ 長方形▄ 例)第一根号▄,　指数部▄を表す。
    ''' <summary>
    ''' PicAdvice_Paint looks for this character in the first advice line and, when it is there,
    ''' starts drawing 15 pixels down instead of RP.
    ''' </summary>
    Private Const BRM As String = "«" '■ 正方形■ 								   上付き根号　■，指数部■(うち正方形■で指数部を示す)等
    Private Const BRL As String = "ª" '◆ 平行棒◆ 例)第一根号◆ 根号内面を表す。
    Private Const BRB As String = "®" '◢ 　　　▲ 例）第一根号▲　根号外面を表す。
    Private Const LBU As String = "À" '式(数)を②③順を基準として括る場合「 [ 」 
    Private Const LBM As String = "Á" '次にその前に指数部を持つ指数部(分子指数部を持つ分子指数部等)を括る場合「 [ 」
    Private Const LBL As String = "Â" '次に根号内を括る場合「 { 」
    Private Const RBU As String = "à" '式(数)を②③順を基準として括る場合「 ] 」
    Private Const RBM As String = "á" '次にその前に指数部を持つ指数部(分子指数部を持つ分子指数部等)を括る場合「 ] 」
    Private Const RBL As String = "â" '次に根号内を括る場合「 } 」
    Private Const LBar As String = "¤" '根号内「 { 」
    Private Const MBar As String = "¥" '根号内「 { }{*} 」
    Private Const RBar As String = "¦" '根号内「 {} 」
    ''' <summary>
    ''' When the user types "r", the answer box stores this character, and BtnJudge_Click turns it
    ''' back into "r" before comparing, so expected answers spell a root as "r".
    ''' </summary>
    Private Const Rt As String = "¡"
    Private Const RtBar As String = "¢"
    Private Const RtBarLast As String = "£"
    ''' <summary>
    ''' Asterisk repeats this character to hide an expected answer until the user has entered it.
    ''' </summary>
    Private Const Quadrangle As String = "~" '四角■
    ''' <summary>
    ''' Colour codes read from the third field of each drawn word; an unlisted code draws black. Red
    ''' is also put in front of a line to reveal an answer, and BtnNext_Click turns it back into
    ''' Blk.
    ''' </summary>
    Private Const Blk As String = "ð"
    Private Const Gry As String = "ñ"
    Private Const Blu As String = "ò"
    Private Const Red As String = "ó"
    Private Const Grn As String = "ô"
    Private Const Yel As String = "õ"
    Private Const EqSp As String = "&" '数式の=部分
    Private Const EqSpClear As String = "!" '数式の=部分および=で比較される前の部分をクリア
    ''' <summary>
    ''' Besides the margins, RP is the top offset in both Paint handlers, the size of the second
    ''' font and one term of GetWorldHeight.
    ''' </summary>
    Private Const RP As Single = 10 'RightMargin, BottomMargin

    ''' <summary>
    ''' Paint data for PicProcess, rebuilt from Processes by BuildPaintData after every change to
    ''' Processes; each entry is one line of words.
    ''' </summary>
    Private ProcessData As New List(Of String)
    '文字表示フォント
    Private Const MyF = "MyF"
    Private Const MeF = "MeF"
    ''' <summary>
    ''' Height terms: GetWorldHeight adds both to the last word's y, and EndHandling adds LFU to
    ''' place the answer underline.
    ''' </summary>
    Private Const LFU As Single = 22
    Private Const LFH As Single = 11
    Private Const BaseFontName As String = "MathAppli.ttf"
    ''' <summary>
    ''' Built from the bundled font file in FormMain_Shown and built again on every paint, which
    ''' disposes it when done.
    ''' </summary>
    Private MyFont As Font

    '解法　文字表示
    Private Const PlusMinus As String = "±" ' ChrW(177)
    Private Const DivSign As String = "÷" ' ChrW(247)
    Private Const MltSign As String = "×" ' ChrW(215)

    ''' <summary>
    ''' Solver messages for the current question: Msg(0) holds the question and its first expression
    ''' separated by a carriage return, and the entry at Odr after the final step is the closing
    ''' message.
    ''' </summary>
    Private Msg() As String
    ''' <summary>
    ''' Expected answer for each step, indexed by Odr; the entry after the final step is the literal
    ''' "end", which BtnJudge_Click uses to detect the last step.
    ''' </summary>
    Private RightAns() As String
    Private Adv() As String
    Private Processes As New List(Of String) '計算過程、次へボタンを押すたびに内容を更新する
    ''' <summary>
    ''' Current step, indexing RightAns and Adv, and Msg when the question ends; Main and SmallReset
    ''' set it to 0.
    ''' </summary>
    Private Odr As Integer
    ''' <summary>
    ''' Scroll offsets for PicProcess; the paint handler only translates by them when they are
    ''' negative.
    ''' </summary>
    Private OX As Single
    Private OY As Single
    Private AdviceData As New List(Of String)

    'スクロールバー
    Private MaxOY As Single
    ''' <summary>
    ''' Visible size minus content size, from SetVSBProcess and SetHSBProcess; negative when content
    ''' overflows, and then it is the far end of the scroll range.
    ''' </summary>
    Private MaxOX As Single
    Private MouseValue As Integer

    Private Question As New List(Of String)
    Private QuestionCount As Integer
    ''' <summary>
    ''' Zero-based index into Question of the question being worked on.
    ''' </summary>
    Private QuestionNumber As Integer
    Private Stage As Integer
    Private StageName As String

    'ラベル
    Private CorrectCount As Integer
    ''' <summary>
    ''' Counts wrong tries: LastIncorrectCount on a question's final step and
    ''' ThreeTimesIncorrectCount on any other step; each takes effect at three.
    ''' </summary>
    Private IncorrectCount As Integer
    Private LastIncorrectCount As Integer
    Private ThreeTimesIncorrectCount As Integer

    'メモ
    Private NoteCanvas As Bitmap
    ''' <summary>
    ''' Graphics drawing on NoteCanvas; MemoAreaClear always replaces the two together.
    ''' </summary>
    Private GrNote As Graphics
    Private DrawFlg As Boolean
    Private MsX As Integer
    Private MsY As Integer

    '正解を示すライン
    Private KotaeLineMeasure As Single
    ''' <summary>
    ''' Length and y of the underline drawn under a line containing 答, measured by EndHandling.
    ''' </summary>
    Private KotaeLineYL As Single
    ''' <summary>
    ''' Main sets this to False on an error, so that BtnSetQuestion_Click stops before reading Msg.
    ''' </summary>
    Private Permit As Boolean = True

    Public Declare Function SetFocus Lib "user32" (ByVal hWnd As System.IntPtr) As Integer

    Private Sub FormMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The form stays hidden while GetQuestion shows the start dialog modally.
        Me.Hide()
        Me.MaximizeBox = False
        Me.Left = My.Settings.Left
        Me.Top = My.Settings.Top

        GetQuestion()
        ' Cancelling the start dialog closes this form inside GetQuestion, so the rest of the
        ' setup has to be skipped.
        If Me.IsDisposed Then Exit Sub

        'ステータスバー
        Me.Text = Me.Text & Space(5) & "ステージ" & StageName
        TsslQCount.Text &= Space(2) & QuestionCount.ToString '問題数
        TsslIncorrect.Text &= "..." '誤答数
        TsslCorrect.Text &= "..." '正答数

        Me.Show()

    End Sub

    Private Sub GetQuestion()

        With FormStart

            ' Modal start dialog; only OK and Cancel are acted on.
            .ShowDialog()

            If .DialogResult = Windows.Forms.DialogResult.OK Then

                '問題作成
                '変数格納
                Dim ansNumber As Integer = .QuestionCount
                Stage = .Stage
                StageName = .StageName

                '解答数
                Dim q = New CreateQuestion(Stage, ansNumber)

                Question = q.ResultQuestion

                '問題数
                QuestionCount = Question.Count
                ' Numbering and totals start over for the new set.
                LargeReset()
                '通常の場合
            ElseIf .DialogResult = Windows.Forms.DialogResult.Cancel Then

                ' Cancel closes the main window, including when it is reached from the stage menu.
                Me.Close() '終了

            End If

            ' Disposing the default instance means the next call to GetQuestion gets a fresh
            ' dialog.
            .Dispose()

        End With

    End Sub

    Private Sub FormMain_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        'フォント設定
        Dim fc As New System.Drawing.Text.PrivateFontCollection()
        'アプリケーション内のフォントを追加
        fc.AddFontFile(Application.StartupPath & "\Parts\" & BaseFontName)
        ' The first family of the bundled font becomes MyFont at size 13, and below it is given to
        ' the answer box.
        MyFont = New Font(fc.Families(0).Name, 13)
        fc.Dispose()

        'diff position values
        'PicProcess
        Dim StdGap As Integer = 12
        Dim SmallWidth As Integer = 330
        Dim SmallHeight As Integer = 25
        Dim SmallWidth2 As Integer = 320
        Dim BiggerWidth As Integer = 360

        '出題ボタン
        With BtnSetQuestion
            .Location = New Point(StdGap, MenuStrip1.Location.Y + MenuStrip1.Height + StdGap)
        End With

        '計算過程ラベル

        With LblProcess
            .Location = New Point(BtnSetQuestion.Location.X, BtnSetQuestion.Location.Y + BtnSetQuestion.Height + StdGap)
        End With
        'picProcess
        '過程表示ピクチャースタート地点
        With PicProcess
            .Location = New Point(LblProcess.Location.X, LblProcess.Location.Y + LblProcess.Height)
            .Size = New Size(BiggerWidth, SmallWidth)
        End With

        'メモ欄
        With PicNote
            ' PicNote becomes a transparent child of PicProcess, covering the area left of and
            ' above the scroll bars, so memo strokes lie over the drawn steps without hiding the
            ' bars.
            .Parent = PicProcess
            .BorderStyle = BorderStyle.None
            .Location = New Point(-1, -1)
            .Size = New Size(PicProcess.Width - (VSBProcess.Width - 2), PicProcess.Height - (HSBProcess.Height - 2))
            .BackColor = Color.Transparent
            .Image = NoteCanvas

        End With


        ' LblCorner fills the square where the two bars meet.
        With LblCorner
            .AutoSize = False
            .Size = New Size(VSBProcess.Width, HSBProcess.Height)
            .Text = ""
            .Parent = PicProcess
            .BringToFront()
            .Location = New Point(PicProcess.Width - LblCorner.Width, PicProcess.Height - LblCorner.Height)
            .BackColor = SystemColors.Control
        End With
        With VSBProcess
            .Parent = PicProcess
            .Location = New Point(PicProcess.Width - VSBProcess.Width, 0)
            .Size = New Size(VSBProcess.Width, PicProcess.Height - LblCorner.Height)
            ' A LargeChange of 1 lets the thumb be dragged all the way to Maximum, which is the
            ' only value where OY reaches MaxOY.
            .LargeChange = 1
            ' Both bars start disabled; SetVSBProcess and SetHSBProcess enable them once the
            ' content overflows.
            .Enabled = False
        End With
        With HSBProcess
            .Parent = PicProcess
            .Location = New Point(0, PicProcess.Height - HSBProcess.Height)
            .Size = New Size(PicProcess.Width - VSBProcess.Width, HSBProcess.Height)
            .LargeChange = 1
            .Enabled = False

        End With

        '「次へ」ボタン
        With BtnNext
            .Location = New Point(PicProcess.Location.X + PicProcess.Width + StdGap, PicProcess.Location.Y + PicProcess.Height - BtnNext.Height)
        End With

        '解答ボタン
        With BtnJudge
            .Location = New Point(BtnNext.Location.X + BtnNext.Width + StdGap, BtnNext.Location.Y)
        End With

        '解答判断時のボタン幅を求めるLabel
        With LblDmy
            ' LblDmy is hidden; txtAns_TextChanged uses it to measure the display width of the
            ' typed answer.
            .Location = New Point(BtnJudge.Location.X + BtnJudge.Width + StdGap, BtnJudge.Location.Y)
            .Visible = False
        End With

        '解答欄
        With TxtMyAns
            .Location = New Point(BtnNext.Location.X, BtnNext.Location.Y - StdGap - TxtMyAns.Height)
            .Size = New Size(SmallWidth2, SmallHeight)
            .Font = MyFont
        End With

        With LblAns
            .Location = New Point(TxtMyAns.Location.X, TxtMyAns.Location.Y - LblAns.Height)
        End With

        With LblRemain
            .Location = New Point(LblAns.Location.X + LblAns.Width, LblAns.Location.Y)
        End With

        'アドバイス
        With LblAdv
            .Location = New Point(BtnNext.Location.X, LblProcess.Location.Y)
        End With

        With PicAdvice
            .Location = New Point(LblAdv.Location.X, LblAdv.Location.Y + LblAdv.Height)
            ' The advice box fills the column above the answer label: 330 minus two gaps, the Next
            ' button, the label and the 25-pixel answer box.
            .Size = New Size(SmallWidth2, SmallWidth - StdGap - BtnNext.Height - StdGap - LblAns.Height - SmallHeight)
        End With

        Me.Left = My.Settings.Left
        Me.Top = My.Settings.Top

        ' The client area ends one gap to the right of the advice box and one gap plus the status
        ' bar below the process box.
        Me.ClientSize = New Size((PicAdvice.Location.X + PicAdvice.Width) + StdGap, PicProcess.Location.Y + PicProcess.Height + StdGap + StatusStrip1.Height)

        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False

        ' Runs again after layout so that MemoAreaClear builds the memo bitmap at the final
        ' PicNote size.
        LargeReset()

    End Sub

    Private Sub LargeReset()
        ' Rewrites the title and the status bar, resets the per-question state through SmallReset,
        ' then restarts the numbering and both totals.
        Me.Text = "平方根指南" & Space(5) & "ステージ" & StageName
        TsslQCount.Text = "問題数" & Space(2) & QuestionCount.ToString
        TsslIncorrect.Text = "誤答数..."
        TsslCorrect.Text = "正答数..."
        SmallReset()

        QuestionNumber = 0
        CorrectCount = 0
        IncorrectCount = 0

    End Sub

    Private Sub SmallReset()
        'resetButton
        BtnSetQuestion.Enabled = True
        BtnSetQuestion.Select()
        BtnNext.Enabled = False
        LblRemain.Text = ""
        TxtMyAns.Text = ""
        TxtMyAns.Enabled = False
        BtnJudge.Enabled = False

        'スクロールバー　移動距離初期化
        AdviceData.Clear()
        PicAdvice.Invalidate()
        Processes.Clear()
        ProcessData.Clear()
        PicProcess.Invalidate()
        VSBProcess.Enabled = False
        HSBProcess.Enabled = False
        OY = 0
        MaxOY = 0
        OX = 0
        MaxOX = 0
        Odr = 0
        LastIncorrectCount = 0
        ThreeTimesIncorrectCount = 0

        'メモも初期化
        MemoAreaClear()

    End Sub

    Private Sub Main(Fm As String)

        ' Any run-time error in the solver calls or in the conversions below jumps to L0.
        On Error GoTo L0
        Permit = True

        '解法クラス
        Dim c = New Calc(Stage, Fm)

        '解法メッセージリストを配列に
        Msg = c.ResultMsg.ToArray

        'アドバイスメッセージリストを配列に
        Adv = c.ResultAdvice.ToArray

        '解を配列に
        RightAns = c.ResultRightAns.ToArray

        ' The same three replacements are made in the messages, the advice and the expected
        ' answers. RightAns therefore holds ±, ÷ and × exactly as txtMyAns_KeyPress stores them in
        ' the answer box.
        For i As Integer = 0 To Msg.Length - 1

            Dim val As String = Msg(i)
            val = val.Replace("\", PlusMinus)
            val = val.Replace("|", DivSign)
            val = val.Replace("*", MltSign)
            Msg(i) = val

        Next

        For i As Integer = 0 To Adv.Length - 1
            Dim val As String = Adv(i)
            val = val.Replace("\", PlusMinus)
            val = val.Replace("|", DivSign)
            val = val.Replace("*", MltSign)
            Adv(i) = val
        Next

        For i As Integer = 0 To RightAns.Length - 1
            Dim val As String = RightAns(i)
            val = val.Replace("\", PlusMinus)
            val = val.Replace("|", DivSign)
            val = val.Replace("*", MltSign)
            RightAns(i) = val
        Next

        '初期化
        Odr = 0

        Exit Sub

' Error path: it disables Next and reports the error, then resets on OK. After that it sets Permit
' to False and disables the set-question button, which SmallReset has just enabled again, so no
' further question can be posed.
L0:
        BtnNext.Enabled = False

        Dim msg1 As String
        Dim msg1Button As MessageBoxButtons
        Dim msg1Icon As MessageBoxIcon

        Dim res As DialogResult

        msg1 = "申し訳ありません。エラーです。" & Chr(13) & Chr(10) & "連絡をお願いします。"
        msg1Button = MessageBoxButtons.OK
        msg1Icon = MessageBoxIcon.Information

        '構文
        res = MessageBox.Show(Me, msg1, "確認", msg1Button, msg1Icon)

        If res = DialogResult.OK Then
            LargeReset()
        End If
        Permit = False

        BtnSetQuestion.Enabled = False

    End Sub

    Private Sub PicProcess_Paint(sender As Object, e As PaintEventArgs) Handles PicProcess.Paint

        Dim LFMox As Single = 5
        Dim LFMoy As Single = RP

        ' Nothing is drawn until a question has produced paint data.
        If ProcessData.Count = 0 Then

            Exit Sub

        End If

        Dim GP As Graphics = e.Graphics

        GP.Clear(SystemColors.Window)

        'draw Process before defining font resource
        If OY < 0 Then
            GP.TranslateTransform(0, OY)
        End If

        If OX < 0 Then
            GP.TranslateTransform(OX, 0)
        End If

        'フォント設定
        Dim fc As New System.Drawing.Text.PrivateFontCollection()
        'アプリケーション内のフォントを追加
        fc.AddFontFile(Application.StartupPath & "\Parts\" & BaseFontName)

        '文字表示
        MyFont = New Font(fc.Families(0).Name, 12.5F)

        Dim MyFont2 As New Font("メイリオ", RP)

        For Each Line As String In ProcessData

            ' Fields of each word: 0 text, 1 font tag, 2 colour code, 3 x, 4 y.
            Dim w1() As String = Line.Split("#")

            For Each word In w1

                Dim w2() As String = word.Split("@")
                Dim MStr As String = w2(0)

                Dim usedFont As Font

                '表示フォントを指定する
                Dim Ft As String = w2(1)

                '表示フォントセレクト
                If Ft = MyF Then
                    usedFont = MyFont
                Else
                    usedFont = MyFont2
                End If

                Dim cf As String = w2(2)
                Dim bc As Brush = Brushes.Black

                ' An unknown code leaves the word black.
                Select Case cf

                    Case Blk

                        bc = Brushes.Black

                    Case Gry

                        bc = Brushes.Gray

                    Case Blu

                        bc = Brushes.Blue

                    Case Red

                        bc = Brushes.Crimson

                    Case Grn

                        bc = Brushes.LimeGreen

                    Case Yel

                        bc = Brushes.Yellow

                End Select
                ' Words are offset by 5 across and RP down; for example, x 40 and y 30 are drawn
                ' at (45, 40).
                Dim MX As Single = LFMox + CSng(w2(3))
                Dim MY As Single = LFMoy + CSng(w2(4))
                GP.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                GP.DrawString(MStr, usedFont, bc, MX, MY)

            Next

            '解線を描く条件
            If Line.Contains("答") Then
                Dim cnt As Integer = 5
                Dim KotaeP As New Point(0 - cnt + CInt(LFMox) + 50, CInt(KotaeLineYL + LFMoy))
                Dim KotaeQ As New Point(CInt(LFMox + KotaeLineMeasure) + 50 + cnt, CInt(KotaeLineYL + LFMoy))
                GP.DrawLine(Pens.Black, KotaeP, KotaeQ)
            End If

        Next
        fc.Dispose()

        MyFont.Dispose()
        MyFont2.Dispose()

    End Sub

    Private Sub PicAdvice_Paint(sender As Object, e As PaintEventArgs) Handles PicAdvice.Paint

        If AdviceData.Count = 0 Then
            Exit Sub
        End If

        Dim GP As Graphics = e.Graphics

        '________size_variables_gap_to_header_and_left______________________________________'
        Dim LFMox As Single = 5
        Dim LFMoy As Single
        ' The first advice line decides the top margin for the whole advice box.
        If AdviceData.Item(0).Contains(BRM) Then
            LFMoy = 15
        Else
            LFMoy = RP
        End If

        GP.Clear(SystemColors.Window)

        Dim StdHeight As Single = RP
        ' SizeRatio is RP divided by RP, so it is always 1 and the offsets are drawn as given.
        Dim SizeRatio = StdHeight / RP

        'フォント設定
        Dim fc As New System.Drawing.Text.PrivateFontCollection()
        'アプリケーション内のフォントを追加
        fc.AddFontFile(Application.StartupPath & "\Parts\" & BaseFontName)

        '文字表示
        MyFont = New Font(fc.Families(0).Name, 12.5F)

        Dim MyFont2 As New Font("メイリオ", StdHeight)

        For Each Line As String In AdviceData

            Dim w1() As String = Line.Split("#")

            For Each word In w1

                Dim w2() As String = word.Split("@")
                Dim MStr As String = w2(0)

                Dim usedFont As Font

                '表示フォントを指定する
                Dim Ft As String = w2(1)

                '表示フォントセレクト
                If Ft = MyF Then
                    usedFont = MyFont
                Else
                    usedFont = MyFont2
                End If

                Dim cf As String = w2(2)
                Dim bc As Brush = Brushes.Black

                Select Case cf

                    Case Blk

                        bc = Brushes.Black

                    Case Gry

                        bc = Brushes.Gray

                    Case Blu

                        bc = Brushes.Blue

                    Case Red

                        bc = Brushes.Crimson

                    Case Grn

                        bc = Brushes.LimeGreen

                    Case Yel

                        bc = Brushes.Yellow

                End Select
                Dim MX As Single = LFMox + CSng(w2(3)) * SizeRatio
                Dim MY As Single = LFMoy + CSng(w2(4)) * SizeRatio
                GP.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                GP.DrawString(MStr, usedFont, bc, MX, MY)

            Next

        Next

        fc.Dispose()

        MyFont.Dispose()
        MyFont2.Dispose()

    End Sub

    Private Function GetWorldHeight(Data As List(Of String)) As Single

        ' Takes the y of the last word on the last line as the lowest point; an empty list cannot
        ' be measured here.
        Dim w1() As String = Data.Last.Split("#")
        Dim w2() As String = w1.Last.Split("@")
        ' For example, a y of 300 gives 300 + 11 + 22 + 10 = 343.
        GetWorldHeight = CSng(w2(4)) + LFH + LFU + RP

    End Function
    Private Function GetWorldWidth(data As List(Of String)) As Single

        ' Scans every word of every line; an empty list gives 0.
        Dim WorldWidth As Single = 0

        For Each Line In data

            Dim w1() As String = Line.Split("#")

            For Each w2 In w1

                Dim w3() As String = w2.Split("@")

                Dim CSin As Single = CSng(w3(3))

                If CSin + 28.6F > WorldWidth Then

                    ' The width is a word's start x plus 28.6 for the word itself, e.g. x = 200
                    ' gives 228.6. The comparison is made against this padded value too.
                    WorldWidth = CSng(w3(3)) + 28.6F

                End If

            Next

        Next

        Return WorldWidth

    End Function

    Private Sub SetVSBProcess()

        ' For example, a 330-pixel box with a 17-pixel bar and content 443 high gives -130.
        MaxOY = PicProcess.Height - HSBProcess.Height - GetWorldHeight(ProcessData)

        ' On overflow the view jumps to the bottom and the thumb to Maximum, so OY = Value * MaxOY
        ' / Maximum holds as in the Scroll handler. When the content fits, nothing changes here.
        If MaxOY < 0 Then

            OY = MaxOY
            VSBProcess.Enabled = True
            VSBProcess.Value = VSBProcess.Maximum

        End If

    End Sub

    Private Sub SetHSBProcess()

        ' Same measure across the box; on overflow the thumb goes to Minimum, the left edge, and
        ' this method does not touch OX.
        MaxOX = PicProcess.Width - VSBProcess.Width - GetWorldWidth(ProcessData)

        If MaxOX < 0 Then

            HSBProcess.Enabled = True
            HSBProcess.Value = HSBProcess.Minimum

        End If


    End Sub

    Private Sub VSBProcess_Scroll(sender As Object, e As ScrollEventArgs) Handles VSBProcess.Scroll

        ' Maps the thumb linearly onto 0..MaxOY; for example, Value 50 of Maximum 100 with MaxOY
        ' -130 gives OY -65.
        OY = VSBProcess.Value * MaxOY / VSBProcess.Maximum

        PicProcess.Invalidate()

    End Sub

    Private Sub HSBProcess_Scroll(sender As Object, e As ScrollEventArgs) Handles HSBProcess.Scroll

        OX = HSBProcess.Value * MaxOX / HSBProcess.Maximum

        PicProcess.Invalidate()

    End Sub

    Private Sub PicProcess_MouseWheel(sender As Object, e As MouseEventArgs) Handles PicProcess.MouseWheel

        If VSBProcess.Enabled = False Then
            Exit Sub
        End If

        MouseValue = VSBProcess.Value

        ' Each wheel event moves the thumb 5 units, up for a positive Delta. For example, Value
        ' 100 of 100 with MaxOY -200 becomes 95, which gives OY -190.
        If e.Delta > 0 Then

            MouseValue -= 5

        Else

            MouseValue += 5

        End If

        ' The value is clamped to the bar's range before it is assigned.
        If MouseValue >= VSBProcess.Maximum Then

            MouseValue = VSBProcess.Maximum

        End If

        If MouseValue <= VSBProcess.Minimum Then

            MouseValue = VSBProcess.Minimum

        End If

        VSBProcess.Value = MouseValue

        OY = VSBProcess.Value * MaxOY / VSBProcess.Maximum

        PicProcess.Invalidate()

    End Sub

    '出題
    Private Sub BtnSetQuestion_Click(sender As Object, e As EventArgs) Handles BtnSetQuestion.Click

        ' SmallReset has to run first, since it disables Next, empties Processes and resets Odr.
        SmallReset()

        BtnNext.Enabled = True
        BtnNext.Select()
        BtnSetQuestion.Enabled = False

        ' EndHandling and LastHandling advance QuestionNumber once the question is finished.
        Dim MyQuestion As String = Question.Item(QuestionNumber) '問題取得

        Main(MyQuestion) '文字変数（問題・解法・答等）格納
        If Permit = False Then Exit Sub

        ' The question and its first expression become the first two lines of the process view.
        Dim QuestionAnswer() = Msg(0).Split(Chr(13))
        Dim Q As String = "問" & QuestionNumber + 1 & Space(1) & QuestionAnswer(0)
        Dim A As String = QuestionAnswer(1)
        '計算過程に追加
        Processes.Add(Q)
        Processes.Add(A)

        'ProcessData作成　＊＊
        Dim p = New BuildPaintData(Processes, PicProcess)
        ProcessData = p.Result
        PicProcess.Invalidate()
        SetVSBProcess()
        SetHSBProcess()

        ' Clicking Next right away adds the first hidden step, so the user starts answering step
        ' 0.
        BtnNext.PerformClick()

    End Sub

    '解法　次へ
    Private Sub BtnNext_Click(sender As Object, e As EventArgs) Handles BtnNext.Click

        BtnNext.Enabled = False
        BtnJudge.Enabled = True
        Me.AcceptButton = BtnJudge
        TxtMyAns.Enabled = True
        TxtMyAns.Focus()

        ' A Red marker left by a revealed answer is turned into Blk once the next step begins.
        For i As Integer = 0 To Processes.Count - 1

            Processes(i) = Processes(i).Replace(Red, Blk)

        Next

        '計算過程作成
        If Stage = 1 Then
            Processes.Add(Space(2) & "⇒" & Asterisk(RightAns(Odr)))
        Else
            Processes.Add(Space(2) & "=" & Asterisk(RightAns(Odr)))
        End If

        'アドバイス
        Dim a As List(Of String) = New List(Of String)
        ' Shows only the advice for the current step.
        a.Add(Adv(Odr))
        Dim pa = New BuildPaintData(a, PicAdvice)
        AdviceData = pa.Result
        PicAdvice.Invalidate()

        'ProcessData作成　＊＊
        Dim p = New BuildPaintData(Processes, PicProcess)
        ProcessData = p.Result
        PicProcess.Invalidate()
        SetVSBProcess()
        SetHSBProcess()

        'メモクリア
        MemoAreaClear()

    End Sub

    Private Sub BtnJudge_Click(sender As Object, e As EventArgs) Handles BtnJudge.Click

        Dim MyAns As String = TxtMyAns.Text

        ' RightAns spells a root as "r", so the stored root character is turned back before the
        ' exact string comparison.
        MyAns = MyAns.Replace(Rt, "r")

        If RightAns(Odr) = MyAns Then

            BtnJudge.Enabled = False
            TxtMyAns.Text = ""
            TxtMyAns.Enabled = False

            '計算過程の差し替
            Processes.Remove(Processes.Last)
            If Stage = 1 Then
                Processes.Add(Space(2) & "⇒" & MyAns)
            Else
                Processes.Add(Space(2) & "=" & MyAns)
            End If

            'reDraw
            Dim p = New BuildPaintData(Processes, PicProcess)
            ProcessData = p.Result
            PicProcess.Invalidate()
            SetVSBProcess()
            SetHSBProcess()

            ' Advancing Odr here means that if the next entry is "end", EndHandling receives the
            ' index of the closing message.
            Odr += 1
            ThreeTimesIncorrectCount = 0

            If RightAns(Odr) <> "end" Then
                BtnNext.Enabled = True
                BtnNext.Focus()

                Exit Sub
            End If

            EndHandling(Odr)

        Else
            ' Wrong answer: the text is selected so that the next try overwrites it.
            TxtMyAns.SelectAll()
            TxtMyAns.Focus()

            WrongAnswerShow(MyAns)

            ' On the final step, three misses count the question as wrong and show the correct
            ' answer in red through LastHandling.
            If RightAns(Odr + 1) = "end" Then

                LastIncorrectCount += 1

                If LastIncorrectCount = 3 Then

                    IncorrectCount += 1
                    TsslIncorrect.Text = "誤答数" & Space(2) & IncorrectCount.ToString

                    Dim LastMsg As String = "正解は " & RightAns(Odr) & " です。"
                    ToolTip1.Hide(TxtMyAns)
                    LastHandling(LastMsg, False)

                End If

                Exit Sub

            End If

            ' On any other step, three misses reveal that step's answer in red and move on to the
            ' next step, without counting the question as wrong.
            ThreeTimesIncorrectCount += 1

            If ThreeTimesIncorrectCount = 3 Then
                Processes.Remove(Processes.Last)
                If Stage = 1 Then
                    Processes.Add(Space(2) & "⇒" & Red & RightAns(Odr))
                Else
                    Processes.Add(Space(2) & "=" & Red & RightAns(Odr))
                End If

                Dim p = New BuildPaintData(Processes, PicProcess)
                ProcessData = p.Result
                PicProcess.Invalidate()
                SetVSBProcess()
                SetHSBProcess()
                ThreeTimesIncorrectCount = 0
                ToolTip1.Hide(TxtMyAns)
                BtnJudge.Enabled = False
                TxtMyAns.Text = ""
                TxtMyAns.Enabled = False
                BtnNext.Enabled = True
                BtnNext.Select()
                Odr += 1

            End If

        End If

    End Sub

    Private Sub EndHandling(LastMsgIndex As Integer)

        ' A question counts as correct only when its final step is answered correctly.
        CorrectCount += 1
        TsslCorrect.Text = "正答数" & Space(2) & CorrectCount.ToString
        '最後の処理
        Processes.Add(" ")
        Processes.Add(Msg(LastMsgIndex))

        Dim p = New BuildPaintData(Processes, PicProcess)
        ProcessData = p.Result

        ' Largest x and largest y among the words of the closing line, taken from the first build.
        Dim w1() As String = ProcessData.Last.Split("#")

        Dim xMax As Single = 0
        Dim yMax As Single = 0

        For Each w2 In w1

            Dim w3() As String = w2.Split("@")
            '抜粋
            Dim CSin As Single = CSng(w3(3))
            If CSin > xMax Then

                xMax = CSin

            End If

            Dim CSiny As Single = CSng(w3(4))
            If CSiny > yMax Then
                yMax = CSiny

            End If

        Next

        ' For example, xMax 200 and yMax 150 give a measure of 214.3 and a line y of 172.
        KotaeLineMeasure = xMax + 14.3F
        KotaeLineYL = yMax + LFU

        ' Drawing Process
        Processes.RemoveAt(Processes.Count - 1)

        Processes.Add(Space(5) & Msg(LastMsgIndex))

        Dim c = New BuildPaintData(Processes, PicProcess)
        ProcessData = c.Result

        Permit = True
        PicProcess.Invalidate()
        SetVSBProcess()
        SetHSBProcess()

        '次への処理　最初の問題まだの場合
        If QuestionNumber < Question.Count - 1 Then

            BtnSetQuestion.Enabled = True
            BtnSetQuestion.Focus()
            QuestionNumber += 1
            '* 最後もOK
        Else
            BtnSetQuestion.Enabled = False

            LastHandling(Processes.Last, True)

        End If


    End Sub

    Private Sub LastHandling(lastMsg As String, IsCorrect As Boolean)

        ' Replaces the last line with lastMsg, in red when the answer was not reached.
        Processes.Remove(Processes.Last)

        '解答部分に色をつける
        If IsCorrect = True Then
            Processes.Add(lastMsg)
        Else
            Processes.Add(Red & lastMsg)
        End If

        Dim p = New BuildPaintData(Processes, PicProcess)
        ProcessData = p.Result
        PicProcess.Invalidate()
        SetVSBProcess()
        SetHSBProcess()
        If MaxOY > PicProcess.Height Then
            OY = PicProcess.Height - MaxOY
            PicProcess.Invalidate()
            VSBProcess.Enabled = True
            VSBProcess.Value = 100
            MouseValue = 100
        End If

        TxtMyAns.Enabled = False
        BtnNext.Enabled = False
        BtnJudge.Enabled = False

        ' On the final question the stage number is saved to settings and the set ends; otherwise
        ' the next question is made available.
        If QuestionNumber = QuestionCount - 1 Then

            My.Settings.Stage = Stage
            Dim msg1 As String
            Dim msg1Button As MessageBoxButtons
            Dim msg1Icon As MessageBoxIcon

            Dim res As DialogResult

            msg1 = "このステージは終了しました。"
            msg1Button = MessageBoxButtons.OK
            msg1Icon = MessageBoxIcon.Information

            '構文
            res = MessageBox.Show(msg1, "確認", msg1Button, msg1Icon)

        Else

            QuestionNumber += 1
            BtnSetQuestion.Enabled = True
            BtnSetQuestion.Select()

        End If

    End Sub

    '不正解の場合、メッセージを表示する
    Private Sub WrongAnswerShow(Message As String)

        Dim LeftPoint As Integer = 0
        Dim TopPoint As Integer = 0 + TxtMyAns.Height
        Dim p As Point = New Point(LeftPoint, TopPoint)
        Dim Msg As String

        ' An empty entry gets a prompt instead of an error message.
        If Message = "" Then
            Msg = "式を入れてください。"
        Else
            Message = Message.Replace("\", PlusMinus)
            Message = Message.Replace("*", MltSign)
            ' The answer box text has already had its root character turned into "r", so "r"
            ' becomes √ for display, followed by an ideographic space.
            Message = Message.Replace("r", "√")
            Msg = Message & ChrW(12288) & "は、まちがいです。"
        End If
        ' ToolTip1_Draw paints the tip, which appears just under the answer box.
        ToolTip1.OwnerDraw = True
        ToolTip1.Show(Msg, TxtMyAns, p)

    End Sub

    ''' <summary>
    ''' Owner-draw handler: paints the background and the text, and assigns the ToolTip colours
    ''' during the draw.
    ''' </summary>
    Private Sub ToolTip1_Draw(sender As Object, e As DrawToolTipEventArgs) Handles ToolTip1.Draw

        '描画SIZE設定
        e.DrawBackground()

        '背景色
        ToolTip1.BackColor = Color.AliceBlue
        '前景色
        ToolTip1.ForeColor = Color.Red

        '描画
        e.DrawText()

    End Sub

    '残り解答数を表示する
    Private Sub RemainNmbr()

        ' The box stores one character per typed root, just as RightAns uses one "r", so the
        ' lengths line up. For example, an expected "2r3" with "2" typed gives 残り 2, and typing
        ' past the length gives a negative count.
        Dim Rnbr As Integer = RightAns(Odr).Length - TxtMyAns.Text.Length '残文字数

        Dim RmnMsg As String = "(残り " & Rnbr & " 文字" & ")"

        LblRemain.ForeColor = Color.DarkGray
        LblRemain.Text = RmnMsg

    End Sub

    Private Sub txtMyAns_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtMyAns.KeyPress

        Dim KeyChar As String = e.KeyChar

        Select Case KeyChar

            ' Backspace between an empty pair "[]" or "()" removes both characters and puts the
            ' caret at the end of the text; any other backspace is left to the text box.
            Case vbBack
                Dim tb As TextBox = CType(sender, TextBox)
                Dim SS As Integer = tb.SelectionStart
                Dim Mystr As String = tb.Text

                '後続に閉じがあり、括弧内に1文字もなかった場合
                If SS > 0 Then

                    If SS < Mystr.Length Then
                        'TYPE1
                        If Mystr.Substring(SS - 1, 1) = "[" AndAlso Mystr.Substring(SS, 1) = "]" Then
                            ' For example, "a(|)b" with the caret at | becomes "ab".
                            Mystr = Mystr.Substring(0, SS - 1) & Mystr.Substring(SS + 1)
                            tb.Text = Mystr
                            tb.SelectionStart = Mystr.Length
                            e.Handled = True
                            'TYPE2
                        ElseIf Mystr.Substring(SS - 1, 1) = "(" AndAlso Mystr.Substring(SS, 1) = ")" Then
                            Mystr = Mystr.Substring(0, SS - 1) & Mystr.Substring(SS + 1)
                            tb.Text = Mystr
                            tb.SelectionStart = Mystr.Length
                            e.Handled = True
                        End If
                    End If
                End If

                Exit Select

            ' These characters are accepted as typed.
            Case "0" To "9", "-", "+", ")", "]", ".", "/"

                e.KeyChar = KeyChar

                Exit Select

            ' Typed "r", "\", "|" and "*" are stored as the root character, ±, ÷ and ×.
            Case "r"

                e.KeyChar = Rt

                Exit Select

            Case "\"

                e.KeyChar = PlusMinus

                Exit Select

            Case "|"

                e.KeyChar = DivSign

                Exit Select

            Case "*"

                e.KeyChar = MltSign

                Exit Select

            Case "[", "("

                'txtbox name
                Dim tb As TextBox = CType(sender, TextBox)
                Dim SS As Integer = tb.SelectionStart
                Dim Mystr As String = tb.Text

                '後続を閉じる
                If KeyChar = "[" Then

                    ' At the end of the text, the closing bracket is inserted first and the caret
                    ' steps back, so the typed opening bracket lands before it. For example, "2"
                    ' becomes "2[]" with the caret inside. Elsewhere only the opening bracket is
                    ' inserted.
                    If Mystr.Length = SS Then

                        tb.SelectedText = "]"
                        tb.SelectionStart -= 1
                    Else
                        e.KeyChar = KeyChar
                    End If

                ElseIf KeyChar = "(" Then

                    If Mystr.Length = SS Then

                        tb.SelectedText = ")"
                        tb.SelectionStart -= 1
                    Else
                        e.KeyChar = KeyChar
                    End If
                End If

            ' Every other key is discarded.
            Case Else
                e.Handled = True

        End Select

    End Sub

    Private Sub txtAns_GotFocus(sender As Object, e As EventArgs) Handles TxtMyAns.GotFocus

        RemainNmbr()

    End Sub

    Private Sub txtAns_Keyup(sender As Object, e As KeyEventArgs) Handles TxtMyAns.KeyUp

        RemainNmbr()

    End Sub

    Private Sub txtAns_LostFocus(sender As Object, e As EventArgs) Handles TxtMyAns.LostFocus

        ' Leaving the box hides the overflow tooltip and the remaining-count label.
        ToolTip1.RemoveAll()
        ToolTip1.AutoPopDelay = 0

        LblRemain.Text = ""

    End Sub

    'ctrl+t or ctrl+T ノート起動
    Private Sub txtAns_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles TxtMyAns.PreviewKeyDown

        If (e.Modifiers And Keys.Control) = Keys.Control And e.KeyCode = Keys.T Then
        End If

    End Sub

    Private Sub txtAns_TextChanged(sender As Object, e As EventArgs) Handles TxtMyAns.TextChanged

        Dim TxtMyMsg As String = TxtMyAns.Text
        If TxtMyMsg = "" Then
            Exit Sub
        End If

        ' Builds the display form of the typed answer, using a full-width minus, so LblDmy can
        ' measure its width.
        TxtMyMsg = TxtMyMsg.Replace("\", PlusMinus)
        TxtMyMsg = TxtMyMsg.Replace("*", MltSign)
        TxtMyMsg = TxtMyMsg.Replace("-", "－")
        TxtMyMsg = TxtMyMsg.Replace("r", "√")

        LblDmy.Text = TxtMyMsg

        Dim mywidth As Integer = LblDmy.Width

        '書き込み範囲標準
        If mywidth >= TxtMyAns.Width Then

            With ToolTip1
                .Show(TxtMyMsg, TxtMyAns, 0, TxtMyAns.Height)
                .ShowAlways = True
            End With

        Else

            ToolTip1.RemoveAll()
            ToolTip1.AutoPopDelay = 0

        End If

    End Sub

    Private Sub ステージ選択SToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ステージ選択SToolStripMenuItem.Click

        ' Closes an open question list before choosing a new stage, since that list was given the
        ' old questions.
        With FormQuestionList
            If .Visible Then
                .Close()
            End If

        End With
        GetQuestion()

    End Sub

    Public Function Asterisk(Ltrs As String) As String

        Dim LtrsCnt As Integer = Ltrs.Length
        Asterisk = ""

        ' Answers longer than 10 characters become one square plus their length, e.g. 13
        ' characters give "~…13文字"; shorter ones become one square per character, e.g. "2r3" gives
        ' "~~~", and an empty answer gives "".
        If LtrsCnt > 10 Then

            Asterisk = Quadrangle & "…" & LtrsCnt.ToString & "文字"

        Else

            For i As Integer = 1 To LtrsCnt

                Asterisk += Quadrangle

            Next

        End If

    End Function

    Private Sub 問題一覧LToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 問題一覧LToolStripMenuItem.Click

        With FormQuestionList

            ' GetRange over the whole list hands the question list a separate copy of the list.
            .Question = Question.GetRange(0, Question.Count)
            .Stage = Stage  '* 被らない番号
            .Show()

        End With

    End Sub

    Private Sub ファイルFToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ファイルFToolStripMenuItem.Click

        '問題一覧が閉じていれば
        With FormQuestionList
            ' The question-list item is disabled while the list is already open.
            If .Visible Then
                問題一覧LToolStripMenuItem.Enabled = False
            Else
                問題一覧LToolStripMenuItem.Enabled = True
            End If
        End With

    End Sub

    Private Sub ソフトウェアキーボードKToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ソフトウェアキーボードKToolStripMenuItem.Click

        ' The software keyboard is given the form's right edge and top as "x,y"; for example, Left
        ' 100, Width 700 and Top 50 give "800,50".
        Dim LeftVal As Integer = Me.Left + Me.Width
        Dim TopVal As Integer = Me.Top
        Dim ParamAll As String = LeftVal & "," & TopVal

        System.Diagnostics.Process.Start(System.Windows.Forms.Application.StartupPath & "\Parts\SKSqRt.exe", ParamAll)

    End Sub

    Private Sub FormMain_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed

        My.Settings.Left = Me.Left
        My.Settings.Top = Me.Top

        ' Looks for the software keyboard by its window title; it is asked to close, and killed if
        ' that request fails.
        Dim openProcess As System.Diagnostics.Process = Nothing

        For Each p As System.Diagnostics.Process In System.Diagnostics.Process.GetProcesses
            If p.MainWindowTitle = "SoftwareKeyboard" Then
                openProcess = p
                Exit For
            End If
        Next

        If openProcess Is Nothing = False Then
            If openProcess.CloseMainWindow() = False Then openProcess.Kill()
        End If

    End Sub

    Private Sub ツールTStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ツールTStripMenuItem1.Click

        Dim openProcess As System.Diagnostics.Process = Nothing

        ' The keyboard menu item is enabled only when no window titled SoftwareKeyboard is
        ' running.
        For Each p As System.Diagnostics.Process In System.Diagnostics.Process.GetProcesses
            If p.MainWindowTitle = "SoftwareKeyboard" Then
                openProcess = p
                Exit For
            End If
        Next

        If openProcess Is Nothing Then
            ソフトウェアキーボードKToolStripMenuItem.Enabled = True
        Else
            ソフトウェアキーボードKToolStripMenuItem.Enabled = False
        End If

    End Sub

    Private Sub 操作説明MToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 操作説明MToolStripMenuItem.Click

        System.Diagnostics.Process.Start(System.Windows.Forms.Application.StartupPath & "\Parts\" & "平方根指南操作説明書.pdf")

    End Sub

    Private Sub バージョン情報ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles バージョン情報ToolStripMenuItem.Click
        With AboutBox1

            .ShowDialog()

            ' The about box is disposed only when it returns OK.
            If .DialogResult = Windows.Forms.DialogResult.OK Then

                .Dispose()

            End If

        End With

    End Sub

    'メモ帳
    Private Sub picNote_MouseDown(sender As Object, e As Windows.Forms.MouseEventArgs) Handles PicNote.MouseDown

        ' A stroke starts at the press point.
        DrawFlg = True
        MsX = e.X
        MsY = e.Y

    End Sub

    Private Sub picNote_MouseMove(sender As Object, e As Windows.Forms.MouseEventArgs) Handles PicNote.MouseMove

        If DrawFlg = False Then Exit Sub

        'アンチエイリアス
        GrNote.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        'ペン作成
        Dim MyPen As New Pen(Color.Gray, 1.9F)
        'Drawing
        GrNote.DrawLine(MyPen, MsX, MsY, e.X, e.Y)
        PicNote.Refresh()

        MsX = e.X
        MsY = e.Y

        'Free
        MyPen.Dispose()

    End Sub

    Private Sub picNote_MouseUp(sender As Object, e As Windows.Forms.MouseEventArgs) Handles PicNote.MouseUp

        DrawFlg = False

    End Sub

    Private Sub MemoAreaClear()

        ' The new bitmap, one pixel smaller than PicNote each way, and its Graphics are attached
        ' before the old pair is disposed, so PicNote never shows a disposed image.
        Dim OldCanvas As Bitmap = NoteCanvas : Dim OldGrNote As Graphics = GrNote
        NoteCanvas = New Bitmap(PicNote.Width - 1, PicNote.Height - 1)

        PicNote.Image = NoteCanvas

        GrNote = Graphics.FromImage(PicNote.Image)
        OldGrNote?.Dispose() : OldCanvas?.Dispose()

    End Sub

    Private Sub FormMain_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing

        ' Releases the memo bitmap and its Graphics when the form closes.
        NoteCanvas?.Dispose()
        GrNote?.Dispose()

    End Sub

    Private Sub 閉じるCToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 閉じるCToolStripMenuItem.Click

        Me.Close()

    End Sub
End Class
