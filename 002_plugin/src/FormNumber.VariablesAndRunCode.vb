' Keeps the calculator's named values in two tables and evaluates expressions by compiling
' generated Visual Basic source. Math1 holds Matrix objects, with slot 0 reserved for "ans".
' SymsMath is a two-row string table: row 0 holds names, row 1 holds values, and column 0 is
' unused. SymIndex and MathIndex move a name from one table to the other, so each name lives in
' only one of them. RunLineCode, DiffRungeKutta and DiffEuler build a Main function as source, and
' RunCode compiles and runs it. Results are echoed into RichTextBox_math1.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Constants
Imports Microsoft.VisualBasic

Imports System
Imports System.Math

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the Math1 slot of a matrix name, or -1. "ans" is never searched for by name: it maps
    ''' to slot 0 unless a scalar "ans" exists in SymsMath, in which case it returns -1.
    ''' </summary>
    Private Function GetMathIndex(ByVal name_ As String) As Integer
        Dim i As Integer
        If name_ = "ans" Then
            i = GetSymIndex(name_)
            If i <> -1 Then Return -1
            Return 0
        Else
            ' The loop checks slots from last down to 1, so slot 0 is reached only through the
            ' "ans" branch.
            i = Math1.Length
            Do While i > 1
                i -= 1
                If Math1(i).Name = name_ Then Return i
            Loop
        End If
        Return -1
    End Function
    ''' <summary>
    ''' Column of SymsMath holding the scalar or symbol name_, or -1. Column 0 is never used.
    ''' </summary>
    Private Function GetSymIndex(ByVal name_ As String) As Integer
        ' Length \ 2 is the column count because SymsMath always has exactly two rows.
        Dim i As Integer = SymsMath.Length \ 2
        Do While i > 1
            i -= 1
            If SymsMath(0, i) = name_ Then Return i
        Loop
        Return -1
    End Function
    ''' <summary>
    ''' Unlike Trim, which removes only spaces, this removes line breaks and tabs at both ends too.
    ''' </summary>
    Private Function Trim_(ByVal str As String) As String
        Return str.Trim
    End Function
    ''' <summary>
    ''' Returns a SymsMath column for Name_, creating one if needed. If the name is a matrix, that
    ''' matrix is removed first, so the name becomes a scalar. "ans" skips the matrix lookup so that
    ''' slot 0 of Math1 is never removed.
    ''' </summary>
    Private Function SymIndex(ByVal Name_ As String) As Integer  '设置符合syms的序号
        Dim i As Integer
        If Name_ = "ans" Then
            i = -1
        Else
            i = GetMathIndex(Name_)
        End If
        Dim ii As Integer
        If i = -1 Then
            ii = GetSymIndex(Name_)
            If ii = -1 Then
                ' A new column is appended at index Length \ 2. For example, with columns 0..3
                ' (Length 8), the new name goes to column 4.
                ii = SymsMath.Length \ 2
                ReDim Preserve SymsMath(1, ii)
                SymsMath(0, ii) = Name_
            End If
        Else    '符合矩阵syms
            ' Removes slot i without leaving a gap by copying the last matrix (m, Name and data
            ' through GetK/SetK) into it before shrinking. The order of slots is not preserved.
            ii = Math1.Length - 1
            If i < ii Then
                Dim K(0, 0) As Double
                Math1(i).m = Math1(ii).m    '把最后一个数组移到移除的数组的位置上
                Math1(i).Name = Math1(ii).Name
                Math1(ii).GetK(K)
                Math1(i).SetK(K)
            End If
            ii -= 1
            ReDim Preserve Math1(ii)
            ' After the matrix is dropped, the name is appended as a new scalar column. No lookup
            ' is needed, because a name lives in only one table.
            ii = SymsMath.Length \ 2
            ReDim Preserve SymsMath(1, ii)
            SymsMath(0, ii) = Name_
        End If
        Return ii
    End Function
    ''' <summary>
    ''' Mirror of SymIndex: it returns a Math1 slot for Name_, first removing any scalar of that
    ''' name from SymsMath. A new name is appended as an empty Matrix.
    ''' </summary>
    Private Function MathIndex(ByVal Name_ As String) As Integer    '设置矩阵Math的序号
        Dim i As Integer = GetSymIndex(Name_)
        If i = -1 Then
            i = GetMathIndex(Name_)
            If i = -1 Then
                i = Math1.Length
                ReDim Preserve Math1(i)
                Math1(i) = New Matrix
                Math1(i).Name = Name_
            End If
        Else    '符合标量
            ' ii is the last column. It is copied over column i and the table then shrinks by one.
            ' For example, removing column 2 of columns 0..4 moves column 4 into 2 and leaves
            ' columns 0..3.
            Dim ii As Integer = SymsMath.Length \ 2 - 1
            If i < ii Then  '把最后一个数组移到移除的数组的位置上
                SymsMath(0, i) = SymsMath(0, ii)
                SymsMath(1, i) = SymsMath(1, ii)
            End If
            ii -= 1
            ReDim Preserve SymsMath(1, ii)
            ' Once a scalar "ans" is removed, "ans" goes back to the reserved slot 0 rather than
            ' getting a new matrix.
            If Name_ = "ans" Then
                Return 0
            Else
                i = Math1.Length
                ReDim Preserve Math1(i)
                Math1(i) = New Matrix
                Math1(i).Name = Name_
            End If
        End If
        Return i
    End Function

    ''' <summary>
    ''' Replaces every match of RegExpression with ReplaceText. Because the text comes from a
    ''' MatchEvaluator, it is inserted literally and "$" groups are not expanded. Ans carries the
    ''' text to the callback and is restored afterwards.
    ''' </summary>
    Public Function RegReplace(ByVal texts As String, ByVal RegExpression As String, ByVal ReplaceText As String) As String
        Dim RegClass As New System.Text.RegularExpressions.Regex(RegExpression)
        Dim t As String = Ans
        Ans = ReplaceText
        texts = RegClass.Replace(texts, AddressOf RegReplase_Call)
        Ans = t
        Return texts
    End Function
    ''' <summary>
    ''' Callback for RegReplace; it returns whatever Ans holds at that moment.
    ''' </summary>
    Private Function RegReplase_Call(ByVal temp As System.Text.RegularExpressions.Match) As String
        Return Ans
    End Function

    ''' <summary>
    ''' Compiles code as the body of a module named Test and returns the string from its
    ''' parameterless Main. An empty string signals failure, and callers rely on it. A Main that
    ''' returns "" looks the same as a failure.
    ''' </summary>
    Public Function RunCode(ByVal code As String) As String    '运行代码

        ' "--" is replaced before "+-", so "a---b" becomes "a+-b" and then "a-b". The replacement
        ' also runs inside string literals.
        code = code.Replace("--", "+")
        code = code.Replace("+-", "-")

        Dim a As String = "Imports System.Windows.Forms" & vbCrLf & "Imports Microsoft.VisualBasic.Constants"

        a &= vbCrLf & "Imports Microsoft.VisualBasic"
        a &= vbCrLf & "Imports System" & vbCrLf & "Imports System.Math" & vbCrLf & "Module Test"
        a &= vbCrLf & code
        a &= vbCrLf & "End Module"

        Try
            Dim cp As New VBCodeProvider
            Dim cpa As New System.CodeDom.Compiler.CompilerParameters
            cpa.GenerateExecutable = False
            cpa.TreatWarningsAsErrors = False
            cpa.ReferencedAssemblies.Add("System.Windows.Forms.dll")
            Dim cr = cp.CompileAssemblyFromSource(cpa, a)
            ' On any compile error, or any exception while loading or invoking, the method returns
            ' "" instead of throwing.
            If cr.Errors.HasErrors Then Return ""
            Dim ass = cr.CompiledAssembly    '加载程序集

            Return CStr(ass.GetType("Test").GetMethod("Main").Invoke(Nothing, Nothing))
        Catch ex As Exception
            Return ""   '出错误处理
        End Try
    End Function
    ''' <summary>
    ''' Evaluates an expression either as a scalar or element by element over every matrix it names.
    ''' The result is returned as text: values are space-separated and rows end with a line break.
    ''' An empty string means a failure or a shape mismatch.
    ''' </summary>
    Private Function RunLineCode(ByVal code As String) As String  '执行矩阵栏

        Dim k() As String
        Dim i, ii, l As Integer
        Dim ii2 As Short
        ' ix lists the distinct Math1 slots used in the expression. A single -1 marks it as still
        ' empty.
        Dim ix(0) As Integer
        ix(0) = -1

        Dim r As String = "Public Function Main()As String" & vbCrLf
        Dim ret As String = code
        ret = ret.Replace(")", "")
        ret = ret.Replace("(", "|")
        ret = ret.Replace("+", "|")
        ret = ret.Replace("-", "|")
        ret = ret.Replace("*", "|")
        ret = ret.Replace("/", "|")
        ret = ret.Replace("\", "|")
        ret = ret.Replace("^", "|")
        ' Parentheses and operators split the text so that function names and operand names become
        ' separate tokens. Tokens that match no matrix (function names, numbers, scalars) are ignored.
        k = ret.Split("|"c) '把数学符号代入到A=B*C中B,C中，求出式中所的矩阵
        For i = 0 To k.Length - 1
            ' The search runs down to slot 0, so "ans" can be used as an operand. Only the first
            ' matching slot counts, and a slot already in ix is skipped by setting ii to -1.
            For ii = Math1.Length - 1 To 0 Step -1
                If Math1(ii).Name = k(i) Then
                    l = ix.Length
                    If l = 1 And ix(0) = -1 Then    '设置ix的值
                        ix(0) = ii
                    Else
                        Do While l > 0
                            l -= 1
                            If ix(l) = ii Then
                                ii = -1
                                Exit Do
                            End If
                        Loop
                        If ii > -1 Then
                            l = ix.Length
                            ReDim Preserve ix(l)
                            ix(l) = ii
                        End If
                    End If
                    Exit For
                End If
            Next
        Next
        If ix.Length = 1 And ix(0) = -1 Then    '没有矩阵产生
            ' With no matrices, the whole expression is compiled as one value and converted with
            ' ToString.
            r &= "Dim st_ As String=" & code & ".ToString" & vbCrLf
        Else '有矩阵产生
            Dim K1(0, 0) As Double

            Dim max1, max2 As Integer

            ' The last matrix found sets the shape. max1 and max2 are its highest row and column
            ' indices. For example, a 2x3 matrix has 6 elements, m = 2, so max1 = 1 and max2 = 2.
            l = ix.Length
            l -= 1
            Math1(ix(l)).GetK(K1)
            max1 = Math1(ix(l)).m
            max2 = K1.Length \ max1 - 1
            max1 -= 1

            r &= "Dim st_ As String" & vbCrLf
            r &= "dim " & Math1(ix(l)).Name & "(,) As Double={"

            For i = 0 To max1
                ii2 = 0
                r &= "{"
                For ii = 0 To max2
                    r &= K1(i, ii).ToString & ","
                    ' ii2 counts the elements of the current row and adds a line continuation
                    ' after every 14 elements. This keeps the generated lines short, and the count
                    ' restarts on each row.
                    If ii2 > 12 Then
                        r &= " _" & vbCrLf
                        ii2 = 0
                    Else
                        ii2 += 1S
                    End If
                Next
                r &= "},"
            Next
            r &= "}" & vbCrLf
            Do While l > 0
                l -= 1
                Math1(ix(l)).GetK(K1)
                ii = Math1(ix(l)).m
                ' Every other matrix must match the reference shape. Otherwise the method returns
                ' "" before anything is compiled.
                If ii <> max1 + 1 Or K1.Length / ii <> max2 + 1 Then
                    Return ""
                End If
                r &= "dim " & Math1(ix(l)).Name & "(,) As Double={"
                For i = 0 To max1
                    ii2 = 0
                    r &= "{"
                    For ii = 0 To max2
                        r &= K1(i, ii).ToString & ","
                        If ii2 > 12 Then
                            ii2 = 0
                            r &= " _" & vbCrLf
                        Else
                            ii2 += 1S
                        End If
                    Next
                    r &= "},"
                Next
                r &= "}" & vbCrLf
            Loop
            ' Drops the trailing comma left before each closing brace in the array literals, also
            ' where a line continuation follows it.
            r = r.Replace(", _" & vbCrLf & "}", "}")
            r = r.Replace(",}", "}")
            r &= "Dim i_ As Integer" & vbCrLf & "Dim j_ As Integer" & vbCrLf

            r &= "Dim ret_(" & max1.ToString & "," & max2.ToString & ") As double" & vbCrLf

            r &= "For i_=0 to " & max1.ToString & vbCrLf & "For j_=0 to " & max2.ToString & vbCrLf

            ' Operators and parentheses are fenced with "|" so a matrix name can be matched only
            ' as a whole token. For example, "Sin(A)*B" becomes "|Sin(|A|)|*|B|" and then
            ' "Sin(A(i_,j_))*B(i_,j_)".
            code = code.Replace("+", "|+|")
            code = code.Replace("-", "|-|")
            code = code.Replace("*", "|*|")
            code = code.Replace("/", "|/|")
            code = code.Replace("\", "|\|")
            code = code.Replace("^", "|^|")

            code = code.Replace("(", "(|")
            code = code.Replace(")", "|)")
            code = "|" & code & "|"
            i = ix.Length
            Do While i > 0
                i -= 1
                ' Each matrix name becomes an element access at (i_,j_). Tokens that match no
                ' matrix, such as numbers, scalars and function names, are left as they are.
                code = code.Replace("|" & Math1(ix(i)).Name & "|", Math1(ix(i)).Name & "(i_,j_)")
            Loop
            code = code.Replace("|", "")
            r &= "ret_(i_,j_)=" & code & vbCrLf & "Next" & vbCrLf & "Next" & vbCrLf

            r &= "For i_=0 to " & max1.ToString & vbCrLf & "For j_=0 to " & max2.ToString & vbCrLf
            ' The second pair of loops writes ret_ row by row. Each value is followed by a space
            ' and each row ends with vbCrLf.
            r &= "st_+=ret_(i_,j_).ToString+"" """ & vbCrLf
            r &= "Next" & vbCrLf & "st_+=vbCrLf" & vbCrLf & "Next" & vbCrLf
        End If

        r &= "Return st_" & vbCrLf & "End Function"   '代码结尾
        Return RunCode(r)

    End Function

    ''' <summary>
    ''' Loads the text from Calculator_Data under the executable's folder, optionally keeps only its
    ''' start, and stores it as the scalar name_. Errors are reported in RichTextBox_math1 and leave
    ''' the tables unchanged.
    ''' </summary>
    Private Sub GetPiOrE(ByVal n As String, ByVal Filename As String, ByVal name_ As String)
        Dim i As Integer
        Dim ret As String = Application.ExecutablePath
        ' The path is cut after the last separator, so only the executable's file name is dropped.
        i = InStrRev(ret, IO.Path.DirectorySeparatorChar)
        ret = Mid(ret, 1, i) & "Calculator_Data\矩阵运算\" & Filename & ".s"
        If My.Computer.FileSystem.FileExists(ret) = False Then
            RichTextBox_math1.Text &= vbCrLf & Filename & "文件数据丢失"
            Exit Sub
        End If


        ret = My.Computer.FileSystem.ReadAllText(ret)
        Dim ii As Integer
        If n <> "" Then
            Try
                ii = CInt(n)
            Catch ex As Exception
                RichTextBox_math1.Text &= vbCrLf & "错误的数字变量"
                Exit Sub
            End Try
            ' n must be at least 1, and n + 2 may not exceed the text length. For example, n = 5
            ' keeps the first 7 characters.
            If ii + 2 > ret.Length Or ii < 1 Then
                RichTextBox_math1.Text &= vbCrLf & "超出范围的的数字变量:" & n
                Exit Sub
            End If
            ret = Mid(ret, 1, ii + 2)
        End If

        ' SymIndex removes any matrix with this name, so the name now holds only this text.
        i = SymIndex(name_)
        SymsMath(1, i) = ret
        RichTextBox_math1.Text &= vbCrLf & name_ & "=" & vbCrLf & """" & ret & """"
    End Sub
    ''' <summary>
    ''' Sorts the rows of the m-row matrix k by the values in column n1 (1-based) and writes the
    ''' result to ret. It returns False, leaving ret untouched, when n1 is outside 1..column count.
    ''' </summary>
    Private Function SortCol(ByVal k(,) As Double, ByVal m As Integer, ByVal n1 As Integer, ByVal Is降序 As Boolean, ByRef ret(,) As Double) As Boolean
        Dim n As Integer = k.Length \ m

        Dim i As Integer
        Dim ii As Integer
        Dim iii As Integer
        Dim dd() As Integer

        ReDim dd(m)
        If n1 < 1 Or n1 > n Then Return False

        ' From here m, n and n1 are the highest indices, not counts.
        m -= 1
        n -= 1
        n1 -= 1
        ReDim ret(m, n)

        Dim d As Double = k(0, n1)

        dd(0) = 0

        iii = 0
        For i = 1 To m
            d = k(i, n1)
            ii = iii
            ' This is an insertion sort of row indices in dd. Because the comparison is strict,
            ' rows with equal keys keep their original order. For example, keys [3,1,2] give dd =
            ' [1,2,0].
            Do While d < k(dd(ii), n1)
                dd(ii + 1) = dd(ii)
                ii -= 1
                If ii < 0 Then Exit Do
            Loop
            dd(ii + 1) = i
            iii += 1
        Next
        ' When Is降序 is True the rows are copied in ascending key order. When it is False they are
        ' copied in reverse, so the largest key comes first.
        If Is降序 Then
            For i = 0 To m
                For ii = 0 To n
                    ret(i, ii) = k(dd(i), ii)
                Next
            Next
        Else
            For i = 0 To m
                For ii = 0 To n
                    ret(m - i, ii) = k(dd(i), ii)
                Next
            Next
        End If
        Return True
    End Function
    ''' <summary>
    ''' Same algorithm as SortCol, applied to columns. It reorders the columns of k by the values in
    ''' row n1, which must be between 1 and m.
    ''' </summary>
    Private Function SortRow(ByVal k(,) As Double, ByVal m As Integer, ByVal n1 As Integer, ByVal Is降序 As Boolean, ByRef ret(,) As Double) As Boolean
        Dim n As Integer = k.Length \ m

        Dim i As Integer
        Dim ii As Integer
        Dim iii As Integer
        Dim dd() As Integer


        If n1 < 1 Or n1 > m Then Return False

        m -= 1
        n -= 1
        n1 -= 1

        ReDim dd(n)
        ReDim ret(m, n)

        Dim d As Double = k(n1, 0)

        dd(0) = 0

        iii = 0
        For i = 1 To n
            d = k(n1, i)
            ii = iii
            Do While d < k(n1, dd(ii))
                dd(ii + 1) = dd(ii)
                ii -= 1
                If ii < 0 Then Exit Do
            Loop
            dd(ii + 1) = i
            iii += 1
        Next
        If Is降序 Then
            For i = 0 To m
                For ii = 0 To n
                    ret(i, ii) = k(i, dd(ii))
                Next
            Next
        Else
            For i = 0 To m
                For ii = 0 To n
                    ret(i, n - ii) = k(i, dd(ii))
                Next
            Next
        End If
        Return True
    End Function

    '龙格库塔求矩阵符合变量
    Private Sub DiffRungeKutta(ByVal f As String, ByVal x As String, ByVal y As String, ByVal x0 As String, ByVal y0 As String, ByVal n As String, ByVal xvalue As String, ByVal Name_ As String)
        ' Solves y' = f(x, y) with the classic fourth-order Runge-Kutta method over n equal steps
        ' from x0 to xvalue. The value of y at xvalue is stored in Name_ as a 1x1 matrix. If f
        ' names a stored scalar, that scalar's expression text is used instead.
        Dim i As Integer = GetSymIndex(f)
        If i > -1 Then f = SymsMath(1, i)
        ' The caller's variable names are turned into x and y as whole words, because the
        ' generated code declares only x and y.
        f = RegReplace(f, "\b" & x & "\b", "x")
        f = RegReplace(f, "\b" & y & "\b", "y")
        Dim code As String = "Public Function Main() As String"
        code &= vbCrLf & "dim k1 as double"
        code &= vbCrLf & "dim k2 as double"
        code &= vbCrLf & "dim k3 as double"
        code &= vbCrLf & "dim k4 as double"
        code &= vbCrLf & "dim h as double"
        code &= vbCrLf & "dim h2 as double"
        code &= vbCrLf & "dim h6 as double"
        code &= vbCrLf & "dim n as integer=" & n
        code &= vbCrLf & "dim x as double"
        code &= vbCrLf & "dim y as double"
        code &= vbCrLf & "dim x0 as double=" & x0
        code &= vbCrLf & "dim y0 as double=" & y0
        code &= vbCrLf & "if n<1 then"
        code &= vbCrLf & "return """""
        code &= vbCrLf & "end if"
        ' h may be negative when xvalue is less than x0, and the steps then run backwards. An n
        ' below 1 makes Main return "", which is reported as an error.
        code &= vbCrLf & "h=(" & xvalue & "-x0)/n"
        code &= vbCrLf & "h2=h/2"
        code &= vbCrLf & "h6=h/6"
        code &= vbCrLf & "while n>0"
        code &= vbCrLf & "y=y0"
        code &= vbCrLf & "x=x0"
        ' k2 and k3 are taken at the midpoint x0 + h/2, and k4 at x0 + h. The update then weights
        ' the slopes 1, 2, 2, 1 and scales them by h/6.
        code &= vbCrLf & "k1=" & f
        code &= vbCrLf & "y=y0+h2*k1"
        code &= vbCrLf & "x=x0+h2"
        code &= vbCrLf & "k2=" & f
        code &= vbCrLf & "y=y0+h2*k2"
        code &= vbCrLf & "k3=" & f
        code &= vbCrLf & "y=y0+h*k3"
        code &= vbCrLf & "x=x0+h"
        code &= vbCrLf & "k4=" & f
        code &= vbCrLf & "x0=x"
        code &= vbCrLf & "y0=y0+h6*(k1+k2+k2+k3+k3+k4)"

        code &= vbCrLf & "n-=1"
        code &= vbCrLf & "end while"
        code &= vbCrLf & "return y0.tostring"
        code &= vbCrLf & "End Function"
        Dim t As String = RunCode(code)
        ' RunCode returns "" both when compilation fails and when n < 1, so a single message
        ' covers both cases.
        If t = "" Then
            MessageBox.Show("运算出错,请仔细检查表达式是否有误.", "出错了", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ' MathIndex removes any scalar of this name, and the result becomes a 1x1 matrix.
        i = MathIndex(Name_)
        Math1(i).m = 1
        Dim I2(0, 0) As Double
        I2(0, 0) = CDbl(t)
        Math1(i).SetK(I2)
        RichTextBox_math1.Text &= vbCrLf & Name_ & "=[ " & t & " ]"
    End Sub
    ''' <summary>
    ''' Same inputs and storage as DiffRungeKutta, but it uses the improved Euler (Heun) method. A
    ''' plain Euler step predicts y1, the slope at the new x gives y2, and the two are averaged.
    ''' </summary>
    Private Sub DiffEuler(ByVal f As String, ByVal x As String, ByVal y As String, ByVal x0 As String, ByVal y0 As String, ByVal n As String, ByVal xvalue As String, ByVal Name_ As String)
        Dim i As Integer = GetSymIndex(f)
        If i > -1 Then f = SymsMath(1, i)
        f = RegReplace(f, "\b" & x & "\b", "x")
        f = RegReplace(f, "\b" & y & "\b", "y")
        Dim code As String = "Public Function Main() As String"
        code &= vbCrLf & "Dim x as double=" & x0
        code &= vbCrLf & "Dim y0 as double=" & y0
        code &= vbCrLf & "Dim y1 as double"
        code &= vbCrLf & "Dim y2 as double"
        code &= vbCrLf & "Dim y as double"
        code &= vbCrLf & "Dim h as double"
        code &= vbCrLf & "Dim temp as double"
        code &= vbCrLf & "Dim value as double=" & xvalue
        code &= vbCrLf & "Dim n as integer=" & n
        code &= vbCrLf & "if n<1 then"
        code &= vbCrLf & "return """""
        code &= vbCrLf & "End if"
        code &= vbCrLf & "h=(value-x)/n"
        code &= vbCrLf & "while n>0"
        code &= vbCrLf & "y=y0"
        code &= vbCrLf & "temp=" & f
        code &= vbCrLf & "y1=y0+h*temp"
        code &= vbCrLf & "x+=h"
        code &= vbCrLf & "y=y1"
        code &= vbCrLf & "temp=" & f
        code &= vbCrLf & "y2=y0+h*temp"
        ' (y1 + y2) / 2 equals y0 + h/2 * (f(x, y0) + f(x + h, y1)), the trapezoidal average of
        ' the two slopes.
        code &= vbCrLf & "y0=(y1+y2)*0.5"
        code &= vbCrLf & "n-=1"
        code &= vbCrLf & "End While"
        code &= vbCrLf & "return y0.ToString"
        code &= vbCrLf & "End Function"
        Dim t As String = RunCode(code)
        If t = "" Then
            MessageBox.Show("运算出错,请仔细检查表达式是否有误.", "出错了", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        i = MathIndex(Name_)
        Math1(i).m = 1
        Dim I2(0, 0) As Double
        I2(0, 0) = CDbl(t)
        Math1(i).SetK(I2)
        RichTextBox_math1.Text &= vbCrLf & Name_ & "=[ " & t & " ]"
    End Sub
    '近似整数
    Private Sub Int2(ByVal arry(,) As Double, ByVal m As Integer, ByRef ret(,) As Double)
        ' Rounds values that are nearly exact in their decimal text and copies the m-row arry into
        ' ret. The work is done on the ToString digits, not by arithmetic rounding.
        Dim n As Integer = arry.Length \ m - 1  '取得列数
        Dim i As Integer
        Dim ii As Integer
        Dim k As Integer
        Dim r1 As String
        Dim r2 As String
        Dim r3 As String
        m -= 1
        ReDim ret(m, n)
        For i = 0 To m
            For k = 0 To n
                r1 = arry(i, k).ToString
                ' Values whose text has no "." are copied unchanged, as are values written only
                ' with an exponent.
                ii = r1.IndexOf(".")
                If ii > 0 Then
                    r2 = Mid(r1, 1, ii) & "."
                    r1 = Mid(r1, ii + 2, r1.Length - ii - 1)
                    ' r1 now holds the digits after the point, including any exponent. A run of
                    ' five zeros cuts the fraction at that run. For example, "1.2300000001E-05"
                    ' becomes "1.23E-05".
                    ii = r1.IndexOf("00000")
                    If ii = -1 Then
                        ii = r1.IndexOf("99999")
                        If ii = -1 Then
                            ret(i, k) = arry(i, k)
                        Else
                            r3 = Mid(r1, 1, ii + 1)
                            ' A run of five nines keeps the digits up to and including the first
                            ' nine, then adds one unit in that last place with the value's sign.
                            ' For example, 2.4999999 gives 2.49 + 0.01, which is 2.5, and a
                            ' negative value gives -2.5.
                            r2 = (CDbl(r2 & r3) + Math.Sign(arry(i, k)) * CDbl("0." & StrDup(ii, "0") & "1")).ToString
                            ii = r1.IndexOf("E")
                            If ii > 0 Then
                                r1 = Mid(r1, ii + 1, r1.Length - ii)
                                r2 &= r1
                            End If

                            ret(i, k) = CDbl(r2)
                        End If
                    ElseIf ii = 0 Then
                        ' When the zeros start right after the point, the value becomes the whole
                        ' part followed by ".0". Any exponent is kept.
                        r2 &= "0"
                        ii = r1.IndexOf("E")
                        If ii > 0 Then
                            r2 &= Mid(r1, ii + 1, r1.Length - ii)
                        End If

                        ret(i, k) = CDbl(r2)

                    Else
                        r3 = Mid(r1, 1, ii)

                        r2 &= r3
                        ii = r1.IndexOf("E")
                        If ii > 0 Then
                            r2 &= Mid(r1, ii + 1, r1.Length - ii)
                        End If
                        ret(i, k) = CDbl(r2)
                    End If
                Else    '本身就是整数
                    ret(i, k) = arry(i, k)
                End If
            Next
        Next
    End Sub
End Class
