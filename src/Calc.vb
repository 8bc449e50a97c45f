' Produces step-by-step worked solutions for square-root exercises, held as strings in which "r"
' followed by digits is a square root, a number before it is its coefficient, "/" marks a fraction
' and "|" a division. The constructor hands a problem type and expression to Main, which runs one
' of ten solvers. The solvers append to three lists that callers read afterwards: Msg for display
' lines, RightAns for the expected expression after each step closed by "end", and Advice for the
' hint of each step. Shared helpers do the arithmetic on these strings: RTakeApart splits an
' expression into signed terms, RMlt and RAdd multiply and add terms, and RMake tidies the text
' for display. Some solvers call another solver on an intermediate result and then blank the
' header line that call added, so the nested steps read as part of one solution.
Imports System.Text.RegularExpressions

''' <summary>
''' An instance handles one problem: all computation runs inside the constructor, and the three
''' lists are only read after it returns.
''' </summary>
Public Class Calc
    ''' <summary>
    ''' Display lines: the question first (for type 1 the raw input), usually an empty string before
    ''' each later step, and a closing line that starts with "答 " followed by the answer.
    ''' </summary>
    Private Msg As New List(Of String)
    ''' <summary>
    ''' Expected expression after each step, in step order; the literal "end" is appended right
    ''' after the answer line is added to Msg.
    ''' </summary>
    Private RightAns As New List(Of String)
    ''' <summary>
    ''' Hint text; a step's hint is added just before its expected expression. Lines inside one hint
    ''' are joined with vbCr.
    ''' </summary>
    Private Advice As New List(Of String)
    ''' <summary>
    ''' Written right after vbCr at the start of a continuation line of a worked example inside the
    ''' Advice text.
    ''' </summary>
    Private Const EqSp As String = "&"
    ''' <summary>
    ''' Single-character markers; the Advice strings below contain these same characters written
    ''' directly, placed before and after parts of an example.
    ''' </summary>
    Private Const Blk As String = "ð"
    Private Const Gry As String = "ñ"
    Private Const Blu As String = "ò"
    Private Const Red As String = "ó"
    Private Const Grn As String = "ô"
    Private Const Yel As String = "õ"

    ''' <summary>
    ''' Type picks the solver, 1 to 10, and Fm is the problem expression; any other Type leaves all
    ''' three lists empty.
    ''' </summary>
    Public Sub New(ByVal Type As Integer, ByVal Fm As String)
        Main(Type, Fm)
    End Sub

    ''' <summary>
    ''' Returns the list object itself, not a copy, so a caller that changes it changes what this
    ''' instance holds; the same holds for the other two getters.
    ''' </summary>
    Public Function ResultMsg() As List(Of String)
        Return Msg
    End Function

    Public Function ResultRightAns() As List(Of String)
        Return RightAns
    End Function

    Public Function ResultAdvice() As List(Of String)
        Return Advice
    End Function

    ''' <summary>
    ''' Runs once per instance, from the constructor. A solver normally ends with the "答 " line in
    ''' Msg and "end" in RightAns, or leaves that to a nested solver it calls.
    ''' </summary>
    Private Sub Main(ByVal Type As Integer, ByVal Fm As String)
        Select Case Type
            Case 1 'Typeによって呼び出されるSolveの種類が異なります。
                Solve1(Fm)
            Case 2
                Solve2(Fm)
            Case 3
                Solve3(Fm)
            Case 4
                Solve4(Fm)
            Case 5
                Solve5(Fm)
            Case 6
                Solve6(Fm)
            Case 7
                Solve7(Fm)
            Case 8
                Solve8(Fm)
            Case 9
                Solve9(Fm)
            Case 10
                Solve10(Fm)
        End Select
    End Sub

    'Fmの形でCalcを初めて呼び出した時に、実行される箇所です。
    Private Sub Solve1(ByVal Fm As String)
        ' Type 1 shows the raw input as the question line, with no instruction header, and picks
        ' one of four question kinds by the instruction phrase it contains; a string with none of
        ' them leaves only this line.
        Msg.Add(Fm)

        '問題の入力するときに何を書けば良いかわかるように？設定する「平方根をいいなさい」などのワードです。
        '分数のときは「/」小数のときは「.」を入れるようにしています。
        If True = Fm.Contains("平方根をいいなさい。") Then
            ' Keeping only digits, "/" and "." reduces the question to its number, such as "4/9"
            ' or "0.25"; the branches below tell fractions and decimals apart by those characters.
            Dim NoSym As String : Dim Ptn As Regex = New Regex("[^0-9/.]") : NoSym = Ptn.Replace(Fm, "") 'Fm(入力された問題の文字列)に記号のないもの。
            Dim Ans As String
            If True = NoSym.Contains("/") Then '平方根をいいなさい。の際に問題に分数。の場合は出力。
                ' Numerator and denominator are rooted separately: "4/9" gives Sqrt1 = "2" and
                ' Sqrt2 = "3", so Ans = "\2/3". The "\" prefix is the notation the hint text uses
                ' for the positive and negative root written together.
                Dim i As Integer = NoSym.IndexOf("/")
                Dim Num1 As String = NoSym.Substring(0, i)
                Dim Num2 As String = NoSym.Substring(i + 1)
                Dim Sqrt1 As String = CStr(Math.Sqrt(CInt(Num1)))
                Dim Sqrt2 As String = CStr(Math.Sqrt(CInt(Num2)))
                Ans = "\" & Sqrt1 & "/" & Sqrt2
                Advice.Add("例えば、２乗して4/9になる数が4/9の平方根です。" & vbCr & "2/3と-2/3ですが、あわせて\2/3と書きます。")
            ElseIf True = NoSym.Contains(".") Then '平方根をいいなさい。の際に問題が小数。の場合は出力。
                ' Scaling by 100 makes a two-place decimal an integer for Math.Sqrt, and dividing
                ' the root by 10 undoes it: 0.25 becomes 25, then 5, then 0.5, so Ans = "\0.5".
                ' CInt is applied to the scaled value and to its root, so both are whole numbers.
                Ans = CStr(100 * CSng(NoSym))
                Ans = CStr(Math.Sqrt(CInt(Ans)))
                Ans = CStr(CInt(Ans) / 10)
                Ans = "\" & Ans
                Advice.Add("例えば、２乗して0.25になる数が0.25の平方根です。" & vbCr & "0.5と-0.5ですが、あわせて\0.5と書きます。")
            Else
                Ans = "\" & CStr(Math.Sqrt(CInt(NoSym)))
                Advice.Add("例えば、２乗して64になる数が64の平方根です。" & vbCr & "8と-8ですが、あわせて\8と書きます。")
            End If
            ' One expected answer followed by "end" lines up with the question line and the answer
            ' line in Msg.
            RightAns.Add(Ans)
            Msg.Add("答 " & Ans)
            Advice.Add("") 'Adviceの数とMsgの数を合わせるために空のAdviceを入れる。
            RightAns.Add("end")
        ElseIf True = Fm.Contains("根号を使って表しなさい。") Then
            ' Here the answer only wraps the number in radical notation: a fraction goes inside
            ' "r[...]" so the whole fraction is under one root, "\r[2/5]", while integers and
            ' decimals follow "r" directly, "\r5" or "\r0.5".
            Dim NoSym As String : Dim Ptn As Regex = New Regex("[^0-9/.]") : NoSym = Ptn.Replace(Fm, "")
            Dim Ans As String
            If True = NoSym.Contains("/") Then
                Ans = "\r[" & NoSym & "]"
                Advice.Add("2/5の平方根はr[2/5]と-r[2/5]ですが、あわせて\r[2/5]と書きます。")
            ElseIf True = NoSym.Contains(".") Then
                Ans = "\r" & NoSym
                Advice.Add("0.5の平方根はr0.5と-r0.5ですが、あわせて\r0.5と書きます。")
            Else
                Ans = "\r" & NoSym
                Advice.Add("5の平方根はr5と-r5ですが、あわせて\r5と書きます。")
            End If
            RightAns.Add(Ans) : Msg.Add("答 " & Ans) : Advice.Add("") : RightAns.Add("end")
        ElseIf True = Fm.Contains("根号を使わずに表しなさい。") Then
            ' This filter also keeps "r", parentheses, "²", square brackets and "-", so the
            ' radical form and any leading minus survive for the branches below.
            Dim NoSym As String : Dim Ptn As Regex = New Regex("[^0-9r()²\[\]/.-]") : NoSym = Ptn.Replace(Fm, "")
            Dim Ans As String : Dim Sym As String = "" '符号

            If True = NoSym.Contains("/") Then
                Ans = NoSym
                ' A leading "-" is moved into Sym before the radical marks are removed: "-r[4/9]"
                ' gives Sym = "-" and "4/9", whose roots 2 and 3 give "-2/3".
                If True = Ans.StartsWith("-") Then Sym = "-" : Ans = Ans.Substring(1)
                Ptn = New Regex("[r\[\]]") : Ans = Ptn.Replace(Ans, "")
                Dim i As Integer = Ans.IndexOf("/")
                Dim Num1 As String = Ans.Substring(0, i)
                Dim Num2 As String = Ans.Substring(i + 1)
                Dim Sqrt1 As String = CStr(Math.Sqrt(CInt(Num1)))
                Dim Sqrt2 As String = CStr(Math.Sqrt(CInt(Num2)))
                Ans = Sym & Sqrt1 & "/" & Sqrt2

                Advice.Add("分子、分母の平方根をみつけます。")
            ElseIf True = NoSym.Contains(".") Then
                Ptn = New Regex("[r]") : Ans = Ptn.Replace(NoSym, "")
                If True = Ans.StartsWith("-") Then Sym = "-" : Ans = Ans.Substring(1)
                ' Same decimal scaling as above, with the sign handled separately: "-r0.49" gives
                ' Sym = "-", then 49, root 7, and 7 / 10 = 0.7, so Ans = "-0.7".
                Ans = Ans.Replace("r", "") : Ans = CStr(100 * CSng(Ans)) : Ans = CStr(Math.Sqrt(CInt(Ans))) : Ans = CStr(CInt(Ans) / 10) : Ans = Sym & Ans
                Advice.Add("小数点の位置に注意してください。")
            ElseIf True = NoSym.Contains("(") Then
                Ans = NoSym
                If True = NoSym.StartsWith("-") Then Sym = "-" : Ans = NoSym.Substring(1)
                ' Removing r, brackets, parentheses, "²" and every "-" leaves only the number
                ' under the root, so "r(-5)²" answers "5"; only a "-" in front of the whole
                ' expression sets Sym, as in "-r(-5)²" giving "-5".
                Ptn = New Regex("[r\[\]()²-]") : Ans = Ptn.Replace(Ans, "") : Ans = Sym & CStr(CInt(Ans))
                Advice.Add("符号に注意してください。")
            Else
                Ans = NoSym
                If True = NoSym.StartsWith("-") Then Sym = "-" : Ans = NoSym.Substring(1)
                ' A plain radical: "-r49" gives Sym = "-", then 49 and root 7, so Ans = "-7".
                Ptn = New Regex("[r]") : Ans = Ptn.Replace(Ans, "") : Ans = Sym & CStr(Math.Sqrt(CInt(Ans)))
                ' InRoot reads the digits after the first "r" and ignores the sign, so the hint
                ' names 49 for "-r49".
                NoSym = CStr(InRoot(NoSym))
                Advice.Add("２乗して" & NoSym & "になる数をみつけます。")
            End If
            RightAns.Add(Ans) : Msg.Add("答 " & Ans) : Advice.Add("") : RightAns.Add("end")
        ElseIf True = Fm.Contains("求めなさい。") Then
            ' The first filter keeps signs, parentheses, digits, "r" and "²"; the second drops all
            ' of those except the digits, so "(-r5)²" answers "5". "²" is a separate character,
            ' not a digit, so it never joins the number.
            Dim Ptn As Regex = New Regex("[^-()0-9r²]") : Dim NoSym As String = Ptn.Replace(Fm, "")
            Ptn = New Regex("[-()r²]") : Dim Ans As String = Ptn.Replace(NoSym, "")
            Advice.Add("根号をふくむ平方根の２乗は根号内の数になります。")
            RightAns.Add(Ans) : Msg.Add("答 " & Ans) : Advice.Add("") : RightAns.Add("end")
        End If
    End Sub

    '根号の積と商。
    Private Sub Solve2(ByVal Fm As String)
        Msg.Add("次の計算をしなさい。" & vbCr & Space(3) & Fm)
        ' A "*" selects the product; any other input is split on "|" as a quotient.
        If True = Fm.Contains("*") Then '根号の積。
            ' The loop runs for indexes 0 and 1 only; a parenthesised factor loses its first and
            ' last character, so "(-r3)" becomes "-r3" before the sign test below.
            Dim Num As String() = Fm.Split("*"c) : Dim i As Integer = 0
            Do
                If True = Num(i).Contains("(") Then Num(i) = Num(i).Substring(1, Num(i).Length - 2)
                i += 1
            Loop Until 1 < i
            Dim Sym As String
            ' A "-" in exactly one factor makes the result negative. The radicands are read
            ' without signs.
            If 1 = Num.Count(Function(s) s.Contains("-")) Then Sym = "-" Else Sym = ""
            ' InRoot reads only the digits after "r", so a coefficient in front of a root is not
            ' used: "r3*r2" gives Root = 6 and the step "r6".
            Dim N1 As Integer = InRoot(Num(0)) : Dim N2 As Integer = InRoot(Num(1)) : Dim Root As Integer = N1 * N2
            Fm = Sym & r(Root) : Advice.Add("平方根の積  r[a]*r[b]=r[a*b]" & vbCr & "例  r3*r2=r[3*2]" & vbCr & EqSp & "=r6") : RightAns.Add(Fm)
            ' A square product gets a second step: "r2*r8" gives r16 and then CInt(Math.Sqrt(16))
            ' = 4. The empty Msg line is the display line for that extra step.
            If True = IsSquareNumber(Root) Then
                Msg.Add("") : Advice.Add("根号の中が平方数になっているので根号が取れます。" & vbCr & "例  r4=r[2²]" & vbCr & EqSp & "=2")
                Fm = Sym & n(CInt(Math.Sqrt(Root))) : RightAns.Add(Fm)
            End If
            Msg.Add("答 " & Fm) : RightAns.Add("end")
        Else '根号の商。
            Dim Num As String() = Fm.Split("|"c) : Dim i As Integer = 0
            Do
                If True = Num(i).Contains("(") Then Num(i) = Num(i).Substring(1, Num(i).Length - 2)
                i += 1
            Loop Until 1 < i
            Dim Sym As String
            If 1 = Num.Count(Function(s) s.Contains("-")) Then Sym = "-" Else Sym = ""
            ' The quotient uses integer division, so Root is whole: "r6|r3" gives 2 and the step
            ' "r2".
            Dim N1 As Integer = InRoot(Num(0)) : Dim N2 As Integer = InRoot(Num(1)) : Dim Root As Integer = N1 \ N2
            Fm = Sym & r(Root) : Advice.Add("平方根の商  r[a]|r[b]=r[a|b]" & vbCr & "例  r6|r3=r[6|3]" & vbCr & EqSp & "=r2") : RightAns.Add(Fm)
            If True = IsSquareNumber(Root) Then
                Msg.Add("") : Advice.Add("根号の中が平方数になっているので根号が取れます。" & vbCr & "例  r4=r[2²]" & vbCr & EqSp & "=2")
                Fm = Sym & n(CInt(Math.Sqrt(Root))) : RightAns.Add(Fm)
            End If
            Msg.Add("答 " & Fm) : RightAns.Add("end")
        End If
    End Sub

    '平方根の変形、単項。
    Private Sub Solve3(ByVal Fm As String)
        Msg.Add("次の数の平方因数を根号の外に出しなさい。" & vbCr & Space(3) & Fm)
        ' GetSquareFactor gives the largest n whose square divides the radicand, and n3 is what
        ' stays under the root: "r72" gives N1 = 72, n2 = 6, n3 = 2, so the answer is "6r2"; "r36"
        ' gives n3 = 1, which r() renders as nothing, leaving "6".
        Dim N1 As Integer = InRoot(Fm) : Dim n2 As Integer = GetSquareFactor(N1) : Dim n3 As Integer = N1 \ (n2 * n2)
        Advice.Add("平方因数を根号の外に出す。" & vbCr & "例  r12=r[2²*3]" & vbCr & EqSp & "=2r3" & vbCr & "例  r72=r[2²*3²*2]" & vbCr & EqSp & "=r[(2*3)²*2]" &
                   vbCr & EqSp & "=r[6²*2]" & vbCr & EqSp & "=6r2")
        Fm = n(n2) & r(n3) : RightAns.Add(Fm)
        Msg.Add("答 " & Fm) : Advice.Add("") : RightAns.Add("end")
    End Sub

    '平方根の計算、同じ数をふくむもの。
    Private Sub Solve4(ByVal Fm As String)
        Msg.Add("次の計算をしなさい。" & vbCr & Space(3) & Fm)
        ' Each factor is read as a coefficient with OutRoot and a radicand with InRoot: "2r3*3r5"
        ' gives out1 = 2, Root1 = 3, Out2 = 3, Root2 = 5. The four tests below are checked in
        ' order, and an input that meets none of them adds only the question line.
        Dim Num As String() = Fm.Split("*"c)
        Dim Root1 As Integer = InRoot(Num(0)) : Dim Root2 As Integer = InRoot(Num(1))
        Dim out1 As Integer = OutRoot(Num(0)) : Dim Out2 As Integer = OutRoot(Num(1))

        ' First test: the radicands share a factor other than 1 that is not the smaller radicand
        ' itself, and neither has a square factor. "r6*r10" gives GCD 2, Root1 = 3, Root2 = 5, the
        ' step "r[2*3]*r[2*5]" and the answer "2r15".
        If True = (1 <> GCD(Root1, Root2) AndAlso GCD(Root1, Root2) <> Math.Min(Root1, Root2) AndAlso
                                                                                               False = IsSquareFactor(Root1) AndAlso False = IsSquareFactor(Root2)) Then
            '１以外に約数を持っていて、最大公約数が最小の数でなく、さらに根号内の数が平方因数を持っていない場合の処理です。
            Advice.Add("根号内の２数の最大公約数に着目し、次のようにします。" & vbCr & "例  r6*r10=r[ó2ð*3]*r[ó2ð*5]" &
                       vbCr & "※ 最大公約数を前に書いてください。")
            Dim N1 As Integer = GCD(Root1, Root2) : Root1 = Root1 \ N1 : Root2 = Root2 \ N1
            ' RMake turns "1r[2*3]*1r[2*5]" into "r[2*3]*r[2*5]" by removing the 1 at the start
            ' and the 1 after "*".
            Fm = RMake(n(out1) & "r[" & N1 & "*" & Root1 & "]" & "*" & n(Out2) & "r[" & N1 & "*" & Root2 & "]")
            RightAns.Add(Fm)
            Msg.Add("") : Advice.Add("最大公約数が根号の外に出て、残りの数の積が根号の中になります。" & vbCr & "例  r[2*3]*r[2*5]=r[2*3*2*5]" &
                                     vbCr & EqSp & "=r[2²*15]" & vbCr & EqSp & "=2r15")
            ' The shared factor appears twice under the root, so it leaves the root once: 1 * 1 *
            ' 2 outside and 3 * 5 inside give "2r15".
            Fm = n(out1 * Out2 * N1) & r(Root1 * Root2) : RightAns.Add(Fm)
            Msg.Add("答 " & Fm) : RightAns.Add("end")
        ElseIf True = (False = (out1 = 1 OrElse Out2 = 1)) Then
            '根号内の数が互いに素かつどちらの無理数にも有理数の項がある場合の処理です。
            Advice.Add("根号内の２数は互いに素なので、有理数部分の積と根号内の積を求めます。" & vbCrLf & "例  2r3*3r5=6r15" & vbCr &
                       "※ 互いに素…１以外に約数を持たない")
            ' Reached when the first test fails and neither coefficient is 1; the condition does
            ' not look at the radicands. Coefficients and radicands multiply separately: "2r3*3r5"
            ' gives "6r15".
            Fm = n(out1 * Out2) & r(Root1 * Root2) : RightAns.Add(Fm) : Msg.Add("答 " & Fm) : RightAns.Add("end")
        ElseIf True = ((GCD(Root1, Root2) = 1) AndAlso ((True = IsSquareFactor(Root1) AndAlso False = IsSquareFactor(Root2)) OrElse
                                                (False = IsSquareFactor(Root1) AndAlso True = IsSquareFactor(Root2)))) Then
            ' Third test: radicands with GCD 1 where exactly one has a square factor. "r12*r5"
            ' gives n1 = GetSquareFactor(12) = 2 and n2 = 3, the step "2r3*r5" and the answer
            ' n(1*1*2) & r(3*5) = "2r15".
            If True = IsSquareFactor(Root1) Then
                '根号内の数は互いに素だが、どちらか一方を見ても、根号内の数が平方因数をふくんでいる場合は出力の仕方が異なります。
                'まずは先頭にある無理数が平方因数をふくんでいる場合です。
                Advice.Add("先頭の無理数の平方因数を外に出します。" & vbCr & "例  ór12ð*r5=ór[2²*3]ð*r5" & vbCr & EqSp & "=ó2r3ð*r5")
                Dim n1 As Integer = GetSquareFactor(Root1)
                Dim n2 As Integer = Root1 \ (n1 * n1)
                Fm = RMake(n(out1 * n1) & r(n2) & "*" & n(Out2) & r(Root2)) : RightAns.Add(Fm)
                Msg.Add("") : Advice.Add("根号内の数を計算します。" & vbCr & "例  2r3*r5=2r15")
                Fm = n(out1 * Out2 * n1) & r(n2 * Root2) : RightAns.Add(Fm) : Msg.Add("答 " & Fm) : RightAns.Add("end")
            Else
                '今度は後方にある無理数が平方因数をふくんでいる場合です。
                Advice.Add("後方の無理数の平方因数を外に出します。" & vbCr & "例  r5*ór12ð=r5*ór[2²*3]ð" & vbCr & EqSp & "=r5*ó2r3")
                ' Mirror case with the square factor in the second radicand: "r5*r12" gives the
                ' step "r5*2r3" and the answer "2r15".
                Dim n1 As Integer = GetSquareFactor(Root2)
                Dim n2 As Integer = Root2 \ (n1 * n1)
                Fm = RMake(n(out1) & r(Root1) & "*" & n(Out2 * n1) & r(n2)) : RightAns.Add(Fm)
                Msg.Add("") : Advice.Add("根号内の数を計算します。" & vbCr & "例  r5*2r3=2r15")
                Fm = n(out1 * Out2 * n1) & r(Root1 * n2) : RightAns.Add(Fm) : Msg.Add("答 " & Fm) : RightAns.Add("end")
            End If
        ElseIf True = ((GCD(Root1, Root2) = Math.Min(Root1, Root2) AndAlso (False = IsSquareNumber(Root1 * Root2))) AndAlso (False = IsSquareFactor(Root1) AndAlso
                                                                                                                     False = IsSquareFactor(Root2))) Then
            '後方の無理数内の数が先頭の無理数内の数の倍数かつ根号内の数が共に平方数でなく平方因数もふくまないときの処理です。
            If Root1 < Root2 Then
                ' Fourth test: the GCD equals the smaller radicand, so one radicand divides the
                ' other; the product must not be square and neither radicand has a square factor.
                ' "r2*r6" gives n2 = 3, the step "r2*r[2*3]" and the answer n(1*1*2) & r(3) =
                ' "2r3".
                Advice.Add("後方の無理数の、根号内の数が先頭の無理数の、根号内の数の倍数になっていることに着目し、次のようにします。" &
                           vbCr & "例  r2*r6=r2*r[2*3]")
                Dim n1 As Integer = Root1 : Dim n2 As Integer = Root2 \ Root1
                Fm = RMake(n(out1) & r(Root1) & "*" & n(Out2) & "r[" & n1 & "*" & n2 & "]") : RightAns.Add(Fm)
                Msg.Add("") : Advice.Add("無理数内の共通の数が外に、残りの数が根号内の数になります。" & vbCr & "例  r2*r[2*3]=r[2²*3]" & vbCr &
                EqSp & "=2r3")
                Fm = n(out1 * Out2 * Root1) & r(n2) : RightAns.Add(Fm) : Msg.Add("答 " & Fm) : RightAns.Add("end")
            Else
                Advice.Add("先頭の無理数の、根号内の数が後方の無理数の、根号内の数の倍数になっていることに着目し、次のようにします。" &
                           vbCr & "例  r6*r2=r[2*3]*r2")
                ' Root2 is the shared part here: "r6*r2" gives the step "r[2*3]*r2" and the same
                ' answer "2r3".
                Dim n1 As Integer = Root2 : Dim n2 As Integer = Root1 \ Root2
                Fm = RMake(n(out1) & "r[" & n1 & "*" & n2 & "]" & "*" & n(Out2) & "r" & Root2) : RightAns.Add(Fm)
                Msg.Add("") : Advice.Add("無理数内の共通の数が外に、残りの数が根号内の数になります。" & vbCr & "例  r[2*3]*r2=r[2²*3]" & vbCr &
                EqSp & "=2r3")
                Fm = n(out1 * Out2 * Root2) & r(n2) : RightAns.Add(Fm) : Msg.Add("答 " & Fm) : RightAns.Add("end")
            End If
        End If

    End Sub

    '末項処理及び分母の有理化。
    Private Sub Solve5(ByVal Fm As String)
        Msg.Add("次の数の分母を有理化しなさい。" & vbCr & Space(3) & Fm)
        ' The input is split at "/" into numerator i(0) and denominator i(1); a part without "r"
        ' has radicand 1 and a part starting with "r" has coefficient 1, so values of 1 tell which
        ' shape the fraction has.
        Dim i As String() = Fm.Split("/"c)
        Dim o1 As Integer = OutRoot(i(0)) : Dim o2 As Integer = OutRoot(i(1)) : Dim r1 As Integer = InRoot(i(0)) : Dim r2 As Integer = InRoot(i(1))
        ' The six tests below differ only in their hint text; all run Solve5MltDisplay and then
        ' Solve5Calc. Each requires r2 <> 1, so a denominator without a root adds no step before
        ' the reduction test.
        If True = (o1 <> 1 AndAlso r1 = 1 AndAlso o2 = 1 AndAlso r2 <> 1) Then
            Advice.Add("分母の無理数を、分母と分子にかけます。" & vbCr & "例  2/r3=[2ó*r3ð]/[r3ó*r3ð]")
            ' Solve5MltDisplay builds the multiplication step and Solve5Calc evaluates it; the
            ' empty Msg line is the display line for that second step.
            Fm = Solve5MltDisplay(Fm) : RightAns.Add(Fm) : Msg.Add("")
            Advice.Add("分子は「*」記号を省略、分母は無理数の２乗になります。" & vbCr & "例  [2*r3]/[r3*r3]=2r3/3")
            Fm = Solve5Calc(Fm) : RightAns.Add(Fm)
        ElseIf True = (o1 <> 1 AndAlso r1 = 1 AndAlso o2 <> 1 AndAlso r2 <> 1) Then
            ' 3 / (2* r5)
            Advice.Add("分母の無理数を、分母と分子にかけます。" & vbCr & "例  3/2r5=[3ó*r5ð]/[2r5ó*r5ð]")
            Fm = Solve5MltDisplay(Fm) : RightAns.Add(Fm) : Msg.Add("")
            Advice.Add("分子は「*」記号を省略、分母は無理数を２乗して根号の前の数にかけます。" & vbCr & "例  [3*r5]/[2r5*r5]=3r5/10")
            Fm = Solve5Calc(Fm) : RightAns.Add(Fm)
        ElseIf True = (o1 = 1 AndAlso r1 <> 1 AndAlso o2 = 1 AndAlso r2 <> 1) Then
            Advice.Add("分母の無理数を、分母と分子にかけます。" & vbCr & "例  r2/r3=[r2ó*r3ð]/[r3ó*r3ð]")
            Fm = Solve5MltDisplay(Fm) : RightAns.Add(Fm) : Msg.Add("")
            Advice.Add("分子は平方根の乗法で計算し、分母は無理数を２乗します。" & vbCr & "例  [r2*r3]/[r3*r3]=r6/3" & vbCr & "例  [r2*r6]/[r6*r6]=2r3/6")
            Fm = Solve5Calc(Fm) : RightAns.Add(Fm)
        ElseIf True = (o1 = 1 AndAlso r1 <> 1 AndAlso o2 <> 1 AndAlso r2 <> 1) Then
            ' r5 / (2 * r3)
            Advice.Add("分母の無理数を、分母と分子にかけます。" & vbCr & "例  r5/2r3=[r5ó*r3ð]/[2r3ó*r3ð]")
            Fm = Solve5MltDisplay(Fm) : RightAns.Add(Fm) : Msg.Add("")
            Advice.Add("分子は平方根の乗法で計算し、分母は無理数を２乗して根号の前の数にかけます。" & vbCr & "例  [r5*r3]/[2r3*r3]=r15/6" & vbCr &
                       "例  [r6*r3]/[2r3*r3]=3r2/6")
            Fm = Solve5Calc(Fm) : RightAns.Add(Fm)
        ElseIf True = (o1 <> 1 AndAlso r1 <> 1 AndAlso o2 = 1 AndAlso r2 <> 1) Then
            ' (4 * r2) / (r3)
            Advice.Add("分母の無理数を、分母と分子にかけます。" & vbCr & "例  4r2/r3=[4r2ó*r3ð]/[r3ó*r3ð]")
            Fm = Solve5MltDisplay(Fm) : RightAns.Add(Fm) : Msg.Add("")
            Advice.Add("分子は平方根の乗法で計算し、分母は無理数を２乗します。" & vbCr & "例  [4r2*r3]/[r3*r3]=4r6/3" & vbCr & "例  [2r5*r10]/[r10*r10]=10r2/10")
            Fm = Solve5Calc(Fm) : RightAns.Add(Fm)
        ElseIf True = (o1 <> 1 AndAlso r1 <> 1 AndAlso o2 <> 1 AndAlso r2 <> 1) Then
            ' (3 * r5) / (2 * r7)
            Advice.Add("分母の無理数を、分母と分子にかけます。" & vbCr & "例  3r5/2r7=[3r5ó*r7ð]/[2r7ó*r7ð]")
            Fm = Solve5MltDisplay(Fm) : RightAns.Add(Fm) : Msg.Add("")
            Advice.Add("分子は平方根の乗法で計算し、分母は無理数を２乗し、根号の前の数にかけます。" & vbCr & "例  [3r5*r7]/[2r7*r7]=3r35/14" & vbCr &
                       "例  [3r6*r2]/[4r2*r2]=6r3/8")
            Fm = Solve5Calc(Fm) : RightAns.Add(Fm)
        End If
        ' RMlt reduces numerator and denominator in separate calls, so a factor common to both is
        ' removed here: "6r3/8" has GCD(6, 8) = 2 and becomes "3r3/4", while "4r3/2" becomes
        ' "2r3/1", which RMake shortens to "2r3".
        If True = IsReducible(Fm) Then '約分が必要な場合。
            Msg.Add("") : Advice.Add("分子、分母の最大公約数で約分します。" & vbCr & "例  [ó10ðr3]/[ó6ð]=5r3/3" & vbCr &
                                     "例  [ó4ðr3]/[ó2ð]=2r3")
            ' The parts are read again from the current Fm, since the values above describe the
            ' original input.
            i = Fm.Split("/"c) : o1 = OutRoot(i(0)) : o2 = OutRoot(i(1)) : r1 = InRoot(i(0)) : r2 = InRoot(i(1))
            Dim Out1 As String = n(o1 \ GCD(o1, o2)) & r(r1) : Dim Out2 As String = n(o2 \ GCD(o1, o2))
            Fm = Out1 & "/" & Out2 : Fm = RMake(Fm) : RightAns.Add(Fm)
        End If
        Msg.Add("答 " & Fm) : RightAns.Add("end")
    End Sub

    '5のsubで分母と分子に同じ無理数を入れるための処理です。
    Private Function Solve5MltDisplay(ByVal Fm As String) As String
        ' Multiplies both parts by the denominator's root only, not its coefficient: "3r5/2r7"
        ' gives "[3r5*r7]/[2r7*r7]". RMake drops a coefficient of 1 and r(1) is empty, so "2/r3"
        ' gives "[2*r3]/[r3*r3]".
        Dim s() As String = Fm.Split("/"c) : Dim s1 As Integer = OutRoot(s(0)) : Dim s2 As Integer = OutRoot(s(1))
        Dim r1 As Integer = InRoot(s(0)) : Dim r2 As Integer = InRoot(s(1))
        Dim Out1 As String = RMake(n(s1) & r(r1)) & "*" & r(r2) : Dim Out2 As String = RMake(n(s2) & r(r2)) & "*" & r(r2)
        Fm = "[" & Out1 & "]" & "/" & "[" & Out2 & "]"
        Return Fm
    End Function

    'Solve5のModeをごちゃまぜにし、通常のModeと同じにするためのプロセスです。この後は計算するだけになります。
    Private Function Solve5Calc(ByVal Fm As String) As String
        ' Removes the brackets, splits at "/" and then each side at "*", and multiplies each pair
        ' with RMlt: "[3r5*r7]/[2r7*r7]" gives "3r35" over "14", since 7 * 7 is square and 2 * 7 =
        ' 14. Each side needs exactly one "*", and RMake removes the "+" that RMlt puts before
        ' positive results.
        Fm = Fm.Replace("[", "")
        Fm = Fm.Replace("]", "")
        Dim Show1() As String = Fm.Split("/"c)
        Dim numArray1() As String = Show1(0).Split("*"c) : Dim numArray2() As String = Show1(1).Split("*"c)
        Dim Out1 As String = RMlt(numArray1(0), numArray1(1)) : Dim Out2 As String = RMlt(numArray2(0), numArray2(1))
        Out1 = RMake(Out1) : Out2 = RMake(Out2)
        Fm = Out1 & "/" & Out2
        Return Fm
    End Function

    '末項処理
    Private Sub Solve6(ByVal Fm As String)
        Msg.Add("次の計算をしなさい。" & vbCr & Space(3) & Fm)
        ' Division is written with "|"; each side is read as coefficient o and radicand r, so
        ' "3r2|r5" gives o1 = 3, r1 = 2, o2 = 1, r2 = 5.
        Dim Num As String() = Fm.Split("|"c)
        Dim o1 As Integer = OutRoot(Num(0)) : Dim r1 As Integer = InRoot(Num(0)) : Dim o2 As Integer = OutRoot(Num(1)) : Dim r2 As Integer = InRoot(Num(1)) : Dim Index As Integer

        ' Coefficients of 1 and radicands that divide exactly: "r20|r10" gives r(2) = "r2". When
        ' r1 = r2, r(1) is "", InRoot("") is 1, and the square-number branch below shows "1".
        If True = (o1 = 1 AndAlso o2 = 1 AndAlso r1 Mod r2 = 0) Then
            Advice.Add("根号内の２数の商はわりきれるので次のようにします。" & vbCr & "例  r20|r10=r[20|10]" & vbCr & EqSp & "=r2")
            Fm = r(r1 \ r2) : RightAns.Add(Fm)
            ' "r36|r2" gives r18, which has a square factor but is not square, so it becomes 3r2;
            ' "r32|r2" gives r16, which is square and becomes 4.
            If (True = IsSquareFactor(InRoot(Fm)) AndAlso False = IsSquareNumber(InRoot(Fm))) Then
                Msg.Add("") : Advice.Add("平方因数を根号の外に出します。" & vbCr & "例  r18=r[3²*2]" & vbCr & EqSp & "=3r2")
                o1 = GetSquareFactor(InRoot(Fm)) : r1 = InRoot(Fm) \ (o1 * o1) : Fm = n(o1) & r(r1) : RightAns.Add(Fm)
            ElseIf True = IsSquareNumber(InRoot(Fm)) Then
                Msg.Add("") : Advice.Add("根号内は平方数なので根号が取れます。" & vbCr & "例  r16=4")
                Fm = n(CInt(Math.Sqrt(InRoot(Fm)))) : RightAns.Add(Fm)
            End If
        ElseIf True = (o1 = 1 AndAlso o2 = 1 AndAlso r1 Mod r2 <> 0) Then
            ' Square factors are pulled out first, and o1, r1, o2, r2 are updated so the later
            ' steps use the reduced form: "r18|r12" gives o1 = 3, r1 = 2, o2 = 2, r2 = 3 and the
            ' step "3r2|2r3".
            If True = IsSquareFactor(r1) OrElse True = IsSquareFactor(r2) Then
                If True = IsSquareFactor(r1) AndAlso True = IsSquareFactor(r2) Then
                    Advice.Add("被除数、除数のどちらも平方因数をふくんでいるので、平方因数を根号の外に出します。" & vbCr & "例  ór18ð|òr12ð=ó3r2ð|ò2r3" &
                               vbCr & "ð※ 被除数…わられる数、除数…わる数")
                    o1 = GetSquareFactor(r1) : r1 = r1 \ (o1 * o1) : o2 = GetSquareFactor(r2) : r2 = r2 \ (o2 * o2)
                ElseIf True = IsSquareFactor(r1) AndAlso False = IsSquareFactor(r2) Then
                    Advice.Add("被除数は平方因数をふくんでいるので、平方因数を根号の外に出します。" & vbCr & "例  ór18ð|r5=ó3r2ð|r5" & vbCr & "※ 被除数…わられる数")
                    o1 = GetSquareFactor(r1) : r1 = r1 \ (o1 * o1)
                ElseIf False = IsSquareFactor(r1) AndAlso True = IsSquareFactor(r2) Then
                    Advice.Add("除数は平方因数をふくんでいるので、平方因数を根号の外に出します。" & vbCr & "例  r3|ór18ð=r3|ó3r2" &
                               vbCr & "ð※ 除数…わる数")
                    o2 = GetSquareFactor(r2) : r2 = r2 \ (o2 * o2)
                End If
                Fm = n(o1) & r(r1) & "|" & n(o2) & r(r2) : Fm = RMake(Fm) : RightAns.Add(Fm)
            End If
            Msg.Add("")
            If o1 = 1 Then
                Advice.Add("除法を分数の形に直します。" & vbCr & "例  r6|r5=r6/r5" & vbCr & "例  r3|2r5=r3/2r5")
            ElseIf o2 = 1 Then
                Advice.Add("除法を分数の形に直します。" & vbCr & "例  r6|r5=r6/r5" & vbCr & "例  2r3|r5=2r3/r5")
            Else
                Advice.Add("除法を分数の形に直します。" & vbCr & "例  2r6|3r5=2r6/3r5")
            End If
            Fm = n(o1) & r(r1) & "/" & n(o2) & r(r2) : Fm = RMake(Fm) : RightAns.Add(Fm)
            ' Equal radicands cancel and the coefficients are reduced by their GCD; a denominator
            ' of 1 is removed by RMake.
            If r1 = r2 Then '分子と分母の無理数が同じになる場合。
                Msg.Add("") : Advice.Add("分子、分母の無理数を約分します。" & vbCr & "例  [4ór6ð]/[3ór6ð]=4/3")
                Fm = n(o1 \ GCD(o1, o2)) & "/" & n(o2 \ GCD(o1, o2)) : Fm = RMake(Fm) : RightAns.Add(Fm)
            Else '分母の有理化をしていない場合。
                ' Otherwise Solve5 rationalises the fraction and adds the answer and "end" itself:
                ' "3r2/2r3" ends as "r6/2". Its header is blanked rather than removed, so the line
                ' stays as the display line of its first step, and Exit Sub skips the answer line
                ' at the end of this method.
                Solve5(Fm) : Index = Msg.FindIndex(Function(s) s.Contains("次の数の分母を有理化しなさい。"))
                Msg(Index) = "" : Exit Sub
            End If
        ElseIf True = System.Text.RegularExpressions.Regex.IsMatch(Fm, "^\dr\d+\|r\d+$") Then
            ' Shape with a single-digit coefficient on the dividend only. A divisor with a square
            ' factor is reduced and the whole method runs again on the result, which then has
            ' coefficients on both sides and reaches the fraction branch.
            If True = IsSquareFactor(r2) Then
                Advice.Add("除数の根号内の数は平方因数をふくんでいるので、平方因数を根号の外に出します。" & vbCr & "例  2r3|ór8ð=2r3|ó2r2" & vbCr & "ð※ 除数…わる数")
                o2 = GetSquareFactor(r2) : r2 = r2 \ (o2 * o2)
                Fm = n(o1) & r(r1) & "|" & n(o2) & r(r2) : Fm = RMake(Fm) : RightAns.Add(Fm)
                ' FindIndex starts at 1 to pass over this call's own header at index 0 and blank
                ' the one the nested Solve6 added.
                Solve6(Fm) : Index = Msg.FindIndex(1, Function(s) s.Contains("次の計算をしなさい。")) : Msg(Index) = "" : Exit Sub
            Else
                Advice.Add("除法を分数の形に直します。" & vbCr & "例  2r6|r2=2r6/r2")
                Fm = n(o1) & r(r1) & "/" & n(o2) & r(r2) : Fm = RMake(Fm) : RightAns.Add(Fm)
                Solve5(Fm) : Index = Msg.FindIndex(Function(s) s.Contains("次の数の分母を有理化しなさい。"))
                Msg(Index) = "" : Exit Sub
            End If
        ElseIf True = System.Text.RegularExpressions.Regex.IsMatch(Fm, "^r\d+\|\d+r\d+$") Then
            ' Mirror of the shape above, with the coefficient on the divisor only; a square factor
            ' in the dividend is reduced before running again.
            If True = IsSquareFactor(r1) Then
                Advice.Add("被除数の根号内の数は平方因数をふくんでいるので、平方因数を根号の外に出します。" & vbCr & "例  ór18ð|2r5=ó3r2ð|2r5" &
                           vbCr & "※ 被除数…わられる数")
                o1 = GetSquareFactor(r1) : r1 = r1 \ (o1 * o1)
                Fm = n(o1) & r(r1) & "|" & n(o2) & r(r2) : Fm = RMake(Fm) : RightAns.Add(Fm)
                Solve6(Fm) : Index = Msg.FindIndex(1, Function(s) s.Contains("次の計算をしなさい。")) : Msg(Index) = "" : Exit Sub
            Else
                Advice.Add("除法を分数の形に直します。" & vbCr & "例  r5|3r2=r5/3r2")
                Fm = n(o1) & r(r1) & "/" & n(o2) & r(r2) : Fm = RMake(Fm) : RightAns.Add(Fm)
                Solve5(Fm) : Index = Msg.FindIndex(Function(s) s.Contains("次の数の分母を有理化しなさい。"))
                Msg(Index) = "" : Exit Sub
            End If
        ElseIf True = System.Text.RegularExpressions.Regex.IsMatch(Fm, "^\d+r\d+\|\d+r\d+$") Then
            ' With coefficients on both sides the division becomes a fraction directly and Solve5
            ' finishes it.
            Advice.Add("除法を分数の形に直します。" & vbCr & "例  4r5|3r2=4r5/3r2")
            Fm = n(o1) & r(r1) & "/" & n(o2) & r(r2) : Fm = RMake(Fm) : RightAns.Add(Fm)
            Solve5(Fm) : Index = Msg.FindIndex(Function(s) s.Contains("次の数の分母を有理化しなさい。"))
            Msg(Index) = "" : Exit Sub
        End If
        ' Reached after an exact quotient, after cancelling equal radicands, or when the input
        ' matches none of the shapes, in which case Fm is shown unchanged.
        Msg.Add("答 " & Fm) : RightAns.Add("end")
    End Sub

    '加法及び減法。
    Private Sub Solve7(ByVal Fm As String)
        Msg.Add("次の計算をしなさい。" & vbCr & Space(3) & Fm)
        ' Expressions without "/" are classified by the number of terms and whether any radicand
        ' has a square factor. Notation3 is always True, so each test reduces to its bracketed
        ' condition.
        If False = Fm.Contains("/") Then '分母がくくられていない場合。
            ' This split serves only to count terms and read their radicands; the terms used for
            ' the arithmetic come from RTakeApart, which keeps the signs.
            Dim Terms As String() = Fm.Split({"-"c, "+"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim Num As IEnumerable(Of Integer) = Terms.Select(Function(r) InRoot(r))
            Dim Notation3 As Boolean = True
            If True = (Notation3 = (2 = Terms.Length AndAlso Not Num.Any(Function(s) IsSquareFactor(s)))) Then
                '同類項、根号内の数が平方因数をふくんでいない場合、項数が2つの場合。
                Advice.Add("同類項をまとめる要領で、次のように計算します。" & vbCr & "例  8ór2ð-5ór2ð=(8-5)ór2" & vbCr & EqSp & "ð=3ór2")
                ' RAdd keeps the radicand of its first argument, so both terms are expected to
                ' share it: "8r2-5r2" gives "+3r2", shown as "3r2".
                Dim Show As String() = RTakeApart(Fm) : Fm = RAdd(Show(0), Show(1)) : Fm = RMake(Fm) : RightAns.Add(Fm)
            ElseIf True = (Notation3 = (3 = Terms.Length AndAlso Not Num.Any(Function(s) IsSquareFactor(s)))) Then
                '同類項、根号内の数が平方因数をふくんでいない場合、項数が3つの場合。
                Advice.Add("同類項をまとめる要領で、次のように計算します。" & vbCr & "例  -8ór5ð+2ór5ð+3ór5ð=(-8+2+3)ór5" & vbCr & EqSp & "ð=-3ór5")
                Dim Show As String() = RTakeApart(Fm)
                ' Terms are added left to right: "-8r5+2r5+3r5" gives "-6r5", then "-3r5".
                Fm = RAdd(Show(0), Show(1)) : Fm = RAdd(Fm, Show(2)) : Fm = RMake(Fm) : RightAns.Add(Fm)
            ElseIf True = (Notation3 = (4 = Terms.Length)) Then
                '同類項、項数が4つの場合。
                Dim RadicandId As String
                Advice.Add("次のように、根号内の数が等しい項を集めます。" & vbCr & "例  ò-6r7ó-r2ò+10r7ó+4r2" & vbCr & "ð　 =ò-6r7+10r7ó-r2+4r2")
                ' Grouping follows the radical of the first term: "-6r7-r2+10r7+4r2" gives
                ' RadicandId "r7", Terms1 "-6r7" and "+10r7", Terms2 "-1r2" and "+4r2". Contains
                ' is used, so a term goes to Terms1 whenever its text includes that radical.
                Dim Show As String() = RTakeApart(Fm) : RadicandId = GetId(Show(0))
                Dim Terms1 As IEnumerable(Of String) = Show.Where(Function(term) term.Contains(RadicandId))
                Dim Terms2 As IEnumerable(Of String) = Show.Where(Function(term) Not term.Contains(RadicandId))
                Fm = ""
                For Each Term As String In Terms1
                    Fm &= Term
                Next
                For Each Term As String In Terms2
                    Fm &= Term
                Next
                Fm = RMake(Fm) : RightAns.Add(Fm)
                Msg.Add("") : Advice.Add("同類項をまとめる要領で、次のように計算します。" & vbCr & "例  -6ór7ð+10ór7ð-òr2ð+4òr2" & vbCr & "　 =4ór7ð+3òr2")
                ' Each group is read as exactly two terms: the sums "+4r7" and "+3r2" become "4r7"
                ' and "3r2" after RMake and are joined as "4r7+3r2"; the "+" is inserted only when
                ' the second sum does not start with "-".
                Dim SqrtA As String = RAdd(Terms1(0), Terms1(1)) : Dim Sqrtb As String = RAdd(Terms2(0), Terms2(1))
                SqrtA = RMake(SqrtA) : Sqrtb = RMake(Sqrtb)
                If False = Sqrtb.StartsWith("-") Then Fm = SqrtA & "+" & Sqrtb Else Fm = SqrtA & Sqrtb
                RightAns.Add(Fm)
            ElseIf True = (Notation3 = (2 = Terms.Length AndAlso Num.Any(Function(s) IsSquareFactor(s)))) Then
                '同類項、項数が2つの場合。
                Advice.Add("平方因数を根号の外に出します。" & vbCr & "例  òr72ð+ór8ð=ò6r2ð+ó2r2")
                Dim Show() As String = RTakeApart(Fm) : Dim Term1 As String = Show(0) : Dim Term2 As String = Show(1)
                If True = IsSquareFactor(InRoot(Term1)) Then
                    ' i is the coefficient times the square factor and Rest what stays inside:
                    ' "r72" gives i = 6 and Rest = 2, and "2r8" gives i = 4 and Rest = 2.
                    Dim i As Integer = OutRoot(Term1) * GetSquareFactor(InRoot(Term1)) : Dim Rest As Integer = InRoot(Term1) \ CInt(GetSquareFactor(InRoot(Term1)) ^ 2) : Term1 = n(i) & r(Rest)
                End If
                ' The second term keeps an explicit sign so the terms join correctly: "+2r8" gives
                ' i = 4 and "+4r2"; a negative i prints its own "-".
                If True = IsSquareFactor(InRoot(Term2)) Then
                    Dim i As Integer = OutRoot(Term2) * GetSquareFactor(InRoot(Term2)) : Dim Rest As Integer = InRoot(Term2) \ CInt(GetSquareFactor(InRoot(Term2)) ^ 2)
                    If i > 0 Then Term2 = "+" & n(i) & r(Rest) Else Term2 = n(i) & r(Rest)
                End If
                ' The rewritten expression is solved by a nested Solve7, normally in the like-term
                ' branch, which adds the answer and "end". Its header is the last one in Msg, so
                ' FindLastIndex finds and blanks it, and Exit Sub skips a second answer line.
                Fm = Term1 & Term2 : Fm = RMake(Fm) : RightAns.Add(Fm) : Solve7(Fm) : Dim index As Integer = Msg.FindLastIndex(Function(s) s.Contains("次の計算をしなさい。")) : Msg(index) = "" : Exit Sub
            ElseIf True = (Notation3 = (3 = Terms.Length AndAlso Num.Any(Function(s) IsSquareFactor(s)))) Then
                '同類項、項数が3つの場合。
                Advice.Add("平方因数を根号の外に出します。" & vbCr & "例  òr72ð+ór8ð-ôr18ð=ò6r2ð+ó2r2ð-ô3r2")
                ' Same treatment as the two-term case, for three terms; the first term needs no
                ' added "+" because it leads the expression.
                Dim Show() As String = RTakeApart(Fm) : Dim Term1 As String = Show(0) : Dim Term2 As String = Show(1) : Dim Term3 As String = Show(2)
                If True = IsSquareFactor(InRoot(Term1)) Then
                    Dim i As Integer = OutRoot(Term1) * GetSquareFactor(InRoot(Term1)) : Dim Rest As Integer = InRoot(Term1) \ CInt(GetSquareFactor(InRoot(Term1)) ^ 2) : Term1 = n(i) & r(Rest)
                End If
                If True = IsSquareFactor(InRoot(Term2)) Then
                    Dim i As Integer = OutRoot(Term2) * GetSquareFactor(InRoot(Term2)) : Dim Rest As Integer = InRoot(Term2) \ CInt(GetSquareFactor(InRoot(Term2)) ^ 2)
                    If i > 0 Then Term2 = "+" & n(i) & r(Rest) Else Term2 = n(i) & r(Rest)
                End If
                If True = IsSquareFactor(InRoot(Term3)) Then
                    Dim i As Integer = OutRoot(Term3) * GetSquareFactor(InRoot(Term3)) : Dim Rest As Integer = InRoot(Term3) \ CInt(GetSquareFactor(InRoot(Term3)) ^ 2)
                    If i > 0 Then Term3 = "+" & n(i) & r(Rest) Else Term3 = n(i) & r(Rest)
                End If
                Fm = Term1 & Term2 & Term3 : Fm = RMake(Fm) : RightAns.Add(Fm)
                Solve7(Fm) : Dim index As Integer = Msg.FindLastIndex(Function(s) s.Contains("次の計算をしなさい。"))
                Msg(index) = "" : Exit Sub
            End If
        Else '分母がくくられている場合。
            ' With a "/" present only two- or three-term expressions get steps; other counts go
            ' straight to the answer line with Fm unchanged.
            Dim Terms As String() = Fm.Split({"-"c, "+"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim Notation3 As Boolean = True
            If True = (Notation3 = (2 = Terms.Length)) Then
                'この場合は分母がくくられていて項数が2（+か-）の場合。
                Dim Show As String() = RTakeApart(Fm) : Dim Term1 As String = Show(0) : Dim Term2 As String = Show(1)
                ' Terms come from RTakeApart with signs, so "r12+2/r3" gives "+1r12" and "+2/r3".
                ' The first two tests cover a first term without "/", whose partner is then taken
                ' to be the fraction; the last two cover the reverse order.
                If (False = Term1.Contains("/") AndAlso True = IsSquareFactor(InRoot(Term1))) Then '先頭の項が無理数で平方因数をふくみ、
                    Advice.Add(
         "前の項の平方因数を根号の外に出し、後ろの項の分母を有理化します。" & vbCr & "例  òr12ð+ó2/r3ð=òr[2²*3]ð+ó[2*r3]/[r3*r3]" & vbCr & EqSp & "ð=ò2r3ð+ó2r3/3")
                    ' RMlt("1", term) keeps the value and only pulls the square factor out,
                    ' "+1r12" becoming "+2r3". Yurika("+2/r3") returns "2r3/3" without a sign, so
                    ' a "+" is added before joining.
                    Term1 = RMlt("1", Term1) : Term2 = Yurika(Term2) : If False = Term2.StartsWith("-") Then Term2 = "+" & Term2 '無理数にする項、有理化する項を出力に与えています。
                ElseIf (False = Term1.Contains("/") AndAlso False = IsSquareFactor(InRoot(Term1))) Then '先頭の項が無理数ですが平方因数をふくんでいない場合。
                    Advice.Add("後ろの項の分母を有理化します。" & vbCr & "例  3r2+ò5/r2ð=3r2+ò[5*r2]/[r2*r2]" & vbCr & EqSp & "ð=3r2+ò5r2/2")
                    Term2 = Yurika(Term2) : If False = Term2.StartsWith("-") Then Term2 = "+" & Term2 '無理数にする項、有理化する項を出力に与えています。
                ElseIf (False = Term2.Contains("/") AndAlso True = IsSquareFactor(InRoot(Term2))) Then '後ろの項が無理数で平方因数を持つ場合。
                    Advice.Add("前の項の分母を有理化し、後ろの項の平方因数を根号の外に出します。" & vbCr & "例  ò2/r3ð+ór12ð=ò[2*r3]/[r3*r3]ð+ór[2²*3]" &
                               vbCr & EqSp & "ð=ò2r3/3ð+ó2r3")
                    ' RMlt returns a signed term, so Term2 needs no added "+" here.
                    Term1 = Yurika(Term1) : Term2 = RMlt("1", Term2) '無理数にする項、有理化する項を出力に与えています。
                ElseIf (False = Term2.Contains("/") AndAlso False = IsSquareFactor(InRoot(Term2))) Then '後ろの項が無理数ですが平方因数をふくんでいない場合。
                    Advice.Add(
                        "前の項の分母を有理化します。" & vbCr & "例  ò5/r2ð+3r2=ò[5*r2]/[r2*r2]ð+3r2" & vbCr & EqSp & "=ò5r2/2ð+3r2")
                    Term1 = Yurika(Term1) '無理数にする項、有理化する項を出力に与えています。
                End If
                Fm = Term1 & Term2 : Fm = RMake(Fm) : RightAns.Add(Fm) : Msg.Add("")
                If True = Fm.Contains("/") Then
                    Advice.Add("同類項をまとめる要領で、次のように計算します。" & vbCr & "例  -2ór5ð+[2ór5ð]/3=(-2+2/3)ór5" & vbCr & EqSp & "ð=-[4ór5ð]/3")
                Else
                    Advice.Add("同類項をまとめる要領で、次のように計算します。" & vbCr & "例  -2ór3ð+6ór3ð=(-2+6)ór3" & vbCr & EqSp & "ð=4ór3")
                End If
                ' RAdd keeps Term1's radicand and works across denominators: "2r3" and "+2r3/3"
                ' give (2*3 + 2*1)/3, so the answer is "8r3/3".
                Fm = RAdd(Term1, Term2) : Fm = RMake(Fm) : RightAns.Add(Fm)
            ElseIf True = (Notation3 = (3 = Terms.Length)) Then
                Advice.Add("必要に応じて各項を、分母を有理化し、平方因数を根号の外に出します。" & vbCr & "  【分母の有理化】" & vbCr & "      4/r2=[4*r2]/[r2*r2]=2r2" &
                           vbCr & "  【平方因数を根号の外に出す】" & vbCr & "      r20=r[2²*5]=2r5")
                Dim Show As String() = RTakeApart(Fm)
                Dim Term1 As String : Dim Term2 As String : Dim Term3 As String : Dim index As Integer
                ' Each term is rationalised or reduced on its own. Yurika's result gets a "+" when
                ' it does not start with "-", while RMlt's result is already signed; the rebuilt
                ' expression then goes to a nested Solve7 whose header is blanked as in the cases
                ' above.
                For i As Integer = 0 To Show.Length - 1 '一つ一つの項を見てみて、必要であれば有理化や根号の外に出す処理を行います。
                    If (True = Show(i).Contains("/")) Then
                        '分母の有理化。
                        Show(i) = Yurika(Show(i))
                        If (False = Show(i).StartsWith("-")) Then Show(i) = "+" & Show(i)
                    ElseIf (True = IsSquareFactor(InRoot(Show(i)))) Then
                        '平方因数を根号の外に出す。
                        Show(i) = RMlt("1", Show(i))
                    End If
                Next
                Term1 = Show(0)
                Term2 = Show(1)
                Term3 = Show(2)
                Fm = Term1 & Term2 & Term3 : Fm = RMake(Fm) : RightAns.Add(Fm)
                Solve7(Fm) : index = Msg.FindLastIndex(Function(s) s.Contains("次の計算をしなさい。")) : Msg(index) = "" : Exit Sub
            End If
        End If
        Msg.Add("答 " & Fm) : RightAns.Add("end")
    End Sub

    '分配法則及び分子の有理化。(3)
    Private Sub Solve8(ByVal Fm As String)
        Msg.Add("次の計算をしなさい。" & vbCr & Space(3) & Fm)

        '先頭の項と括弧内の項をpointとsign（符号）に分ける処理です。
        Dim point As Integer = Fm.IndexOf("(") : Dim Sqrt1 As String = Fm.Substring(0, point)
        ' The multiplier is everything before the first "(", and the bracket content drops the "("
        ' and the last character: "r2(-3+2r2)" gives Sqrt1 = "r2", Sqrt2 = "-3+2r2" and Sign =
        ' "-3", "+2r2".
        Dim Sqrt2 As String = Fm.Substring(point + 1, Fm.Length - (point + 2))
        Dim Sign As String() = RTakeApart(Sqrt2)

        ' r2( - 3 + 2 * r2 )
        If (True = Sign.Any(Function(s) Not (s.Contains("r")))) Then '無理数と有理数がある場合の処理です。
            Advice.Add("分配法則を使って括弧をはずし、根号をふくむ式の乗法にしたがって計算します。" & vbCr & "例  r2(-3+2r2)=-r2*3+r2*2r2" &
                       vbCr & EqSp & "=-3r2+4")
            ' RMlt distributes Sqrt1 over each signed term: "r2" times "-3" gives "-3r2", and
            ' times "+2r2" gives "+4" because 2 * 2 = 4 is square, so the step reads "-3r2+4".
            Fm = ""
            For Each Term As String In Sign
                Fm &= RMlt(Sqrt1, Term)
            Next
            Fm = RMake(Fm) : RightAns.Add(Fm)
            Sign = (RTakeApart(Fm))
            ' When the first term is radical, the rational terms are moved in front in their
            ' order, then the radical ones: "-3r2+4" becomes "+4-3r2", shown as "4-3r2".
            If True = Sign(0).Contains("r") Then '符号が先頭でない場合、整えます。
                Msg.Add("")
                Advice.Add("有理数の項が後ろにあるので先頭に書きます。" & vbCr & "例  -3r2+4=4-3r2")
                Dim Ordered As New List(Of String)
                For Each Term As String In Sign
                    If False = Term.Contains("r") Then Ordered.Add(Term)
                Next
                For Each Term As String In Sign
                    If True = Term.Contains("r") Then Ordered.Add(Term)
                Next
                Fm = "" : For Each Term As String In Ordered : Fm &= Term : Next
                Fm = RMake(Fm) : RightAns.Add(Fm)
            End If
            'root3(3-2root3)など(上の)は○ルート3ー2ルート3みたく見えますが、この上の式に近い場合は次の処理をします。
        ElseIf (True = Sign.Any(Function(s) (True = IsSquareFactor(InRoot(s))))) Then '括弧内に平方因数を持つ項が存在する場合の処理です。
            ' Only one term is reduced: the first when it has a square factor, otherwise the
            ' second. "2r3(r12-r6)" gives Sign(0) = "+2r3" and, after RMake removes "(+" and the 1
            ' in "-1r", the step "2r3(2r3-r6)".
            If True = IsSquareFactor(InRoot(Sign(0))) Then
                Advice.Add("括弧内の、前の項の平方因数を根号の外に出します。" & vbCr & "例  2r3(ór12ð-r6)=2r3(ó2r3ð-r6)")
                Sign(0) = RMlt("1", Sign(0))
            ElseIf True = IsSquareFactor(InRoot(Sign(1))) Then
                Advice.Add("括弧内の、後ろの項の平方因数を根号の外に出します。" & vbCr & "例  2r3(r6-ór12ð)=2r3(r6-ó2r3ð)")
                Sign(1) = RMlt("1", Sign(1))
            End If
            Sqrt2 = "" : For Each Term As String In Sign : Sqrt2 &= Term : Next : Fm = Sqrt1 & "(" & Sqrt2 & ")" : Fm = Fm : Fm = RMake(Fm) : RightAns.Add(Fm)
            Msg.Add("") : Advice.Add("分配法則を使って括弧をはずします。" & vbCr & "例  2r3(-r6+4r3)" & vbCr & "　 =-2r3*r6+2r3*4r3") : Fm = ""
            ' The display step writes each product unevaluated by moving the term's sign in front
            ' of Sqrt1: "+2r3*2r3-2r3*1r6", which RMake shows as "2r3*2r3-2r3*r6". Replace removes
            ' every copy of the sign character, and a signed term from RTakeApart holds one.
            For Each Term As String In Sign : Dim term2 As String = Term : Dim sgn As String = term2.Substring(0, 1) : term2 = term2.Replace(sgn, "") : Fm &= sgn & Sqrt1 & "*" & term2 : Next
            Fm = RMake(Fm) : RightAns.Add(Fm) : Msg.Add("") : Fm = ""
            ' Evaluated products: "2r3" times "+2r3" is 2*2 outside and 9 inside, giving "+12";
            ' times "-1r6" is -2 outside and 18 = 3²*2 inside, giving "-6r2". Whether the first
            ' term is radical decides the hint, and a radical term followed by a rational one is
            ' reordered with RearrangeUsualOrder.
            For Each Term As String In Sign : Fm &= RMlt(Sqrt1, Term) : Next : Sign = RTakeApart(Fm)
            If False = Sign(0).Contains("r") Then
                Advice.Add("根号をふくむ式の乗法にしたがって計算します。" & vbCr & "例  r3*2r3+r3*r6=6+3r2")
            ElseIf (True = (Sign(0).Contains("r") AndAlso Sign(1).Contains("r"))) Then
                Advice.Add("根号をふくむ式の乗法にしたがって計算します。" & vbCr & "例  r2*2r6+r2*r3=4r3+r6")
            Else '上と下に分ける必要がある場合、分けます。
                Advice.Add("根号をふくむ式の乗法にしたがって計算します。" & vbCr & "例  r7*r14-r7*2r7=7r2-14")
                Fm = RMake(Fm) : RightAns.Add(Fm) : Msg.Add("") : Advice.Add("有理数の項が後ろにあるので先頭に書きます。" & vbCr & "例  -3r2+4=4-3r2") : Fm = RearrangeUsualOrder(Fm)
            End If
            Fm = RMake(Fm) : RightAns.Add(Fm)

            'root5(6 - 2root2)などの場合の処理です。
        ElseIf (True = Sign.Any(Function(s) (False = IsSquareFactor(InRoot(s))))) Then
            ' Reached when every term in the bracket is radical and none has a square factor,
            ' since the branches above catch the other cases. The steps match the branch above
            ' without the reduction step.
            Advice.Add("分配法則を使って括弧をはずします。" & vbCr & "例  r2(r6+2r10)" & vbCr & "　 =r2*r6+r2*2r10") : Fm = ""
            For Each Term As String In Sign : Dim term2 As String = Term : Dim sgn As String = term2.Substring(0, 1) : term2 = term2.Replace(sgn, "") : Fm &= sgn & Sqrt1 & "*" & term2 : Next
            Fm = RMake(Fm) : RightAns.Add(Fm) : Msg.Add("") : Fm = "" : For Each Term As String In Sign : Fm &= RMlt(Sqrt1, Term) : Next : Sign = RTakeApart(Fm)
            If False = Sign(0).Contains("r") Then
                Advice.Add("根号をふくむ式の乗法にしたがって計算します。" & vbCr & "例  2r3*2r3+2r3*r15=12+6r5")
            ElseIf (True = (Sign(0).Contains("r") AndAlso Sign(1).Contains("r"))) Then
                Advice.Add("根号をふくむ式の乗法にしたがって計算します。" & vbCr & "例  r2*2r6+r2*r10=4r3+2r5")
            Else '上と下に分ける必要がある場合、分けます。
                Advice.Add("根号をふくむ式の乗法にしたがって計算します。" & vbCr & "例  r3*r6-r3*2r3=3r2-6")
                Fm = RMake(Fm) : RightAns.Add(Fm) : Msg.Add("") : Advice.Add("有理数の項が後ろにあるので先頭に書きます。" & vbCr & "例  -3r2+4=4-3r2") : Fm = RearrangeUsualOrder(Fm)
            End If
            Fm = RMake(Fm) : RightAns.Add(Fm)
        End If
        Msg.Add("答 " & Fm) : RightAns.Add("end")
    End Sub

    '乗法公式及び複素数？(1)
    Private Sub Solve9(ByVal Fm As String)
        Msg.Add("次の計算をしなさい。" & vbCr & Space(3) & Fm)
        If True = Fm.Contains(")(") Then '乗法。
            ' ")(" marks a product of two brackets; it becomes a comma so the halves split apart,
            ' and the remaining parentheses are dropped.
            Fm = Fm.Replace(")(", ",") : Fm = Fm.Replace("(", "") : Fm = Fm.Replace(")", "")
            Dim Show As String() = Fm.Split(","c) : Dim KHead As String = Show(0) : Dim Bhead As String = Show(1)
            ' "(r2-3)(2r2-2)" gives Kouhou = "+1r2", "-3" and Zenhou = "+2r2", "-2".
            Dim Kouhou As String() = RTakeApart(KHead) : Dim Zenhou As String() = RTakeApart(Bhead)
            ' Terms from RTakeApart carry an explicit sign and coefficient, such as "+1r2", which
            ' is the form RMlt returns too, so string comparison can match equal terms. Different
            ' first terms, or second terms of which only one is a radical, take the four-product
            ' route. Other equal first terms use formula 1, or formula 4 when the second terms are
            ' opposites.
            If (True = (Kouhou(0) <> Zenhou(0) OrElse Kouhou(1).Contains("r") <> Zenhou(1).Contains("r"))) Then
                Advice.Add("前から順にかけていきます。" & vbCr & "例  (r2-3)(2r2-2)" & vbCr & "　 =r2*2r2-r2*2-3*2r2+3*2")
                ' MltState pairs the terms unevaluated, giving the display step
                ' "r2*2r2-r2*2-3*2r2+3*2"; the RMlt calls below evaluate the same four pairs to
                ' "4-2r2-6r2+6".
                Dim SqrtA1 As String = MltState(Kouhou(0), Zenhou(0)) '先頭
                Dim SqrtA2 As String = MltState(Kouhou(0), Zenhou(1)) '末項
                Dim SqrtA3 As String = MltState(Kouhou(1), Zenhou(0)) '先頭と末項
                Dim SqrtA4 As String = MltState(Kouhou(1), Zenhou(1)) '末項と末項
                Fm = SqrtA1 & SqrtA2 & SqrtA3 & SqrtA4 : Fm = RMake(Fm) : RightAns.Add(Fm)
                Msg.Add("") : Advice.Add("根号をふくむ式の乗法にしたがって計算します。" & vbCr &
                                         "例  r2*2r2-r2*2-3*2r2+3*2" & vbCr & "　 =4-2r2-6r2+6")
                SqrtA1 = RMlt(Kouhou(0), Zenhou(0)) : SqrtA2 = RMlt(Kouhou(0), Zenhou(1))
                SqrtA3 = RMlt(Kouhou(1), Zenhou(0)) : SqrtA4 = RMlt(Kouhou(1), Zenhou(1))
                Fm = SqrtA1 & SqrtA2 & SqrtA3 & SqrtA4 : Fm = RMake(Fm) : RightAns.Add(Fm)
                Msg.Add("")
                Advice.Add("同類項をまとめる要領で、有理数、無理数をそれぞれ計算します。" & vbCr & "有理数の項があるときは前に書くようにします。" &
                           vbCr & "例  4-2r2-6r2+6=10-8r2")
                ' RCombineLikeTerms folds the rational terms and the r2 terms into "-8r2+10", and
                ' RearrangeUsualOrder puts the rational term first: "10-8r2".
                Fm = RCombineLikeTerms(Fm) : Fm = RearrangeUsualOrder(Fm) : Fm = RMake(Fm) : RightAns.Add(Fm)
            ElseIf (True = (Kouhou(0) = Zenhou(0) AndAlso Kouhou(1) <> RMlt("-1", Zenhou(1)) AndAlso False = (Kouhou(1).Contains("r")) AndAlso
                            False = (Zenhou(1).Contains("r")))) Then '乗法公式１。
                Advice.Add(
                    "乗法公式１によって展開します。" & vbCr & "乗法公式１" & vbCr & "　  (x+a)(x+b)=x²+(a+b)x+ab" & vbCr & "例  (r5-3)(r5-2)" & vbCr &
                    "　 =(r5)²+(-3-2)*r5+(-3)*(-2)" & vbCr & "　 =5-5r5+6")
                ' Formula 1 with x = Kouhou(0): "(r5-3)(r5-2)" gives SqrtA = "+5", Sqrtb = (-3 +
                ' -2) * r5 = "-5r5" and Sqrtc = "+6", shown as "5-5r5+6".
                Dim SqrtA As String = RMlt(Kouhou(0), Zenhou(0))
                Dim Sqrtb As String = RAdd(Kouhou(1), Zenhou(1)) : Sqrtb = RMlt(Sqrtb, Kouhou(0))
                Dim Sqrtc As String = RMlt(Kouhou(1), Zenhou(1))
                Fm = SqrtA & Sqrtb & Sqrtc : Fm = RMake(Fm) : RightAns.Add(Fm)
                Msg.Add("") : Advice.Add("同類項をまとめる要領で、有理数、無理数をそれぞれ計算します。" & vbCr & "有理数の項があるときは前に書くようにします。" & vbCr & "例  5-6r5+6=11-6r5")
                Fm = RCombineLikeTerms(Fm) : Fm = RearrangeUsualOrder(Fm) : Fm = RMake(Fm) : RightAns.Add(Fm)
            ElseIf (True = (Kouhou(0) = Zenhou(0) AndAlso Kouhou(1) = RMlt("-1", Zenhou(1)) AndAlso False = (Kouhou(1).Contains("r")) AndAlso
                            False = (Zenhou(1).Contains("r")))) Then '乗法公式4
                Advice.Add("乗法公式４によって展開します。" & vbCr & "乗法公式４" & vbCr & "　  (x+a)(x-a)=x²-a²" & vbCr & "例  (r2+3)(r2-3)" & vbCr &
                    "　 =(r2)²-3²" & vbCr & "　 =-7")
                ' The middle terms cancel, so x² and the product of the second terms are added
                ' directly: "(r2+3)(r2-3)" gives "+2" and "-9", which RAdd sums to "-7".
                Dim SqrtA As String = RMlt(Kouhou(0), Zenhou(0)) : Dim Sqrtb As String = RMlt(Kouhou(1), Zenhou(1))
                Fm = RAdd(SqrtA, Sqrtb) : Fm = RMake(Fm) : RightAns.Add(Fm)
            ElseIf (True = (Kouhou(0) = Zenhou(0) AndAlso Kouhou(1) <> RMlt("-1", Zenhou(1)) AndAlso True = (Kouhou(1).Contains("r")) AndAlso
                            True = (Zenhou(1).Contains("r")))) Then '乗法公式１
                Advice.Add(
                    "乗法公式１によって展開します。" & vbCr & "乗法公式１" & vbCr & "　  (x+a)(x+b)=x²+(a+b)x+ab" & vbCr & "例  (r2-r3)(r2-2r3)" & vbCr &
                 "　 =(r2)²+(-r3-2r3)*r2" & vbCr &
                 "             +(-r3)*(-2r3)" & vbCr & "　 =2-3r6+6")
                Dim SqrtA As String = RMlt(Kouhou(0), Zenhou(0))
                ' RAdd takes the radicand of its first argument, and both second terms share it
                ' here: "-1r3" and "-2r3" give "-3r3", which times "+1r2" gives "-3r6".
                Dim Sqrtb As String = RAdd(Kouhou(1), Zenhou(1)) : Sqrtb = RMlt(Sqrtb, Kouhou(0))
                Dim Sqrtc As String = RMlt(Kouhou(1), Zenhou(1))
                Fm = SqrtA & Sqrtb & Sqrtc : Fm = RMake(Fm) : RightAns.Add(Fm)
                Msg.Add("") : Advice.Add("同類項をまとめる要領で、有理数、無理数をそれぞれ計算します。" & vbCr & "有理数の項があるときは前に書くようにします。" &
                                         vbCr & "例  3-3r6+6=9-3r6")
                Fm = RCombineLikeTerms(Fm)
                Fm = RearrangeUsualOrder(Fm)
                Fm = RMake(Fm) : RightAns.Add(Fm)
            ElseIf (True = (Kouhou(0) = Zenhou(0) AndAlso Kouhou(1) = RMlt("-1", Zenhou(1)) AndAlso True = (Kouhou(1).Contains("r")) AndAlso
                            True = (Zenhou(1).Contains("r")))) Then '乗法公式4
                Advice.Add("乗法公式４によって展開します。" & vbCr & "乗法公式４" & vbCr & "　  (x+a)(x-a)=x²-a²" & vbCr & "例  (r2+r3)(r2-r3)" & vbCr &
                    "　 =(r2)²-(r3)²" & vbCr & "　 =-1")
                ' "(r2+r3)(r2-r3)" gives "+2" and "-3", summing to "-1".
                Dim SqrtA As String = RMlt(Kouhou(0), Zenhou(0)) : Dim Sqrtb As String = RMlt(Kouhou(1), Zenhou(1))
                Fm = RAdd(SqrtA, Sqrtb) : Fm = RMake(Fm) : RightAns.Add(Fm)
            End If
        Else
            ' Otherwise the input is read as a squared bracket: Substring drops "(" and the
            ' closing ")²", so "(2r3-3)²" becomes "2r3-3".
            Fm = Fm.Substring(1, Fm.Length - 3)
            Dim Show As String() = RTakeApart(Fm)
            If (True = (Show(0).Contains("r") AndAlso False = Show(1).Contains("r"))) Then
                Advice.Add(
                    "乗法公式２、３によって展開します。" & vbCr & "乗法公式２、３" & vbCr & "   (x\a)²=x²\2ax+a²" & vbCr & "例  (2r3-3)²" & vbCr & "　 =(2r3)²-2*3*2r3+3²" &
                    vbCr & "　 =12-12r3+9")
                ' Square of the first term, twice the product, square of the second: "+12",
                ' RMlt("2", "-3") = "-6" times "+2r3" = "-12r3", and "+9", shown as "12-12r3+9";
                ' combining gives "21-12r3".
                Dim SqrtA As String = RMlt(Show(0), Show(0)) : Dim Sqrtb As String = RMlt("2", Show(1)) : Sqrtb = RMlt(Sqrtb, Show(0))
                Dim Sqrtc As String = RMlt(Show(1), Show(1))
                Fm = SqrtA & Sqrtb & Sqrtc : Fm = RMake(Fm) : RightAns.Add(Fm)
                Msg.Add("") : Advice.Add("同類項をまとめる要領で、有理数、無理数をそれぞれ計算します。" & vbCr & "有理数の項があるときは前に書くようにします。" & vbCr & "例  12-12r3+9=21-12r3")
                Fm = RCombineLikeTerms(Fm) : Fm = RearrangeUsualOrder(Fm) : Fm = RMake(Fm) : RightAns.Add(Fm)
            ElseIf True = (Show(0).Contains("r") AndAlso True = Show(1).Contains("r")) Then
                Advice.Add(
                    "乗法公式２、３によって展開します。" & vbCr & "乗法公式２、３" & vbCr & "   (x\a)²=x²\2ax+a²" & vbCr & "例  (r5+r3)²" & vbCr & "　 =(r5)²+2*r3*r5+(r3)²" &
                    vbCr & "　 =5+2r15+3")
                Dim SqrtA As String = RMlt(Show(0), Show(0)) : Dim Sqrtb As String = RMlt("2", Show(1)) : Sqrtb = RMlt(Sqrtb, Show(0))
                Dim Sqrtc As String = RMlt(Show(1), Show(1))
                Fm = SqrtA & Sqrtb & Sqrtc : Fm = RMake(Fm) : RightAns.Add(Fm)
                Msg.Add("") : Advice.Add("同類項をまとめる要領で、有理数、無理数をそれぞれ計算します。" & vbCr & "有理数の項があるときは前に書くようにします。" & vbCr & "例  5+2r15+3=8+2r15")
                Fm = RCombineLikeTerms(Fm) : Fm = RearrangeUsualOrder(Fm) : Fm = RMake(Fm) : RightAns.Add(Fm)
            End If
        End If
        Msg.Add("答 " & Fm) : RightAns.Add("end")
    End Sub

    '展開。(n)
    Private Sub Solve10(ByVal Fm As String)
        Msg.Add("次の計算をしなさい。" & vbCr & Space(3) & Fm)
        '分割するように切れ目を入れ、分割し、それを一つにすることで基盤の計算が可能になります。
        Dim Notation1 As Integer = 0 : Dim Blk1 As String = Fm
        ' The two blocks are joined by "+" or "-"; the first joint pattern found, in the order of
        ' these tests, becomes a comma wherever it occurs, so "r2(r2+3)-(r2-1)(r2+3)" becomes
        ' "r2(r2+3),(r2-1)(r2+3)".
        If True = Blk1.Contains(")+(") Then
            Blk1 = Blk1.Replace(")+(", "),(")
        ElseIf True = Blk1.Contains(")-(") Then
            Blk1 = Blk1.Replace(")-(", "),(")
        ElseIf True = Blk1.Contains(")+r") Then
            Blk1 = Blk1.Replace(")+r", "),r")
        ElseIf True = Blk1.Contains(")-r") Then
            Blk1 = Blk1.Replace(")-r", "),r")
        ElseIf True = Blk1.Contains("²+r") Then
            Blk1 = Blk1.Replace("²+r", "²,r")
        ElseIf True = Blk1.Contains("²-r") Then
            Blk1 = Blk1.Replace("²-r", "²,r")
        ElseIf True = Blk1.Contains("²+(") Then
            Blk1 = Blk1.Replace("²+(", "²,(")
        ElseIf True = Blk1.Contains("²-(") Then
            Blk1 = Blk1.Replace("²-(", "²,(")
        End If
        Dim Show1() As String = Blk1.Split(","c) : Dim Show11 As String = Show1(0) : Dim Show12 As String = Show1(1)
        ' Only the first bracket of each block is read: here KHead = "r2+3" and BHead = "r2-1".
        Dim KHeadStart As Integer = Show11.IndexOf("(") : Dim KHeadEnd As Integer = Show11.IndexOf(")")
        Dim KHead As String = Show11.Substring(KHeadStart + 1, KHeadEnd - KHeadStart - 1)
        KHeadStart = Show12.IndexOf("(") : KHeadEnd = Show12.IndexOf(")")
        Dim BHead As String = Show12.Substring(KHeadStart + 1, KHeadEnd - KHeadStart - 1)

        'KHeadStartは（）の左、KHeadEndは（）の右を示します。KHeadStartとKHeadEndの間にKHeadがあります。

        Dim i1 As Integer = Get_rCount(KHead) : Dim i2 As Integer = Get_rCount(BHead)
        ' notation5 packs the "r" counts as tens and units: one root in each bracket gives 11, two
        ' in each gives 22, and 21 or 12 mark the mixed shapes.
        Dim notation5 As Integer = 10 * i1 + i2 '（）内に含まれる無理数から場合分けをしていくために修正したnotation
        Dim Sym As String
        Dim Ptn As Regex

        ' The patterns fix the block order and shapes: a one-digit "r" multiplier before a
        ' bracket, a product of two brackets, or a squared bracket. Together with notation5 they
        ' set Notation1 from 1 to 13; an input matching none leaves Notation1 at 0, no Case runs,
        ' and only the question and an answer line with Fm unchanged are added.
        If True = (Regex.IsMatch(Fm, "^r\d\(.+\)[-+]\(.+\)\(.+\)$") AndAlso notation5 = 11) Then
            Notation1 = 1
        ElseIf True = (Regex.IsMatch(Fm, "^r\d\(.+\)[-+]\(.+\)\(.+\)$") AndAlso notation5 = 22) Then
            Notation1 = 2
        ElseIf True = (Regex.IsMatch(Fm, "^\(.+\)\(.+\)[-+]r\d\(.+\)$") AndAlso notation5 = 11) Then
            Notation1 = 3
        ElseIf True = (Regex.IsMatch(Fm, "^\(.+\)\(.+\)[-+]r\d\(.+\)$") AndAlso notation5 = 22) Then
            Notation1 = 4
        ElseIf True = (Regex.IsMatch(Fm, "^r\d\(.+\)[-+]\(.+\)²$") AndAlso notation5 = 11) Then
            Notation1 = 5
        ElseIf True = (Regex.IsMatch(Fm, "^r\d\(.+\)[-+]\(.+\)²$") AndAlso notation5 = 22) Then
            Notation1 = 6
        ElseIf True = (Regex.IsMatch(Fm, "^\(.+\)²[-+]r\d\(.+\)$") AndAlso notation5 = 11) Then
            Notation1 = 7
        ElseIf True = (Regex.IsMatch(Fm, "^\(.+\)²[-+]r\d\(.+\)$") AndAlso notation5 = 22) Then
            Notation1 = 8
        ElseIf True = (Regex.IsMatch(Fm, "^\(.+\)²[-+]\(.+\)\(.+\)$") AndAlso notation5 = 11) Then
            Notation1 = 9
        ElseIf True = (Regex.IsMatch(Fm, "^\(.+\)\(.+\)[-+]\(.+\)²$") AndAlso notation5 = 11) Then
            Notation1 = 10
        ElseIf True = (Regex.IsMatch(Fm, "^\(.+\)²[-+]\(.+\)²$") AndAlso notation5 = 22) Then
            Notation1 = 11
        ElseIf True = (Regex.IsMatch(Fm, "^r\d\(.+\)[-+]\(.+\)\(.+\)$") AndAlso notation5 = 21) Then
            Notation1 = 12
        ElseIf True = (Regex.IsMatch(Fm, "^\(.+\)\(.+\)[-+]r\d\(.+\)$") AndAlso notation5 = 12) Then
            Notation1 = 13
        End If

        ' Sym is read from the joint only: each pattern needs ")" or "²" right before the sign, so
        ' a "-" inside a bracket such as "(r2-1)" does not count.
        Ptn = New Regex("\)-\(|\)-r|²-r|²-\(")
        If True = Ptn.IsMatch(Fm) Then
            Sym = "-"
        Else
            Sym = "+"
        End If

        '前半は同じことをしているため、場合分けは後半の方法が異なるというだけです。
        '中央の括弧以降の項でわけ理由は同じことを行っても計算しにくい場合を考案したからです。

        'Select Case...Caseを使ってノーテーション（Number）に処理を記述しています。
        Select Case Notation1
            Case 1
                If "-" = Sym Then
                    Advice.Add("分配法則や乗法公式を利用して展開します。" & vbCr & "式の中ほどの括弧の前が「-」であれば展開して括弧で囲みます。" & vbCr & "例  r2(r2+3)-(r2-1)(r2+3)" & vbCr & "　 =2+3r2-(2+2r2-3)")
                    ' "r2(r2+3)" distributes to "+2+3r2" and "(r2-1)(r2+3)" expands to "+2+2r2-3";
                    ' with a minus joint the second part is wrapped as "-(...)" for the display
                    ' step, shown as "2+3r2-(2+2r2-3)", and RemoveAnyBracket then distributes the
                    ' -1 to give "2+3r2-2-2r2+3".
                    Fm = Fm.Replace(")-(", "),(") : Dim Show As String() = Fm.Split(","c) : Show(0) = RemoveBracketByDistributiveLaw(Show(0))
                    Show(1) = ExpandByMultiplicativeFormula(Show(1)) : Show(1) = "-(" & Show(1) & ")" : Fm = Show(0) & Show(1) : Fm = RMake(Fm) : RightAns.Add(Fm) : Msg.Add("")
                    Advice.Add("分配法則を利用して括弧をはずします。" & vbCr & "例  2+3r2-(2+2r2-3)" & vbCr & "　 =2+3r2-2-2r2+3") : Fm = RemoveAnyBracket(Fm) : Fm = RMake(Fm) : RightAns.Add(Fm)
                Else
                    Advice.Add("分配法則や乗法公式を利用して展開します。" & vbCr & "例  r2(r2+3)+(r2-1)(r2+3)" & vbCr & "　 =2+3r2+2+2r2-3")
                    Fm = Fm.Replace(")+(", "),(") : Dim Show As String() = Fm.Split(","c) : Show(0) = RemoveBracketByDistributiveLaw(Show(0))
                    Show(1) = ExpandByMultiplicativeFormula(Show(1)) : Fm = Show(0) & Show(1) : Fm = RMake(Fm) : RightAns.Add(Fm)
                End If
                Msg.Add("")
                Advice.Add("同類項をまとめる要領で、有理数、無理数をそれぞれ計算します。" & vbCr & "有理数と無理数の項があるときは有理数を前に書くようにします。" & vbCr & "例  2+3r2-2-2r2+3" &
                           vbCr & "　 =3+r2")
                ' Combining gives "+1r2+3": 2 and -2 sum to "+0", which then adds to 3. Reordering
                ' and RMake show "3+r2".
                Fm = RCombineLikeTerms(Fm) : Fm = RearrangeUsualOrder(Fm) : Fm = RMake(Fm) : RightAns.Add(Fm)
            Case 2
                If "-" = Sym Then
                    Advice.Add("分配法則や乗法公式を利用して展開します。" & vbCr & "式の後半は乗法公式４なのでまとめてしまいます。" & vbCr & "例  r2(r2+r3)-(r2-r3)(r2+r3)" &
                               vbCr & "　 =2+r6+1")
                    Fm = Fm.Replace(")-(", "),(") : Dim Show As String() = Fm.Split(","c) : Show(0) = RemoveBracketByDistributiveLaw(Show(0))
                    Show(1) = ExpandByMultiplicativeFormula(Show(1)) : Show(1) = RCombineLikeTerms(Show(1))
                    ' The second product collapses to one rational term: "(r2-r3)(r2+r3)" expands
                    ' to "+2-3", combined to "-1", so RMlt("-1", ...) can negate it to "+1"
                    ' instead of showing a bracket.
                    Fm = Show(0) & RMlt("-1", Show(1)) : Fm = RMake(Fm) : RightAns.Add(Fm)
                Else
                    Advice.Add("分配法則や乗法公式を利用して展開します。" & vbCr & "式の後半は乗法公式４なのでまとめてしまいます。" & vbCr & "例  r2(r2+r3)+(r2-r3)(r2+r3)" &
                               vbCr & "　 =2+r6-1")
                    Fm = Fm.Replace(")+(", "),(") : Dim Show As String() = Fm.Split(","c) : Show(0) = RemoveBracketByDistributiveLaw(Show(0))
                    Show(1) = ExpandByMultiplicativeFormula(Show(1)) : Show(1) = RCombineLikeTerms(Show(1)) : Fm = Show(0) & Show(1) : Fm = RMake(Fm) : RightAns.Add(Fm)
                End If
                Msg.Add("")
                Advice.Add("有理数の項をまとめます。" & vbCr & "有理数の項は前に書くようにします。" & vbCr & "例  2+r6+1" & vbCr & "　 =3+r6")
                Fm = RCombineLikeTerms(Fm) : Fm = RearrangeUsualOrder(Fm) : Fm = RMake(Fm) : RightAns.Add(Fm)
            Case 3
                If "-" = Sym Then
                    Advice.Add("分配法則や乗法公式を利用して展開します。" & vbCr & "例  (r3+1)(r3-2)-r3(r3+1)" & vbCr & "　 =3-r3-2-3-r3")
                    ' The comma goes before the sign so the second block keeps its "-":
                    ' "(r3+1)(r3-2),-r3(r3+1)", and RemoveBracketByDistributiveLaw uses "-r3" as
                    ' the multiplier, giving "-3-1r3".
                    Fm = Fm.Replace(")-r", "),-r")
                Else
                    Advice.Add("分配法則や乗法公式を利用して展開します。" & vbCr & "例  (r3+1)(r3-2)+r3(r3+1)" & vbCr & "　 =3-r3-2+3+r3")
                    Fm = Fm.Replace(")+r", "),r")
                End If
                Dim Show As String() = Fm.Split(","c) : Show(0) = ExpandByMultiplicativeFormula(Show(0))
                Show(1) = RemoveBracketByDistributiveLaw(Show(1)) : Fm = Show(0) & Show(1) : Fm = RMake(Fm) : RightAns.Add(Fm)
                Msg.Add("")
                Advice.Add("同類項をまとめる要領で、有理数、無理数をそれぞれ計算します。" & vbCr & "有理数と無理数の項があるときは有理数を前に書くようにします。" & vbCr & "例  3-r3-2-3-r3" &
                           vbCr & "　 =-2-2r3")
                Fm = RCombineLikeTerms(Fm) : Fm = RearrangeUsualOrder(Fm) : Fm = RMake(Fm) : RightAns.Add(Fm)
            Case 4
                If "-" = Sym Then
                    Advice.Add("分配法則や乗法公式を利用して展開します。" & vbCr & "式の前半は乗法公式４なのでまとめてしまいます。" & vbCr & "例  (r2-r3)(r2+r3)-r2(r3-r2)" &
                               vbCr & "　 =-1-r6+2")
                    Fm = Fm.Replace(")-r", "),-r")
                Else
                    Advice.Add("分配法則や乗法公式を利用して展開します。" & vbCr & "式の前半は乗法公式４なのでまとめてしまいます。" & vbCr & "例  (r2-r3)(r2+r3)+r2(r3-r2)" &
                               vbCr & "　 =-1+r6-2")
                    Fm = Fm.Replace(")+r", "),r")
                End If
                ' The first block is a formula 4 product, combined to a single term before the
                ' second block is distributed.
                Dim Show As String() = Fm.Split(","c) : Show(0) = ExpandByMultiplicativeFormula(Show(0)) : Show(0) = RCombineLikeTerms(Show(0))
                Show(1) = RemoveBracketByDistributiveLaw(Show(1)) : Fm = Show(0) & Show(1) : Fm = RMake(Fm) : RightAns.Add(Fm) : Msg.Add("")
                Advice.Add("同類項をまとめる要領で、有理数、無理数をそれぞれ計算します。" & vbCr & "有理数と無理数の項があるときは有理数を前に書くようにします。" & vbCr & "例  3-r3-2-3-r3" & vbCr &
                           "　 =-2-2r3")
                Fm = RCombineLikeTerms(Fm) : Fm = RearrangeUsualOrder(Fm) : Fm = RMake(Fm) : RightAns.Add(Fm)
            ' Cases 5 to 13 repeat the pattern of cases 1 to 4 for other block shapes: a
            ' multiplier before a bracket goes to RemoveBracketByDistributiveLaw, a product or
            ' square of brackets to ExpandByMultiplicativeFormula, and a minus before a bracketed
            ' second block is shown as "-(...)" and then removed with RemoveAnyBracket.
            Case 5
                If "-" = Sym Then
                    Advice.Add("分配法則や乗法公式を利用して展開します。" & vbCr & "式の中ほどの括弧の前が「-」であれば展開して括弧で囲みます。" & vbCr & "例  r6(r6-1)-(r6-1)²" &
                               vbCr & "　 =6-r6-(6-2r6+1)")
                    Fm = Fm.Replace(")-(", "),(") : Dim Show As String() = Fm.Split(","c) : Show(0) = RemoveBracketByDistributiveLaw(Show(0)) : Show(1) = ExpandByMultiplicativeFormula(Show(1))
                    Show(1) = "-(" & Show(1) & ")" : Fm = Show(0) & Show(1) : Fm = RMake(Fm) : RightAns.Add(Fm) : Msg.Add("")
                    Advice.Add("分配法則を利用して括弧をはずします。" & vbCr & "例  6-r6-(6-2r6+1)" & vbCr & "　 =6-r6-6+2r6-1") : Fm = RemoveAnyBracket(Fm) : Fm = RMake(Fm) : RightAns.Add(Fm)
                Else
                    Advice.Add("分配法則や乗法公式を利用して展開します。" & vbCr & "例  r6(r6-1)+(r6-1)²" & vbCr & "　 =6-r6+6-2r6+1")
                    Fm = Fm.Replace(")+(", "),(") : Dim Show As String() = Fm.Split(","c) : Show(0) = RemoveBracketByDistributiveLaw(Show(0))
                    Show(1) = ExpandByMultiplicativeFormula(Show(1)) : Fm = Show(0) & Show(1) : Fm = RMake(Fm) : RightAns.Add(Fm)
                End If
                Msg.Add("")
                Advice.Add("同類項をまとめる要領で、有理数、無理数をそれぞれ計算します。" & vbCr & "有理数と無理数の項があるときは有理数を前に書くようにします。" & vbCr & "例  6-r6-6+2r6-1" &
                           vbCr & "　 =-1+r6")
                Fm = RCombineLikeTerms(Fm) : Fm = RearrangeUsualOrder(Fm) : Fm = RMake(Fm) : RightAns.Add(Fm)
            Case 6
                If "-" = Sym Then
                    Advice.Add("分配法則や乗法公式を利用して展開します。" & vbCr & "式の中ほどの括弧の前が「-」であれば展開して括弧で囲みます。" & vbCr & "例  r2(r2-r6)-(r2+r6)²" &
                               vbCr & "　 =2-2r3-(2+4r3+6)")
                    Fm = Fm.Replace(")-(", "),(") : Dim Show As String() = Fm.Split(","c) : Show(0) = RemoveBracketByDistributiveLaw(Show(0)) : Show(1) = ExpandByMultiplicativeFormula(Show(1))
                    Show(1) = "-(" & Show(1) & ")" : Fm = Show(0) & Show(1) : Fm = RMake(Fm) : RightAns.Add(Fm) : Msg.Add("")
                    Advice.Add("分配法則を利用して括弧をはずします。" & vbCr & "例  2-2r3-(2+4r3+6)" & vbCr & "　 =2-2r3-2-4r3-6") : Fm = RemoveAnyBracket(Fm) : Fm = RMake(Fm) : RightAns.Add(Fm)
                Else
                    Advice.Add("分配法則や乗法公式を利用して展開します。" & vbCr & "例  r2(r2-r6)+(r2+r6)²" & vbCr & "　 =2-2r3+2+4r3+6")
                    Fm = Fm.Replace(")+(", "),(") : Dim Show As String() = Fm.Split(","c) : Show(0) = RemoveBracketByDistributiveLaw(Show(0)) : Show(1) = ExpandByMultiplicativeFormula(Show(1))
                    Fm = Show(0) & Show(1) : Fm = RMake(Fm) : RightAns.Add(Fm)
                End If
                Msg.Add("")
                Advice.Add("同類項をまとめる要領で、有理数、無理数をそれぞれ計算します。" & vbCr & "有理数と無理数の項があるときは有理数を前に書くようにします。" & vbCr & "例  2-2r3-2+4r3-6" & vbCr &
                           "　 =-6+2r3")
                Fm = RCombineLikeTerms(Fm) : Fm = RearrangeUsualOrder(Fm) : Fm = RMake(Fm) : RightAns.Add(Fm)
            Case 7
                If "-" = Sym Then
                    Advice.Add("分配法則や乗法公式を利用して展開します。" & vbCr & "例  (r5+2)²-r5(r5-1)" & vbCr & "　 =5+4r5+4-5+r5")
                    Fm = Fm.Replace("²-r", "²,-r")
                Else
                    Advice.Add("分配法則や乗法公式を利用して展開します。" & vbCr & "例  (r5+2)²+r5(r5-1)" & vbCr & "　 =5+4r5+4+5-r5")
                    Fm = Fm.Replace("²+r", "²,r")
                End If
                Dim Show As String() = Fm.Split(","c) : Show(0) = ExpandByMultiplicativeFormula(Show(0)) : Show(1) = RemoveBracketByDistributiveLaw(Show(1))
                Fm = Show(0) & Show(1) : Fm = RMake(Fm) : RightAns.Add(Fm)
                Msg.Add("")
                Advice.Add("同類項をまとめる要領で、有理数、無理数をそれぞれ計算します。" & vbCr & "有理数と無理数の項があるときは有理数を前に書くようにします。" & vbCr & "例  5+4r5+4+5-r5" & vbCr &
                           "　 =14+3r5")
                Fm = RCombineLikeTerms(Fm) : Fm = RearrangeUsualOrder(Fm) : Fm = RMake(Fm) : RightAns.Add(Fm)
            Case 8
                If "-" = Sym Then
                    Advice.Add("分配法則や乗法公式を利用して展開します。" & vbCr & "例  (r2+r3)²-r2(r2-r3)" & vbCr & "　 =2+2r6+3-2+r6")
                    Fm = Fm.Replace("²-r", "²,-r")
                Else
                    Advice.Add("分配法則や乗法公式を利用して展開します。" & vbCr & "例  (r2+r3)²+r2(r2-r3)" & vbCr & "　 =2+2r6+3+2-r6")
                    Fm = Fm.Replace("²+r", "²,r")
                End If
                Dim Show As String() = Fm.Split(","c) : Show(0) = ExpandByMultiplicativeFormula(Show(0)) : Show(1) = RemoveBracketByDistributiveLaw(Show(1))
                Fm = Show(0) & Show(1) : Fm = RMake(Fm) : RightAns.Add(Fm)
                Msg.Add("")
                Advice.Add("同類項をまとめる要領で、有理数、無理数をそれぞれ計算します。" & vbCr & "有理数と無理数の項があるときは有理数を前に書くようにします。" & vbCr & "例  2+2r6+3+2-r6" & vbCr &
                           "　 =7+r6")
                Fm = RCombineLikeTerms(Fm) : Fm = RearrangeUsualOrder(Fm) : Fm = RMake(Fm) : RightAns.Add(Fm)
            Case 9
                If "-" = Sym Then
                    Advice.Add(
                        "分配法則や乗法公式を利用して展開します。" & vbCr & "式の中ほどの括弧の前が「-」であれば展開して括弧で囲みます。" & vbCr & "例  (r5-2)²-(r5+2)(r5-3)" & vbCr & "　 =5-4r5+4-(5-r5-6)")
                    Fm = Fm.Replace("²-(", "²,(") : Dim Show As String() = Fm.Split(","c) : Show(0) = ExpandByMultiplicativeFormula(Show(0))
                    Show(1) = ExpandByMultiplicativeFormula(Show(1)) : Show(1) = "-(" & Show(1) & ")" : Fm = Show(0) & Show(1) : Fm = RMake(Fm) : RightAns.Add(Fm) : Msg.Add("")
                    Advice.Add("分配法則を利用して括弧をはずします。" & vbCr & "例  5-4r5+4-(5-r5-6)" & vbCr & "　 =5-4r5+4-5+r5+6") : Fm = RemoveAnyBracket(Fm) : Fm = RMake(Fm) : RightAns.Add(Fm)
                Else
                    Advice.Add(
                        "分配法則や乗法公式を利用して展開します。" & vbCr & "例  (r5-2)²+(r5+2)(r5-3)" & vbCr & "　 =5-4r5+4+5-r5-6")
                    Fm = Fm.Replace("²+(", "²,(") : Dim Show As String() = Fm.Split(","c) : Show(0) = ExpandByMultiplicativeFormula(Show(0))
                    Show(1) = ExpandByMultiplicativeFormula(Show(1)) : Fm = Show(0) & Show(1) : Fm = RMake(Fm) : RightAns.Add(Fm)
                End If
                Msg.Add("")
                Advice.Add("同類項をまとめる要領で、有理数、無理数をそれぞれ計算します。" & vbCr & "有理数と無理数の項があるときは有理数を前に書くようにします。" & vbCr & "例  5-4r5+4-5+r5+6" & vbCr &
                           "　 =10-3r5")
                Fm = RCombineLikeTerms(Fm) : Fm = RearrangeUsualOrder(Fm) : Fm = RMake(Fm) : RightAns.Add(Fm)
            Case 10
                If "-" = Sym Then
                    Advice.Add(
                        "分配法則や乗法公式を利用して展開します。" & vbCr & "式の中ほどの括弧の前が「-」であれば展開して括弧で囲みます。" & vbCr & "例  (r5-2)(r5-1)-(r5-2)²" & vbCr & "　 =5-3r5+2-(5-4r5+4)")
                    Fm = Fm.Replace(")-(", "),(") : Dim Show As String() = Fm.Split(","c) : Show(0) = ExpandByMultiplicativeFormula(Show(0))
                    Show(1) = ExpandByMultiplicativeFormula(Show(1)) : Show(1) = "-(" & Show(1) & ")" : Fm = Show(0) & Show(1) : Fm = RMake(Fm) : RightAns.Add(Fm) : Msg.Add("")
                    Advice.Add("分配法則を利用して括弧をはずします。" & vbCr & "例  5-3r5+2-(5-4r5+4)" & vbCr & "　 =5-3r5+2-5+4r5-4") : Fm = RemoveAnyBracket(Fm) : Fm = RMake(Fm) : RightAns.Add(Fm)
                Else
                    Advice.Add("分配法則や乗法公式を利用して展開します。" & vbCr & "例  (r5-2)(r5-1)+(r5-2)²" & vbCr & "　 =5-3r5+2+5-4r5+4")
                    Fm = Fm.Replace(")+(", "),(") : Dim Show As String() = Fm.Split(","c) : Show(0) = ExpandByMultiplicativeFormula(Show(0))
                    Show(1) = ExpandByMultiplicativeFormula(Show(1)) : Fm = Show(0) & Show(1) : Fm = RMake(Fm) : RightAns.Add(Fm)
                End If
                Msg.Add("")
                Advice.Add("同類項をまとめる要領で、有理数、無理数をそれぞれ計算します。" & vbCr & "有理数と無理数の項があるときは有理数を前に書くようにします。" & vbCr & "例  5-3r5+2+5-4r5+4" & vbCr &
                           "　 =16-7r5")
                Fm = RCombineLikeTerms(Fm) : Fm = RearrangeUsualOrder(Fm) : Fm = RMake(Fm) : RightAns.Add(Fm)
            Case 11
                If "-" = Sym Then
                    Advice.Add("分配法則や乗法公式を利用して展開します。" & vbCr & "式の中ほどの括弧の前が「-」であれば展開して括弧で囲みます。" & vbCr & "例  (r5+r2)²-(r5-r2)²" & vbCr & "　 =5+2r10+2-(5-2r10+2)")
                    Fm = Fm.Replace("²-(", "²,(") : Dim Show As String() = Fm.Split(","c) : Show(0) = ExpandByMultiplicativeFormula(Show(0))
                    Show(1) = ExpandByMultiplicativeFormula(Show(1)) : Show(1) = "-(" & Show(1) & ")" : Fm = Show(0) & Show(1) : Fm = RMake(Fm) : RightAns.Add(Fm) : Msg.Add("")
                    Advice.Add("分配法則を利用して括弧をはずします。" & vbCr & "例  5+2r10+2-(5-2r10+2)" & vbCr & "　 =5+2r10+2-5+2r10-2") : Fm = RemoveAnyBracket(Fm) : Fm = RMake(Fm) : RightAns.Add(Fm)
                Else
                    Advice.Add("分配法則や乗法公式を利用して展開します。" & vbCr & "例  (r5+r2)²+(r5-r2)²" & vbCr & "　 =5+2r10+2+5-2r10+2")
                    Fm = Fm.Replace("²+(", "²,(") : Dim Show As String() = Fm.Split(","c) : Show(0) = ExpandByMultiplicativeFormula(Show(0))
                    Show(1) = ExpandByMultiplicativeFormula(Show(1)) : Fm = Show(0) & Show(1) : Fm = RMake(Fm) : RightAns.Add(Fm)
                End If
                Msg.Add("")
                ' The hint depends on the joint because, in the examples given, the minus form
                ' cancels the rational terms while the plus form cancels the roots.
                If "-" = Sym Then
                    Advice.Add("同類項をまとめる要領で、有理数、無理数をそれぞれ計算します。" & vbCr & "例  5+2r10+2-5+2r10-2" & vbCr & "　 =4r10")
                Else
                    Advice.Add("同類項をまとめる要領で、有理数、無理数をそれぞれ計算します。" & vbCr & "例  5+2r10+2+5-2r10+2" & vbCr & "　 =14")
                End If
                Fm = RCombineLikeTerms(Fm) : Fm = RearrangeUsualOrder(Fm) : Fm = RMake(Fm) : RightAns.Add(Fm)
            Case 12
                If "-" = Sym Then
                    Advice.Add("分配法則や乗法公式を利用して展開します。" & vbCr & "式の中ほどの括弧の前が「-」であれば展開して括弧で囲みます。" & vbCr & "例  r2(r3+r2)-(r6+1)(r6-3)" & vbCr & "　 =r6+2-(6-2r6-3)")
                    Fm = Fm.Replace(")-(", "),(") : Dim Show As String() = Fm.Split(","c) : Show(0) = RemoveBracketByDistributiveLaw(Show(0))
                    Show(1) = ExpandByMultiplicativeFormula(Show(1)) : Show(1) = "-(" & Show(1) & ")" : Fm = Show(0) & Show(1) : Fm = RMake(Fm) : RightAns.Add(Fm) : Msg.Add("")
                    Advice.Add("分配法則を利用して括弧をはずします。" & vbCr & "例  r6+2-(6-2r6-3)" & vbCr & "　 =r6+2-6+2r6+3") : Fm = RemoveAnyBracket(Fm) : Fm = RMake(Fm) : RightAns.Add(Fm)
                Else
                    Advice.Add("分配法則や乗法公式を利用して展開します。" & vbCr & "例  r2(r3+r2)+(r6+1)(r6-3)" & vbCr & "　 =r6+2+6-2r6-3")
                    Fm = Fm.Replace(")+(", "),(") : Dim Show As String() = Fm.Split(","c) : Show(0) = RemoveBracketByDistributiveLaw(Show(0))
                    Show(1) = ExpandByMultiplicativeFormula(Show(1)) : Fm = Show(0) & Show(1) : Fm = RMake(Fm) : RightAns.Add(Fm)
                End If
                Msg.Add("")
                Advice.Add("同類項をまとめる要領で、有理数、無理数をそれぞれ計算します。" & vbCr & "有理数と無理数の項があるときは有理数を前に書くようにします。" & vbCr & "例  r6+2+6-2r6-3" & vbCr &
                           "　 =5-r6")
                Fm = RCombineLikeTerms(Fm) : Fm = RearrangeUsualOrder(Fm) : Fm = RMake(Fm) : RightAns.Add(Fm)
            Case 13
                If "-" = Sym Then
                    Advice.Add("分配法則や乗法公式を利用して展開します。" & vbCr & "例  (r6+1)(r6-3)-r2(r3+r2)" & vbCr & "　 =6-2r6-3-r6-2")
                    Fm = Fm.Replace(")-r", "),-r") : Dim Show As String() = Fm.Split(","c) : Show(0) = ExpandByMultiplicativeFormula(Show(0))
                    Show(1) = RemoveBracketByDistributiveLaw(Show(1)) : Fm = Show(0) & Show(1) : Fm = RMake(Fm) : RightAns.Add(Fm)
                Else
                    Advice.Add("分配法則や乗法公式を利用して展開します。" & vbCr & "例  (r6+1)(r6-3)+r2(r3+r2)" & vbCr & "　 =6-2r6-3+r6+2")
                    Fm = Fm.Replace(")+r", "),r") : Dim Show As String() = Fm.Split(","c) : Show(0) = ExpandByMultiplicativeFormula(Show(0))
                    Show(1) = RemoveBracketByDistributiveLaw(Show(1)) : Fm = Show(0) & Show(1) : Fm = RMake(Fm) : RightAns.Add(Fm)
                End If
                Msg.Add("")
                Advice.Add("同類項をまとめる要領で、有理数、無理数をそれぞれ計算します。" & vbCr & "有理数と無理数の項があるときは有理数を前に書くようにします。" & vbCr & "例  6-2r6-3-r6-2" & vbCr & "　 =1-3r6")
                Fm = RCombineLikeTerms(Fm) : Fm = RearrangeUsualOrder(Fm) : Fm = RMake(Fm) : RightAns.Add(Fm)
        End Select
        Msg.Add("答 " & Fm) : RightAns.Add("end")
    End Sub

    '9,10の簡潔化。
    Private Function RemoveBracketByDistributiveLaw(ByVal Fm As String) As String
        ' The multiplier is the text before the first "(" and the last character is taken as the
        ' closing ")": "r2(r2+3)" gives "+2+3r2". The multiplier must be a number or radical that
        ' RMlt can read, which is why RemoveAnyBracket writes a 1 after a bare sign.
        Dim idxPoint As Integer = Fm.IndexOf("(") : Dim Sqrt1 As String = Fm.Substring(0, idxPoint)
        Dim Sqrt2 As String = Fm.Substring(idxPoint + 1, Fm.Length - (idxPoint + 2))
        Dim Sign As String() = RTakeApart(Sqrt2)
        Fm = ""
        For Each Term As String In Sign
            Fm &= RMlt(Sqrt1, Term)
        Next
        Return Fm
    End Function

    '9,10の簡潔化。
    Private Function RemoveAnyBracket(ByVal Fm As String) As String
        ' Writing "-(" as "-1(" gives the bracket a multiplier; only one of the two forms is
        ' rewritten per call. "2+3r2-(2+2r2-3)" becomes "2+3r2-1(2+2r2-3)".
        If True = Fm.Contains("-(") Then
            Fm = Fm.Replace("-(", "-1(")
        ElseIf True = Fm.Contains("+(") Then
            Fm = Fm.Replace("+(", "+1(")
        End If
        ' Each pass takes the first "(", searches back from it to the nearest "+" or "-" so the
        ' multiplier keeps its sign, finds the next ")", and replaces that slice with the
        ' distributed terms: "-1(2+2r2-3)" becomes "-2-2r2+3". The loop stops once no "(" is left.
        While (True = Fm.Contains("("))
            Dim idxL As Integer = Fm.IndexOf("(")
            Dim idxP As Integer = Fm.LastIndexOfAny("-+".ToCharArray, idxL)
            Dim idxR As Integer = Fm.IndexOf(")", idxL)
            Dim Str1 As String = Fm.Substring(0, idxP)
            Dim Str2 As String = Fm.Substring(idxP, idxR - idxP + 1)
            Dim Str3 As String = Fm.Substring(idxR + 1)
            Str2 = RemoveBracketByDistributiveLaw(Str2)
            Fm = Str1 & Str2 & Str3
        End While
        Return Fm
    End Function

    ''' <summary>乗法公式によって展開します。</summary>
    Private Function ExpandByMultiplicativeFormula(ByVal Fm As String) As String
        ' A squared bracket: "(r6-1)²" loses "(" and ")²", and x², 2ax and a² are built from the
        ' signed terms "+1r6" and "-1", giving "+6", "-2r6" and "+1".
        If True = Fm.Contains("²") Then
            Fm = Fm.Substring(1, Fm.Length - 3)
            Dim Show As String() = RTakeApart(Fm)
            Dim HeadRoot As String = RMlt(Show(0), Show(0))
            Dim LastRoot As String = RMlt("2", Show(1)) : LastRoot = RMlt(LastRoot, Show(0))
            Dim SquareSqrt As String = RMlt(Show(1), Show(1))
            Fm = HeadRoot & LastRoot & SquareSqrt
        Else
            ' Two brackets side by side: the first ")" ends the first bracket, the second starts
            ' two characters later, and the last character is taken as its ")". The first term of
            ' the first bracket serves as the shared x for the middle term.
            Dim idxPoint As Integer = Fm.IndexOf(")")
            Dim InFirstSqrt As String = Fm.Substring(1, idxPoint - 1)
            Dim InLastSqrt As String = Fm.Substring(idxPoint + 2, Fm.Length - (idxPoint + 3))
            Dim FirstSign As String() = RTakeApart(InFirstSqrt)
            Dim LastSign As String() = RTakeApart(InLastSqrt)

            ' Opposite second terms leave only x² and a*b; otherwise the middle term (a+b)x is
            ' included: "(r2-1)(r2+3)" gives "+2", "+2r2" and "-3".
            If (FirstSign(1) = RMlt("-1", LastSign(1))) Then
                Dim HeadRoot As String = RMlt(FirstSign(0), LastSign(0))
                Dim LastRoot As String = RMlt(FirstSign(1), LastSign(1))
                Fm = HeadRoot & LastRoot
            Else
                Dim HeadRoot As String = RMlt(FirstSign(0), LastSign(0))
                Dim MiddleRoot As String = RAdd(FirstSign(1), LastSign(1))
                MiddleRoot = RMlt(MiddleRoot, FirstSign(0))
                Dim LastRoot As String = RMlt(FirstSign(1), LastSign(1))
                Fm = HeadRoot & MiddleRoot & LastRoot
            End If
        End If
        Return Fm
    End Function

    '根号の数を数える。サブルーチン。
    Private Function Get_rCount(ByVal Fm As String) As Integer
        ' Removes every character except "r" and returns the length of what is left: "r2+r3" gives
        ' 2.
        Dim Ptn As Regex = New Regex("[^r]") : Fm = Ptn.Replace(Fm, "") : Return Fm.Length
    End Function

    'self*root2など（）展開する時に生まれる状態を表すメソッド。
    Private Function MltState(ByVal TermA As String, ByVal TermB As String) As String
        ' Builds an unevaluated product of two signed terms for display: the sign is "+" when both
        ' first characters match and "-" otherwise, so both terms must begin with "+" or "-", as
        ' RTakeApart's terms do. "-3" and "+2r2" give "-3*2r2".
        Dim Ans As String : Dim Sym As String
        If TermA.Substring(0, 1) = TermB.Substring(0, 1) Then Sym = "+" Else Sym = "-"
        TermA = TermA.Substring(1) : TermB = TermB.Substring(1)
        Ans = Sym & TermA & "*" & TermB : Ans = Ans
        Return Ans
    End Function

    ''' <summary>
    ''' CInt rounds the square root to the nearest integer, which is squared back and compared: 16
    ''' gives 4 and 16, True; 18 gives 4 and 16, False; 1 counts as square.
    ''' </summary>
    Private Function IsSquareNumber(ByVal Number As Integer) As Boolean '平方数の判定。
        Dim Start As Integer = CInt(Math.Sqrt(Number))
        If Math.Pow(Start, 2) = Number Then Return True Else Return False
    End Function

    ''' <summary>
    ''' True when some i from 2 up to the rounded root has i² dividing the number: 18 finds i = 3. A
    ''' perfect square above 1 counts, and 1 gives False because the loop is empty.
    ''' </summary>
    Private Function IsSquareFactor(ByVal Number As Integer) As Boolean '平方因数をもつかどうかの判定。
        Dim Start As Integer = CInt(Math.Sqrt(Number))
        For i As Integer = 2 To Start
            Dim a As Integer = Number \ (i * i)
            If Number = a * i * i Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Tries every n from 1 to the larger argument and keeps the last common divisor, so GCD(12,
    ''' 18) = 6. With a 0 and a positive argument the positive one is returned, GCD(0, 3) = 3, so
    ''' RAdd can divide a zero sum by it. A negative argument works beside a positive one because
    ''' Mod leaves 0 for any divisor of it; when neither is positive the loop does not run and 0 is
    ''' returned.
    ''' </summary>
    Public Function GCD(ByVal N1 As Integer, ByVal N2 As Integer) As Integer '最大公約数
        Dim i As Integer
        Dim Start As Integer = Math.Max(N1, N2)
        For n As Integer = 1 To Start
            If 0 = N1 Mod n And 0 = N2 Mod n Then i = n
        Next
        Return i
    End Function

    ''' <summary>
    ''' Keeps the last n whose square divides the number, which is the largest: 72 gives 6 (36
    ''' divides 72), 12 gives 2, a number with no square factor gives 1, and 0 gives 0 because the
    ''' loop does not run.
    ''' </summary>
    Private Function GetSquareFactor(ByVal Number As Integer) As Integer '平方因数の最大のものを得る
        Dim i As Integer
        Dim Start As Integer = CInt(Math.Sqrt(Number))
        For n As Integer = 1 To Start
            If 0 = Number Mod (n * n) Then i = n
        Next
        Return i
    End Function

    ''' <summary>
    ''' "-2r5" gives 5 and "+4" gives 1. The text after "r" must be a whole number, so a fraction
    ''' term is split at "/" before this is called, as RMlt, RAdd and Yurika do.
    ''' </summary>
    Private Function InRoot(ByVal RootNumber As String) As Integer '平方根内の数を返す。
        Dim i As Integer
        If True = RootNumber.Contains("r") Then
            Dim Point As Integer = RootNumber.IndexOf("r")
            i = CInt(RootNumber.Substring(Point + 1))
        Else
            i = 1
        End If
        Return i
    End Function

    ''' <summary>
    ''' "r5" and "+r5" give 1, "-r5" gives -1, "2r3" gives 2, "+1r2" gives 1, "-6r7" gives -6, and a
    ''' term without "r" is read whole, "-3" giving -3.
    ''' </summary>
    Private Function OutRoot(ByVal RootNumber As String) As Integer '平方根外を返す
        Dim i As Integer
        Dim Point As Integer = RootNumber.IndexOf("r")
        If True = RootNumber.StartsWith("r") OrElse True = RootNumber.StartsWith("+r") Then
            i = 1
        ElseIf True = RootNumber.StartsWith("-r") Then
            i = -1
        ElseIf False = (RootNumber.Contains("r")) Then
            i = CInt(RootNumber)
        Else
            i = CInt(RootNumber.Substring(0, Point))
        End If
        Return i
    End Function

    ''' <summary>
    ''' Radicand 1 is written as nothing, which is how a fully simplified root disappears from
    ''' results built as n(x) &amp; r(y): n(4) &amp; r(1) = "4".
    ''' </summary>
    Private Function r(ByVal Number As Integer) As String
        '整数から根号への変換
        If 1 = Number Then '根号内が１の時は、空文字を返す。
            Return ""
        Else
            Return "r"c & CStr(Number)
        End If
    End Function

    Private Function n(ByVal Number As Integer) As String '整数を文字列に変換するだけ
        Return Number.ToString()
    End Function

    '根号外でマイナスやプラス符号の目立ちすぎる１(or-1)を除くもの
    Private Function RMake(ByVal Fm As String) As String
        ' Rewrites the string without evaluating it, removing a coefficient 1 in front of "r" and
        ' a leading "+": "+1r6/3" becomes "+r6/3" and then "r6/3", and "2r3/1" loses its "/1". The
        ' 1 is removed only at the start or right after "/", "-", "+", "*", "|" or "(", so "11r2"
        ' keeps its digits.
        If True = Fm.StartsWith("1r") Then Fm = Fm.Substring(1)
        If True = Fm.Contains("/1r") Then
            Dim Point As Integer = Fm.IndexOf("/1r") : Fm = Fm.Substring(0, Point + 1) & Fm.Substring(Point + 2)
        End If
        If True = Fm.EndsWith("/1") Then Fm = Fm.Replace("/1", "")
        Fm = Fm.Replace("-1r", "-r") : Fm = Fm.Replace("+1r", "+r") : Fm = Fm.Replace("*1r", "*r") : Fm = Fm.Replace("|1r", "|r")
        If True = Fm.StartsWith("+") Then Fm = Fm.Substring(1) '"+"を除去(先頭)
        Fm = Fm.Replace("(+", "(") : Fm = Fm.Replace("(1r", "(r")
        Return Fm
    End Function

    Private Function RMlt(ByVal SqrtA As String, ByVal SqrtB As String) As String
        Dim Ans As String
        If True = (SqrtA = "+0" OrElse SqrtB = "+0") Then '0が一方でも含まれたら全体を0にします。
            Ans = "+0"
            Return Ans
        End If
        Dim RSqrtA As String : Dim LSqrtA As String : Dim RSqrtB As String : Dim LSqrtB As String
        Dim OutSqrtA As Integer : Dim InSqrtA As Integer : Dim OutSqrtB As Integer : Dim InSqrtB As Integer : Dim OutAns As Integer '外ルート()内数字
        Dim InAns As Integer : Dim RAns As Integer '無理数、分母
        Dim i As Integer
        ' A term is split at its first "/" into numerator and denominator, and the denominator
        ' goes through CInt, so it must be a plain integer; a term without "/" has denominator 1.
        If True = SqrtA.Contains("/") Then '||分数を含んでいる||
            i = SqrtA.IndexOf("/") : LSqrtA = SqrtA.Substring(0, i) : RSqrtA = SqrtA.Substring(i + 1)
        Else
            LSqrtA = SqrtA : RSqrtA = "1"
        End If
        If True = SqrtB.Contains("/") Then '||分数を含んでいる||
            i = SqrtB.IndexOf("/") : LSqrtB = SqrtB.Substring(0, i) : RSqrtB = SqrtB.Substring(i + 1)
        Else
            LSqrtB = SqrtB : RSqrtB = "1"
        End If
        OutSqrtA = OutRoot(LSqrtA) : InSqrtA = InRoot(LSqrtA) : OutSqrtB = OutRoot(LSqrtB) : InSqrtB = InRoot(LSqrtB)
        ' Coefficients and radicands multiply separately, then the radicand is simplified: "r2"
        ' times "2r6" gives OutAns = 2 and InAns = 12, whose square factor 2 moves out, so OutAns
        ' = 4, InAns = 3 and the result is "+4r3".
        OutAns = OutSqrtA * OutSqrtB : InAns = InSqrtA * InSqrtB : RAns = CInt(RSqrtA) * CInt(RSqrtB)
        If True = IsSquareNumber(InAns) Then
            OutAns = OutAns * GetSquareFactor(InAns)
            InAns = 1 '平方数なら片方は1にする
        ElseIf True = IsSquareFactor(InAns) Then
            OutAns = OutAns * GetSquareFactor(InAns)
            InAns \= GetSquareFactor(InAns) * GetSquareFactor(InAns)
        End If
        ' Only the coefficient and the denominator are reduced: "2/3" times "3" gives 6 over 3,
        ' GCD 3, so the result is "+2".
        If True <> (1 = GCD(OutAns, RAns)) Then '最大公約数が1でない時は約分できる！
            Dim GCF As Integer = GCD(OutAns, RAns)
            OutAns = OutAns \ GCF
            RAns = RAns \ GCF
        End If
        '整形
        If True = (RAns = 1) Then Ans = n(OutAns) & r(InAns) Else Ans = n(OutAns) & r(InAns) & "/" & n(RAns)
        '符号
        If 0 < OutAns Then Ans = "+" & Ans '正で符号が省略されている。
        ' Positive results carry "+" and negative ones their "-", so terms can be concatenated
        ' directly; a zero coefficient gets neither.
        Return Ans
    End Function

    ''' <summary>
    ''' Adds two like terms, fractions included: the numerator is a*dB + b*dA over dA*dB, reduced by
    ''' the GCD. "-2r5" plus "+2r5/3" gives -2*3 + 2*1 = -4 over 3, so "-4r5/3". The root is taken
    ''' from SqrtA, and only when both terms contain "r"; two rational terms give a rational result.
    ''' </summary>
    Private Function RAdd(ByVal SqrtA As String, ByVal SqrtB As String) As String
        Dim Ans As String : Dim LSqrtA As String : Dim RSqrtA As String : Dim LSqrtB As String : Dim RSqrtB As String : Dim Sym As String
        Dim OutSqrtA As Integer : Dim OutSqrtB As Integer : Dim OutAns As Integer : Dim RAns As Integer : Dim GCF As Integer : Dim i As Integer
        If True = SqrtA.Contains("/") Then
            '||分数を含んでいる||
            i = SqrtA.IndexOf("/") : LSqrtA = SqrtA.Substring(0, i) : RSqrtA = SqrtA.Substring(i + 1)
        Else
            LSqrtA = SqrtA : RSqrtA = "1"
        End If
        If True = SqrtB.Contains("/") Then
            '分数を含んでいる
            i = SqrtB.IndexOf("/") : LSqrtB = SqrtB.Substring(0, i) : RSqrtB = SqrtB.Substring(i + 1)
        Else
            LSqrtB = SqrtB : RSqrtB = "1"
        End If
        If True = (SqrtA.Contains("r") AndAlso SqrtB.Contains("r")) Then
            Sym = r(InRoot(LSqrtA)) '同じ数字が内側(等数)の結果が返される。
        Else : Sym = ""
        End If
        OutSqrtA = OutRoot(LSqrtA) : OutSqrtB = OutRoot(LSqrtB)
        OutAns = OutSqrtA * CInt(RSqrtB) + OutSqrtB * CInt(RSqrtA) : RAns = CInt(RSqrtA) * CInt(RSqrtB)
        GCF = GCD(OutAns, RAns)
        OutAns = OutAns \ GCF : RAns = RAns \ GCF '【※】分子と分母両方、最大公約数で割る。
        ' A zero sum is returned as "+0", the marker RMlt checks for and RCombineLikeTerms
        ' removes.
        If 0 = OutAns Then
            '計算結果が0(=加算と減算の結果無理数の項がなくなる時)
            Ans = "+0"
            Return Ans
        End If
        '整形
        If 1 = RAns Then Ans = n(OutAns) & Sym Else Ans = n(OutAns) & Sym & "/" & n(RAns)
        If False = Ans.StartsWith("-") Then Ans = "+" & Ans

        Return Ans
    End Function

    Private Function RTakeApart(ByVal Fm As String) As String()
        ' Adds a leading "+" if missing, writes an explicit 1 after each sign before "r", then
        ' puts a comma before every sign and splits, dropping the empty first piece: "r2-3"
        ' becomes "+1r2-3", then ",+1r2,-3", giving "+1r2" and "-3". Every returned term starts
        ' with a sign, which MltState and the term comparisons in Solve9 rely on.
        If False = Fm.StartsWith("+") AndAlso False = Fm.StartsWith("-") Then Fm = "+" & Fm
        Fm = Fm.Replace("+r", "+1r") : Fm = Fm.Replace("-r", "-1r")
        Fm = Fm.Replace("-", ",-") : Fm = Fm.Replace("+", ",+")
        Dim Show As String() = Fm.Split(",".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
        Return Show
    End Function

    ''' <summary>
    ''' Rationalises one fraction term by multiplying top and bottom by the denominator's root, then
    ''' moves square factors out of the numerator root and reduces the coefficients by their GCD:
    ''' "2/r3" gives "2r3/3", and "4/r2" gives "2r2/1", which RMake shortens to "2r2". A term
    ''' without "/" is returned unchanged.
    ''' </summary>
    Private Function Yurika(ByVal Fm As String) As String
        Dim Ans As String
        If False = Fm.Contains("/") Then
            Ans = Fm
        Else
            Dim Point As Integer = Fm.IndexOf("/")
            Dim LSqrt As String = Fm.Substring(0, Point) : Dim RSqrt As String = Fm.Substring(Point + 1)
            Dim OutLSqrt As Integer = OutRoot(LSqrt) : Dim InLSqrt As Integer = InRoot(LSqrt)
            Dim OutRSqrt As Integer = OutRoot(RSqrt) : Dim InRSqrt As Integer = InRoot(RSqrt)
            ' The numerator radicand gains the denominator's root, and that root squared becomes a
            ' factor of the denominator coefficient: "3/2r5" gets InLSqrt = 5 and OutRSqrt = 10,
            ' giving "3r5/10".
            InLSqrt *= InRSqrt : OutRSqrt *= InRSqrt
            If True = IsSquareNumber(InLSqrt) Then
                OutLSqrt *= GetSquareFactor(InLSqrt)
                InLSqrt = 1
            ElseIf True = IsSquareFactor(InLSqrt) Then
                OutLSqrt *= GetSquareFactor(InLSqrt)
                InLSqrt \= GetSquareFactor(InLSqrt) * GetSquareFactor(InLSqrt)
            End If
            Dim GCF As Integer = GCD(OutLSqrt, OutRSqrt)
            OutLSqrt \= GCF : OutRSqrt \= GCF
            Ans = n(OutLSqrt) & r(InLSqrt) & "/" & n(OutRSqrt)
            Ans = RMake(Ans)
        End If
        Return Ans
    End Function

    Private Function RCombineLikeTerms(ByVal Fm As String) As String
        ' Each term is compared with every later one by its radical part (GetId, "" for rational
        ' terms); a match adds the earlier term into the later slot and blanks the earlier one, so
        ' matches keep folding forward. "4-2r2-6r2+6" gives "-8r2+10": the r2 terms meet in the
        ' third slot and the rational terms in the last.
        Dim Sign As String() = RTakeApart(Fm)
        For i As Integer = 0 To Sign.Length - 1
            For ii As Integer = (i + 1) To Sign.Length - 1
                Dim TagA As String = GetId(Sign(i)) : Dim TagB As String = GetId(Sign(ii))
                If ("" <> Sign(i) AndAlso "" <> Sign(ii)) AndAlso (TagA = TagB) Then
                    Sign(ii) = RAdd(Sign(i), Sign(ii))
                    Sign(i) = ""
                End If
            Next
        Next
        ' A pair that cancels leaves "+0", which is removed unless it is the whole result, so an
        ' expression summing to zero comes back as "+0".
        Fm = "" : For Each Term As String In Sign : Fm &= Term : Next : If "+0" <> Fm Then Fm = Fm.Replace("+0", "")
        Return Fm
    End Function

    ''' <summary>
    ''' "-2r5/3" gives "r5", "+3r2" gives "r2", and a rational term gives "".
    ''' </summary>
    Private Function GetId(ByVal Term As String) As String
        Dim Ans As String
        If True = (Term.Contains("r") AndAlso Term.Contains("/")) Then
            '分母が含まれた無理数の項である場合。
            Dim Point As Integer = Term.IndexOf("/")
            Term = Term.Substring(0, Point)
            Point = Term.IndexOf("r") : Ans = Term.Substring(Point)
        ElseIf True = (Term.Contains("r") AndAlso False = (Term.Contains("/"))) Then
            '無理数の項である場合。
            Dim Point As Integer = Term.IndexOf("r")
            Ans = Term.Substring(Point)
        Else : Ans = ""
        End If
        Return Ans
    End Function

    ''' <summary>
    ''' Moves the first term without "r" to the front and appends the rest in their order, then
    ''' drops a leading "+": "-8r2+10" becomes "+10-8r2" and then "10-8r2". The lookup of ResIdx(0)
    ''' expects at least one rational term.
    ''' </summary>
    Private Function RearrangeUsualOrder(ByVal Fm As String) As String
        Dim Show As String() = RTakeApart(Fm)
        If False = Show(0).StartsWith("-") AndAlso False = Show(0).StartsWith("+") Then Show(0) = "+" & Show(0)
        Dim ResIdx As IEnumerable(Of String) = Show.Where(Function(term) False = term.Contains("r"))
        If "" <> ResIdx(0) Then
            Dim x As Integer = Array.IndexOf(Show, ResIdx(0)) : Fm = Show(x) : Show(x) = ""
            For Each Term As String In Show : Fm &= Term : Next
            If True = Fm.StartsWith("+") Then Fm = Fm.Substring(1) '+符号を除く
        End If
        Return Fm
    End Function

    ''' <summary>
    ''' Compares the numerator's coefficient with the denominator, which must be a plain integer
    ''' after "/": "10r3/6" gives GCD(10, 6) = 2, so True.
    ''' </summary>
    Private Function IsReducible(ByVal Fm As String) As Boolean
        Dim Show As String() = Fm.Split("/"c) : Dim SqrtL As String = Show(0) : Dim SqrtR As String = Show(1)
        Dim OutLSqrt As Integer = OutRoot(SqrtL)
        Dim InRSqrt As Integer = CInt(Show(1))
        If 1 <> GCD(OutLSqrt, InRSqrt) Then Return True Else Return False
    End Function
End Class
