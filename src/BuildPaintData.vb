' Turns each line of a math-like text notation into one drawing string made of items of the form
' character@font tag@colour@x@y joined by '#', so every glyph carries its own measured position.
' BuildPaintData walks the lines in order and sets the shared row height YL for each one. It then
' passes each line through Replace_rToR, ArrangeRoot, ArrangeFraction and InsertB, which rewrite
' roots to r{..} or R[..], fractions to [x/y] and parenthesised fractions to B(...). InsertData,
' InsertBasicData and InsertDataInLineContainingRoot then lay out the glyphs, advancing x by the
' widths Pitch measures on the Box bitmap. Fractions, tall roots and tall brackets are spread over
' three rows at YL-LFH, YL and YL+LFH.
Imports System.Text.RegularExpressions
''' <summary>
''' Builds the paint rows of FormMain and FormQuestionList from their lines of text, measuring the
''' characters on the PictureBox they are drawn in. Result holds one row per line.
''' </summary>
Public Class BuildPaintData
    ''' <summary>
    ''' Filled once by the constructor with one drawing string per row. Lines split at vbCr count as
    ''' separate rows, so this can hold more entries than the input list.
    ''' </summary>
    Public Result As List(Of String) 'PaintするためのList(of String)
    ''' <summary>
    ''' Only Pitch reads it; the Bitmap used for measuring is sized from its Width and Height.
    ''' </summary>
    Private Box As PictureBox '文字幅を測るPictureBox
    ''' <summary>
    ''' Middle y of the row being built. It is reset to 0 by each BuildPaintData call and raised
    ''' before every row after the first. Numerators, denominators and the upper and lower pieces of
    ''' tall glyphs go one half-line (LFH) above and below it.
    ''' </summary>
    Private YL As Single  '書き込みのY座標

    ''' <summary>
    ''' Pitch loads this from the Parts folder under the startup path for every character whose code
    ''' is 256 or below.
    ''' </summary>
    Private Const BaseFontName As String = "MathAppli.ttf"
    ''' <summary>
    ''' MyF and MeF are written as the font field of each item. InsertBasicData uses MeF for
    ''' characters above code 255 and MyF for the rest.
    ''' </summary>
    Private Const MyF = "MyF" '数式用フォントで書く文字
    Private Const MeF = "MeF" 'メイリオで書くひらがな・カタカナ・漢字
    ''' <summary>
    ''' With LFU 22 and LFH 11, a row step is 22 between two plain rows, 33 into or out of a
    ''' fraction row, and 44 between two fraction rows.
    ''' </summary>
    Private Const LFU As Integer = 22 '問題リスト1行当たりの上下方向の移動量
    Private Const LFH As Integer = 11 '問題リストの半行当たりの上下方向の移動量
    ''' <summary>
    ''' InsertBasicData writes each '&amp;' as a space, but Pitch advances it by EqSpPitch, the
    ''' width before '=' in the last row that had one. This lines up the '=' signs of successive
    ''' rows.
    ''' </summary>
    Private Const EqSp As String = "&" '＝の位置まで空白を入れる
    '以下 書き込み色指定
    Private Const Blk = "ð"
    Private Const Gry = "ñ"
    Private Const Blu = "ò"
    Private Const Red = "ó"
    Private Const Grn = "ô"
    Private Const Yel = "õ"
    '以下 大きい根号の上・中・下と、根号の上の横棒
    Private Const BRU = "¬"
    Private Const BRM = "«"
    Private Const BRL = "ª"
    Private Const BRB = "®"
    '以下 分数の横線の左・中・右
    Private Const LBar = "¤"
    Private Const MBar = "¥"
    Private Const RBar = "¦"
    '以下 大きい丸括弧の上・中・下
    Private Const LBU = "À"
    Private Const LBM = "Á"
    Private Const LBL = "Â"
    Private Const RBU = "à"
    Private Const RBM = "á"
    Private Const RBL = "â"

    ''' <summary>
    ''' Rt is drawn once for each r{...}, and RtBar is drawn once per character inside it.
    ''' FractionXLocation also counts a bare 'r' as the width of Rt.
    ''' </summary>
    Private Const Rt As String = "¡"    'rを置き換えた根号の文字
    Private Const RtBar As String = "¢" '根号の上に表示する横棒
    ''' <summary>
    ''' Stays zero until a row containing '=' is built. After that it keeps the latest such width
    ''' for the rest of this instance's rows.
    ''' </summary>
    Private EqSpPitch As Single = 0

    ''' <summary>
    ''' Pitch gives it zero width. InsertBasicData still writes it as an item, so it is drawn but
    ''' takes no horizontal space.
    ''' </summary>
    Private Const EqSpClear As String = "!"

    ''' <summary>
    ''' Box is stored before BuildPaintData runs, because every width measurement in Pitch reads it.
    ''' </summary>
    Public Sub New(ByVal Sentence As List(Of String), ByVal Box As PictureBox)
        Me.Box = Box
        Result = BuildPaintData(Sentence)
    End Sub

#Region "*********************** 表示⽤のデータを作成する ***********************"

    Private Function BuildPaintData(ByVal Sentence As List(Of String)) As List(Of String)
        YL = 0

        ' Only lines containing vbCr are split. Every piece is kept in order, including empty
        ' ones, so one input line can become several rows.
        If Sentence.Any(Function(s As String) s.Contains(vbCr)) Then
            Sentence = CutInVbCr(Sentence)  'vbCrによる改行がある場合は行を分ける
        End If

        Dim KeyRow As Boolean
        ' Sentence must hold at least one line, because its first entry is read here. From then on
        ' KeyRow records whether the previous row held a fraction.
        If Sentence(0).Contains("/") Then
            KeyRow = True  '/を含む行を検知している
        Else
            KeyRow = False
        End If


        Dim PaintList As New List(Of String)  'Paint用のデータを作成する
        'Questionを一行づつPaint用に処理する
        For i = 0 To Sentence.Count - 1
            Dim aLine As String = Sentence.Item(i)
            If i > 0 Then   'Yの座標をコントロール
                'aLineを/を含む行であるか、それとも含まない行であるか判断してYL座標を変える
                If KeyRow AndAlso aLine.Contains("/") Then
                    YL += LFU * 2
                ElseIf KeyRow AndAlso Not aLine.Contains("/") Then
                    YL += LFU + LFH  'KeyRowがTrue、次のaLineが/を含まない行
                    KeyRow = False
                ElseIf Not KeyRow AndAlso aLine.Contains("/") Then
                    YL += LFU + LFH
                    KeyRow = True   'KeyRowがFalse、次のaLineが/を含む行
                ElseIf Not KeyRow AndAlso Not aLine.Contains("/") Then
                    YL += LFU 'KeyRowがFalse、次のaLineが/を含まない行
                End If
            End If
            '根号内が分数の r の記法を大文字　R　に置き換える
            aLine = Replace_rToR(aLine)

            '小文字　r　の記法を r{...} の形に置き換える
            aLine = ArrangeRoot(aLine)
            'Line内に/があれば分数を[x/y]の形に変更
            If aLine.Contains("/") Then
                ' This runs after ArrangeRoot because its unbracketed-operand scan treats r, { and
                ' } as part of a number, so r{2}/3 becomes [r{2}/3].
                aLine = ArrangeFraction(aLine)
            End If
            '丸括弧で囲まれた分数の前に B を付加する
            aLine = InsertB(aLine)
            'Paint用のデータを付加
            aLine = InsertData(aLine) 'InsertDataでX座標はセットされる
            PaintList.Add(aLine)
        Next
        Return PaintList
    End Function

    'データにvbCrが含まれている場合は、そのvbCrで分けて、それぞれを別の行としてNewSentenceにセットする
    Private Function CutInVbCr(ByVal Sentence As List(Of String)) As List(Of String)
        Dim NewSentence As New List(Of String)
        For Each aPart As String In Sentence
            If aPart.Contains(vbCr) Then
                Dim aData() As String = aPart.Split(vbCrLf)
                For Each aElement As String In aData
                    NewSentence.Add(aElement)
                Next
            Else
                NewSentence.Add(aPart)
            End If
        Next
        Return NewSentence
    End Function

    Private Function Replace_rToR(ByVal Line As String) As String
        ' Only roots over a plain digit fraction are marked, e.g. '2r[3/4]' becomes '2R[3/4]'. The
        ' loop repeats until neither pattern matches, and Replace changes every copy of a match at
        ' once.
        Dim SP1 = "r\[\d+/\d+\]" '根号内の式をr[x/y]で表している記法
        Dim SP2 = "r\(\d+/\d+\)²"   '根号内の式をr(x/y)²で表している記法

        Do Until Not (Regex.IsMatch(Line, SP1) OrElse Regex.IsMatch(Line, SP2))
            If Regex.IsMatch(Line, SP1) Then
                Dim aValue As String = Regex.Match(Line, SP1).ToString
                Dim rToRValue = aValue.Replace("r", "R")
                Line = Line.Replace(aValue, rToRValue)
            End If

            If Regex.IsMatch(Line, SP2) Then
                Dim aValue As String = Regex.Match(Line, SP2).ToString
                Dim rToRValue = aValue.Replace("r", "R")
                Line = Line.Replace(aValue, rToRValue)
            End If
        Loop
        Return Line
    End Function

    'r3 や r[3] の形を r{3} と並べ直す
    Private Function ArrangeRoot(ByVal Line As String) As String
        ' Each lower-case 'r' is handled from left to right. Example: '2r3.5+r[7]' becomes
        ' '2r{3.5}' and then '2r{3.5}+r{7}'.
        Dim RLoc As Integer
        RLoc = 0
        Do Until Line.IndexOf("r", RLoc) = -1
            RLoc = Line.IndexOf("r", RLoc)
            Dim LPart, SPart, MPart, RPart As String
            ' The character after 'r' is read with Substring, so an 'r' must not end the line.
            If Line.Substring(RLoc + 1, 1) = "[" Then
                'rの次の文字が角括弧開始[　であるならば、対応する閉じ括弧]までの部分を根号の中身とする
                Dim KLoc As Integer = Line.IndexOf("]", RLoc)

                If RLoc = 0 Then
                    LPart = ""
                Else
                    LPart = Line.Substring(0, RLoc)
                End If
                SPart = Line.Substring(RLoc, KLoc - RLoc + 1)
                ' The root's contents run from after 'r[' up to the first ']' after the r.
                MPart = SPart.Substring(2, SPart.Length - 3)  ' r[a] の a の部分

                If KLoc = Line.Length - 1 Then
                    RPart = ""
                Else
                    RPart = Line.Substring(KLoc + 1)
                End If

                Line = LPart & "r{" & MPart & "}" & RPart
                ' Moving RLoc one past this r makes the next IndexOf find the following root
                ' rather than this one again.
                RLoc += 1
            Else
                Dim i = RLoc + 1
                ' Digits and '.' after the r form the radicand; any other character, or the end of
                ' the line, ends it.
                Do Until (i = Line.Length) OrElse Regex.IsMatch(Line.Substring(i, 1), "[^\d.]")
                    i += 1
                Loop

                If RLoc = 0 Then
                    LPart = ""
                Else
                    LPart = Line.Substring(0, RLoc)
                End If
                SPart = Line.Substring(RLoc, i - RLoc)
                MPart = SPart.Substring(1)  ' r3 の 3 の部分

                If i = Line.Length Then
                    RPart = ""
                Else
                    RPart = Line.Substring(i)
                End If

                Line = LPart & "r{" & MPart & "}" & RPart
                RLoc += 1
            End If

        Loop
        Return Line
    End Function

    Private Function ArrangeFraction(ByVal line As String) As String
        '分数を[x/y]の形に整理する
        Dim SP0 As String = "[^-+0-9a-z]"  '分母分子の記号で - + 0-9 a-z 以外の記号を探す
        Dim SLoc, LLoc, RLoc As Integer
        SLoc = 0
        Do Until (line.IndexOf("/", SLoc) = -1)
            SLoc = line.IndexOf("/", SLoc)
            ' Both neighbours of '/' are read directly, so '/' must not be the first or last
            ' character of the line. Whether each neighbour is a bracket picks one of four
            ' rewrites.
            If line.Substring(SLoc - 1, 1) = "]" AndAlso line.Substring(SLoc + 1, 1) = "[" Then
                'パターン１　[X]/[Y]
                LLoc = line.LastIndexOf("[", SLoc)
                RLoc = line.IndexOf("]", SLoc)
                Dim SubL As String = line.Substring(LLoc, RLoc - LLoc + 1) '[x]/[y]部分を切り出す
                Dim SubR As String = SubL 'SubRを作成して[x]/[y]を[x/y]に変更する
                SubR = SubR.Replace("]/[", "/")
                line = line.Replace(SubL, SubR) 'SubRで[x]/[y]の部分を入れ替える
            ElseIf line.Substring(SLoc - 1, 1) = "]" AndAlso Not line.Substring(SLoc + 1, 1) = "[" Then
                'パターン２　[X]/Y
                LLoc = line.LastIndexOf("[", SLoc) 'SLocより前で最後に見つかる[のlocを取得
                RLoc = SLoc + 1
                Do Until (RLoc = line.Length) OrElse Regex.IsMatch(line.Substring(RLoc, 1), SP0)
                    RLoc += 1
                Loop
                Dim LPart, RPart As String
                If RLoc = line.Length Then '最後の文字まで来た場合
                    RPart = "" '右側領域に部分は存在しない
                Else
                    RPart = line.Substring(RLoc)
                End If
                LPart = line.Substring(0, LLoc + 1)
                Dim MidPart As String = line.Substring(LLoc + 1, RLoc - LLoc - 1)
                MidPart = MidPart.Replace("]", "")
                line = LPart & MidPart & "]" & RPart
            ElseIf Not line.Substring(SLoc - 1, 1) = "]" AndAlso line.Substring(SLoc + 1, 1) = "[" Then
                'パターン３　X/[Y]
                LLoc = SLoc - 1 'SLoc-1 の文字から区切り文字に一致するまで左に検索する
                Do Until (LLoc = -1) OrElse Regex.IsMatch(line.Substring(LLoc, 1), SP0)
                    LLoc -= 1
                Loop

                'SLocより後で最初に見つかる]のlocを取得
                RLoc = line.IndexOf("]", SLoc)

                Dim RPart, LPart As String
                If LLoc = -1 Then
                    LPart = "" '左側領域に部分は存在しない
                Else
                    LPart = line.Substring(0, LLoc + 1)
                End If
                RPart = line.Substring(RLoc + 1)
                Dim MidPart As String = line.Substring(LLoc + 1, RLoc - LLoc)
                MidPart = MidPart.Replace("[", "")
                line = LPart & "[" & MidPart & RPart
            Else
                'パターン４　X/Y　角括弧がない
                LLoc = SLoc - 1 'SLoc-1 の文字から区切り文字に一致するまで左に検索する
                ' Here an operand is only digits, r, { and }. So '1+2/3=' stops at '+' and '=' and
                ' becomes '1+[2/3]='.
                Do Until (LLoc = -1) OrElse Regex.IsMatch(line.Substring(LLoc, 1), "[^\dr\{\}]")
                    LLoc -= 1
                Loop

                'SLocより後ろで区切り文字のlocを発見する
                RLoc = SLoc + 1
                Do Until (RLoc = line.Length) OrElse Regex.IsMatch(line.Substring(RLoc, 1), "[^\dr\{\}]")
                    RLoc += 1
                Loop
                Dim RPart, LPart As String
                If LLoc = -1 Then
                    LPart = "" '左側領域に部分は存在しない
                Else
                    LPart = line.Substring(0, LLoc + 1)
                    ' A bracket already touching the operand is dropped so the new pair does not
                    ' double it. For example, '[2/3]' stays '[2/3]'.
                    If LPart.EndsWith("[") Then LPart = LPart.Substring(0, LPart.Length - 1)
                End If
                If RLoc = line.Length Then '最後の文字まで来た場合
                    RPart = "" '右側領域に部分は存在しない
                Else
                    RPart = line.Substring(RLoc)
                    If RPart.StartsWith("]") Then RPart = RPart.Substring(1, RPart.Length - 1)
                End If
                Dim MidPart As String = line.Substring(LLoc + 1, RLoc - LLoc - 1)
                line = LPart & "[" & MidPart & "]" & RPart
            End If
            ' Each rewrite moves the handled '/' by at most one place, so stepping two past it
            ' starts the next search beyond it.
            SLoc += 2
        Loop
        Return line
    End Function

    '(a+b)/(c-d) のような丸括弧で囲まれた分数の前に B を付加する（直後が ² の場合は除く）
    Private Function InsertB(ByVal Line As String) As String
        ' Example: '3(1+[2/3])' becomes '3B(1+[2/3])'. '([2/3])²' is left unchanged and drawn
        ' later as a squared fraction.
        Dim rB As New Regex("\(.+?/.+?\)") '？を付けることで最短一致を行う
        Dim Ob As MatchCollection
        Ob = rB.Matches(Line)
        For Each aMatch As Match In Ob
            Dim Loc As Integer = aMatch.Index
            Dim Length As Integer = aMatch.Value.Length
            If Not Loc + Length = Line.Length Then
                If Not Line.Substring(Loc + Length, 1) = "²" Then
                    Line = Line.Replace(aMatch.Value, "B" & aMatch.Value)
                End If
            Else
                Line = Line.Replace(aMatch.Value, "B" & aMatch.Value)
            End If
        Next
        Return Line
    End Function

    ''' <summary>
    ''' Each pass takes the first remaining '/'. It draws the text before its construct, then the
    ''' construct over three rows, and continues with the text after it. Pm1 carries x from pass to
    ''' pass.
    ''' </summary>
    Private Function InsertData(ByVal Line As String) As String
        Dim SLoc, RLoc, LLoc As Integer
        ' Every row starts at x 10. The B( pattern and the '=' width subtract this start back out.
        Dim Pm0 As Single = 10 'Paintのx座標の開始位置
        Dim Fonty As String = ""
        ' This is passed ByRef to the helpers, so a colour character keeps applying to later parts
        ' of the row.
        Dim xCol_Sp As String = Blk '直前の色指定文字を格納しておく
        Dim Pm1 As Single = Pm0 'Paintのx座標を初期化している
        Dim Pgt As String = "" 'Paint用の文字列データを格納しておく

        Do Until Line.IndexOf("/") = -1
            RLoc = Line.IndexOf("/")
            Dim Lft As String = ""
            Dim RLt As String = ""
            Dim MidPart As String = ""
            ' The patterns are tried in this order, and each looks backward from the '/'. This
            ' works because Line is cut to the text after each construct once it is drawn.
            If Not Line.LastIndexOf("R[", RLoc) = -1 Then
                'パターン１　R[x/y]　根号の中が分数の場合
                SLoc = Line.LastIndexOf("R", RLoc)
                LLoc = Line.IndexOf("]", RLoc)
                MidPart = Line.Substring(SLoc, LLoc - SLoc + 1)
                Lft = Line.Substring(0, SLoc)
                RLt = Line.Substring(LLoc + 1)
                Pgt &= InsertBasicData(Lft, xCol_Sp, Pm1, YL)

                '大きい根号を3行に分けて書き込む
                Pgt &= BRU & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL - LFH) & "#"
                Pgt &= BRM & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL) & "#"
                Pgt &= BRL & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL + LFH) & "#"

                Pm1 += Pitch(BRM)
                Dim NewPm1 As Single = Pm1 'Pm1を退避する

                MidPart = MidPart.Replace("R", "")
                Dim xIdx As Integer
                Dim xSpt As Integer
                xIdx = MidPart.IndexOf("[")
                xSpt = MidPart.IndexOf("/")
                Dim xLine As String
                xLine = MidPart.Substring(xIdx + 1, xSpt - xIdx - 1) '分子部分を切り出す
                xIdx = MidPart.IndexOf("/", xIdx)
                xSpt = MidPart.IndexOf("]", xIdx)
                Dim yLine As String
                yLine = MidPart.Substring(xIdx + 1, xSpt - xIdx - 1) '分母部分を切り出す

                ' Example: numerator '12' and denominator '5' give LBar, two MBar and RBar, with
                ' Sc ' 12 '. Bar piece k is placed after the widths of the first k characters of
                ' Sc. PadRight never shortens, so an empty longer part still yields one MBar.
                Dim C As String = MBar.PadRight(Math.Max(xLine.Length, yLine.Length), CChar(MBar)) '長い方の文字数分の横線
                C = LBar & C & RBar '分数の横線の文字列を作成する
                Dim C2 As String = BRB.PadRight(C.Length, CChar(BRB)) '根号の上の横棒の長さを設定する
                Dim Sc As String = ""
                If xLine.Length > yLine.Length Then
                    Sc = xLine
                Else
                    Sc = yLine
                End If
                Sc = " " & Sc & " "
                Pm1 = NewPm1 'Pm1をリセット
                Dim cnt As Integer = 0
                For Each ch As String In C2 '根号の上の横棒を書き込む
                    Pgt &= BRB & "@"
                    Fonty = MyF
                    Pgt &= Fonty & "@"
                    Pgt &= xCol_Sp & "@"
                    Pgt &= Pm1.ToString & "@"
                    Pgt &= (YL - LFH).ToString & "#"
                    Dim Sub_Str As String = Sc.Substring(cnt, 1)
                    Pm1 += Pitch(Sub_Str)
                    cnt += 1
                Next

                ' This is the x just past the root's upper bar, where drawing resumes after the
                ' whole construct.
                Dim NewPm11 As Single = Pm1

                Dim Spitch As Single()
                ' MidPart is now '[x/y]' because the R was removed, which is the form
                ' FractionXLocation expects.
                Spitch = FractionXLocation(MidPart)
                Pm1 = NewPm1 + Spitch(0)
                Pgt &= InsertBasicData(xLine, xCol_Sp, Pm1, YL - LFH) '分子を書き込む
                Pm1 = NewPm1
                cnt = 0
                For Each ch As String In C '分数の横線を書き込む
                    Pgt &= ch & "@"
                    Fonty = MyF
                    Pgt &= Fonty & "@"
                    Pgt &= xCol_Sp & "@"
                    Pgt &= Pm1.ToString & "@"
                    Pgt &= YL.ToString & "#"
                    Dim Sub_Str As String = Sc.Substring(cnt, 1)
                    Pm1 += Pitch(Sub_Str)
                    cnt += 1
                Next
                Pm1 = NewPm1 + Spitch(1)
                '分母を書き込む
                Pgt &= InsertBasicData(yLine, xCol_Sp, Pm1, YL + LFH)

                Pm1 = NewPm11
                Line = RLt
                If Not Line.Contains("/") Then Exit Do

            ElseIf Not Line.LastIndexOf("R([", RLoc) = -1 Then
                'パターン２　R([x/y])²　根号の中が分数の2乗の場合
                SLoc = Line.LastIndexOf("R", RLoc)
                LLoc = Line.IndexOf("²", RLoc)
                MidPart = Line.Substring(SLoc, LLoc - SLoc + 1)
                ' The whole match runs from R to ². Dropping two characters from each end removes
                ' 'R(' and ')²', leaving '[x/y]'.
                MidPart = MidPart.Substring(2, MidPart.Length - 4)
                Lft = Line.Substring(0, SLoc)
                RLt = Line.Substring(LLoc + 1)
                Pgt &= InsertBasicData(Lft, xCol_Sp, Pm1, YL)
                Pgt &= BRU & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL - LFH) & "#"
                Pgt &= BRM & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL) & "#"
                Pgt &= BRL & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL + LFH) & "#"

                Pm1 += Pitch(BRM)
                Dim NewPm1 As Single = Pm1 'Pm1を退避する
                MidPart = MidPart.Replace("R", "")

                Dim xIdx As Integer
                Dim xSpt As Integer
                xIdx = MidPart.IndexOf("[")
                xSpt = MidPart.IndexOf("/")
                Dim xLine As String
                xLine = MidPart.Substring(xIdx + 1, xSpt - xIdx - 1) '分子部分を切り出す
                xIdx = MidPart.IndexOf("/", xIdx)
                xSpt = MidPart.IndexOf("]", xIdx)
                Dim yLine As String
                yLine = MidPart.Substring(xIdx + 1, xSpt - xIdx - 1) '分母部分を切り出す
                Dim C As String = MBar.PadRight(Math.Max(xLine.Length, yLine.Length), CChar(MBar)) '長い方の文字数分の横線
                C = LBar & C & RBar '分数の横線の文字列を作成する
                ' Sc holds LBL, space, longer part, space, RBM and ², which is max+5 characters,
                ' matching C2's length. Each bar piece therefore advances over a parenthesis, the
                ' padded fraction or the ².
                Dim C2 As String = BRB.PadRight(C.Length + 3, CChar(BRB)) '丸括弧と²の分だけ根号の上の横棒を長くする
                Dim Sc As String
                If xLine.Length > yLine.Length Then
                    Sc = LBL & " " & xLine & " " & RBM & "²"
                Else
                    Sc = LBL & " " & yLine & " " & RBM & "²"
                End If

                Dim ii As Integer = 0

                For Each ch As String In C2 '根号の上の横棒を書き込む
                    Pgt &= BRB & "@"
                    Fonty = MyF
                    Pgt &= Fonty & "@"
                    Pgt &= xCol_Sp & "@"
                    Pgt &= Pm1.ToString & "@"
                    Pgt &= (YL - LFH).ToString & "#"
                    Dim Sub_Str As String = Sc.Substring(ii, 1)
                    Pm1 += Pitch(Sub_Str)
                    ii += 1
                Next
                ' The last bar advance was the width of '²'. Swapping in a bar piece's width gives
                ' the x after the whole root.
                Dim NewPm11 As Single = Pm1 + (Pitch(BRB) - Pitch("²")) '根号の後のx座標
                Pm1 = NewPm1
                '左丸括弧を3行に分けて書き込む
                Pgt &= LBU & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL - LFH) & "#"
                Pgt &= LBM & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL) & "#"
                Pgt &= LBL & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL + LFH) & "#"

                Pm1 += Pitch(LBM)
                NewPm1 = Pm1
                Dim Spitch As Single()
                Spitch = FractionXLocation(MidPart)
                Pm1 = NewPm1 + Spitch(0)
                Pgt &= InsertBasicData(xLine, xCol_Sp, Pm1, YL - LFH) '分子を書き込む
                Pm1 = NewPm1
                If xLine.Length > yLine.Length Then
                    Sc = xLine
                Else
                    Sc = yLine
                End If
                Sc = " " & Sc & " " ' Sc先頭と末尾に半角スペースを入れる
                ii = 0
                For Each ch As String In C '分数の横線を書き込む
                    Pgt &= ch & "@"
                    Fonty = MyF
                    Pgt &= Fonty & "@"
                    Pgt &= xCol_Sp & "@"
                    Pgt &= Pm1.ToString & "@"
                    Pgt &= YL.ToString & "#"
                    Dim Sub_Str As String = Sc.Substring(ii, 1)
                    Pm1 += Pitch(Sub_Str)
                    ii += 1
                Next
                Pm1 = NewPm1 + Spitch(1)
                Pgt &= InsertBasicData(yLine, xCol_Sp, Pm1, YL + LFH) '分母を書き込む

                ' Walking NewPm1 across ' longer part ' puts the right parenthesis just after the
                ' fraction bar.
                For Each ch As String In Sc
                    NewPm1 += Pitch(ch)
                Next
                Pm1 = NewPm1
                '右丸括弧を3行に分けて書き込む
                Pgt &= RBU & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL - LFH) & "#"
                Pgt &= RBM & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL) & "#"
                Pgt &= RBL & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL + LFH) & "#"
                Pm1 += Pitch(RBM)
                '右上付きの2を書き込む
                Pgt &= "²" & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL - LFH) & "#"
                ' The ² sits on the upper row, and blank items fill the middle and lower rows of
                ' that column.
                Pgt &= " " & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL) & "#"
                Pgt &= " " & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL + LFH) & "#"

                Pm1 = NewPm11
                Line = RLt

                If Not Line.Contains("/") Then Exit Do

            ElseIf Line.LastIndexOf("B([", RLoc) = -1 AndAlso Not Line.LastIndexOf("([", RLoc) = -1 Then
                'パターン３　([x/y])²　分数の2乗の場合
                SLoc = Line.LastIndexOf("([", RLoc)
                LLoc = Line.IndexOf("²", RLoc)
                MidPart = Line.Substring(SLoc, LLoc - SLoc + 1)
                ' Dropping one character from the front and two from the back removes '(' and
                ' ')²', leaving '[x/y]'.
                MidPart = MidPart.Substring(1, MidPart.Length - 3)
                Lft = Line.Substring(0, SLoc)
                RLt = Line.Substring(LLoc + 1)

                Pgt &= InsertBasicData(Lft, xCol_Sp, Pm1, YL)

                '左丸括弧を3行に分けて書き込む
                Pgt &= LBU & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL - LFH) & "#"
                Pgt &= LBM & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL) & "#"
                Pgt &= LBL & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL + LFH) & "#"
                Pm1 += Pitch(LBM)
                Dim NewPm1 As Single = Pm1

                MidPart = MidPart.Replace("r", "")
                Dim Ln1 As Integer
                Dim Ln2 As Integer
                Ln1 = MidPart.IndexOf("[")
                Ln2 = MidPart.IndexOf("/")
                Dim LnX As String
                LnX = MidPart.Substring(Ln1 + 1, Ln2 - Ln1 - 1)
                Ln1 = MidPart.IndexOf("/", Ln1)
                Ln2 = MidPart.IndexOf("]", Ln1)
                Dim LnY As String
                LnY = MidPart.Substring(Ln1 + 1, Ln2 - Ln1 - 1)
                Dim LnR As String = MBar.PadRight(Math.Max(LnX.Length, LnY.Length), CChar(MBar)) '長い方の文字数分の横線
                LnR = LBar & LnR & RBar

                Dim Spitch As Single()
                Spitch = FractionXLocation(MidPart)
                Pm1 = NewPm1 + Spitch(0)
                Dim NotTarget() As String
                For Each ch As String In LnX '分子を書き込む
                    ' The numerator is drawn like InsertBasicData, except that '&' is written as
                    ' itself rather than as a space.
                    Dim ColStr As String = SelectColor(ch)
                    NotTarget = {Blk, Gry, Blu, Red, Grn, Yel}
                    If NotTarget.Any(Function(p As String) p = ColStr) Then
                        xCol_Sp = ColStr
                    Else
                        Pgt &= ch & "@"
                        If AscW(ch) > 255 Then
                            Fonty = MeF
                        Else
                            Fonty = MyF
                        End If
                        Pgt &= Fonty & "@"
                        Pgt &= xCol_Sp & "@"
                        Pgt &= Pm1.ToString & "@"
                        Pgt &= (YL - LFH).ToString & "#"
                        Pm1 += Pitch(ch)
                    End If
                Next
                Pm1 = NewPm1
                Dim Com_Str As String
                If LnX.Length > LnY.Length Then
                    Com_Str = LnX
                Else
                    Com_Str = LnY
                End If
                Com_Str = " " & Com_Str & " "
                Dim Cnt1 As Integer = 0
                For Each ch As String In LnR '分数の横線を書き込む
                    Pgt &= ch & "@"
                    Fonty = MyF
                    Pgt &= Fonty & "@"
                    Pgt &= xCol_Sp & "@"
                    Pgt &= Pm1.ToString & "@"
                    Pgt &= YL.ToString & "#"
                    Dim Sub_Str As String = Com_Str.Substring(Cnt1, 1)
                    Pm1 += Pitch(Sub_Str)
                    Cnt1 += 1
                Next
                Pm1 = NewPm1 + Spitch(1)
                Pgt &= InsertBasicData(LnY, xCol_Sp, Pm1, YL + LFH) '分母を書き込む
                For Each ch As String In Com_Str
                    NewPm1 += Pitch(ch)
                Next
                Pm1 = NewPm1
                '右丸括弧を3行に分けて書き込む
                Pgt &= RBU & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL - LFH) & "#"
                Pgt &= RBM & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL) & "#"
                Pgt &= RBL & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL + LFH) & "#"
                Pm1 += Pitch(RBM)
                '右上付きの2を書き込む
                Pgt &= "²" & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL - LFH) & "#"
                Pgt &= " " & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL) & "#"
                Pgt &= " " & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL + LFH) & "#"
                ' Unlike the R( pattern, x simply moves past the ², because no root bar has to be
                ' cleared.
                Pm1 += Pitch("²")

                Line = RLt
                If Not Line.Contains("/") Then Exit Do

            ElseIf Not Line.LastIndexOf("B(", RLoc) = -1 Then
                'パターン４　B(...)　丸括弧の中に分数を含む式がある場合
                SLoc = Line.LastIndexOf("B(", RLoc)
                ' The inner text ends at the first ')' after the '/'. Inner is then cut to the
                ' part between the parentheses.
                LLoc = Line.IndexOf(")", RLoc)
                Dim Inner As String = Line.Substring(SLoc + 1, LLoc - SLoc)
                Inner = Inner.Substring(1, Inner.Length - 2)
                Lft = Line.Substring(0, SLoc)
                RLt = Line.Substring(LLoc + 1)
                ' Text before the construct may still hold r{...} roots, which need the
                ' root-drawing helper.
                If Lft.Contains("r") Then
                    Pgt &= InsertDataInLineContainingRoot(Lft, xCol_Sp, Pm1, YL)
                Else
                    Pgt &= InsertBasicData(Lft, xCol_Sp, Pm1, YL)
                End If
                '左丸括弧を3行に分けて書き込む
                Pgt &= LBU & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL - LFH) & "#"
                Pgt &= LBM & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL) & "#"
                Pgt &= LBL & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL + LFH) & "#"
                Pm1 += Pitch(LBM)
                Dim NewPm1 As Single = Pm1
                ' The recursive call lays the inner expression out from Pm0 using the same YL and
                ' its own colour, starting as black. It can also update EqSpPitch.
                Dim InnerData As String = InsertData(Inner) '括弧の中の式を先に処理する
                Dim Pieces() As String = InnerData.Split("#"c)
                Dim Idx As Integer = 0
                '括弧の中の式のx座標を左丸括弧の後ろに移動する
                For SLoc = 0 To Pieces.Length - 1
                    Dim Items() As String = Pieces(SLoc).Split("@"c)
                    Pieces(SLoc) = Items(0) & "@" & Items(1) & "@" & Items(2) & "@" & CStr(CSng(Items(3)) - Pm0 + NewPm1) & "@" & Items(4) & "#"
                Next
                For Each aPiece As String In Pieces
                    Pgt &= aPiece
                Next
                Dim Terms() As String = Inner.Split(New Char() {"+"c, "-"c})
                ' The last term is found by splitting on '+' and '-'. If it is a fraction, the
                ' parenthesis goes after the last RBar; otherwise it goes after the last item's
                ' own width.
                If Terms(Terms.Length - 1).Contains("/") Then
                    '最後の項が分数なら、分数の横線の右端の後ろに右丸括弧を置く
                    Idx = Array.FindLastIndex(Pieces, Function(s As String) s.Contains(RBar))
                    Dim LastItems() As String = Pieces(Idx).Split("@"c)
                    Pm1 = CSng(LastItems(3)) + Pitch(RBar)
                Else
                    Dim LastItems() As String = Pieces.Last().Split("@"c)
                    Pm1 = CSng(LastItems(3)) + Pitch(LastItems(0))
                End If
                '右丸括弧を3行に分けて書き込む
                Pgt &= RBU & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL - LFH) & "#"
                Pgt &= RBM & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL) & "#"
                Pgt &= RBL & "@" & MyF & "@" & xCol_Sp & "@" & CStr(Pm1) & "@" & CStr(YL + LFH) & "#"
                Pm1 += Pitch(RBM)
                Line = RLt

            ElseIf Not Line.LastIndexOf("[", RLoc) = -1 Then
                'パターン５　[x/y]
                SLoc = Line.LastIndexOf("[", RLoc)
                LLoc = Line.IndexOf("]", RLoc)
                MidPart = Line.Substring(SLoc, LLoc - SLoc + 1)
                Lft = Line.Substring(0, SLoc)
                RLt = Line.Substring(LLoc + 1)

                If Lft.Contains("r") Then
                    Pgt &= InsertDataInLineContainingRoot(Lft, xCol_Sp, Pm1, YL)
                Else
                    Pgt &= InsertBasicData(Lft, xCol_Sp, Pm1, YL)
                End If

                Dim NewPm1 As Single = Pm1
                Dim Ln1 As Integer = MidPart.IndexOf("[")
                Dim Ln2 As Integer = MidPart.IndexOf("/")
                Dim LnX As String = MidPart.Substring(Ln1 + 1, Ln2 - Ln1 - 1)
                Dim LnXr As String = LnX
                ' Colour characters and braces take no width, so they are left out of the count.
                ' For example, a red 'r{2}' counts as two characters.
                Dim rC As New Regex("[ðñòóôõ{}]") '色指定文字と波括弧を取り除いて文字数を数える
                LnXr = rC.Replace(LnX, "")
                Ln1 = MidPart.IndexOf("/", Ln1)
                Ln2 = MidPart.IndexOf("]", Ln1)
                Dim LnY As String = MidPart.Substring(Ln1 + 1, Ln2 - Ln1 - 1)
                Dim LnYr As String = LnY
                LnYr = rC.Replace(LnY, "")

                'LnXr,LnYrの最大文字数で分数の横線LnRを作成する
                Dim LnR As String = MBar.PadRight(Math.Max(LnXr.Length, LnYr.Length), CChar(MBar))
                LnR = LBar & LnR & RBar

                'FractionXLocationは分子、分母の書き始めのx座標の移動量 {x,y} を返してくる
                Dim Spitch As Single() = FractionXLocation(MidPart)
                '分子を書き込む
                Pm1 = NewPm1 + Spitch(0)
                If LnX.Contains("r") Then
                    Pgt &= InsertDataInLineContainingRoot(LnX, xCol_Sp, Pm1, YL - LFH)
                Else
                    Pgt &= InsertBasicData(LnX, xCol_Sp, Pm1, YL - LFH)
                End If
                Dim Com_Str As String = ""
                If LnXr.Length > LnYr.Length Then
                    Com_Str = LnXr
                Else
                    Com_Str = LnYr
                End If

                Com_Str = " " & Com_Str & " " '前後に空白文字を1つ加える
                Pm1 = NewPm1
                Dim Cnt1 As Integer = 0
                Dim NewPm11 As Single
                For Each ch As String In LnR '分数の横線を書き込む
                    Pgt &= ch & "@"
                    Fonty = MyF
                    Pgt &= Fonty & "@"
                    Pgt &= xCol_Sp & "@"
                    Pgt &= Pm1.ToString & "@"
                    Pgt &= YL.ToString & "#"
                    Dim Sub_Str As String = Com_Str.Substring(Cnt1, 1)
                    ' An 'r' in the padded text advances by the root glyph plus one bar piece,
                    ' less one digit width, rather than by the width of a letter.
                    If Sub_Str = "r" Then
                        Pm1 += (Pitch(Rt) + Pitch(RtBar)) - Pitch("1")
                    Else
                        Pm1 += Pitch(Sub_Str)
                    End If
                    Cnt1 += 1
                Next
                ' Drawing resumes after the bar's end, which is at least as far right as both the
                ' numerator and the denominator.
                NewPm11 = Pm1

                '分母を書き込む
                Pm1 = NewPm1 + Spitch(1)
                If LnY.Contains("r") Then
                    Pgt &= InsertDataInLineContainingRoot(LnY, xCol_Sp, Pm1, YL + LFH)
                Else
                    Pgt &= InsertBasicData(LnY, xCol_Sp, Pm1, YL + LFH)
                End If

                Pm1 = NewPm11

                Line = RLt
                If Not Line.Contains("/") Then Exit Do
            End If
        Loop
        ' Whatever follows the last construct, or the whole line if it had no '/', is drawn on the
        ' middle row.
        If Line.Contains("r") Then
            Pgt &= InsertDataInLineContainingRoot(Line, xCol_Sp, Pm1, YL)
        Else
            Pgt &= InsertBasicData(Line, xCol_Sp, Pm1, YL)
        End If

        ' Dropping the final '#' means a split by '#' gives no empty piece. Pgt must not be empty
        ' here, so each row needs at least one drawn character.
        Pgt = Pgt.Substring(0, Pgt.Length - 1)

        If Pgt.Contains("=") Then '＝記号が含まれる場合、EqSpPitchに＝までの幅をセットする
            Dim Pieces() As String = Pgt.Split("#"c)
            ' The first item containing '=' gives the x, and subtracting Pm0 turns it into the
            ' width before it. For example, '=' at x 27.5 sets EqSpPitch to 17.5.
            SLoc = Array.FindIndex(Pieces, Function(s As String) s.Contains("="))
            Dim Data_Str() As String = Pieces(SLoc).Split("@"c)
            EqSpPitch = CSng(Data_Str(3)) - Pm0
        End If
        Return Pgt
    End Function


    ''' <summary>
    ''' Col and xL are ByRef. A colour character changes the caller's colour for what follows, and
    ''' xL ends just past the last character drawn.
    ''' </summary>
    Private Function InsertBasicData(ByVal Line As String, ByRef Col As String, ByRef xL As Single, ByVal YL As Single) As String
        Dim Temp_Str As String = ""
        Dim aFont As String = ""

        For Each aStr As String In Line
            Dim s As String = SelectColor(aStr)
            Dim NotTarget() As String = {Blk, Gry, Blu, Red, Grn, Yel}
            ' SelectColor returns its argument, so this compares the character itself with the six
            ' colour characters.
            If NotTarget.Any(Function(t As String) t = s) Then
                Col = s
            Else
                If aStr = EqSp Then
                    Temp_Str &= " " & "@"
                Else
                    Temp_Str &= aStr & "@"
                End If
                If AscW(aStr) > 255 Then
                    aFont = MeF
                Else
                    aFont = MyF
                End If
                Temp_Str &= aFont & "@"
                Temp_Str &= Col & "@"
                Temp_Str &= xL.ToString & "@"
                Temp_Str &= YL.ToString & "#"
                xL += Pitch(aStr)
            End If
        Next

        Return Temp_Str
    End Function

    '分子、分母の書き始めのx座標の移動量を返す
    Private Function FractionXLocation(ByVal Fraction As String) As Single()
        Dim SplitLoc As Integer = Fraction.IndexOf("/")
        ' Fraction must be '[x/y]' with '[' first, because the numerator is read from index 1.
        Dim data_x As String = Fraction.Substring(1, SplitLoc - 1)
        Dim RBLoc As Integer = Fraction.IndexOf("]", SplitLoc)
        Dim data_y As String = Fraction.Substring(SplitLoc + 1, RBLoc - SplitLoc - 1)

        Dim x As Single = 0
        For Each asC As String In data_x
            If asC = "r" Then
                x += Pitch(Rt)
            ElseIf asC = "{" OrElse asC = "}" Then
                x += 0
            Else
                x += Pitch(asC)
            End If
        Next

        Dim y As Single = 0
        For Each asC As String In data_y
            If asC = "r" Then
                y += Pitch(Rt)
            ElseIf asC = "{" OrElse asC = "}" Then
                y += 0
            Else
                y += Pitch(asC)
            End If
        Next
        ' Example: a numerator 20 wide and a denominator 10 wide give Max 40 and offsets 10 and
        ' 15. The extra 20 matches the two 10-wide spaces that pad the bar.
        Dim Max As Single = Math.Max(x, y) + 20

        Dim L1 As Single = (Max - x) / 2
        Dim L2 As Single = (Max - y) / 2
        Return {L1, L2}
    End Function

    ''' <summary>
    ''' Each r{...} is drawn as: the text before it, then Rt, then one RtBar per inner character
    ''' spaced by those characters' widths, then the inner characters from just after Rt. Example:
    ''' '2r{3}+1' gives '2', Rt, one RtBar, '3', then '+1' after the loop.
    ''' </summary>
    Private Function InsertDataInLineContainingRoot(ByVal Line As String, ByRef Col As String, ByRef xL As Single, ByVal YL As Single) As String
        Dim Temp_Str As String = ""
        Dim RLoc As Integer
        Dim LLoc As Integer

        RLoc = 0
        Do Until Line.IndexOf("r", RLoc) = -1
            RLoc = Line.IndexOf("r", RLoc)
            Dim LPart As String = ""
            Dim MPart As String = ""
            Dim RPart As String = ""
            ' Only an 'r' followed by '{' yields a root. Otherwise the parts stay empty.
            If Line.Substring(RLoc + 1, 1) = "{" Then  'r{...}　の形の場合

                LLoc = Line.IndexOf("}", RLoc)
                If RLoc = 0 Then
                    LPart = ""
                Else
                    LPart = Line.Substring(0, RLoc)
                End If
                Dim TPart As String = Line.Substring(RLoc, LLoc - RLoc + 1)
                MPart = TPart.Substring(2, TPart.Length - 3)
                If LLoc = Line.Length - 1 Then
                    RPart = ""
                Else
                    RPart = Line.Substring(LLoc + 1)
                End If
            End If
            Temp_Str &= InsertBasicData(LPart, Col, xL, YL)  'r{...}の前の文字列を書き込む
            Temp_Str &= Rt & "@" & MyF & "@" & Col & "@" & xL.ToString & "@" & YL.ToString & "#" 'Col色で根号を書き込む
            xL += Pitch(Rt)
            Dim NewforPm11 As Single = xL '根号の次の座標を記録する
            For RLoc = 0 To MPart.Length - 1 '根号の中の文字の数だけ根号の横棒を書き込む
                Dim [aS] As String = MPart.Substring(RLoc, 1)
                Temp_Str &= RtBar & "@" & MyF & "@" & Col & "@" & xL.ToString & "@" & YL.ToString & "#"
                xL += Pitch([aS])
            Next
            ' The final x uses a bar piece's width in place of the last inner character's, so the
            ' following text starts after the bar.
            Dim NewforPm12 As Single = xL + (Pitch(RtBar) - Pitch(MPart.Substring(MPart.Length - 1, 1)))
            xL = NewforPm11
            Temp_Str &= InsertBasicData(MPart, Col, xL, YL) 'ルートの中身MPartを書き込む
            xL = NewforPm12
            Line = RPart
            If Not RPart.Contains("r") Then
                Exit Do
            End If
            RLoc = 1
        Loop
        ' Text after the last root is drawn in the current colour and continues from xL.
        If Not Line = "" Then
            Temp_Str &= InsertBasicData(Line, Col, xL, YL)
        End If
        Return Temp_Str
    End Function

    Private Function SelectColor(ByVal aString As String) As String
        '当該文字列が色指定文字であれば、その色指定文字を返す
        Dim rStr As String
        ' Each case returns the character it matched, and Case Else returns the input, so the
        ' result always equals aString.
        Select Case aString
            Case Blk
                rStr = Blk
            Case Gry
                rStr = Gry
            Case Blu
                rStr = Blu
            Case Red
                rStr = Red
            Case Grn
                rStr = Grn
            Case Else
                rStr = aString
        End Select
        Return rStr
    End Function

    Private Function Pitch(ByVal Ltr As String) As Single
        ' Colour characters, EqSpClear and braces take no width. '&' takes the stored '=' offset,
        ' and a space is fixed at 10.
        Select Case Ltr
            Case ""
                Return 0

            Case Blk, Gry, Blu, Red, Grn, Yel, EqSpClear, "{", "}"
                Return 0

            Case "&"
                Return EqSpPitch

            Case " "
                Return 10
        End Select

        Dim aFont As Font
        ' Characters above code 256 are measured in Meiryo at size 10; the rest use the font
        ' loaded from BaseFontName at size 12.5. Each call loads the font and creates a new Bitmap
        ' and Graphics.
        If AscW(Ltr) > 256 Then
            aFont = New Font("メイリオ", 10)
        Else
            Dim myFontCollection As New Drawing.Text.PrivateFontCollection()
            '指定したパスのフォントをPrivateFontに追加する
            myFontCollection.AddFontFile(Application.StartupPath + "\Parts\" + BaseFontName)
            aFont = New Font(myFontCollection.Families(0).Name, 12.5F)
        End If
        ' Measuring needs a Bitmap the size of Box, so the box must have non-zero
        ' width and height whenever rows are built.
        Dim bmp As New Bitmap(Box.Width, Box.Height)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim sf As New StringFormat(StringFormat.GenericTypographic)
        '最大描画幅として十分に大きい数値を指定
        Dim maxwidth As Integer = 1000
        Dim size As SizeF
        size = g.MeasureString(Ltr, aFont, maxwidth, sf)
        Dim rVal As Single
        rVal = size.Width

        ' The width is rounded to one decimal. CInt rounds to nearest with ties to even, e.g. 7.46
        ' gives 74.6, then 75, then 7.5, while 7.25 gives 72.5, then 72, then 7.2.
        rVal = 10 * rVal
        Dim b_rVal As Integer = CInt(rVal) '四捨五入を行う
        rVal = b_rVal / 10.0F

        Return rVal
    End Function

#End Region
End Class
