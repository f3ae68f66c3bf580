' Holds console commands of a math form that work on numbers, matrices and symbolic expressions.
' Matrices live in Math1 slots, which carry a row count m and flat data through GetK/SetK.
' Symbolic expressions live in SymsMath(1, …), and messages and results are written to
' RichTextBox_math1. The substitution and integration commands do not evaluate expressions
' themselves: they assemble Visual Basic source text around the expression and pass it to RunCode,
' and an empty return counts as failure. Intes chooses a quadrature routine from which of its
' limits are "inf" or "-inf". Hadamard checks the order before Hadamard_Call builds the matrix
' recursively.
Partial Public Class FormNumber
    Inherits Form

    ''' <summary>
    ''' Evaluates (Gamma(1/2, z·|z|) + 1) / 2 with z = (x - u1) / (√2·o1), for a number or for every
    ''' element of a stored matrix, and stores the result under name_.
    ''' </summary>
    Private Sub NormalDistribution(ByVal x As String, ByVal u1 As String, ByVal o1 As String, ByVal name_ As String)
        Dim index As Integer
        Dim temp(,) As Double = New Double(0, 0) {}
        Dim i, j, j1 As Integer
        ' GetMathIndex gives -1 when x names no stored matrix, so x is parsed as a literal and
        ' handled as a 1×1 matrix, with last row and column indices 0 and 0.
        index = GetMathIndex(x)
        If index = -1 Then
            Try
                temp(0, 0) = CDbl(x)
            Catch ex As Exception
                RichTextBox_math1.Text += vbCrLf & "无法识别的变量:" & x
                Exit Sub
            End Try
            i = 0
            j = 0
        Else
            ' m is the row count, so Length\m - 1 is the last column index. For example, a 2×3
            ' matrix has Length 6, which gives j = 2, and i then becomes 1.
            i = Math1(index).m
            Math1(index).GetK(temp)
            j = (temp.Length \ i) - 1
            i -= 1
        End If
        Dim u As Double
        Try
            u = CDbl(u1)
        Catch ex As Exception
            RichTextBox_math1.Text += vbCrLf & "无法识别的数字变量:" & u1
            Exit Sub
        End Try
        Dim o As Double
        Try
            o = CDbl(o1)
        Catch ex As Exception
            RichTextBox_math1.Text += vbCrLf & "无法识别的数字变量:" & o1
            Exit Sub
        End Try
        ' o divides every standardized value, so zero or a negative spread is rejected before any
        ' element is changed.
        If o <= 0 Then
            RichTextBox_math1.Text += vbCrLf & "Nordis函数的第二个参数必须大于0:" & o1
            Exit Sub
        End If
        ' Each element is overwritten in place. The loop reuses index as a row counter, so the
        ' target slot has to be looked up again afterwards.
        For index = 0 To i
            For j1 = 0 To j
                temp(index, j1) = temp(index, j1) - u
                temp(index, j1) /= 1.4142135623731 * o
                temp(index, j1) = Module_Math_CopyCode.Gamma(1 / 2, temp(index, j1) * Math.Abs(temp(index, j1))) + 1
                temp(index, j1) /= 2
            Next
        Next
        index = MathIndex(name_)
        ' i goes back from a last-row index to a row count, because m holds rows rather than the
        ' last index.
        i += 1
        Math1(index).m = i
        Math1(index).SetK(temp)
        显示矩阵(temp, i, index)
    End Sub
    ''' <summary>
    ''' Forms ret(p,q) = 1/(x_p - y_q) over the flattened elements of x and y, where x_m and y_m are
    ''' their row counts. It returns ret's row count, which is x's element count. If any x value
    ''' equals any y value it returns 0 at once and leaves ret partly filled. Example: x = {1,2} and
    ''' y = {3} give ret = {{-0.5},{-1}} and a return value of 2.
    ''' </summary>
    Private Function Cauchy(ByVal x(,) As Double, ByVal y(,) As Double, ByVal x_m As Integer, ByVal y_m As Integer, ByRef ret(,) As Double) As Integer
        Dim xn As Integer = (x.Length \ x_m) - 1
        Dim yn As Integer = (y.Length \ y_m) - 1
        ' Both inputs are flattened row by row, so every element gives one row or column of ret
        ' whatever the input's shape.
        Dim x1(x.Length - 1) As Double
        Dim y1(y.Length - 1) As Double
        Dim index, index1 As Integer
        x_m -= 1
        y_m -= 1
        index1 = 0
        For index = 0 To x_m
            For j = 0 To xn
                x1(index1) = x(index, j)
                index1 += 1
            Next
        Next
        index1 = 0
        For index = 0 To y_m
            For j = 0 To yn
                y1(index1) = y(index, j)
                index1 += 1
            Next
        Next
        ' From here x_m and y_m hold the last flat indices, not the row counts.
        x_m = x.Length - 1
        y_m = y.Length - 1
        ReDim ret(x_m, y_m)
        For index = 0 To x_m
            For j = 0 To y_m
                ret(index, j) = x1(index) - y1(j)
                If ret(index, j) = 0 Then
                    Return 0
                Else
                    ret(index, j) = 1 / ret(index, j)
                End If
            Next
        Next
        Return x_m + 1
    End Function
    '对整数n,返回n的阶数的哈尔达表矩阵,k(n-1)not used
    Private Function Hadamard(ByVal n As Integer, ByRef k(,) As Double) As Integer
        Dim n1 As Integer
        ' Accepted orders are 1, powers of two, and 12 or 20 times a power of two. Any other n
        ' returns 0 and leaves k untouched. n must be at least 1, which the console checks first.
        If n Mod 12 = 0 Then
            ' When n is a multiple of 12, the quotient jumps straight to the loop's test, which
            ' then requires it to be 1 or a power of two. For example, 48 gives 4, 2, 1 and is
            ' accepted, while 36 gives 3 and returns 0.
            n1 = n \ 12
            GoTo 12332312
        End If
        If n Mod 20 = 0 Then
            ' A multiple of 20 is checked the same way. For example, 80 gives 4 and is accepted,
            ' while 60 is caught by the 12 branch as 5 and rejected.
            n1 = n \ 20
            GoTo 12332312
        End If
        n1 = n
        Do While n1 > 1
            If n1 Mod 2 = 1 Then
                Return 0
            End If
            n1 = n1 \ 2
12332312:
        Loop
        ' Hadamard_Call fills k but never resizes it, so k is sized here first.
        ReDim k(n - 1, n - 1)
        Hadamard_Call(n, k)
        Return n
    End Function
    Private Sub Hadamard_Call(ByVal n As Integer, ByRef k(,) As Double)
        ' Recursion halves n until it reaches 1, 12 or 20, the only orders built directly. Any
        ' other order must be one of these times a power of two, which Hadamard checks.
        If n = 1 Then
            k(0, 0) = 1
            Return
        ElseIf n = 12 Then
            Dim i As Integer
            ' For order 12, row 0 and column 0 are all 1 and the diagonal below them is -1.
            For i = 0 To 11
                k(i, 0) = 1
                k(0, i) = 1
            Next
            For i = 1 To 11
                k(i, i) = -1
            Next
            ' Each entry (i, i-d) depends only on the offset d, and its mirror (i-d, i) always has
            ' the opposite sign. The offsets 9 and 10 have too few cells for loops and are set one
            ' by one after them.
            For i = 2 To 11
                k(i, i - 1) = -1
                k(i - 1, i) = 1
            Next
            For i = 3 To 11
                k(i, i - 2) = 1
                k(i - 2, i) = -1
            Next
            For i = 4 To 11
                k(i, i - 3) = -1
                k(i - 3, i) = 1
            Next
            For i = 5 To 11
                k(i, i - 4) = -1
                k(i - 4, i) = 1
            Next
            For i = 6 To 11
                k(i, i - 5) = -1
                k(i - 5, i) = 1
            Next
            For i = 7 To 11
                k(i, i - 6) = 1
                k(i - 6, i) = -1
            Next
            For i = 8 To 11
                k(i, i - 7) = 1
                k(i - 7, i) = -1
            Next
            For i = 9 To 11
                k(i, i - 8) = 1
                k(i - 8, i) = -1
            Next
            k(10, 1) = -1
            k(1, 10) = 1
            k(11, 1) = 1
            k(1, 11) = -1
            k(11, 2) = -1
            k(2, 11) = 1
            Return
        ElseIf n = 20 Then
            Dim i As Integer
            ' For order 20, row 0 and column 0 are all 1. Every other cell (r,c) is set by the
            ' loop for its anti-diagonal r+c, and each loop uses one sign, so a value depends only
            ' on r+c. For example, k(5,7) has sum 12 and gets 1 from the loop that writes k(i,
            ' 12-i).
            For i = 0 To 19
                k(i, 0) = 1
                k(0, i) = 1
            Next
            k(1, 1) = -1
            k(1, 2) = -1
            k(2, 1) = -1
            For i = 3 To 1 Step -1
                k(i, 4 - i) = 1
            Next
            For i = 4 To 1 Step -1
                k(i, 5 - i) = 1
            Next
            For i = 5 To 1 Step -1
                k(i, 6 - i) = -1
            Next
            For i = 6 To 1 Step -1
                k(i, 7 - i) = -1
            Next
            For i = 7 To 1 Step -1
                k(i, 8 - i) = -1
            Next
            For i = 8 To 1 Step -1
                k(i, 9 - i) = -1
            Next
            For i = 9 To 1 Step -1
                k(i, 10 - i) = 1
            Next
            For i = 10 To 1 Step -1
                k(i, 11 - i) = -1
            Next
            For i = 11 To 1 Step -1
                k(i, 12 - i) = 1
            Next
            For i = 12 To 1 Step -1
                k(i, 13 - i) = -1
            Next
            For i = 13 To 1 Step -1
                k(i, 14 - i) = 1
            Next
            For i = 14 To 1 Step -1
                k(i, 15 - i) = 1
            Next
            For i = 15 To 1 Step -1
                k(i, 16 - i) = 1
            Next
            For i = 16 To 1 Step -1
                k(i, 17 - i) = 1
            Next
            For i = 17 To 1 Step -1
                k(i, 18 - i) = -1
            Next
            For i = 18 To 1 Step -1
                k(i, 19 - i) = -1
            Next
            ' These loops cover the sums 20 to 36. The last three cells, with sums 37 and 38, are
            ' set by hand.
            For i = 1 To 19
                k(20 - i, i) = 1
            Next
            For i = 2 To 19
                k(21 - i, i) = -1
            Next
            For i = 3 To 19
                k(22 - i, i) = -1
            Next
            For i = 4 To 19
                k(23 - i, i) = 1
            Next
            For i = 5 To 19
                k(24 - i, i) = 1
            Next
            For i = 6 To 19
                k(25 - i, i) = -1
            Next
            For i = 7 To 19
                k(26 - i, i) = -1
            Next
            For i = 8 To 19
                k(27 - i, i) = -1
            Next
            For i = 9 To 19
                k(28 - i, i) = -1
            Next
            For i = 10 To 19
                k(29 - i, i) = 1
            Next
            For i = 11 To 19
                k(30 - i, i) = -1
            Next
            For i = 12 To 19
                k(31 - i, i) = 1
            Next
            For i = 13 To 19
                k(32 - i, i) = -1
            Next
            For i = 14 To 19
                k(33 - i, i) = 1
            Next
            For i = 15 To 19
                k(34 - i, i) = 1
            Next
            For i = 16 To 19
                k(35 - i, i) = 1
            Next
            For i = 17 To 19
                k(36 - i, i) = 1
            Next
            k(18, 19) = -1
            k(19, 18) = -1
            k(19, 19) = -1
        Else
            ' Builds the half-order matrix H in k1 and tiles it as [[H,H],[H,-H]]. For example, 24
            ' builds the order-12 matrix, and 4 recurses through 2 down to 1.
            Dim i, j As Integer
            Dim n1 As Integer
            ' n is even on this path, so the division is exact.
            n1 = n / 2
            Dim n2 As Integer
            n2 = n1 - 1
            Dim k1(n2, n2) As Double
            Hadamard_Call(n1, k1)
            For i = 0 To n2
                For j = 0 To n2
                    k(i, j) = k1(i, j)
                    k(i + n2 + 1, j) = k1(i, j)
                    k(i, j + n2 + 1) = k1(i, j)
                    k(i + n2 + 1, j + n2 + 1) = -k1(i, j)
                Next
            Next
            Return
        End If
    End Sub
    ''' <summary>
    ''' Returns the smallest prime factor of a, or 0 when a is 1 or a prime. Every other even a
    ''' returns 2. For example, 15 gives 3, 49 gives 7 and 13 gives 0.
    ''' </summary>
    Private Function IsPrimeNumber(ByVal a As Long) As Integer
        If a = 1 Then
            Return 0
        End If
        If a Mod 2 = 0 And a <> 2 Then
            Return 2
        End If
        Dim top As Integer
        ' Assigning to Integer rounds to nearest, so top can be one above the floor of the root,
        ' as 15 gives 3.87 and top 4. That extra candidate does no harm. Because of this, 2 and 3
        ' get top values of 1 and 2 and fall through as 0.
        top = Math.Sqrt(a)
        If top < 3 Then
            Return 0
        End If
        ' Sieve table: candidates from 3 to top start as True and the even ones are cleared.
        Dim temp(top) As Boolean
        Dim index, q As Integer
        q = 3
        For index = 3 To top
            temp(index) = True
        Next
        For index = 4 To top Step 2
            temp(index) = False
        Next
        ' q moves in step with index, so it always equals index. Each odd candidate that is still
        ' True is tried as a divisor, then its multiples are crossed out. For example, 49 has top
        ' 7: 3 and 5 fail, and 7 divides, so 7 is returned.
        For index = 3 To top Step 2
            If temp(q) = False Then
                GoTo 1884
            Else
                If a Mod q = 0 Then
                    Return q
                End If
                For i = q + q To top Step q
                    temp(i) = False
                Next
            End If
1884:
            q += 2
        Next
        ' No odd candidate up to top divides a, so a has no smaller factor.
        Return 0
    End Function
    ''' <summary>
    ''' a lists names in its first half and their values in its second half. Each value is a literal
    ''' or a stored matrix name. f, or the stored symbolic expression it names, is evaluated once
    ''' per element, and the result is stored as a matrix under Name_.
    ''' </summary>
    Private Sub SymReplaceValue(ByVal f As String, ByVal a As String, ByVal Name_ As String)
        Dim math() As String
        Dim n, index, n1 As Integer
        Dim temp(,) As Double
        Dim math_index As Integer
        Dim temp_(,) As Double
        Dim ma As Integer
        Dim rows, cols, total As Integer
        math = a.Split(",")
        n = math.Length
        If n Mod 2 = 1 Then
            RichTextBox_math1.Text += vbCrLf & "symvalue参数个数有问题"
            Exit Sub
        End If
        n1 = GetSymIndex(f)
        If n1 > -1 Then
            f = SymsMath(1, n1)
        End If
        ReDim temp_(0, 0), temp(0, 0)
        index = 0
        n = math.Length \ 2
        ' Compares every pair among the names and rejects any name given twice.
        For n1 = n - 1 To 1 Step -1
            For math_index = n1 - 1 To 0 Step -1
                If math(n1) = math(math_index) Then
                    RichTextBox_math1.Text += vbCrLf & "重复替换的符号变量:" & math(n1)
                    Exit Sub
                End If
            Next
        Next
        ' Finds the first value that names a matrix; that matrix fixes the shape for all the
        ' others.
        Do While n < math.Length
            math_index = GetMathIndex(math(n))
            If math_index <> -1 Then
                Exit Do
            End If
            n += 1
        Loop
        n = math.Length \ 2
        If math_index = -1 Then
            ' With scalars only, each name holds one value, so there is a single evaluation (n1 =
            ' 0) and the result is 1×1.
            ReDim temp(n - 1, 0)
            Try
                While n < math.Length
                    temp(index, 0) = CDbl(math(n))
                    index += 1
                    n += 1
                End While
            Catch ex As Exception
                RichTextBox_math1.Text += vbCrLf & "symvalue参数有问题:" & math(n)
                Exit Sub
            End Try
            n1 = 0
            cols = 1
        Else
            ' Each name gets one row of total values taken from the first matrix's shape.
            Math1(math_index).GetK(temp_)
            total = temp_.Length
            rows = Math1(math_index).m
            cols = total \ rows
            ReDim temp(n - 1, total - 1)
            Do While n < math.Length

                math_index = GetMathIndex(math(n))
                If math_index = -1 Then
                    Try
                        temp(index, 0) = CDbl(math(n))
                    Catch ex As Exception
                        RichTextBox_math1.Text += vbCrLf & "symvalue参数有问题:" & math(n)
                        Exit Sub
                    End Try
                    ' A scalar is copied across the whole row, so it pairs with every matrix
                    ' element.
                    For n1 = 1 To total - 1
                        temp(index, n1) = temp(index, 0)
                    Next
                Else
                    ' Every other matrix must match both the row count and the element count.
                    If Math1(math_index).m <> rows Then
                        RichTextBox_math1.Text += vbCrLf & "矩阵参数的维数不对应:" & math(n)
                        Exit Sub
                    End If
                    Math1(math_index).GetK(temp_)
                    If temp_.Length <> total Then
                        RichTextBox_math1.Text += vbCrLf & "矩阵参数的维数不对应:" & math(n)
                        Exit Sub
                    End If
                    n1 = 0
                    For math_index = 0 To rows - 1
                        For ma = 0 To cols - 1
                            temp(index, n1) = temp_(math_index, ma)
                            n1 += 1
                        Next
                    Next
                End If
                n += 1
                index += 1
            Loop
            n1 = total - 1
        End If
        rows = index - 1
        n = math.Length \ 2 - 1
        a = "Function Main()As String"
        ' Emits one Double array literal per name. The trailing 0 closes the final comma, and a
        ' line continuation is added after every 26 values. Each whole-word name in f becomes
        ' name(i_), so f reads the current element.
        For index = 0 To n
            a += vbCrLf & "Dim " & math(index) & "()As Double={"
            ma = 0
            For ni = 0 To n1
                a += temp(index, ni).ToString & ","
                ma += 1
                If ma > 25 AndAlso ni < n1 Then
                    ma = 0
                    a += " _" & vbCrLf
                End If
            Next
            a += "0}" & vbCrLf
            f = RegReplace(f, "\b" & math(index) & "\b", math(index) & "(i_)")
        Next
        a += "dim i_ as integer"
        a += vbCrLf & "dim ret_ as string"
        a += vbCrLf & "dim temp_ as double"
        ' The generated loop evaluates f at each flat index and appends each result with a
        ' trailing comma.
        a += vbCrLf & "For i_=0 To " & n1.ToString()
        a += vbCrLf & "temp_=" & f
        a += vbCrLf & "ret_+=temp_.Tostring+"","""
        a += vbCrLf & "Next"
        a += vbCrLf & "return ret_"
        a += vbCrLf & "end Function"
        a = RunCode(a)
        If a = "" Then
            RichTextBox_math1.Text += vbCrLf & "运行出错"
            Exit Sub
        End If
        ' Drops the last comma and refills the results row by row into the first matrix's column
        ' count. Example: x = 2 and y = a 2×3 matrix give 6 results, which are reshaped into 2
        ' rows of 3 columns.
        a = Mid(a, 1, a.Length - 1)
        math = a.Split(",")
        rows = math.Length \ cols - 1
        cols -= 1
        index = 0
        ReDim temp(rows, cols)
        For ma = 0 To rows
            For n = 0 To cols
                temp(ma, n) = CDbl(math(index))
                index += 1
            Next
        Next
        ma = MathIndex(Name_)
        Math1(ma).m = rows + 1
        Math1(ma).SetK(temp)
        显示矩阵(temp, Math1(ma).m, ma)
    End Sub
    ''' <summary>
    ''' Replaces each name in the first half of a with the matching text in the second half, then
    ''' tries to reduce the result to a number. On failure the substituted expression is kept and
    ''' stored symbolically under name_.
    ''' </summary>
    Private Sub SymReplaceSym(ByVal f As String, ByVal a As String, ByVal name_ As String)
        Dim math() As String
        Dim n As Integer
        Dim index As Integer = GetSymIndex(f)
        If index > -1 Then
            f = SymsMath(1, index)
        End If
        math = a.Split(",")
        n = math.Length
        If n Mod 2 = 0 Then
            n \= 2
            ' Replacements run in order over the text already changed. For example, f = "x+y" with
            ' a = "x,y,y,2" becomes "y+y", then "2+2", and evaluates to 4.
            For index = 0 To n - 1
                f = RegReplace(f, "\b" & math(index) & "\b", math(index + n))
            Next
            a = "Function Main() As string"
            a += vbCrLf & "Dim temp As Double=" & f
            a += vbCrLf & "Return temp.ToString" & vbCrLf & "End Function"
            a = RunCode(a)
            If a <> "" Then
                f = a
            End If
            index = SymIndex(name_)
            SymsMath(1, index) = f
            RichTextBox_math1.Text += vbCrLf & name_ & "=" & vbCrLf & """" & f & """"
            Exit Sub
        End If
        RichTextBox_math1.Text += vbCrLf & "参数个数不符合要求"
    End Sub
    ''' <summary>
    ''' Integrates f over x from a to b with a fixed rule of eight nodes. The nodes come in pairs ±t
    ''' on [-1,1] and are mapped to the interval.
    ''' </summary>
    Private Sub Gaussint2(ByVal f As String, ByVal x As String, ByVal a As String, ByVal b As String, ByVal name_ As String)
        Dim code As String
        Dim index As Integer = GetSymIndex(f)
        If index > -1 Then
            f = SymsMath(1, index)
        End If
        code = "public function Main() as string"
        code += vbCrLf & "dim " & x & " as double"
        ' h1_ is the midpoint and h2_ the half-width, so t maps to x = h2_·t + h1_. a and b are
        ' pasted as text inside parentheses, so they may be expressions.
        code += vbCrLf & "dim h1_ as double=" & "(" & a & "+" & b & ")" & "/2"
        code += vbCrLf & "dim h2_ as double=" & "(" & b & "-" & a & ")" & "/2"
        code += vbCrLf & "dim ret_ as double=0"
        code += vbCrLf & "dim temp_ as double"

        code += vbCrLf & x & "=" & "h2_*0.9602898565+h1_"
        code += vbCrLf & "temp_=" & f
        code += vbCrLf & "ret_=ret_+temp_*0.1012285363"

        code += vbCrLf & x & "=" & "-h2_*0.9602898565+h1_"
        code += vbCrLf & "temp_=" & f
        code += vbCrLf & "ret_=ret_+temp_*0.1012285363"

        code += vbCrLf & x & "=" & "h2_*0.7966664774+h1_"
        code += vbCrLf & "temp_=" & f
        code += vbCrLf & "ret_=ret_+temp_*0.2223810345"

        code += vbCrLf & x & "=" & "-h2_*0.7966664774+h1_"
        code += vbCrLf & "temp_=" & f
        code += vbCrLf & "ret_=ret_+temp_*0.2223810345"

        code += vbCrLf & x & "=" & "h2_*0.5255324099+h1_"
        code += vbCrLf & "temp_=" & f
        code += vbCrLf & "ret_=ret_+temp_*0.3137066459"

        code += vbCrLf & x & "=" & "-h2_*0.5255324099+h1_"
        code += vbCrLf & "temp_=" & f
        code += vbCrLf & "ret_=ret_+temp_*0.3137066459"

        code += vbCrLf & x & "=" & "h2_*0.1834346425+h1_"
        code += vbCrLf & "temp_=" & f
        code += vbCrLf & "ret_=ret_+temp_*0.3626837834"

        code += vbCrLf & x & "=" & "-h2_*0.1834346425+h1_"
        code += vbCrLf & "temp_=" & f
        code += vbCrLf & "ret_=ret_+temp_*0.3626837834"

        ' The weights sum to 2, so after scaling by h2_ a constant c integrates to c·(b-a).
        code += vbCrLf & "ret_*=h2_"

        code += vbCrLf & "return ret_.tostring"
        code += vbCrLf & "end function"
        code = RunCode(code)
        If code = "" Then
            RichTextBox_math1.Text += vbCrLf & "运算出错"
            Exit Sub
        End If
        RunComment3(code, name_)
    End Sub
    ''' <summary>
    ''' A limit counts as infinite only when it is exactly "inf" or "-inf". Two infinite limits go
    ''' to the Hermite routine, one goes to the Laguerre routine, and none goes to GaussInt.
    ''' </summary>
    Private Sub Intes(ByVal f As String, ByVal x As String, ByVal a As String, ByVal b As String, ByVal name_ As String)
        If a = "inf" Or a = "-inf" Then
            If b = "inf" Or b = "-inf" Then
                GaussintHerimite(f, x, a, b, name_)
                Exit Sub
            End If
            Gaussintlaguerre(f, x, a, b, name_)
            Exit Sub
        End If

        If b = "inf" Or b = "-inf" Then
            Gaussintlaguerre(f, x, a, b, name_)
            Exit Sub
        End If
        GaussInt(f, x, a, b, "500", name_)
    End Sub
    ''' <summary>
    ''' inf is the lower limit and inf1 the upper limit. The infinite range is shifted and, if
    ''' needed, reflected onto [0, ∞), then summed over eleven fixed nodes.
    ''' </summary>
    Private Sub Gaussintlaguerre(ByVal f As String, ByVal x As String, ByVal inf As String, ByVal inf1 As String, ByVal name_ As String)
        Dim code As String
        Dim index As Integer
        index = GetSymIndex(f)
        If index > -1 Then
            f = SymsMath(1, index)
        End If
        ' The parentheses keep the appended factor multiplying the whole expression.
        f = "(" & f & ")"
        code = "public function Main() as string"
        code += vbCrLf & "dim " & x & " as double"
        code += vbCrLf & "dim ret_ as double=0"
        code += vbCrLf & "dim temp_ as double"
        ' Evaluates the unmodified f at two points. Equal nonzero values make the generated code
        ' return "" so the call fails; both zero return 0. A non-constant f that happens to match
        ' at both points takes the same path.
        code += vbCrLf & x & "=12.36478623"
        code += vbCrLf & "ret_=" & f
        code += vbCrLf & x & "=7.136953214"
        code += vbCrLf & "temp_=" & f
        code += vbCrLf & "if ret_=temp_ then"
        code += vbCrLf & "if ret_=0"
        code += vbCrLf & "return Cstr(0)"
        code += vbCrLf & "else"
        code += vbCrLf & "return """""
        code += vbCrLf & "end if"
        code += vbCrLf & "end if"
        code += vbCrLf & "ret_=0"

        ' index records the upper limit: 1 for "inf", -1 for "-inf", 0 when it is finite.
        If inf1 = "inf" Then
            index = 1
        ElseIf inf1 = "-inf" Then
            index = -1
        Else
            index = 0
        End If

        If index <> 0 Then
            If inf = "-inf" Or inf = "inf" Then
                RichTextBox_math1.Text += vbCrLf & "请使用gaussher函数进行求解."
                Exit Sub
            End If
            ' Shifts x to x + lower so that the finite lower limit becomes 0. Collapsing "+-"
            ' turns a limit of -3 into (x-3).
            If inf <> "0" Then
                inf = "(" & x & "+" & inf & ")"
                inf = inf.Replace("+-", "-")
                f = RegReplace(f, "\b" & x & "\b", inf)
            End If

            If index = -1 Then
                ' Reflects x to -x and tidies the sign pairs that this produces.
                f = RegReplace(f, "\b" & x & "\b", "(-" & x & ")")
                f = f.Replace("-(-" & x & ")", "+" & x)
                f = f.Replace("+(-" & x & ")", "-" & x)
                index = 0 ' the sum runs from -inf up to the finite lower limit, so its sign flips
            End If

        Else
            '计算 exp(-t)*f(-t).
            If inf = "inf" Then
                index = 1
            ElseIf inf = "-inf" Then
                index = -1
            Else
                RichTextBox_math1.Text += vbCrLf & "请使用gaussint函数进行求解"
                Exit Sub
            End If
            ' Shifts by the finite upper limit in the same way.
            If inf1 <> "0" Then
                inf = "(" & x & "+" & inf1 & ")"
                inf = inf.Replace("+-", "-")
                f = RegReplace(f, "\b" & x & "\b", inf)
            End If
            If index = -1 Then
                f = RegReplace(f, "\b" & x & "\b", "(-" & x & ")")
                f = f.Replace("-(-" & x & ")", "+" & x)
                f = f.Replace("+(-" & x & ")", "-" & x)
            End If
            ' index 0 makes the sum's sign flip at the end: for a lower limit of inf only, since after
            ' the reflection for -inf the sum already runs from -inf up to the upper limit.
            If index = 1 Then index = 0
        End If


        ' Multiplies by exp(x) so that the sum approximates the integral of f itself. For f =
        ' exp(-x) from 0 to inf, the integrand becomes 1 and the result is the weight sum, about
        ' 1.
        f += "*exp(" & x & ")"

        code += vbCrLf & x & "=33.497192847176343"
        code += vbCrLf & "temp_=" & f
        code += vbCrLf & "ret_=ret_+temp_*0.000000000000029"

        code += vbCrLf & x & "=25.217709339674865"
        code += vbCrLf & "temp_=" & f
        code += vbCrLf & "ret_=ret_+temp_*0.000000000077126"

        code += vbCrLf & x & "=19.178857403217833"
        code += vbCrLf & "temp_=" & f
        code += vbCrLf & "ret_=ret_+temp_*0.000000024863537"

        code += vbCrLf & x & "=14.431613758062587"
        code += vbCrLf & "temp_=" & f
        code += vbCrLf & "ret_=ret_+temp_*0.000002292403880"

        code += vbCrLf & x & "=10.605950999547463"
        code += vbCrLf & "temp_=" & f
        code += vbCrLf & "ret_=ret_+temp_*0.000085131224351"

        code += vbCrLf & x & "=7.509887863806338"
        code += vbCrLf & "temp_=" & f
        code += vbCrLf & "ret_=ret_+temp_*0.001518880846457"

        code += vbCrLf & x & "=5.029284401579920"
        code += vbCrLf & "temp_=" & f
        code += vbCrLf & "ret_=ret_+temp_*0.014393282767347"

        code += vbCrLf & x & "=3.091138143035277"
        code += vbCrLf & "temp_=" & f
        code += vbCrLf & "ret_=ret_+temp_*0.076564453546077"

        code += vbCrLf & x & "=1.647150545872153"
        code += vbCrLf & "temp_=" & f
        code += vbCrLf & "ret_=ret_+temp_*0.232781831849054"

        code += vbCrLf & x & "=0.665418255839232"
        code += vbCrLf & "temp_=" & f
        code += vbCrLf & "ret_=ret_+temp_*0.389720889527786"

        code += vbCrLf & x & "=0.125796442187968"
        code += vbCrLf & "temp_=" & f
        code += vbCrLf & "ret_=ret_+temp_*0.284933212894198"

        code += vbCrLf & "return ret_.tostring"
        code += vbCrLf & "end function"
        code = RunCode(code)
        If code = "" Then
            RichTextBox_math1.Text += vbCrLf & "请检查积分表达式是否正确"
            Exit Sub
        End If

        ' A flipped integral is negated as text, by removing a leading "-" or adding one.
        If index = 0 Then
            If code.StartsWith("-") Then
                code = Mid(code, 2, code.Length - 1)
            Else
                code = "-" & code
            End If
        End If
        RunComment3(code, name_)

    End Sub
End Class
