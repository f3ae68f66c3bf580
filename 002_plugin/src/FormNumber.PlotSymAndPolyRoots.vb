' Plots symbolic functions by generating and running a small Visual Basic function that evaluates
' each expression over a set of x values. It also lists the help entries of the matrix function
' library and builds random band-symmetric and triangular matrices. Most of the rest factors,
' combines and tests polynomials stored as single-row coefficient arrays, highest power first.
' Expressions come from SymsMath, where row 0 holds names and row 1 holds expression text;
' matrices come from Math1. Results go back into SymsMath or are appended to RichTextBox_math1,
' and Option Strict Off lets PlotSym drive its plotting window through a late-bound variable.
Option Strict Off
Imports System.Text.RegularExpressions
Partial Public Class FormNumber

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' fs is a comma list of symbol names, and each one becomes a curve. The last entry may instead
    ''' name a matrix in Math1, whose elements then become the x values. typ_ picks the window and
    ''' appears in the error hint. Each curve's y values come from running generated code, so one
    ''' expression that RunCode cannot evaluate aborts the whole plot.
    ''' </summary>
    Private Sub PlotSym(ByVal fs As String, ByVal typ_ As String)

        '选择在此示例中讨论的示例代码是使用自定义函数模板进行绘图
        'f1=x^2 
        'f2=x^3
        Dim temps() As String = fs.Split(",") '第一个字符串
        Dim small As Integer = temps.Length - 1 '表示存在的共几个

        Dim loc(small) As Integer '表示要绘制的函数所在的值

        Dim i, j As Integer
        ' Names are resolved from the last entry backwards. SymsMath columns are scanned from the
        ' highest index down to 1, so column 0 is never matched, and j = 0 after the loop means
        ' the name was not found.
        For i = small To 0 Step -1
            j = SymsMath.Length \ 2 - 1

            Do While j > 0
                If SymsMath(0, j) = temps(i) Then
                    loc(i) = j

                    Exit Do
                End If

                j -= 1
            Loop
            ' Only the last entry may be missing from SymsMath. It is marked -1 so it is looked up
            ' later as a matrix, and any other unknown name stops with the help hint.
            If j = 0 Then
                If i = temps.Length - 1 Then
                    loc(i) = -1

                Else
                    RichTextBox_math1.Text &= vbNewLine & "本函数使用出错.请使用help(" & typ_ & ")命令进行详细查询其用法"
                    RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                    Exit Sub

                End If
            End If
        Next
        small = temps.Length - 1
        Dim num(0, 0) As Double

        ' When the last name is a matrix, its elements are flattened row by row into num, so a 2x3
        ' matrix gives six x values. small drops to temps.Length - 2 so that the matrix name is
        ' not plotted as a curve.
        If loc(small) = -1 Then
            i = Math1.Length - 1
            Do While i >= 0
                If Math1(i).Name = temps(small) Then
                    Exit Do

                End If

                i -= 1
            Loop
            If i = -1 Then
                RichTextBox_math1.Text &= vbNewLine & "本函数使用出错.请使用help(" & typ_ & ")命令进行详细查询其用法"
                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                Exit Sub

            End If
            Dim K1(0, 0) As Double
            Math1(i).GetK(K1)
            Dim L1 As Integer = Math1(i).m '行数
            ' L2 is the last column index, obtained as the element count divided by the row count.
            Dim L2 As Integer = K1.Length \ L1 - 1
            L1 -= 1
            ReDim num(0, K1.Length - 1)

            small = 0
            For i = 0 To L1
                For j = 0 To L2
                    num(0, small) = K1(i, j)
                    small += 1
                Next

            Next
            small = temps.Length - 2
        Else
            ' Without a matrix, x runs over the 21 integers from -10 to 10.
            ReDim num(0, 20)
            For i = 0 To 20

                num(0, i) = -10 + i

            Next

        End If
        Dim Code As String
        Dim last As Integer
        Dim count As Short

        ' Code is the source of a Main function. It declares x as an array literal of the x
        ' values, evaluates the placeholder f1 at each x(i) and returns the results joined by
        ' commas; f1 is substituted for each expression below.
        Code = "Public Function Main() As String" & vbNewLine
        Code &= "Dim x() as double={"
        last = num.Length - 1
        count = 0
        For i = 0 To last - 1

            Code &= num(0, i).ToString & ","
            ' The array literal is split across lines with continuations: count reaches 13 on the
            ' 14th value, so each line holds 14 values.
            If count > 12 Then
                count = 0
                Code &= " _" & vbNewLine
            Else
                count += 1
            End If

        Next
        Code &= num(0, last).ToString & "}"
        ' n is the last index, so the generated loop visits every element of x.
        Code &= vbNewLine & "Dim n as integer=" & last.ToString
        Code &= vbNewLine & "Dim s As String="""""
        Code &= vbNewLine & "Dim temp as double"
        Code &= vbNewLine & "Dim i as integer"

        Code &= vbNewLine & "For i=0 to n"
        Code &= vbNewLine & "temp=f1"
        Code &= vbNewLine & "s+=temp.ToString+"","""
        Code &= vbNewLine & "next"
        ' The generated code cuts the trailing comma before returning.
        Code &= vbNewLine & "s=mid(s,1,s.length-1)"
        Code &= vbNewLine & "return s"
        Code &= vbNewLine & "End Function"
        Dim num1(0, num.Length - 1) As Double '需要计算的数值
        Dim M2(small) As Matrix '记录运算好的结果
        ' The \b word boundaries match only a standalone x, so names such as exp or max keep their
        ' x, while each free variable x becomes x(i) through regf.
        Dim Reg As New Regex("\bx\b")
        For i = 0 To small
            temps(i) = Reg.Replace(SymsMath(1, loc(i)), AddressOf regf)

            temps(i) = Code.Replace("f1", temps(i))
            temps(i) = RunCode(temps(i))
            ' An empty result is taken as a failure of the generated code and aborts the plot with
            ' the help hint.
            If temps(i) = "" Then
                RichTextBox_math1.Text &= vbNewLine & "本函数使用出错.请使用help(" & typ_ & ")命令进行详细查询其用法"
                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                Exit Sub


            End If
            ' The comma list is parsed back into num1, one value per x, and wrapped in a one-row
            ' Matrix as this curve's y data.
            Dim list() As String = temps(i).Split(",")
            For j = 0 To num.Length - 1
                num1(0, j) = CDbl(list(j))

            Next
            M2(i) = New Matrix
            M2(i).m = 1
            M2(i).SetK(num1)

        Next

        ' Each curve gets its own one-row x Matrix built from the same num values, so x and y line
        ' up by index.
        Dim M1(small) As Matrix

        For i = 0 To small
            M1(i) = New Matrix
            M1(i).m = 1

            M1(i).SetK(num)
        Next

        ' form1 is untyped and bound late. fplot and subplot both open FormFPlot and differ only
        ' in its Number flag; any other typ_ opens DrawShow.
        Dim form1
        If typ_ = "fplot" Then
            form1 = New FormFPlot
            form1.Number = True
        ElseIf typ_ = "subplot" Then
            form1 = New FormFPlot
            form1.Number = False
        Else
            form1 = New DrawShow

        End If
        ' Curve labels are the original expression texts, not the x(i) rewrites that temps held
        ' before.
        temps = New String(small) {}
        For i = 0 To small
            temps(i) = SymsMath(1, loc(i))
        Next
        form1.x = M1
        form1.y = M2
        form1.xyName = temps
        form1.Show()
    End Sub

    ''' <summary>
    ''' Match evaluator for the Regex in PlotSym: each matched x becomes the element x(i) of the
    ''' generated loop.
    ''' </summary>
    Private Function regf(ByVal temp As Match) As String

        Return "x(i)"
    End Function
    ''' <summary>
    ''' Lists every .sk file in the Calculator_Data\矩阵运算 folder beside the executable as a line of
    ''' the form name|first line of file, under a count header, and replaces the text box contents.
    ''' If no text results, a missing-help message is appended instead.
    ''' </summary>
    Sub AllFunction()
        Dim Str1 As String = ""
        Dim Path2 As String

        Path2 = Application.ExecutablePath
        Path2 = My.Computer.FileSystem.GetFileInfo(Path2).DirectoryName & "\Calculator_Data\矩阵运算\"
        Dim temp(0) As String
        Dim small As Integer = GetFilesFromDirectory(Path2, ".sk", temp)

        Dim loc1 As Integer
        Do While small > 0
            small -= 1
            ' Mid keeps the file name after the last separator and drops its final three
            ' characters. For C:\d\inv.sk, loc1 is 5, and Mid(…, 6, 11 - 5 - 3) gives inv.
            loc1 = InStrRev(temp(small), IO.Path.DirectorySeparatorChar)
            Str1 &= Mid(temp(small), loc1 + 1, temp(small).Length - loc1 - 3) & "|"
            Path2 = My.Computer.FileSystem.ReadAllText(temp(small))
            ' Only the text before the first line feed is kept; a file with no line feed
            ' contributes all of its text.
            loc1 = Path2.IndexOf(ControlChars.Lf)
            If loc1 = -1 Then
                loc1 = Path2.Length

            End If
            Str1 &= Mid(Path2, 1, loc1) & vbNewLine
        Loop
        If Str1 <> "" Then
            Str1 = "共有函数:" & temp.Length.ToString & "个" & vbNewLine & Str1
            RichTextBox_math1.Text = Str1
        Else
            RichTextBox_math1.Text &= vbNewLine & "帮助文件信息丢失"
        End If
        RichTextBox_math1.SelectionStart = 0
        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength

    End Sub

    ''' <summary>
    ''' Fills Ret with a random n×n symmetric band matrix of half-bandwidth h. The diagonal and the
    ''' h diagonals above it get values in [0, MaxNumber), those values are mirrored below, and
    ''' everything else stays 0. It returns False without touching Ret unless n ≥ 1, h ≥ 0 and 2h+1
    ''' ≤ n; for n = 5 and h = 1 the result is tridiagonal.
    ''' </summary>
    Private Function BandSymMatrix(ByVal n As Integer, ByVal h As Integer, ByVal MaxNumber As Double, ByRef Ret(,) As Double) As Boolean

        If n < 1 Or h < 0 Or (2 * h + 1) > n Then
            Return False
        End If
        ' n becomes the last index, so Ret is n×n.
        n -= 1
        ReDim Ret(n, n)

        Dim i, j As Integer
        Dim rand As New Random
        For i = 0 To n
            Ret(i, i) = rand.NextDouble * MaxNumber

            For j = 1 To h
                Dim k As Integer = j + i
                ' Near the bottom-right corner the band runs past the last column, so the inner
                ' loop stops there.
                If k > n Then
                    Exit For
                End If
                Ret(i, k) = rand.NextDouble * MaxNumber
                Ret(k, i) = Ret(i, k)
            Next

        Next


        Return True

    End Function
    ''' <summary>
    ''' Fills Ret with an n×n triangular matrix of random values in [0, MaxNumber), diagonal
    ''' included. isupper picks the upper triangle (j ≥ i), otherwise the lower one (j ≤ i), and the
    ''' other triangle stays 0.
    ''' </summary>
    Private Sub RandTriangular(ByVal n As Integer, ByVal MaxNumber As Double, ByVal isupper As Boolean, ByRef Ret(,) As Double)

        n -= 1
        ReDim Ret(n, n)

        Dim i, j As Integer
        Dim rand As New Random
        If isupper Then '生成上三角
            For i = 0 To n
                For j = i To n

                    Ret(i, j) = rand.NextDouble * MaxNumber

                Next
            Next
        Else '生成下三角
            For i = 0 To n
                For j = i To 0 Step -1

                    Ret(i, j) = rand.NextDouble * MaxNumber

                Next
            Next

        End If

    End Sub
    ''' <summary>
    ''' Resolves comment first as a symbolic expression, parsed in variable x by
    ''' PolyGetMatrixFromSym, and otherwise as a one-row coefficient matrix. The polynomial is then
    ''' factored into text stored under name_. IsType2 True routes to PolyRoots_1, which uses a root
    ''' finder, and False routes to PolyRoots_2, which uses eigenvalues.
    ''' </summary>
    Private Sub PolyRoots(ByVal comment As String, ByVal x As String, ByVal IsType2 As Boolean, ByVal name_ As String)

        Dim loc As Integer
        Dim p(0, 0) As Double
        loc = GetSymIndex(comment)
        If loc = -1 Then

            loc = GetMathIndex(comment)
            If loc = -1 Then

                RichTextBox_math1.Text &= vbNewLine & "无法识别的变量:" & comment
                Exit Sub
            End If
            If Math1(loc).m <> 1 Then
                RichTextBox_math1.Text &= vbNewLine & "本函数支持的多项式系数矩阵必须是行数为1的矩阵."

                Exit Sub
            End If
            Math1(loc).GetK(p)
            ' Leading zero coefficients are shifted out one at a time, keeping at least one
            ' element, so p(0,0) becomes the true leading coefficient; [0,0,1,-2] becomes [1,-2].
            If p(0, 0) = 0 Then
                loc = p.Length - 1
                Dim temp(loc) As Double
                For i = 0 To temp.Length - 1
                    temp(i) = p(0, i)

                Next
                Do While temp(0) = 0

                    If temp.Length = 1 Then
                        Exit Do

                    End If
                    For loc = 0 To temp.Length - 2
                        temp(loc) = temp(loc + 1)

                    Next
                    loc = temp.Length - 2
                    ReDim Preserve temp(loc)

                Loop
                loc = temp.Length - 1
                ReDim p(0, loc)
                Do While loc >= 0
                    p(0, loc) = temp(loc)
                    loc -= 1
                Loop
            End If
        Else

            ' Spaces are removed from the stored expression before parsing.
            comment = SymsMath(1, loc).Replace(" ", "")
            If PolyGetMatrixFromSym(comment, x, p) = False Then
                RichTextBox_math1.Text &= vbNewLine & "错误的多项式"
                Exit Sub
            End If


        End If

        If IsType2 Then
            PolyRoots_1(p, name_)

        Else
            PolyRoots_2(p, name_)
        End If


    End Sub

    ''' <summary>
    ''' Writes the polynomial A, highest power first, as factored text and stores it as symbol
    ''' name_. One coefficient gives a constant, and two give one linear factor such as (2*x-3).
    ''' Higher degrees are made monic and passed to Math_Matrix_PolyRoots.
    ''' </summary>
    Private Sub PolyRoots_1(ByVal A(,) As Double, ByVal name_ As String)

        Dim a_ As Integer = A.Length
        Dim result As String = ""
        If a_ = 1 Then
            result = A(0, 0).ToString
        ElseIf a_ = 2 Then
            result = "(" & A(0, 0).ToString & "*x"
            If A(0, 1) < 0 Then
                result &= A(0, 1).ToString

            ElseIf A(0, 1) > 0 Then
                result &= "+" & A(0, 1).ToString

            End If
            result &= ")"
        Else
            ' Dividing from the last coefficient towards the front leaves A(0,0) unchanged until
            ' every other coefficient has been divided by it. It is then saved in temp and set to
            ' 1, which makes the polynomial monic.
            Do While a_ > 1
                a_ -= 1
                A(0, a_) = A(0, a_) / A(0, 0)

            Loop
            Dim temp As Double = A(0, 0) '数值
            A(0, 0) = 1 '至少可以减少一次运算
            Dim P1(0, 0), P2(0, 0) As Double
            Dim n As Short = Math_Matrix_PolyRoots(A, P1, P2)
            ' The return code selects the outputs: 0 uses both P1 and P2, 1 uses only P1, and -1
            ' uses only P2. Any other code leaves result empty, and an error is reported.
            If n = 1 Or n = 0 Then
                ' P1 has two rows per factor: the constant c of x+c and its power. P2 has three:
                ' the x coefficient, the constant and the power. Factors are prepended, each
                ' followed by *.
                a_ = P1.Length \ 2
                Do While a_ > 0
                    a_ -= 1
                    result = "(x+" & P1(0, a_).ToString & ")^" & P1(1, a_).ToString & "*" & result

                Loop

            End If
            If n = -1 Or n = 0 Then
                a_ = P2.Length \ 3
                Do While a_ > 0
                    a_ -= 1
                    result = "(x^2+" & P2(0, a_).ToString & "*x+" & P2(1, a_).ToString & ")^" & P2(2, a_).ToString & "*" & result

                Loop

            End If
            If result = "" Then
                RichTextBox_math1.Text &= vbNewLine & "运算出错,请采用polyroots2函数进行求解."
                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                Exit Sub
            End If
            ' Text cleanup: (x+-2)^1*(x^2+0*x+4)^2* becomes (x-2)*(x^2+4)^2*, and then the
            ' trailing * is cut.
            result = result.Replace("+-", "-")
            result = result.Replace("^1*", "*")
            result = result.Replace("+1*", "+")
            result = result.Replace("-1*", "-")
            result = result.Replace("-0)", ")")
            result = result.Replace("+0)", ")")
            result = result.Replace("-0*x", "")
            result = result.Replace("+0*x", "")
            result = Mid(result, 1, result.Length - 1)
            ' The saved leading coefficient is restored as a prefix, for example
            ' 2*(x-2)*(x^2+4)^2.
            If temp <> 1 Then
                result = temp.ToString & "*" & result

            End If


        End If

        ' The result replaces the expression text in row 1 of SymsMath at the column SymIndex
        ' gives for name_, and it is echoed in quotes.
        a_ = SymIndex(name_)
        SymsMath(1, a_) = result
        RichTextBox_math1.Text &= vbNewLine & name_ & "=" & vbNewLine & """" & result & """"
        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
    End Sub

    ''' <summary>
    ''' Same contract as PolyRoots_1, but for degree 2 and above the roots are found as eigenvalues
    ''' of a companion matrix and grouped into factors by Polyroots2_Call.
    ''' </summary>
    Private Sub PolyRoots_2(ByVal A(,) As Double, ByVal name_ As String)

        Dim a_ As Integer = A.Length
        Dim result As String = ""
        If a_ = 1 Then
            result = A(0, 0).ToString
        ElseIf a_ = 2 Then
            result = "(" & A(0, 0).ToString & "*x"
            If A(0, 1) < 0 Then
                result &= A(0, 1).ToString

            ElseIf A(0, 1) > 0 Then
                result &= "+" & A(0, 1).ToString

            End If
            result &= ")"
        Else

            Do While a_ > 1
                a_ -= 1
                A(0, a_) = A(0, a_) / A(0, 0)

            Loop
            ' Mat1 is degree×degree. Row 0 holds the monic coefficients with alternating signs
            ' (A(0,1), -A(0,2), A(0,3)…), and the subdiagonal is 1. Its characteristic polynomial
            ' is the original with x replaced by -x, so its eigenvalues λ are the negated roots
            ' and x+λ equals x−root. For x^2-3x+2, Mat1 = [[-3,-2],[1,0]], with eigenvalues -1 and
            ' -2.
            a_ = A.Length - 2
            Dim Mat1(a_, a_) As Double '构建分拆元素
            Dim n As Integer = a_
            Dim result1 As Boolean = True
            a_ = 0
            Do While a_ <= n
                If result1 Then
                    Mat1(0, a_) = A(0, a_ + 1)
                    result1 = False

                Else
                    result1 = True
                    Mat1(0, a_) = -A(0, a_ + 1)
                End If
                If a_ < n Then
                    Mat1(a_ + 1, a_) = 1

                End If
                a_ += 1
            Loop
            Dim Mat2(0, 0) As Double
            ' The eigenvalues come back in Mat2 as rows of real and imaginary parts, the layout
            ' Polyroots2_Call reads.
            If Math_Matrix_EigenValue(Mat1, A.Length - 1, 400, 5, Mat2, True) Then
                result = Polyroots2_Call(Mat2)
                ' A(0,0) still holds the leading coefficient, because only the later coefficients
                ' were divided; a value of -1 becomes a bare minus sign.
                If A(0, 0) = -1 Then
                    result = "-" & result

                ElseIf A(0, 0) <> 1 Then
                    result = A(0, 0).ToString & "*" & result

                End If
            Else
                RichTextBox_math1.Text &= vbNewLine & "执行失败请使用polyroots2函数进行尝试."
                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                Exit Sub
            End If

        End If
        a_ = SymIndex(name_)
        SymsMath(1, a_) = result
        RichTextBox_math1.Text &= vbNewLine & name_ & "=" & vbNewLine & """" & result & """"
        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength


    End Sub

    ''' <summary>
    ''' Turns eigenvalues λ, stored as rows of (real, imaginary), into a product of (x+λ) factors
    ''' with real coefficients. A real value, or the last value left, gives a linear factor. A
    ''' complex value is paired with the remaining row nearest its conjugate and gives
    ''' x^2+(λ+μ)x+Re(λμ). Used rows are shifted out of a, and each new factor is prepended.
    ''' </summary>
    Private Function Polyroots2_Call(ByVal a(,) As Double) As String

        Dim i, loc As Integer
        Dim result As String = ""
        Dim temp As Double
        ' a.Length / 2 is the row count, since each row has two columns.
        Dim n1 As Integer = (a.Length / 2)
        Do While n1 > 0
            If a(0, 1) = 0 Or n1 = 1 Then
                result = "(x+" & a(0, 0).ToString & ")" & "*" & result
                i = 1
                Do While i < n1
                    a(i - 1, 0) = a(i, 0)
                    a(i - 1, 1) = a(i, 1)
                    i += 1
                Loop
                n1 -= 1
            Else


                ' temp is the squared distance from row 1 to the conjugate of row 0, (re0-re1)^2 +
                ' (im0+im1)^2, and the loop keeps the smallest such distance.
                temp = a(0, 0) - a(1, 0)
                temp *= temp
                Dim n As Double = a(0, 1) + a(1, 1)
                temp += n * n

                loc = 1

                For i = 2 To n1 - 1
                    n = a(0, 0) - a(i, 0)
                    n *= n
                    n += (a(0, 1) + a(i, 1)) * (a(0, 1) + a(i, 1))
                    If n < temp Then
                        temp = n
                        loc = i

                    End If
                Next
                '从数组中剔除0,1 构建循环
                n = a(0, 0) * a(loc, 0) - a(0, 1) * a(loc, 1)

                ' n above is the real part of λμ and temp is the real part of λ+μ; for 1+2i and
                ' 1-2i this gives (x^2+2*x+5).
                temp = a(0, 0) + a(loc, 0)
                result = "(x^2+" & temp.ToString & "*x+" & n.ToString & ")" & "*" & result
                ' Row loc is removed first and row 0 second, so loc is still a valid index when
                ' its shift runs. With eigenvalues 1+2i, 1-2i and -3, the final result is
                ' (x-3)*(x^2+2*x+5).
                For i = loc + 1 To n1 - 1
                    a(i - 1, 0) = a(i, 0)
                    a(i - 1, 1) = a(i, 1)
                Next
                n1 -= 1
                '再次缩进
                For i = 1 To n1 - 1
                    a(i - 1, 0) = a(i, 0)
                    a(i - 1, 1) = a(i, 1)
                Next
                n1 -= 1

            End If
        Loop
        result = result.Replace("+-", "-")
        result = Mid(result, 1, result.Length - 1)
        Return result

    End Function

    ''' <summary>
    ''' Requires A to be a single row (m = 1), strips leading zeros and writes Name=polynomial. With
    ''' PolyType 1 it also factors through Math_Matrix_PolyFactor and appends =factors. It returns 0
    ''' after writing an error; otherwise it returns the merged factor count for type 1 or the
    ''' stripped coefficient count for other types.
    ''' </summary>
    Private Function PolyType1(ByVal A(,) As Double, ByVal m As Integer, ByVal Name As String, ByVal PolyType As Short, ByRef Ret(,) As Double) As Integer
        '单一多项式类型运算
        RichTextBox_math1.Text &= vbNewLine
        If m <> 1 Then
            RichTextBox_math1.Text &= "多项式只支持1*n的矩阵"
            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
            Return 0

        End If
        m = A.Length
        Dim n As Integer = 0
        Do While n < m
            If A(0, n) <> 0 Then
                Exit Do
            End If
            n += 1
        Loop
        If n = m Then
            RichTextBox_math1.Text &= "全0多项式用此函数进行计算,豪无意义."
            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
            Return 0

        End If
        ' Shifts the coefficients left past n leading zeros and trims the array, so [0,0,3,1]
        ' becomes [3,1] with m = 2.
        If n <> 0 Then
            Dim n1 As Integer = n
            Do While n < m
                A(0, n - n1) = A(0, n)
                n += 1
            Loop
            m -= n1
            ReDim Preserve A(0, m - 1)
        End If
        Dim str1 As String = Name & "="
        str1 = str1 & PolyShow(A, m) & vbNewLine
        If PolyType = 1 Then

            m = Math_Matrix_PolyFactor(A, m, Ret)
            If m = 0 Then
                RichTextBox_math1.Text &= "运算出错."
                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                Return 0
            End If
            str1 = str1 & "=" & PolyFactorShow(Ret, m)

        ElseIf PolyType = 2 Then

        End If

        RichTextBox_math1.Text &= str1
        Return m
    End Function

    ''' <summary>
    ''' Ret rows are factors of the form (x^2 coefficient, x coefficient, constant, power).
    ''' Identical factors are merged by adding their powers, and rows with power 0 are dropped. When
    ''' fewer rows remain, Ret is reallocated and m is lowered, both ByRef, so the caller sees the
    ''' compacted list. Two rows of (0,1,-2,1) plus (1,0,4,1) give (x-2)^2*(x^2+4).
    ''' </summary>
    Private Function PolyFactorShow(ByRef Ret(,) As Double, ByRef m As Integer) As String
        Dim K1(m - 1, 3) As Double
        Dim i As Integer = 0
        Dim j As Integer = 0
        Do While i < m
            If Ret(i, 3) <> 0 Then

                For n = i + 1 To m - 1

                    If Ret(n, 3) <> 0 AndAlso Ret(i, 2) = Ret(n, 2) AndAlso Ret(i, 1) = Ret(n, 1) AndAlso Ret(i, 0) = Ret(n, 0) Then
                        Ret(i, 3) += Ret(n, 3)
                        Ret(n, 3) = 0

                    End If
                Next

                K1(j, 0) = Ret(i, 0)
                K1(j, 1) = Ret(i, 1)
                K1(j, 2) = Ret(i, 2)
                K1(j, 3) = Ret(i, 3)
                j += 1
            End If
            i += 1
        Loop
        If j < m Then
            m = j
            j -= 1
            ReDim Ret(j, 3)
            For i = 0 To j
                Ret(i, 0) = K1(i, 0)
                Ret(i, 1) = K1(i, 1)
                Ret(i, 2) = K1(i, 2)
                Ret(i, 3) = K1(i, 3)

            Next

        Else
            j = m - 1


        End If
        '展示
        Dim s As String = ""
        For i = 0 To j
            s &= "("
            If Ret(i, 0) <> 0 Then
                s &= Ret(i, 0).ToString & "x^2+"
            End If
            If Ret(i, 1) <> 0 Then
                s &= Ret(i, 1).ToString & "x+"
            End If
            ' With no constant, the + left after the last term is cut; a power of 1 is not
            ' written.
            If Ret(i, 2) <> 0 Then
                s &= Ret(i, 2).ToString
            Else
                s = Mid(s, 1, s.Length - 1)
            End If
            s &= ")"
            If Ret(i, 3) <> 1 Then
                s &= "^" & Ret(i, 3).ToString

            End If
            s &= "*"
        Next

        ' Mid drops the final *, and then +- and the unit coefficients 1x and -1x are tidied.
        s = Mid(s, 1, s.Length - 1).Replace("+-", "-")
        s = s.Replace("(1x", "(x")
        s = s.Replace("(-1x", "(-x")

        Return s
    End Function

    ''' <summary>
    ''' Formats the first Size1 coefficients of row 0 as a polynomial, where index 0 is the highest
    ''' power. It walks upward from the constant, prepending signed terms and skipping zeros, then
    ''' removes *x^0, unit coefficients, ^1 and any leading +. [1,-3,0,2] gives x^3-3*x^2+2, and all
    ''' zeros give 0.
    ''' </summary>
    Private Function PolyShow(ByVal A(,) As Double, ByVal Size1 As Integer) As String

        Dim i As Integer = 0
        Dim s As String = ""
        Do While Size1 > 0
            Size1 -= 1
            If A(0, Size1) > 0 Then
                s = "+" & A(0, Size1).ToString & "*x^" & i.ToString & s

            ElseIf A(0, Size1) < 0 Then
                s = A(0, Size1).ToString & "*x^" & i.ToString & s
            End If
            i += 1
        Loop
        s = s.Replace("*x^0", "")
        s = s.Replace("+1*x", "+x")

        s = s.Replace("-1*x", "-x")
        s = s.Replace("x^1+", "x+")

        s = s.Replace("x^1-", "x-")
        If s.StartsWith("+") Then
            s = Mid(s, 2, s.Length - 1)

        End If
        If s.EndsWith("x^1") Then

            s = Mid(s, 1, s.Length - 2)
        End If
        If s = "" Then
            s = "0"

        End If
        Return s
    End Function


    ''' <summary>
    ''' Requires A and B to be single rows and strips leading zeros from each; an all-zero operand
    ''' is an error. PolyType then picks the operation: 1 remainder, 2 quotient, 3 product, 4
    ''' greatest common factor, 5 difference, 6 sum. Both operands and the labelled result, such as
    ''' A%B=…, are written, and it returns 1, or 0 after an error.
    ''' </summary>
    Private Function PolyType2(ByVal A(,) As Double, ByVal B(,) As Double, ByVal A_m As Integer, ByVal B_m As Integer, ByVal A_Name As String, ByVal B_Name As String, ByVal PolyType As Short, ByRef Ret(,) As Double) As Integer
        RichTextBox_math1.Text &= vbNewLine
        ' Because of Or, both row counts must equal 1.
        If A_m <> 1 Or A_m <> B_m Then
            RichTextBox_math1.Text &= "矩阵维数不正确.多项式的矩阵必须是1*n的矩阵."
            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
            Return 0

        End If
        A_m = A.Length
        B_m = B.Length
        Dim i As Integer = 0


        Do While i < A_m
            If A(0, i) <> 0 Then
                Exit Do
            End If
            i += 1
        Loop
        If i = A_m Then
            RichTextBox_math1.Text &= "第一个多项式矩阵全为0元素,用函数运算毫无意义."
            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
            Return 0

        ElseIf i <> 0 Then
            Dim n As Integer = i
            Do While i < A_m
                A(0, i - n) = A(0, i)
                i += 1

            Loop
            A_m -= n
            ReDim Preserve A(0, A_m - 1)

        End If

        i = 0
        Do While i < B_m
            If B(0, i) <> 0 Then
                Exit Do
            End If
            i += 1
        Loop
        If i = B_m Then
            RichTextBox_math1.Text &= "第二个多项式矩阵全为0元素,用函数运算毫无意义."
            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
            Return 0

        ElseIf i <> 0 Then
            Dim n As Integer = i
            Do While i < B_m
                B(0, i - n) = B(0, i)
                i += 1

            Loop
            B_m -= n
            ReDim Preserve B(0, B_m - 1)

        End If

        Dim s1 As String = A_Name & "=" & PolyShow(A, A_m)
        s1 = s1 & vbNewLine & B_Name & "=" & PolyShow(B, B_m)

        If PolyType = 1 Then


            Math_Matrix_PolyMod(A, B, Ret, 10)

            B_Name = A_Name & "%" & B_Name

        ElseIf PolyType = 2 Then

            Math_Matrix_PolyDiv(A, B, Nothing, Ret, 10)
            B_Name = A_Name & "/" & B_Name

        ElseIf PolyType = 3 Then
            Math_Matrix_PolyMul(A, B, Ret)
            B_Name = A_Name & "*" & B_Name


        ElseIf PolyType = 4 Then
            Math_Matrix_PolyGCF(A, A_m, B, B_m, Ret, 10)
            B_Name = "(" & A_Name & "," & B_Name & ")"

        ElseIf PolyType = 5 Then

            B_Name = A_Name & "-" & B_Name
            PolyAddandSub(A, B, Ret, False)


        ElseIf PolyType = 6 Then

            B_Name = A_Name & "+" & B_Name
            PolyAddandSub(A, B, Ret, True)
        End If
        ' The result is formatted over all of Ret's elements, treating Ret as one row.
        s1 = s1 & vbNewLine & B_Name & "=" & PolyShow(Ret, Ret.Length)
        RichTextBox_math1.Text &= s1
        Return 1
    End Function

    ''' <summary>
    ''' Strips leading zeros from A and returns Math_Matrix_PolySturm(A, x). An all-zero polynomial
    ''' returns -1 without that call, and the incoming A_m is replaced by A.Length.
    ''' </summary>
    Private Function PolySturm(ByVal A(,) As Double, ByVal A_m As Integer, ByVal Name As String, ByVal x As Double) As Integer

        A_m = A.Length
        Dim n As Integer = 0

        Do While n < A_m
            If A(0, n) <> 0 Then
                Exit Do
            End If
            n += 1
        Loop
        If n = A_m Then
            Return -1

        End If
        If n > 0 Then
            Dim i As Integer = n
            Do While n < A_m
                A(0, n - i) = A(0, n)
                n += 1

            Loop
            A_m -= i
            ReDim Preserve A(0, A_m - 1)

        End If
        Return Math_Matrix_PolySturm(A, x)


    End Function

End Class
