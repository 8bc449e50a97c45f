Imports System.Drawing.Drawing2D
Public Class FormQuestionList
    ''' <summary>
    ''' Load rewrites each entry in place, prefixing its question number, so the caller's list is
    ''' changed.
    ''' </summary>
    Public Question As List(Of String)  'Paint用の文字列を収めたList(Of String)
    Public Stage As Integer
    Private PaintData As New List(Of String) 'PaintするためのList(of String)
    Private MyFont As Font

    Private Const BaseFontName As String = "MathAppli.ttf"
    Private Const MyF = "MyF" '数式用フォントで書く文字
    '以下 書き込み色指定
    Private Const Blk = "ð"
    Private Const Gry = "ñ"
    Private Const Blu = "ò"
    Private Const Red = "ó"
    Private Const Grn = "ô"
    Private Const Yel = "õ"
    Private Const RtBarLast As String = "£"

    Private Sub FormQuestionList_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        With Me.PicQuestionList
            .BackColor = SystemColors.Window
        End With

        ' Docks this window against the right edge of FormMain, level with its top.
        Me.Left = FormMain.Left + FormMain.Size.Width
        Me.Top = FormMain.Top
        'Paint用のデータを作成する
        '問番号を前に付加する処理
        Dim xi As Integer
        For xi = 0 To Question.Count - 1
            ' In stage 1 each entry holds two lines. The second line is padded by five spaces so
            ' it lines up under the text after the number prefix.
            If Me.Stage = 1 Then
                Dim xs() As String = Question.Item(xi).Split(vbCrLf)

                ' {0,2} right-aligns the number in two characters. For xi = 0 the prefix is "問 1"
                ' plus two spaces, which is five characters and matches the padding on the next
                ' line.
                xs(0) = String.Format("問{0,2}" + Space(2) + xs(0), (xi + 1).ToString)
                xs(1) = Space(5) + xs(1)
                ' The two parts are joined again with vbCr only, not vbCrLf.
                Question.Item(xi) = xs(0) + vbCr + xs(1)
            Else
                Question.Item(xi) = String.Format("問{0,2}" + Space(2) + Question.Item(xi), (xi + 1).ToString)
            End If
        Next
        ' BuildPaintData turns the numbered questions into the lines that Paint reads.
        PaintData = New BuildPaintData(Question, PicQuestionList).Result
        PicQuestionList.Invalidate()
    End Sub

    Private Sub picQuestionList_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicQuestionList.Paint
        e.Graphics.Clear(SystemColors.Window)

        'Offset = PictureBoxにPaintする際のLeft-Up　座標位置
        Dim YO As Single = 10
        Dim XO As Single = 5

        'プライベートフォントコレクションを作成する
        Dim myFontCollection As New Drawing.Text.PrivateFontCollection()
        '指定したパスのフォントをPrivateFontに追加する
        myFontCollection.AddFontFile(Application.StartupPath + "\Parts\" + BaseFontName)

        ' The private font file in the Parts folder is loaded again on every repaint, and its
        ' first family is used.
        MyFont = New Font(myFontCollection.Families(0).Name, 12.5F)
        Dim DFont As New Font("メイリオ", 10)

        Dim DcMaxWidth As Integer = 0
        Dim DcMaxHeight As Integer = 0
        ' Each line holds "#"-separated pieces. Each piece holds "@"-separated fields: the text, a
        ' font marker, a colour marker, and X and Y offsets.
        For Each aLine As String In Me.PaintData
            Dim ColData() As String = aLine.Split("#"c)
            For Each aCol As String In ColData
                Dim Items() As String = aCol.Split("@"c)
                Dim aStr As String = Items(0)

                Dim uF As Font
                Dim aName As String = Items(1)
                If aName = MyF Then
                    uF = MyFont
                Else
                    uF = DFont
                End If

                Dim aColor As String = Items(2)
                ' An unrecognised colour marker leaves the brush black.
                Dim myBrush As Brush = Brushes.Black
                Select Case aColor
                    Case Blk
                        myBrush = Brushes.Black
                    Case Gry
                        myBrush = Brushes.Gray
                    Case Blu
                        myBrush = Brushes.Blue
                    Case Red
                        myBrush = Brushes.Crimson
                    Case Grn
                        myBrush = Brushes.Green
                    Case Yel
                        myBrush = Brushes.Yellow
                End Select

                Dim x, y As Single
                x = XO + CSng(Items(3))
                y = YO + CSng(Items(4))
                e.Graphics.SmoothingMode = SmoothingMode.HighQuality 'jaggyを減らす
                e.Graphics.DrawString(aStr, uF, myBrush, x, y)
                ' The extents track the largest start position plus twice the offset, not the
                ' measured width or height of the drawn string.
                If CInt(x) + CInt(XO) * 2 > DcMaxWidth Then
                    DcMaxWidth = CInt(x) + CInt(XO) * 2
                End If
                If CInt(y) + CInt(YO) * 2 > DcMaxHeight Then
                    DcMaxHeight = CInt(y) + CInt(YO) * 2
                End If
            Next
        Next
        ' All three fonts and the collection are created in this handler, so they are disposed
        ' before it returns.
        myFontCollection.Dispose()
        MyFont.Dispose()
        DFont.Dispose()
        Dim dp As Integer = 12
        ' The picture box is sized from the painted extents with a 12-pixel margin. For example,
        ' DcMaxWidth 300 gives a box width of 324.
        With Me.PicQuestionList
            .Location = New Point(dp, dp)
            .Width = DcMaxWidth + 2 * dp
            .Height = DcMaxHeight + dp
        End With
        ' The close button is right-aligned with the picture box, one margin below it.
        With Me.BtnClose
            .Location = New Point(Me.PicQuestionList.Location.X + Me.PicQuestionList.Width - Me.BtnClose.Width, Me.PicQuestionList.Location.Y + Me.PicQuestionList.Height + dp)
        End With
        ' The client area wraps the box and button with margins, so a 324-wide box gives a width
        ' of 348.
        Me.ClientSize = New Size(Me.PicQuestionList.Width + 2 * dp, dp + Me.PicQuestionList.Height + dp + Me.BtnClose.Height + dp)
    End Sub

    Private Sub BtnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

End Class
