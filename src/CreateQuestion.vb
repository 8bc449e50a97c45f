''' <summary>
''' Generates randomized square-root practice expressions as display strings. A number preceded by
''' "r" stands for its square root, and the first set also puts a Japanese instruction line ahead of
''' each expression. The constructor picks one of ten private generators by question type. Each
''' generator builds a fixed-order list by drawing integers from enumerated pools or repeated random
''' draws, filtered through IsSquareNumber, IsSquareFactor, GCD and GetSquareFactor. Most generators
''' tidy each string with RMake to drop unit coefficients and surplus plus signs. The constructor
''' then trims or tops up the list to the requested count, and ResultQuestion hands back the stored
''' list.
''' </summary>
Public Class CreateQuestion
    ''' <summary>
    ''' Every random choice in the class, including the trimming in the constructor, comes from this
    ''' one instance. It is seeded with the millisecond part of the current time, a value from 0 to
    ''' 999.
    ''' </summary>
    Private cRnd As New Random(DateTime.Now.Millisecond)
    ''' <summary>
    ''' Holds one generator's output until the constructor replaces it with the selected list.
    ''' ResultQuestion returns this same list instance.
    ''' </summary>
    Private Question As List(Of String)
    ''' <summary>
    ''' The requested number of questions. The value 100 is treated as "take one full pass as
    ''' generated".
    ''' </summary>
    Private QC As Integer
    ''' <summary>
    ''' QuestionType 1 to 10 picks the generator. With the default count of 100, the first pass is
    ''' kept as is. Any other count sends the code through the selection logic below.
    ''' </summary>
    Public Sub New(ByVal QuestionType As Integer, Optional ByVal QuestionCount As Integer = 100)
        Dim TList As New List(Of String)
        QC = QuestionCount
        ' Each pass calls the generator again, so every iteration brings new random draws. The
        ' loop ends only through one of the Exit Do branches.
        Do
            Select Case QuestionType
                Case 1
                    Question = GetQuest1()
                Case 2
                    Question = GetQuest2()
                Case 3
                    Question = GetQuest3()
                Case 4
                    Question = GetQuest4()
                Case 5
                    Question = GetQuest5()
                Case 6
                    Question = GetQuest6()
                Case 7
                    Question = GetQuest7()
                Case 8
                    Question = GetQuest8()
                Case 9
                    Question = GetQuest9()
                Case 10
                    Question = GetQuest10()
            End Select
            ' With the default count the constructor stops here, so Question is the generator's
            ' list exactly as built, for example 11 strings for type 1 or 7 for type 2.
            If QC = 100 Then Exit Sub
            ' For type 1, counts 3 and 5 take fixed positions from its 11-entry list instead of
            ' random ones. Indices 0, 3 and 6 are the first question under each of the three
            ' instruction texts: state the root, write with a radical, write without a radical.
            If QuestionType = 1 AndAlso QC = 3 Then
                For Each S As Integer In {0, 3, 6}
                    TList.Add(Question(S))
                Next
                Exit Do
            ElseIf QuestionType = 1 AndAlso QC = 5 Then
                ' Indices 9 and 10 add the r[(-n)²] item and the (±rn)² item, so five questions
                ' cover all four instruction texts.
                For Each S As Integer In {0, 3, 6, 9, 10}
                    TList.Add(Question(S))
                Next
                Exit Do
            Else
                ' General path: passes are accumulated and only distinct strings are kept, because
                ' identical text can occur within a pass or across passes.
                TList.AddRange(Question)
                TList = TList.Distinct().ToList()
                If TList.Count = QC Then
                    Exit Do
                ElseIf TList.Count < QC Then
                    ' Too few distinct strings, so another pass runs. If the generator can never
                    ' reach QC distinct strings, the loop keeps going.
                    Continue Do
                Else
                    ' Too many, so random entries are removed until exactly QC remain. Example:
                    ' type 2 with QC = 10 holding 13 distinct strings after two passes of 7 loses
                    ' three random entries. The survivors keep their generation order.
                    Do While TList.Count > QC
                        Dim Index As Integer = cRnd.Next(TList.Count)
                        TList.RemoveAt(Index)
                    Loop
                    Exit Do
                End If
            End If
        Loop
        ' The last generator list is emptied before the field is pointed at TList, which already
        ' holds copies of the selected strings.
        Question.Clear()
        Question = TList
    End Sub
    ''' <summary>
    ''' Returns the field itself, not a copy, so changes the caller makes to the list are seen by
    ''' this object.
    ''' </summary>
    Public Function ResultQuestion() As List(Of String)
        Return Question
    End Function
    ''' <summary>
    ''' Builds 11 questions in a fixed order, each made of an instruction, a carriage return, three
    ''' spaces and the expression. Positions 0 to 2 ask for roots of squares, 3 to 5 ask for roots
    ''' written with a radical, 6 to 9 ask to rewrite an "r" expression without a radical, and 10
    ''' asks for the value of a squared root. The constructor's fixed index sets depend on this
    ''' order.
    ''' </summary>
    Private Function GetQuest1() As List(Of String)
        Dim Result As New List(Of String)
        Dim TList As New List(Of String)
        Dim Index As Integer
        Dim Quest, S, SS As String
        ' Perfect squares 4, 9, 16, 25, 36, 49 and 64 form the pool, and one of these seven is
        ' chosen uniformly.
        For i As Integer = 2 To 64
            If IsSquareNumber(i) Then TList.Add(i.ToString)
        Next
        Index = cRnd.Next(TList.Count)
        Quest = "次の数の平方根をいいなさい。" & vbCr & Space(3) & TList(Index)
        Result.Add(Quest)
        TList.Clear()
        ' Coprime pairs from the squares 4, 9, 16 and 25. No ordering is required, so both 4/9 and
        ' 9/4 can appear.
        For i As Integer = 2 To 25
            For j As Integer = 2 To 25
                If IsSquareNumber(i) AndAlso IsSquareNumber(j) AndAlso GCD(i, j) = 1 Then
                    TList.Add(i.ToString & "," & j.ToString)
                End If
            Next
        Next
        Index = cRnd.Next(TList.Count)
        ' Pairs are stored as "i,j" text and split back into the numerator and denominator. Every
        ' generator repeats this pattern.
        Dim Str() As String = TList(Index).Split(",")
        S = Str(0)
        SS = Str(1)
        Quest = "次の数の平方根をいいなさい。" & vbCr & Space(3) & S & "/" & SS
        Result.Add(Quest)
        TList.Clear()
        ' Squares from 4 to 81 divided by 100 give decimals from 0.04 to 0.81. Double.ToString
        ' follows the current culture, so the decimal separator depends on it.
        For i As Integer = 2 To 81
            If IsSquareNumber(i) Then
                Dim d As Double = i / 100
                TList.Add(d.ToString)
            End If
        Next
        Index = cRnd.Next(TList.Count)
        Quest = "次の数の平方根をいいなさい。" & vbCr & Space(3) & TList(Index)
        Result.Add(Quest)
        TList.Clear()
        ' Non-square integers from 2 to 20, such as 2, 3, 5, 6, 7, 8 and 10, to be written with a
        ' radical.
        For i As Integer = 2 To 20
            If Not IsSquareNumber(i) Then
                TList.Add(i.ToString)
            End If
        Next
        Index = cRnd.Next(TList.Count)
        Quest = "次の数の平方根を、根号を使って表しなさい。" & vbCr & Space(3) & TList(Index)
        Result.Add(Quest)
        TList.Clear()
        ' Coprime non-square pairs with i < j up to 12, such as 2/3 or 5/12.
        For i As Integer = 2 To 12
            For j As Integer = 2 To 12
                If Not IsSquareNumber(i) AndAlso Not IsSquareNumber(j) AndAlso GCD(i, j) = 1 AndAlso i < j Then
                    TList.Add(i.ToString & "," & j.ToString)
                End If
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Str = TList(Index).Split(",")
        S = Str(0)
        SS = Str(1)
        Quest = "次の数の平方根を、根号を使って表しなさい。" & vbCr & Space(3) & S & "/" & SS
        Result.Add(Quest)
        TList.Clear()
        For i As Integer = 2 To 12
            ' i = 10 is skipped because 10/10 is 1. The remaining values become 0.2, 0.3, 0.5,
            ' 0.6, 0.7, 0.8, 1.1 and 1.2.
            If Not IsSquareNumber(i) AndAlso i <> 10 Then
                Dim d As Double = i / 10
                TList.Add(d.ToString)
            End If
        Next
        Index = cRnd.Next(TList.Count)
        Quest = "次の数の平方根を、根号を使って表しなさい。" & vbCr & Space(3) & TList(Index)
        Result.Add(Quest)
        TList.Clear()
        ' Squares from 4 to 100, shown after "r" with a random leading minus.
        For i As Integer = 2 To 100
            If IsSquareNumber(i) Then
                TList.Add(i.ToString)
            End If
        Next
        Index = cRnd.Next(TList.Count)
        Dim A As String
        ' Next(10) yields 0 to 9, five of which are even, so each sign has probability one half.
        ' The same idiom is used for every coin flip in the class.
        If cRnd.Next(10) Mod 2 = 0 Then
            A = ""
        Else
            A = "-"
        End If
        Quest = "次の数を、根号を使わずに表しなさい。" & vbCr & Space(3) & A & "r" & TList(Index)
        Result.Add(Quest)
        TList.Clear()
        ' Coprime squares with i < j up to 49, written in brackets as r[i/j], for example r[9/49].
        For i As Integer = 2 To 49
            For j As Integer = 2 To 49
                If IsSquareNumber(i) AndAlso IsSquareNumber(j) AndAlso GCD(i, j) = 1 AndAlso i < j Then
                    TList.Add(i.ToString & "," & j.ToString)
                End If
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Str = TList(Index).Split(",")
        S = Str(0)
        SS = Str(1)
        If cRnd.Next(10) Mod 2 = 0 Then
            A = ""
        Else
            A = "-"
        End If
        Quest = "次の数を、根号を使わずに表しなさい。" & vbCr & Space(3) & A & "r[" & S & "/" & SS & "]"
        Result.Add(Quest)
        TList.Clear()
        For i As Integer = 2 To 81
            If IsSquareNumber(i) Then
                Dim d As Double = i / 100
                TList.Add(d.ToString)
            End If
        Next
        Index = cRnd.Next(TList.Count)
        If cRnd.Next(10) Mod 2 = 0 Then
            A = ""
        Else
            A = "-"
        End If
        Quest = "次の数を、根号を使わずに表しなさい。" & vbCr & Space(3) & A & "r" & TList(Index)
        Result.Add(Quest)
        TList.Clear()
        ' Bases 2 to 9, with the minus sign placed inside the square, as in r[(-5)²].
        For i As Integer = 2 To 9
            TList.Add(i.ToString)
        Next
        Index = cRnd.Next(TList.Count)
        Quest = "次の数を、根号を使わずに表しなさい。" & vbCr & Space(3) & "r[(-" & TList(Index) & ")²]"
        Result.Add(Quest)
        TList.Clear()
        ' Bases 2 to 12 in the form (rn)² or (-rn)², asking for the value itself.
        For i As Integer = 2 To 12
            TList.Add(i.ToString)
        Next
        Index = cRnd.Next(TList.Count)
        If cRnd.Next(10) Mod 2 = 0 Then
            A = ""
        Else
            A = "-"
        End If
        Quest = "次の数を求めなさい。" & vbCr & Space(3) & "(" & A & "r" & TList(Index) & ")²"
        Result.Add(Quest)
        TList.Clear()
        Return Result
    End Function
    ''' <summary>
    ''' Returns seven products and quotients of two roots. The first three use "*". The last four
    ''' use "|", and in those the first radicand is always a multiple of the second.
    ''' </summary>
    Private Function GetQuest2() As List(Of String)
        Dim Result As New List(Of String)
        Dim TList As New List(Of String)
        Dim Index As Integer
        Dim Quest, S, SS As String
        For i As Integer = 2 To 9
            For j As Integer = 2 To 9
                ' Non-square values 2 to 9 that are coprime, for example r3*r5 or r2*r7.
                If Not IsSquareNumber(i) AndAlso Not IsSquareNumber(j) AndAlso GCD(i, j) = 1 Then
                    TList.Add(i.ToString & "," & j.ToString)
                End If
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Dim Str() As String = TList(Index).Split(",")
        S = "r" & Str(0)
        SS = "r" & Str(1)
        Quest = S & "*" & SS
        Result.Add(Quest)
        TList.Clear()
        For i As Integer = 2 To 32
            For j As Integer = 2 To 32
                ' Distinct non-square pairs whose product is a perfect square below 100, so the
                ' product is a whole number. For example, 2 and 8 give 16, and 3 and 12 give 36.
                If Not IsSquareNumber(i) AndAlso Not IsSquareNumber(j) AndAlso IsSquareNumber(i * j) AndAlso i <> j AndAlso i * j < 100 Then
                    TList.Add(i.ToString & "," & j.ToString)
                End If
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Str = TList(Index).Split(",")
        S = "r" & Str(0)
        SS = "r" & Str(1)
        Quest = S & "*" & SS
        Result.Add(Quest)
        TList.Clear()
        For i As Integer = 2 To 32
            For j As Integer = 2 To 32
                If Not IsSquareNumber(i) AndAlso Not IsSquareNumber(j) AndAlso IsSquareNumber(i * j) AndAlso i <> j AndAlso i * j < 100 Then
                    TList.Add(i.ToString & "," & j.ToString)
                End If
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Str = TList(Index).Split(",")
        S = "r" & Str(0)
        SS = "r" & Str(1)
        ' Same pool as the previous question, but a coin flip wraps one of the two operands as
        ' (-rn).
        If cRnd.Next(10) Mod 2 = 0 Then
            S = "(-" & S & ")"
        Else
            SS = "(-" & SS & ")"
        End If
        Quest = S & "*" & SS
        Result.Add(Quest)
        TList.Clear()
        For i As Integer = 2 To 18
            For j As Integer = 2 To 18
                ' i is a multiple of j and the quotient is not a square, for example r14|r2 with
                ' quotient 7. i = j drops out because its quotient of 1 counts as a square.
                If Not IsSquareNumber(i) AndAlso Not IsSquareNumber(j) AndAlso i Mod j = 0 AndAlso Not IsSquareNumber(i \ j) Then
                    TList.Add(i.ToString & "," & j.ToString)
                End If
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Str = TList(Index).Split(",")
        S = "r" & Str(0)
        SS = "r" & Str(1)
        Quest = S & "|" & SS
        Result.Add(Quest)
        TList.Clear()
        For i As Integer = 2 To 60
            For j As Integer = 2 To 10
                ' Here the quotient must be a square, for example 8 and 2 (quotient 4), 18 and 2
                ' (9), 12 and 3 (4), or 45 and 5 (9).
                If Not IsSquareNumber(i) AndAlso Not IsSquareNumber(j) AndAlso i Mod j = 0 AndAlso IsSquareNumber(i \ j) AndAlso i <> j Then
                    TList.Add(i.ToString & "," & j.ToString)
                End If
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Str = TList(Index).Split(",")
        S = "r" & Str(0)
        SS = "r" & Str(1)
        Quest = S & "|" & SS
        Result.Add(Quest)
        TList.Clear()
        For i As Integer = 2 To 60
            For j As Integer = 2 To 10
                If Not IsSquareNumber(i) AndAlso Not IsSquareNumber(j) AndAlso i Mod j = 0 AndAlso IsSquareNumber(i \ j) AndAlso i <> j Then
                    TList.Add(i.ToString & "," & j.ToString)
                End If
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Str = TList(Index).Split(",")
        S = "r" & Str(0)
        SS = "r" & Str(1)
        ' As before, one operand is negated at random.
        If cRnd.Next(10) Mod 2 = 0 Then
            S = "(-" & S & ")"
        Else
            SS = "(-" & SS & ")"
        End If
        Quest = S & "|" & SS
        Result.Add(Quest)
        TList.Clear()
        Return Result
    End Function
    ''' <summary>
    ''' Produces five single roots to simplify. Each is r(n) with n = i²·j below 100 and not itself
    ''' a square, so every n has a square factor. Three values are drawn below 30 and two above,
    ''' then sorted ascending, for example r8, r12, r27, r45, r72.
    ''' </summary>
    Private Function GetQuest3() As List(Of String)
        Dim Result As New List(Of String)
        Dim TList As New List(Of Integer)
        Dim SelectList As New List(Of Integer)
        Dim Index, IndexValue As Integer
        For i As Integer = 2 To 50
            For j As Integer = 2 To 50
                If i * i * j < 100 AndAlso Not IsSquareNumber(i * i * j) Then
                    TList.Add(i * i * j)
                End If
            Next
        Next
        ' Distinct is needed because one value can arise several ways. For example, 72 comes from
        ' 2²·18, 3²·8 and 6²·2.
        TList = TList.Distinct().ToList()
        IndexValue = 0
        ' Random indices are drawn until three values under 30 have been found, and each pick is
        ' removed so it cannot repeat. The pool has seven such values: 8, 12, 18, 20, 24, 27 and
        ' 28.
        Do While IndexValue <> 3
            Index = cRnd.Next(TList.Count)
            If TList(Index) < 30 Then
                SelectList.Add(TList(Index))
                TList.RemoveAt(Index)
                IndexValue += 1
            End If
        Loop
        IndexValue = 0
        ' Two more values above 30 are drawn the same way. No candidate equals 30, because 30 has
        ' no square factor.
        Do While IndexValue <> 2
            Index = cRnd.Next(TList.Count)
            If TList(Index) > 30 Then
                SelectList.Add(TList(Index))
                TList.RemoveAt(Index)
                IndexValue += 1
            End If
        Loop

        SelectList.Sort()

        For Each s As Integer In SelectList
            ' r() adds the root marker to each selected value.
            Result.Add(r(s))
        Next
        Return Result
    End Function
    ''' <summary>
    ''' Returns four products of two roots whose result needs simplifying. The order of each pair is
    ''' flipped at random.
    ''' </summary>
    Private Function GetQuest4() As List(Of String)
        Dim Result As New List(Of String)
        Dim TList As New List(Of String)
        Dim Index As Integer
        Dim Str() As String
        Dim S, SS, Quest As String
        For i As Integer = 2 To 15
            For j As Integer = 2 To 21
                ' Neither value has a square factor, and they share a factor although i does not
                ' divide j. Examples are 6 and 10 (gcd 2) or 10 and 15 (gcd 5).
                If i < j AndAlso Not IsSquareNumber(i) AndAlso Not IsSquareNumber(j) _
                    AndAlso GCD(i, j) <> 1 AndAlso GCD(i, j) <> i AndAlso Not IsSquareFactor(i) AndAlso Not IsSquareFactor(j) Then
                    TList.Add(i.ToString & "," & j.ToString)
                End If
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Str = TList(Index).Split(",")
        If cRnd.Next(10) Mod 2 = 0 Then
            S = Str(0)
            SS = Str(1)
        Else
            S = Str(1)
            SS = Str(0)
        End If
        Quest = "r" & S & "*" & "r" & SS
        Result.Add(Quest)
        TList.Clear()
        For i As Integer = 2 To 10
            For j As Integer = 2 To 10
                If Not IsSquareNumber(i) AndAlso Not IsSquareNumber(j) AndAlso GCD(i, j) = 1 AndAlso i * j < 20 Then
                    TList.Add(i.ToString & "," & j.ToString)
                End If
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Str = TList(Index).Split(",")
        ' K is held as a String through implicit conversion and converted back with CInt. M is
        ' drawn from 2 to 20 \ K - 1 and redrawn while it equals K. For K = 4, 20 \ 4 = 5, so M is
        ' 2 or 3. For K from 7 to 9 the bound is 2, and Next(2, 2) returns 2.
        Dim K As String = cRnd.Next(2, 10)
        Dim M As String = ""
        Do While M = "" OrElse K = M
            M = cRnd.Next(2, 20 \ CInt(K))
        Loop
        S = Str(0)
        SS = Str(1)
        ' Example: the pair 2,3 with K = 4 and M = 3 gives 4r2*3r3. The pool keeps i·j below 20.
        Quest = K & "r" & S & "*" & M & "r" & SS
        Result.Add(Quest)
        TList.Clear()
        For i As Integer = 2 To 12
            For j As Integer = 2 To 12
                ' Coprime non-squares where exactly one of the two has a square factor, with i < j
                ' and 11 excluded, for example 3 and 8 or 5 and 12.
                If Not IsSquareNumber(i) AndAlso Not IsSquareNumber(j) AndAlso GCD(i, j) = 1 _
                    AndAlso ((IsSquareFactor(i) AndAlso Not IsSquareFactor(j)) _
                             OrElse (Not IsSquareFactor(i) AndAlso IsSquareFactor(j))) _
                        AndAlso ((i < j AndAlso i <> 11) AndAlso j <> 11) Then
                    TList.Add(i.ToString & "," & j.ToString)
                End If
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Str = TList(Index).Split(",")
        If cRnd.Next(10) Mod 2 = 0 Then
            S = Str(0)
            SS = Str(1)
        Else
            S = Str(1)
            SS = Str(0)
        End If
        Quest = "r" & S & "*" & "r" & SS
        Result.Add(Quest)
        TList.Clear()
        For i As Integer = 2 To 18
            For j As Integer = 2 To 18
                ' GCD(i, j) = i means i divides j. Both values are free of square factors and
                ' their product is not a square, for example 2 and 6 (12) or 3 and 15 (45). i = j
                ' never passes because i·i is square.
                If Not IsSquareNumber(i) AndAlso Not IsSquareNumber(j) AndAlso GCD(i, j) = i _
                    AndAlso Not IsSquareFactor(i) AndAlso Not IsSquareFactor(j) _
                        AndAlso Not IsSquareNumber(i * j) Then
                    TList.Add(i.ToString & "," & j.ToString)
                End If
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Str = TList(Index).Split(",")
        If cRnd.Next(10) Mod 2 = 0 Then
            S = Str(0)
            SS = Str(1)
        Else
            S = Str(1)
            SS = Str(0)
        End If
        Quest = "r" & S & "*" & "r" & SS
        Result.Add(Quest)
        TList.Clear()
        Return Result
    End Function
    ''' <summary>
    ''' Returns twelve quotients whose denominator contains a root. In the text, "/" separates
    ''' numerator and denominator. The first ten come from enumerated pools and the last two from
    ''' repeated random draws.
    ''' </summary>
    Private Function GetQuest5() As List(Of String)
        Dim Result As New List(Of String)
        Dim TList As New List(Of String)
        Dim Index As Integer
        Dim Str() As String
        Dim S, SS, K, M, Quest As String
        Dim N1, N2, N3, N4 As Integer
        For i As Integer = 2 To 8
            For j As Integer = 2 To 8
                ' a/rb where a is not a square, b has no square factor, and the two are coprime,
                ' for example 3/r2.
                If Not IsSquareNumber(i) AndAlso Not IsSquareFactor(j) AndAlso GCD(i, j) = 1 Then
                    TList.Add(i.ToString & "," & j.ToString)
                End If
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Str = TList(Index).Split(",")
        S = Str(0)
        SS = Str(1)
        Quest = S & "/" & "r" & SS
        Result.Add(Quest)
        TList.Clear()
        For i As Integer = 2 To 8
            For j As Integer = 2 To 8
                ' Now a shares a factor with b, and a itself is not filtered, so results such as
                ' 6/r3 or 4/r2 can appear.
                If Not IsSquareNumber(j) AndAlso Not IsSquareFactor(j) AndAlso GCD(i, j) <> 1 Then
                    TList.Add(i.ToString & "," & j.ToString)
                End If
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Str = TList(Index).Split(",")
        S = Str(0)
        SS = Str(1)
        Quest = S & "/" & "r" & SS
        Result.Add(Quest)
        TList.Clear()
        For i As Integer = 2 To 6
            For j As Integer = 2 To 6
                For kk As Integer = 2 To 6
                    ' a/brc where c has no square factor and a is coprime to both b and c, for
                    ' example 5/2r3.
                    If Not IsSquareNumber(i) AndAlso Not IsSquareNumber(j) AndAlso Not IsSquareNumber(kk) _
                        AndAlso Not IsSquareFactor(kk) AndAlso GCD(i, j) = 1 AndAlso GCD(i, kk) = 1 Then
                        TList.Add(i.ToString & "," & j.ToString & "," & kk.ToString)
                    End If
                Next
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Str = TList(Index).Split(",")
        S = Str(0)
        SS = Str(1)
        K = Str(2)
        Quest = S & "/" & SS & "r" & K
        Result.Add(Quest)
        TList.Clear()
        For i As Integer = 2 To 6
            For j As Integer = 2 To 6
                For kk As Integer = 2 To 6
                    ' Same shape, but a shares a factor with c, for example 3/2r6.
                    If Not IsSquareNumber(i) AndAlso Not IsSquareNumber(j) AndAlso Not IsSquareNumber(kk) _
                        AndAlso Not IsSquareFactor(kk) AndAlso GCD(i, j) = 1 _
                            AndAlso GCD(i, kk) <> 1 Then
                        TList.Add(i.ToString & "," & j.ToString & "," & kk.ToString)
                    End If
                Next
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Str = TList(Index).Split(",")
        S = Str(0)
        SS = Str(1)
        K = Str(2)
        Quest = S & "/" & SS & "r" & K
        Result.Add(Quest)
        TList.Clear()
        For i As Integer = 2 To 8
            For j As Integer = 2 To 8
                ' ra/rb with two coprime square-factor-free values, for example r3/r5.
                If Not IsSquareNumber(i) AndAlso Not IsSquareNumber(j) _
                    AndAlso Not IsSquareFactor(i) AndAlso Not IsSquareFactor(j) _
                        AndAlso GCD(i, j) = 1 Then
                    TList.Add(i.ToString & "," & j.ToString)
                End If
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Str = TList(Index).Split(",")
        S = Str(0)
        SS = Str(1)
        Quest = "r" & S & "/" & "r" & SS
        Result.Add(Quest)
        TList.Clear()
        For i As Integer = 2 To 14
            For j As Integer = 2 To 14
                ' Square-factor-free values that share a factor and differ, for example r6/r10 or
                ' r10/r14.
                If Not IsSquareNumber(i) AndAlso Not IsSquareNumber(j) _
                    AndAlso Not IsSquareFactor(i) AndAlso Not IsSquareFactor(j) _
                        AndAlso GCD(i, j) <> 1 AndAlso i <> j Then
                    TList.Add(i.ToString & "," & j.ToString)
                End If
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Str = TList(Index).Split(",")
        S = Str(0)
        SS = Str(1)
        Quest = "r" & S & "/" & "r" & SS
        Result.Add(Quest)
        TList.Clear()
        For i As Integer = 2 To 8
            For j As Integer = 2 To 4
                For kk As Integer = 2 To 8
                    ' ra/brc with a coprime to b and c. j runs only to 4 and is not filtered, so b
                    ' can be 4, for example r3/4r5.
                    If Not IsSquareNumber(i) AndAlso Not IsSquareNumber(kk) _
                        AndAlso Not IsSquareFactor(i) AndAlso Not IsSquareFactor(kk) _
                            AndAlso GCD(i, j) = 1 AndAlso GCD(i, kk) = 1 Then
                        TList.Add(i.ToString & "," & j.ToString & "," & kk.ToString)
                    End If
                Next
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Str = TList(Index).Split(",")
        S = Str(0)
        SS = Str(1)
        K = Str(2)
        Quest = "r" & S & "/" & SS & "r" & K
        Result.Add(Quest)
        TList.Clear()
        For i As Integer = 2 To 8
            For j As Integer = 2 To 8
                For kk As Integer = 2 To 8
                    ' a shares a factor with both b and c and differs from both, for example
                    ' r6/2r3.
                    If Not IsSquareNumber(i) AndAlso Not IsSquareNumber(kk) _
                        AndAlso Not IsSquareFactor(i) AndAlso Not IsSquareFactor(kk) _
                            AndAlso GCD(i, j) <> 1 AndAlso GCD(i, kk) <> 1 _
                                    AndAlso i <> j AndAlso i <> kk Then
                        TList.Add(i.ToString & "," & j.ToString & "," & kk.ToString)
                    End If
                Next
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Str = TList(Index).Split(",")
        S = Str(0)
        SS = Str(1)
        K = Str(2)
        Quest = "r" & S & "/" & SS & "r" & K
        Result.Add(Quest)
        TList.Clear()
        For i As Integer = 2 To 6
            For j As Integer = 2 To 6
                For kk As Integer = 2 To 6
                    ' arb/rc with c coprime to a and b, and all three distinct, for example
                    ' 2r3/r5.
                    If Not IsSquareNumber(j) AndAlso Not IsSquareNumber(kk) _
                            AndAlso Not IsSquareFactor(j) AndAlso Not IsSquareFactor(kk) _
                                AndAlso GCD(i, kk) = 1 AndAlso GCD(j, kk) = 1 _
                                    AndAlso i <> j AndAlso i <> kk _
                                        AndAlso j <> kk Then
                        TList.Add(i.ToString & "," & j.ToString & "," & kk.ToString)
                    End If
                Next
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Str = TList(Index).Split(",")
        S = Str(0)
        SS = Str(1)
        K = Str(2)
        Quest = S & "r" & SS & "/" & "r" & K
        Result.Add(Quest)
        TList.Clear()
        For i As Integer = 2 To 8
            For j As Integer = 2 To 8
                For kk As Integer = 2 To 8
                    ' c shares a factor with both a and b, all three distinct, for example 4r2/r6.
                    If Not IsSquareNumber(j) AndAlso Not IsSquareNumber(kk) _
                         AndAlso Not IsSquareFactor(j) AndAlso Not IsSquareFactor(kk) _
                            AndAlso GCD(i, kk) <> 1 AndAlso GCD(j, kk) <> 1 _
                                AndAlso i <> j AndAlso i <> kk _
                                    AndAlso j <> kk Then
                        TList.Add(i.ToString & "," & j.ToString & "," & kk.ToString)
                    End If
                Next
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Str = TList(Index).Split(",")
        S = Str(0)
        SS = Str(1)
        K = Str(2)
        Quest = S & "r" & SS & "/" & "r" & K
        Result.Add(Quest)
        TList.Clear()
        ' Do Until tests before the first pass. N1 to N4 start at 0, which IsSquareNumber treats
        ' as a square, so at least one draw happens. Draws repeat until the cross pairs are
        ' coprime and all four values differ. For example, N1=2, N2=5, N3=3, N4=7 gives 2r5/3r7.
        Do Until Not IsSquareNumber(N2) AndAlso Not IsSquareNumber(N4) AndAlso Not IsSquareFactor(N2) AndAlso Not IsSquareFactor(N4) _
                AndAlso GCD(N1, N3) = 1 AndAlso GCD(N1, N4) = 1 AndAlso GCD(N2, N4) = 1 AndAlso GCD(N2, N3) = 1 _
                    AndAlso N1 <> N2 AndAlso N1 <> N3 AndAlso N1 <> N4 AndAlso N2 <> N3 AndAlso N2 <> N4 _
                        AndAlso N3 <> N4
            N1 = cRnd.Next(2, 5)
            N2 = cRnd.Next(2, 10)
            N3 = cRnd.Next(2, 5)
            N4 = cRnd.Next(2, 10)
        Loop
        S = N1.ToString
        SS = "r" & N2.ToString
        K = N3.ToString
        M = "r" & N4.ToString
        Quest = S & SS & "/" & K & M
        Result.Add(Quest)
        ' The values kept from the previous question have GCD(N1, N4) = 1, which this condition
        ' rejects, so new draws always happen. Now N4 must share factors with N1 and N2, and N3
        ' with N2. For example, N1=2, N2=6, N3=3, N4=10 gives 2r6/3r10.
        Do Until Not IsSquareNumber(N2) AndAlso Not IsSquareNumber(N4) AndAlso Not IsSquareFactor(N2) AndAlso Not IsSquareFactor(N4) _
                AndAlso GCD(N1, N3) = 1 AndAlso GCD(N1, N4) <> 1 AndAlso GCD(N2, N4) <> 1 AndAlso GCD(N2, N3) <> 1 _
                    AndAlso N1 <> N2 AndAlso N1 <> N3 AndAlso N1 <> N4 AndAlso N2 <> N3 AndAlso N2 <> N4 _
                        AndAlso N3 <> N4
            N1 = cRnd.Next(2, 7)
            N2 = cRnd.Next(2, 11)
            N3 = cRnd.Next(2, 7)
            N4 = cRnd.Next(2, 11)
        Loop
        S = N1.ToString
        SS = "r" & N2.ToString
        K = N3.ToString
        M = "r" & N4.ToString
        Quest = S & SS & "/" & K & M
        Result.Add(Quest)
        Return Result
    End Function
    ''' <summary>
    ''' Returns four quotients of roots written with "|". The later ones carry integer coefficients.
    ''' </summary>
    Private Function GetQuest6() As List(Of String)
        Dim Result As New List(Of String)
        Dim TList As New List(Of String)
        Dim Index As Integer
        Dim Str() As String
        Dim S, SS, Quest As String
        For i As Integer = 2 To 80
            For j As Integer = 2 To 10
                ' i is a multiple of j, and the quotient is not a square but has a square factor,
                ' for example r24|r3 with quotient 8.
                If i > j AndAlso Not IsSquareNumber(i) AndAlso Not IsSquareNumber(j) _
                    AndAlso GCD(i, j) = j AndAlso Not IsSquareNumber(i \ j) _
                        AndAlso IsSquareFactor(i \ j) Then
                    TList.Add(i.ToString & "," & j.ToString)
                End If
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Str = TList(Index).Split(",")
        S = "r" & Str(0)
        SS = "r" & Str(1)
        Quest = S & "|" & SS
        Result.Add(Quest)
        TList.Clear()
        For i As Integer = 2 To 7
            For j As Integer = 2 To 7
                For k As Integer = 2 To 7
                    For m As Integer = 2 To 7
                        ' i = m ties the coefficient of the first term to the base m of the second
                        ' term. That second term is shown expanded as r(k²m). For example, i=m=2,
                        ' j=3, k=3 gives 2r3|r18.
                        If Not IsSquareNumber(j) AndAlso Not IsSquareNumber(m) AndAlso GCD(i, k) = 1 _
                            AndAlso i = m AndAlso i <> j AndAlso k <> m _
                                AndAlso i <> k AndAlso j <> m AndAlso k * k * m < 100 Then
                            TList.Add(i.ToString & "," & j.ToString & "," & k.ToString & "," & m.ToString)
                        End If
                    Next
                Next
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Str = TList(Index).Split(",")
        S = Str(0) & "r" & Str(1)
        SS = "r" & CInt(Str(2)) * CInt(Str(2)) * CInt(Str(3))
        Quest = S & "|" & SS
        Result.Add(Quest)
        TList.Clear()
        For i As Integer = 2 To 10
            For j As Integer = 2 To 10
                For k As Integer = 2 To 12
                    ' The first radicand is shown as i²j. j divides k, and i²j must be neither k
                    ' nor a multiple of k. For example, i=2, j=2, k=6 gives r8|r6, since 8 mod 6 =
                    ' 2.
                    If Not IsSquareNumber(j) AndAlso Not IsSquareNumber(k) _
                        AndAlso GCD(GetSquareFactor(k), i) = 1 AndAlso j < k _
                            AndAlso GCD(j, k) = j AndAlso i * i * j < 90 AndAlso i * i * j <> k _
                                AndAlso (i * i * j) Mod k <> 0 Then
                        TList.Add(i.ToString & "," & j.ToString & "," & k.ToString)
                    End If
                Next
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Str = TList(Index).Split(",")
        S = "r" & CInt(Str(0)) * CInt(Str(0)) * CInt(Str(1))
        SS = "r" & Str(2)
        Quest = S & "|" & SS
        Result.Add(Quest)
        TList.Clear()
        For i As Integer = 1 To 7
            For j As Integer = 1 To 7
                For k As Integer = 1 To 7
                    For m As Integer = 1 To 7
                        ' These loops start at 1, and 1 counts as a square, so only the
                        ' coefficients i and k can be 1. RMake then drops a leading or post-"|" 1,
                        ' so 1r2|1r3 becomes r2|r3.
                        If Not IsSquareNumber(j) AndAlso Not IsSquareNumber(m) AndAlso Not IsSquareFactor(j) _
                            AndAlso Not IsSquareFactor(m) _
                            AndAlso GCD(i, k) = 1 AndAlso i <> j AndAlso k <> m AndAlso j <> m Then
                            TList.Add(i.ToString & "," & j.ToString & "," & k.ToString & "," & m.ToString)
                        End If
                    Next
                Next
            Next
        Next
        Index = cRnd.Next(TList.Count)
        Str = TList(Index).Split(",")
        S = Str(0) & "r" & Str(1)
        SS = Str(2) & "r" & Str(3)
        Quest = S & "|" & SS
        Quest = RMake(Quest)
        Result.Add(Quest)
        TList.Clear()
        Return Result
    End Function
    ''' <summary>
    ''' Returns seven sums of roots. Each term carries an explicit sign so terms can be
    ''' concatenated, and RMake tidies the result. Bases come from {2, 3, 5, 6, 7}.
    ''' </summary>
    Private Function GetQuest7() As List(Of String)
        Dim Result As New List(Of String)
        Dim TList() As Integer = {2, 3, 5, 6, 7}
        Dim N1, N2, N3, N4, N5 As Integer
        Dim SS1, SS2, SS3, SS4, Quest As String
        N5 = TList(cRnd.Next(TList.Length))
        ' N1 and N2 start at 0, so the loop always draws. Coefficients run from -10 to 10 and must
        ' be nonzero with different magnitudes; their sum must be nonzero and below 10 in
        ' magnitude. For example, 3 and -5 with base 2 give 3r2-5r2.
        Do While (N1 = 0 OrElse N2 = 0 OrElse (N1 + N2) = 0 OrElse Math.Abs(N1) = Math.Abs(N2)) OrElse Math.Abs(N1 + N2) >= 10
            N1 = cRnd.Next(-10, 11)
            N2 = cRnd.Next(-10, 11)
        Loop
        SS1 = N1.ToString & "r" & N5.ToString
        SS2 = N2.ToString & "r" & N5.ToString
        ' RMake later strips the first "+" and any unit coefficient. For example, +1r3-4r3 becomes
        ' +r3-4r3 and then r3-4r3.
        If Not SS1.StartsWith("-") Then SS1 = "+" & SS1
        If Not SS2.StartsWith("-") Then SS2 = "+" & SS2
        Quest = SS1 & SS2
        Quest = RMake(Quest)
        Result.Add(Quest)
        N5 = TList(cRnd.Next(TList.Length))
        ' N3 still holds 0 here, so this loop always draws. The three magnitudes must be pairwise
        ' different.
        Do While (N1 = 0 OrElse N2 = 0 OrElse N3 = 0 OrElse (N1 + N2 + N3) = 0 OrElse Math.Abs(N1) = Math.Abs(N2) _
                OrElse Math.Abs(N2) = Math.Abs(N3) OrElse Math.Abs(N3) = Math.Abs(N1) OrElse Math.Abs(N1 + N2 + N3) >= 10)
            N1 = cRnd.Next(-10, 11)
            N2 = cRnd.Next(-10, 11)
            N3 = cRnd.Next(-10, 11)
        Loop
        SS1 = N1.ToString & "r" & N5.ToString
        SS2 = N2.ToString & "r" & N5.ToString
        SS3 = N3.ToString & "r" & N5.ToString
        If Not SS1.StartsWith("-") Then SS1 = "+" & SS1
        If Not SS2.StartsWith("-") Then SS2 = "+" & SS2
        If Not SS3.StartsWith("-") Then SS3 = "+" & SS3
        Quest = SS1 & SS2 & SS3
        Quest = RMake(Quest)
        Result.Add(Quest)
        N5 = TList(cRnd.Next(TList.Length))
        ' TN5 starts at N5 and is redrawn until it differs from it.
        Dim TN5 As Integer = N5
        ' A second base that differs from the first, giving an expression with two kinds of root.
        Do While TN5 = N5
            TN5 = TList(cRnd.Next(TList.Length))
        Loop
        ' N4 still holds 0, which forces at least one draw. Each same-base pair needs a nonzero
        ' sum below 10 in magnitude.
        Do While (N1 = 0 OrElse N2 = 0 OrElse N3 = 0 OrElse N4 = 0 OrElse (N1 + N2) = 0 OrElse (N3 + N4) = 0 _
                OrElse Math.Abs(N1) = Math.Abs(N2) OrElse Math.Abs(N3) = Math.Abs(N4) _
                OrElse Math.Abs(N1 + N2) >= 10 OrElse Math.Abs(N3 + N4) >= 10)
            N1 = cRnd.Next(-10, 11)
            N2 = cRnd.Next(-10, 11)
            N3 = cRnd.Next(-10, 11)
            N4 = cRnd.Next(-10, 11)
        Loop
        SS1 = N1.ToString & "r" & N5.ToString
        SS2 = N2.ToString & "r" & N5.ToString
        SS3 = N3.ToString & "r" & TN5.ToString
        SS4 = N4.ToString & "r" & TN5.ToString
        If Not SS1.StartsWith("-") Then SS1 = "+" & SS1
        If Not SS2.StartsWith("-") Then SS2 = "+" & SS2
        If Not SS3.StartsWith("-") Then SS3 = "+" & SS3
        If Not SS4.StartsWith("-") Then SS4 = "+" & SS4
        ' The even/odd result picks one of two orders so the like terms are not adjacent: base A,
        ' B, A, B or base A, B, B, A.
        Select Case cRnd.Next(10) Mod 2
            Case 0
                Quest = SS1 & SS3 & SS2 & SS4
            Case 1
                Quest = SS1 & SS3 & SS4 & SS2
        End Select
        Quest = RMake(Quest)
        Result.Add(Quest)
        N5 = TList(cRnd.Next(TList.Length))
        ' 0 and 1 are rejected as coefficients. Each coefficient is folded under the root as
        ' N²·N5, which must stay below 100; for example, N1 = -3 with N5 = 3 gives -r27, and -1 is
        ' still allowed, giving -r3. If the values left from the previous question already pass
        ' every test, the loop body does not run and they are reused.
        Do While (N1 = 0 OrElse N1 = 1 OrElse N2 = 0 OrElse N2 = 1 OrElse (N1 + N2) = 0 OrElse Math.Abs(N1) = Math.Abs(N2) _
                OrElse N1 * N1 * N5 >= 100 OrElse N2 * N2 * N5 >= 100 OrElse Math.Abs(N1 + N2) >= 10)
            N1 = cRnd.Next(-10, 11)
            N2 = cRnd.Next(-10, 11)
        Loop
        If N1 < 0 Then
            SS1 = "-r" & (N1 * N1 * N5).ToString
        Else
            SS1 = "r" & (N1 * N1 * N5).ToString
        End If
        If N2 < 0 Then
            SS2 = "-r" & (N2 * N2 * N5)
        Else
            SS2 = "r" & (N2 * N2 * N5)
        End If
        If Not SS1.StartsWith("-") Then SS1 = "+" & SS1
        If Not SS2.StartsWith("-") Then SS2 = "+" & SS2
        Quest = SS1 & SS2
        Quest = RMake(Quest)
        Result.Add(Quest)
        N5 = TList(cRnd.Next(TList.Length))
        ' Same folding with three terms and a lower limit of 80 for each radicand.
        Do While (N1 = 0 OrElse N1 = 1 OrElse N2 = 0 OrElse N2 = 1 OrElse N3 = 0 OrElse N3 = 1 OrElse (N1 + N2 + N3) = 0 _
                OrElse Math.Abs(N1) = Math.Abs(N2) OrElse Math.Abs(N2) = Math.Abs(N3) OrElse Math.Abs(N3) = Math.Abs(N1) _
                OrElse N1 * N1 * N5 >= 80 OrElse N2 * N2 * N5 >= 80 OrElse N3 * N3 * N5 >= 80 _
                OrElse Math.Abs(N1 + N2 + N3) >= 10)
            N1 = cRnd.Next(-10, 11)
            N2 = cRnd.Next(-10, 11)
            N3 = cRnd.Next(-10, 11)
        Loop
        If N1 < 0 Then
            SS1 = "-r" & (N1 * N1 * N5).ToString
        Else
            SS1 = "r" & (N1 * N1 * N5).ToString
        End If
        If N2 < 0 Then
            SS2 = "-r" & (N2 * N2 * N5)
        Else
            SS2 = "r" & (N2 * N2 * N5)
        End If
        If N3 < 0 Then
            SS3 = "-r" & (N3 * N3 * N5)
        Else
            SS3 = "r" & (N3 * N3 * N5)
        End If
        If Not SS1.StartsWith("-") Then SS1 = "+" & SS1
        If Not SS2.StartsWith("-") Then SS2 = "+" & SS2
        If Not SS3.StartsWith("-") Then SS3 = "+" & SS3
        Quest = SS1 & SS2 & SS3
        Quest = RMake(Quest)
        Result.Add(Quest)
        N5 = TList(cRnd.Next(TList.Length))
        ' The range -10+N5 to 10-N5 narrows as the base grows. For example, N5 = 7 gives Next(-3,
        ' 4), so values run from -3 to 3. The first term is N1/rN5.
        Do While (N1 = 0 OrElse N2 = 0 OrElse (N1 + N2) = 0 OrElse Math.Abs(N1) = Math.Abs(N2) OrElse Math.Abs(N1 + N2) >= 5)
            N1 = cRnd.Next(-10 + N5, 10 - N5 + 1)
            N2 = cRnd.Next(-10 + N5, 10 - N5 + 1)
        Loop
        SS1 = N1.ToString & "/r" & N5.ToString
        ' The second term is either N2 rN5 or the same value folded under the root. For example,
        ' N2 = 2 with N5 = 5 gives either 2r5 or r20.
        If cRnd.Next(10) Mod 2 = 0 Then
            SS2 = N2.ToString & "r" & N5.ToString
        Else
            If N2 < 0 Then
                SS2 = "-r" & (N2 * N2 * N5).ToString
            Else
                SS2 = "r" & (N2 * N2 * N5).ToString
            End If
        End If
        If Not SS1.StartsWith("-") Then SS1 = "+" & SS1
        If Not SS2.StartsWith("-") Then SS2 = "+" & SS2
        ' A coin flip decides which of the two terms comes first.
        If cRnd.Next(10) Mod 2 = 0 Then
            Quest = SS1 & SS2
        Else
            Quest = SS2 & SS1
        End If
        Quest = RMake(Quest)
        Result.Add(Quest)
        N5 = TList(cRnd.Next(TList.Length))
        Do While (N1 = 0 OrElse N2 = 0 OrElse N3 = 0 OrElse (N1 + N2 + N3) = 0 OrElse Math.Abs(N1) = Math.Abs(N2) _
                OrElse Math.Abs(N2) = Math.Abs(N3) OrElse Math.Abs(N1) = Math.Abs(N3) OrElse Math.Abs(N1 + N2 + N3) >= 5)
            N1 = cRnd.Next(-10 + N5, 10 - N5 + 1)
            N2 = cRnd.Next(-10 + N5, 10 - N5 + 1)
            N3 = cRnd.Next(-10 + N5, 10 - N5 + 1)
        Loop
        ' The numerator is N1·N5. For example, N1 = 2 with N5 = 3 gives 6/r3.
        SS1 = (N1 * N5).ToString & "/r" & N5.ToString
        If cRnd.Next(10) Mod 2 = 0 Then
            SS2 = N2.ToString & "r" & N5.ToString
        Else
            If N2 < 0 Then
                SS2 = "-r" & (N2 * N2 * N5).ToString
            Else
                SS2 = "r" & (N2 * N2 * N5).ToString
            End If
        End If
        If cRnd.Next(10) Mod 2 = 0 Then
            SS3 = N3.ToString & "r" & N5.ToString
        Else
            If N3 < 0 Then
                SS3 = "-r" & (N3 * N3 * N5).ToString
            Else
                SS3 = "r" & (N3 * N3 * N5).ToString
            End If
        End If
        If Not SS1.StartsWith("-") Then SS1 = "+" & SS1
        If Not SS2.StartsWith("-") Then SS2 = "+" & SS2
        If Not SS3.StartsWith("-") Then SS3 = "+" & SS3
        ' Next(10) Mod 6 maps 0 to 9 onto 0,1,2,3,4,5,0,1,2,3. So orders 0 to 3 are twice as
        ' likely as orders 4 and 5.
        Select Case cRnd.Next(10) Mod 6
            Case 0
                Quest = SS1 & SS2 & SS3
            Case 1
                Quest = SS1 & SS3 & SS2
            Case 2
                Quest = SS2 & SS1 & SS3
            Case 3
                Quest = SS2 & SS3 & SS1
            Case 4
                Quest = SS3 & SS1 & SS2
            Case Else
                Quest = SS3 & SS2 & SS1
        End Select
        Quest = RMake(Quest)
        Result.Add(Quest)
        Return Result
    End Function
    ''' <summary>
    ''' Returns five expansions of a root multiplied by a two-term bracket, tidied by RMake.
    ''' </summary>
    Private Function GetQuest8() As List(Of String)
        Dim Result As New List(Of String)
        Dim TList() As Integer = {2, 3, 5, 6, 7}
        Dim N1, N2 As Integer
        Dim SS1, SS2, SS3, SS4, Quest As String
        Dim TN5 As Integer
        ' Two questions of the form rT(±N1 ± c rT), with the bracket terms swapped on the second
        ' pass.
        For i As Integer = 0 To 1
            TN5 = TList(cRnd.Next(TList.Length))
            Do While (IsSquareNumber(Math.Abs(N2)) OrElse GCD(TN5, N2) = 1 OrElse N1 = 0 OrElse N2 = 0 OrElse N1 = N2)
                N1 = cRnd.Next(1, 5)
                N2 = cRnd.Next(2, 21)
            Loop
            SS1 = r(TN5)
            If cRnd.Next(10) Mod 2 = 0 Then
                SS2 = "-" & n(N1)
            Else
                SS2 = "+" & n(N1)
            End If
            ' Next(0, 5) weights the coefficient: 1 with probability 3/5, and 2 or 3 with 1/5
            ' each.
            Select Case cRnd.Next(0, 5)
                Case 0, 1, 2
                    SS3 = "1"
                Case 3
                    SS3 = "2"
                Case Else
                    SS3 = "3"
            End Select
            If cRnd.Next(10) Mod 2 = 0 Then
                SS4 = "-" & SS3 & r(TN5)
            Else
                SS4 = "+" & SS3 & r(TN5)
            End If
            If i = 0 Then
                Quest = SS1 & "(" & SS2 & SS4 & ")"
            Else
                Quest = SS1 & "(" & SS4 & SS2 & ")"
            End If
            Quest = RMake(Quest)
            Result.Add(Quest)
        Next
        For i As Integer = 0 To 1
            TN5 = TList(cRnd.Next(TList.Length))
            ' N1 must have a square factor and N2 must not. Both must share a factor with T, and
            ' N1 with its largest square removed must differ from N2. For example, T = 2, N1 = 8
            ' (8 \ 4 = 2) and N2 = 6. Draws run from T to 5T.
            Do While Not (Not IsSquareNumber(N1) AndAlso Not IsSquareNumber(N2) AndAlso IsSquareFactor(N1) AndAlso GCD(TN5, N1) <> 1 _
                    AndAlso Not IsSquareFactor(N2) AndAlso GCD(TN5, N2) <> 1 _
                    AndAlso N1 \ (GetSquareFactor(N1) * GetSquareFactor(N1)) <> N2)

                N1 = cRnd.Next(TN5, TN5 * 5 + 1)
                N2 = cRnd.Next(TN5, TN5 * 5 + 1)
            Loop
            Select Case cRnd.Next(0, 5)
                Case 0, 1, 2
                    SS1 = "1r" & TN5.ToString
                Case 3
                    SS1 = "2r" & TN5.ToString
                Case Else
                    SS1 = "3r" & TN5.ToString
            End Select
            If cRnd.Next(10) Mod 2 = 0 Then
                ' Each root term gets its own random sign, either -rN or +rN.
                SS2 = "-r" & Math.Abs(N1).ToString
            Else
                SS2 = "+r" & N1.ToString
            End If
            If cRnd.Next(10) Mod 2 = 0 Then
                SS3 = "-r" & Math.Abs(N2).ToString
            Else
                SS3 = "+r" & N2.ToString
            End If
            If i = 0 Then
                Quest = SS1 & "(" & SS2 & SS3 & ")"
            Else
                Quest = SS1 & "(" & SS3 & SS2 & ")"
            End If
            Quest = RMake(Quest)
            Result.Add(Quest)
        Next
        TN5 = TList(cRnd.Next(TList.Length))
        ' N1 and N2 must be distinct multiples of T with no square factor. For example, T = 3
        ' leaves only 3, 6 and 15 within 3 to 15.
        Do While Not (Not IsSquareNumber(N1) AndAlso Not IsSquareNumber(N2) AndAlso Not IsSquareFactor(N1) _
               AndAlso Not IsSquareFactor(N2) AndAlso GCD(TN5, N1) = TN5 AndAlso GCD(TN5, N2) = TN5 _
               AndAlso N1 <> N2)

            N1 = cRnd.Next(TN5, TN5 * 5 + 1)
            N2 = cRnd.Next(TN5, TN5 * 5 + 1)
        Loop
        SS1 = "r" & TN5.ToString
        Select Case cRnd.Next(0, 5)
            Case 0, 1, 2
                SS2 = "1"
            Case 3
                SS2 = "2"
            Case Else
                SS2 = "3"
        End Select
        If cRnd.Next(10) Mod 2 = 0 Then
            SS3 = "-" & SS2 & "r" & Math.Abs(N1).ToString
        Else
            SS3 = "+" & SS2 & "r" & N1.ToString
        End If
        If cRnd.Next(10) Mod 2 = 0 Then
            SS4 = "-r" & Math.Abs(N2).ToString
        Else
            SS4 = "+r" & N2.ToString
        End If
        ' A coin flip decides the order of the two bracket terms.
        If cRnd.Next(10) Mod 2 = 0 Then
            Quest = SS1 & "(" & SS3 & SS4 & ")"
        Else
            Quest = SS1 & "(" & SS4 & SS3 & ")"
        End If
        Quest = RMake(Quest)
        Result.Add(Quest)
        Return Result
    End Function
    ''' <summary>
    ''' Returns seven products of two brackets or squared brackets that mix roots and integers, each
    ''' tidied by RMake.
    ''' </summary>
    Private Function GetQuest9() As List(Of String)
        Dim Result As New List(Of String)
        Dim TList() As Integer = {2, 3, 5, 6, 7}
        Dim N1, N2 As Integer
        Dim SS1, SS2, SS3, Quest As String
        Dim TN5 As Integer = TList(cRnd.Next(TList.Length))
        ' N1 and N2 both start at 0, so the loop always draws. It yields two different integers
        ' from 1 to 3.
        Do While (N1 = N2)
            N1 = cRnd.Next(1, 4)
            N2 = cRnd.Next(1, 4)
        Loop
        Dim A As String
        ' The root coefficient is 2 with probability 4/5, otherwise 3.
        Select Case cRnd.Next(0, 5)
            Case 0, 1, 2, 3
                A = "+2"
            Case Else
                A = "+3"
        End Select
        SS1 = A & "r" & TN5.ToString
        If cRnd.Next(10) Mod 2 = 0 Then
            SS2 = "+" & N1.ToString
        Else
            SS2 = "-" & N1.ToString
        End If
        Dim B As String = "r" & TN5.ToString
        If cRnd.Next(10) Mod 2 = 0 Then
            A = "+" & N2.ToString
        Else
            A = "-" & N2.ToString
        End If
        ' Next(6) picks among four layouts, with the first two twice as likely as each of the last
        ' two. In the last two the integer leads and its "+" is removed. In the last one B is also
        ' negated, so +3 and +1 give (3-r5)(2r5+1) after RMake.
        Select Case cRnd.Next(6)
            Case 0, 1
                Quest = "(" & SS1 & SS2 & ")(" & B & A & ")"
            Case 2, 3
                Quest = "(" & B & SS2 & ")(" & SS1 & A & ")"
            Case 4
                If SS2.StartsWith("+") Then SS2 = SS2.Substring(1)
                Quest = "(" & SS2 & SS1 & ")(" & B & A & ")"
            Case Else
                If SS2.StartsWith("+") Then SS2 = SS2.Substring(1)
                B = "-" & B
                Quest = "(" & SS2 & B & ")(" & SS1 & A & ")"
        End Select
        Quest = RMake(Quest)
        Result.Add(Quest)
        TN5 = TList(cRnd.Next(TList.Length))
        Do While N1 = 0 OrElse N2 = 0 OrElse N1 = N2
            N1 = cRnd.Next(0, 4)
            N2 = cRnd.Next(0, 4)
        Loop
        Select Case cRnd.Next(0, 5)
            Case 0, 1, 2
                SS1 = "+1" & "r" & TN5.ToString
            Case 3
                SS1 = "+2" & "r" & TN5.ToString
            Case Else
                SS1 = "+3" & "r" & TN5.ToString
        End Select
        If cRnd.Next(10) Mod 2 = 0 Then
            SS2 = "+" & N1.ToString
        Else
            SS2 = "-" & N1.ToString
        End If
        If cRnd.Next(10) Mod 2 = 0 Then
            SS3 = "+" & N2.ToString
        Else
            SS3 = "-" & N2.ToString
        End If
        ' Both brackets share the same root term, for example (2r3+1)(2r3-2).
        Quest = "(" & SS1 & SS2 & ")(" & SS1 & SS3 & ")"
        Quest = RMake(Quest)
        Result.Add(Quest)
        TN5 = TList(cRnd.Next(TList.Length))
        N1 = cRnd.Next(1, 4)
        ' Coefficient 1 or 2 each with probability 2/5, and 3 with probability 1/5.
        Select Case cRnd.Next(0, 5)
            Case 0, 1
                A = "+1"
            Case 2, 3
                A = "+2"
            Case Else
                A = "+3"
        End Select
        SS1 = A & "r" & TN5.ToString
        If cRnd.Next(10) Mod 2 = 0 Then
            SS2 = "+" & N1.ToString
        Else
            SS2 = "-" & N1.ToString
        End If
        Quest = "(" & SS1 & SS2 & ")²"
        Quest = RMake(Quest)
        Result.Add(Quest)
        TN5 = TList(cRnd.Next(TList.Length))
        N1 = cRnd.Next(1, 4)
        Select Case cRnd.Next(0, 5)
            Case 0, 1, 2
                A = "+1"
            Case 3
                A = "+2"
            Case Else
                A = "+3"
        End Select
        SS1 = A & "r" & TN5.ToString
        SS2 = "+" & N1.ToString
        SS3 = "-" & N1.ToString
        ' The same root term with opposite integers gives the (a+n)(a-n) shape. For example,
        ' (+1r5+2)(+1r5-2) becomes (r5+2)(r5-2) through RMake.
        Quest = "(" & SS1 & SS2 & ")(" & SS1 & SS3 & ")"
        Quest = RMake(Quest)
        Result.Add(Quest)
        ' TN7 starts equal to TN6 and is redrawn until it differs, giving two distinct bases.
        Dim TN6 As Integer = TList(cRnd.Next(TList.Length))
        Dim TN7 As Integer = TN6
        Do While TN7 = TN6
            TN7 = TList(cRnd.Next(TList.Length))
        Loop
        Do While (N1 = N2)
            N1 = cRnd.Next(1, 4)
            N2 = cRnd.Next(1, 4)
        Loop
        SS1 = "r" & TN6.ToString
        If cRnd.Next(10) Mod 2 = 0 Then
            SS2 = "+" & N1.ToString & "r" & TN7
        Else
            SS2 = "-" & N1.ToString & "r" & TN7
        End If
        If cRnd.Next(10) Mod 2 = 0 Then
            SS3 = "+" & N2.ToString & "r" & TN7
        Else
            SS3 = "-" & N2.ToString & "r" & TN7
        End If
        Quest = "(" & SS1 & SS2 & ")(" & SS1 & SS3 & ")"
        Quest = RMake(Quest)
        Result.Add(Quest)
        TN6 = TList(cRnd.Next(TList.Length))
        TN7 = TN6
        Do While TN7 = TN6
            TN7 = TList(cRnd.Next(TList.Length))
        Loop
        N1 = cRnd.Next(1, 4)
        SS1 = "r" & TN6.ToString
        If cRnd.Next(10) Mod 2 = 0 Then
            SS2 = "+" & N1.ToString & "r" & TN7
        Else
            SS2 = "-" & N1.ToString & "r" & TN7
        End If
        Quest = "(" & SS1 & SS2 & ")²"
        Quest = RMake(Quest)
        Result.Add(Quest)
        TN6 = TList(cRnd.Next(TList.Length))
        TN7 = TN6
        Do While TN7 = TN6
            TN7 = TList(cRnd.Next(TList.Length))
        Loop
        Select Case cRnd.Next(0, 5)
            Case 0, 1, 2, 3
                A = "1"
            Case Else
                A = "2"
        End Select
        SS1 = "r" & TN6.ToString
        SS2 = "r" & TN7.ToString
        ' Both forms multiply a sum by the matching difference of two distinct roots, for example
        ' (2r3+r5)(2r3-r5).
        If cRnd.Next(10) Mod 2 = 0 Then
            Quest = "(" & A & SS1 & "+" & SS2 & ")(" & A & SS1 & "-" & SS2 & ")"
        Else
            Quest = "(" & SS1 & "+" & A & SS2 & ")(" & SS1 & "-" & A & SS2 & ")"
        End If
        Quest = RMake(Quest)
        Result.Add(Quest)
        Return Result
    End Function
    ''' <summary>
    ''' Returns seven compound expressions. Each joins a root times a bracket, a product of
    ''' brackets, or a squared bracket using a random "+" or "-" and a random order, then is tidied
    ''' by RMake.
    ''' </summary>
    Private Function GetQuest10() As List(Of String)
        Dim Result As New List(Of String)
        Dim TList() As Integer = {2, 3, 5, 6, 7}
        Dim N1, N2, N3, N5 As Integer
        Dim SS1, SS2, SS3, SS4, A, Quest As String
        N5 = TList(cRnd.Next(TList.Length))
        ' N1 to N3 run from 1 to 3 and must differ from the base N5, which can only matter when N5
        ' is 2 or 3. N2 and N3 must also differ.
        Do While (N2 = N3) OrElse (N1 = N5) OrElse (N2 = N5) OrElse (N3 = N5)
            N1 = cRnd.Next(1, 4)
            N2 = cRnd.Next(1, 4)
            N3 = cRnd.Next(1, 4)
        Loop
        If cRnd.Next(10) Mod 2 = 0 Then
            A = "+" & N1.ToString
        Else
            A = "-" & N1.ToString
        End If
        ' The first part is rN5(rN5±N1) with probability 1/2, or rN5(±N1±rN5) with 1/4 for each
        ' inner sign.
        If cRnd.Next(10) Mod 2 = 0 Then
            SS1 = "r" & N5.ToString & "(r" & N5 & A & ")"
        Else
            If cRnd.Next(10) Mod 2 = 0 Then
                SS1 = "r" & N5 & "(" & A & "+r" & N5.ToString & ")"
            Else
                SS1 = "r" & N5 & "(" & A & "-r" & N5.ToString & ")"
            End If
        End If
        If cRnd.Next(10) Mod 2 = 0 Then
            SS2 = "+" & N2.ToString
        Else
            SS2 = "-" & N2.ToString
        End If
        If cRnd.Next(10) Mod 2 = 0 Then
            SS3 = "+" & N3.ToString
        Else
            SS3 = "-" & N3.ToString
        End If
        ' A product of two brackets that share the root rN5 but have different integers.
        SS4 = "(r" & N5.ToString & SS2 & ")(r" & N5.ToString & SS3 & ")"
        If cRnd.Next(10) Mod 2 = 0 Then
            A = "+"
        Else
            A = "-"
        End If
        If cRnd.Next(10) Mod 2 = 0 Then
            Quest = SS1 & A & SS4
        Else
            Quest = SS4 & A & SS1
        End If
        Quest = RMake(Quest)
        Result.Add(Quest)
        N5 = TList(cRnd.Next(TList.Length))
        Do While (N1 = 0 OrElse N2 = 0) OrElse (N1 = N5) OrElse (N2 = N5)
            N1 = cRnd.Next(1, 4)
            N2 = cRnd.Next(1, 4)
        Loop
        If cRnd.Next(10) Mod 2 = 0 Then
            A = "+" & N1.ToString
        Else
            A = "-" & N1.ToString
        End If
        If cRnd.Next(10) Mod 2 = 0 Then
            SS1 = "r" & N5.ToString & "(r" & N5 & A & ")"
        Else
            If cRnd.Next(10) Mod 2 = 0 Then
                SS1 = "r" & N5 & "(" & A & "+r" & N5.ToString & ")"
            Else
                SS1 = "r" & N5 & "(" & A & "-r" & N5.ToString & ")"
            End If
        End If
        If cRnd.Next(10) Mod 2 = 0 Then
            SS2 = "+" & N2.ToString
        Else
            SS2 = "-" & N2.ToString
        End If
        ' Here the second part is a squared bracket instead of a product.
        SS4 = "(r" & N5.ToString & SS2 & ")²"
        If cRnd.Next(10) Mod 2 = 0 Then
            A = "+"
        Else
            A = "-"
        End If
        If cRnd.Next(10) Mod 2 = 0 Then
            Quest = SS1 & A & SS4
        Else
            Quest = SS4 & A & SS1
        End If
        Quest = RMake(Quest)
        Result.Add(Quest)
        ' Next(TList.Length - 1) draws indices 0 to 3, so the base here and in the later questions
        ' is 2, 3, 5 or 6.
        N5 = TList(cRnd.Next(TList.Length - 1))
        Do While N1 = 0 OrElse N2 = 0 OrElse N3 = 0 OrElse N1 = N2 OrElse (N1 = N5) OrElse (N2 = N5) OrElse (N3 = N5)
            N1 = cRnd.Next(1, 4)
            N2 = cRnd.Next(1, 4)
            N3 = cRnd.Next(1, 4)
        Loop
        If cRnd.Next(10) Mod 2 = 0 Then
            SS1 = "+" & N1.ToString
        Else
            SS1 = "-" & N1.ToString
        End If
        If cRnd.Next(10) Mod 2 = 0 Then
            SS2 = "+" & N2.ToString
        Else
            SS2 = "-" & N2.ToString
        End If
        If cRnd.Next(10) Mod 2 = 0 Then
            SS3 = "+" & N3.ToString
        Else
            SS3 = "-" & N3.ToString
        End If
        ' A product of brackets combined with a squared bracket, all on the same base.
        SS4 = "(r" & N5 & SS1 & ")(r" & N5 & SS2 & ")"
        Dim SS5 As String = "(r" & N5 & SS3 & ")²"
        If cRnd.Next(10) Mod 2 = 0 Then
            A = "+"
        Else
            A = "-"
        End If
        If cRnd.Next(10) Mod 2 = 0 Then
            Quest = SS4 & A & SS5
        Else
            Quest = SS5 & A & SS4
        End If
        Quest = RMake(Quest)
        Result.Add(Quest)
        ' TN7 keeps the first draw, and TN6 is redrawn until it differs from it.
        Dim TN6 As Integer = TList(cRnd.Next(TList.Length - 1))
        Dim TN7 As Integer = TN6
        Do While TN7 = TN6
            TN6 = TList(cRnd.Next(TList.Length - 1))
        Loop
        If cRnd.Next(10) Mod 2 = 0 Then
            SS1 = "+r" & TN7
        Else
            SS1 = "-r" & TN7
        End If
        If cRnd.Next(10) Mod 2 = 0 Then
            SS2 = "r" & TN6.ToString & "(r" & TN6 & SS1 & ")"
        Else
            If cRnd.Next(10) Mod 2 = 0 Then
                SS2 = "r" & TN6 & "(" & SS1 & "+r" & TN6.ToString & ")"
            Else
                SS2 = "r" & TN6 & "(" & SS1 & "-r" & TN6.ToString & ")"
            End If
        End If
        SS3 = "r" & TN7
        If cRnd.Next(10) Mod 2 = 0 Then
            ' A sum times the matching difference of rTN6 and rTN7, in either order.
            SS4 = "(r" & TN6.ToString & "+" & SS3 & ")(r" & TN6.ToString & "-" & SS3 & ")"
        Else
            SS4 = "(r" & TN6.ToString & "-" & SS3 & ")(r" & TN6.ToString & "+" & SS3 & ")"
        End If
        If cRnd.Next(10) Mod 2 = 0 Then
            A = "+"
        Else
            A = "-"
        End If
        If cRnd.Next(10) Mod 2 = 0 Then
            Quest = SS2 & A & SS4
        Else
            Quest = SS4 & A & SS2
        End If
        Quest = RMake(Quest)
        Result.Add(Quest)
        TN6 = TList(cRnd.Next(TList.Length - 1))
        TN7 = TN6
        Do While TN7 = TN6
            ' When TN6 is 5 or 6, TN7 comes only from index 0 or 1, meaning 2 or 3. So 5 and 6
            ' never appear together in these questions.
            If TN6 = 5 OrElse TN6 = 6 Then
                TN7 = TList(cRnd.Next(2))
            Else
                TN7 = TList(cRnd.Next(TList.Length - 1))
            End If
        Loop
        If cRnd.Next(10) Mod 2 = 0 Then
            SS1 = "+r" & TN7
        Else
            SS1 = "-r" & TN7
        End If
        If cRnd.Next(10) Mod 2 = 0 Then
            SS2 = "r" & TN6.ToString & "(r" & TN6 & SS1 & ")"
        Else
            If cRnd.Next(10) Mod 2 = 0 Then
                SS2 = "r" & TN6 & "(" & SS1 & "+r" & TN6.ToString & ")"
            Else
                SS2 = "r" & TN6 & "(" & SS1 & "-r" & TN6.ToString & ")"
            End If
        End If
        SS3 = "r" & TN7
        If cRnd.Next(10) Mod 2 = 0 Then
            SS4 = "(r" & TN6.ToString & "+" & SS3 & ")²"
        Else
            SS4 = "(r" & TN6.ToString & "-" & SS3 & ")²"
        End If
        If cRnd.Next(10) Mod 2 = 0 Then
            A = "+"
        Else
            A = "-"
        End If
        If cRnd.Next(10) Mod 2 = 0 Then
            Quest = SS2 & A & SS4
        Else
            Quest = SS4 & A & SS2
        End If
        Quest = RMake(Quest)
        Result.Add(Quest)
        TN6 = TList(cRnd.Next(TList.Length - 1))
        TN7 = TN6
        Do While TN7 = TN6
            If TN6 = 5 OrElse TN6 = 6 Then
                TN7 = TList(cRnd.Next(2))
            Else
                TN7 = TList(cRnd.Next(TList.Length - 1))
            End If
        Loop
        ' The square of a sum and the square of a difference of the same two roots, joined by "+"
        ' or "-".
        SS1 = "(r" & TN6 & "+r" & TN7 & ")²"
        SS2 = "(r" & TN6 & "-r" & TN7 & ")²"
        If cRnd.Next(10) Mod 2 = 0 Then
            A = "+"
        Else
            A = "-"
        End If
        If cRnd.Next(10) Mod 2 = 0 Then
            Quest = SS1 & A & SS2
        Else
            Quest = SS2 & A & SS1
        End If
        Quest = RMake(Quest)
        Result.Add(Quest)
        Do While N1 = N2
            N1 = cRnd.Next(1, 4)
            N2 = cRnd.Next(1, 4)
        Loop
        If cRnd.Next(10) Mod 2 = 0 Then
            SS1 = "+" & N1.ToString
        Else
            SS1 = "-" & N1.ToString
        End If
        If cRnd.Next(10) Mod 2 = 0 Then
            SS2 = "+" & N2.ToString
        Else
            SS2 = "-" & N2.ToString
        End If
        If cRnd.Next(10) Mod 2 = 0 Then
            A = "+"
        Else
            A = "-"
        End If
        If cRnd.Next(10) Mod 2 = 0 Then
            ' The radicands 2, 3 and 6 are fixed in this question; only the integers, signs and
            ' order are random.
            SS3 = "r2(r2+r3)"
        Else
            SS3 = "r3(r2-r3)"
        End If
        SS4 = "(r6" & SS1 & ")(r6" & SS2 & ")"
        If cRnd.Next(10) Mod 2 = 0 Then
            Quest = SS3 & A & SS4
        Else
            Quest = SS4 & A & SS3
        End If
        Quest = RMake(Quest)
        Result.Add(Quest)

        Return Result
    End Function
    ''' <summary>
    ''' CInt rounds the Double root to the nearest integer, and squaring it back checks exactness.
    ''' For example, 15 has root 3.87, which rounds to 4, and 16 ≠ 15, so the result is False. 0 and
    ''' 1 count as squares, so zero-initialized variables fail every "not square" test in the
    ''' generator loops.
    ''' </summary>
    Private Function IsSquareNumber(ByVal Number As Integer) As Boolean
        Dim T As Integer = CInt(Math.Sqrt(Number))
        If T ^ 2 = Number Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Tests whether some i² with i ≥ 2 divides Number, by comparing (Number \ i²)·i² with Number.
    ''' Perfect squares from 4 up also return True. For 12, i = 2 gives 3·4 = 12, so True. For 6,
    ''' 1·4 ≠ 6, so False.
    ''' </summary>
    Private Function IsSquareFactor(ByVal Number As Integer) As Boolean
        Dim T As Integer = CInt(Math.Sqrt(Number))
        ' Rounding the root up can only add an i whose square exceeds Number. That gives a
        ' quotient of 0 and never a false match.
        For i As Integer = 2 To T
            Dim TT As Integer = Number \ (i * i)
            If Number = TT * i * i Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' A brute-force scan from 1 to the larger argument that keeps the last i dividing both. For
    ''' example, GCD(12, 18) ends at 6. If one argument is 0, every i divides it, so the result is
    ''' the other positive argument. GCD(0, 0) returns 0 because the loop never runs.
    ''' </summary>
    Public Function GCD(ByVal N1 As Integer, ByVal N2 As Integer) As Integer
        Dim Result As Integer
        Dim Max As Integer = Math.Max(N1, N2)
        For i As Integer = 1 To Max
            If N1 Mod i = 0 And N2 Mod i = 0 Then Result = i
        Next
        GCD = Result
    End Function
    ''' <summary>
    ''' Rewrites generator text into its conventional form by removing unit coefficients and
    ''' redundant plus signs. The order of the steps matters for combined cases.
    ''' </summary>
    Private Function RMake(ByVal Fm As String) As String
        ' A leading coefficient of 1 is dropped, so 1r2|3r5 becomes r2|3r5.
        If Fm.StartsWith("1r") Then Fm = Fm.Substring(1)
        If Fm.Contains("/1r") Then
            ' Only the first "/1r" is handled. The text up to and including "/" is kept and the
            ' "1" after it is skipped, so 3/1r2 becomes 3/r2.
            Dim index As Integer = Fm.IndexOf("/1r")
            Fm = Fm.Substring(0, index + 1) & Fm.Substring(index + 2)
        End If
        ' Once the text ends in "/1", every "/1" in it is removed.
        If Fm.EndsWith("/1") Then
            Fm = Fm.Replace("/1", "")
        End If
        ' A coefficient 1 after a sign or operator is dropped, so +1r3 becomes +r3 and *1r5
        ' becomes *r5.
        Fm = Fm.Replace("-1r", "-r")
        Fm = Fm.Replace("+1r", "+r")
        Fm = Fm.Replace("*1r", "*r")
        Fm = Fm.Replace("|1r", "|r")
        ' A leading "+" and a "+" right inside a bracket are removed. This step runs before the
        ' "(1r" replacement, so (+1r5 becomes (1r5 and then (r5.
        If Fm.StartsWith("+") Then Fm = Fm.Substring(1)
        Fm = Fm.Replace("(+", "(")
        Fm = Fm.Replace("(1r", "(r")

        Return Fm
    End Function
    ''' <summary>
    ''' Finds the largest i whose square divides Number, scanning 1 up to the rounded root. For
    ''' example, 72 gives 6, because 72 mod 36 = 0 while 49 and 64 fail. Numbers with no square
    ''' factor give 1, and 0 gives 0 because the loop never runs.
    ''' </summary>
    Private Function GetSquareFactor(ByVal Number As Integer) As Integer
        Dim Result As Integer
        Dim T As Integer = CInt(Math.Sqrt(Number))
        For i As Integer = 1 To T
            If Number Mod (i * i) = 0 Then Result = i
        Next
        Return Result
    End Function
    ''' <summary>
    ''' Adds the root marker to a number, but returns an empty string for 1.
    ''' </summary>
    Private Function r(ByVal Number As Integer) As String
        If Number = 1 Then
            Return ""
        Else
            Return "r" & Number
        End If
    End Function
    ''' <summary>
    ''' Plain decimal text for an integer coefficient, used where a term carries no root.
    ''' </summary>
    Private Function n(ByVal Number As Integer) As String
        Return Number.ToString
    End Function
End Class
