Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Estimates the derivative of f at x0 by Richardson extrapolation. It takes central
    ''' differences with steps h, h/2 and h/4, combines the pairs with weights 4 and −1 over 3, then
    ''' combines those two results with weights 16 and −1 over 15. The generated code runs through
    ''' RunCode, and the result text goes to RunComment3 under name_.
    ''' </summary>
    Private Function Diff2(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal h As String, ByVal name_ As String) As Boolean
        ' When f names a stored expression, its text from SymsMath row 1 replaces the name. The
        ' expression must then use the variable x as written.
        Dim index As Integer = GetSymIndex(f)
        If index > -1 Then
            f = SymsMath(1, index)
        End If
        ' Generated locals end in an underscore, so a user variable such as x or h does not clash
        ' with them.
        Dim fun As String = "Public Function Main() As String" + vbCrLf
        fun &= "Dim " & x & " As Double" + vbCrLf
        fun &= "Dim h_ As Double=" & h & vbCrLf
        fun += "dim g_(4) as double" + vbCrLf
        fun &= x & "=h_+" & x0 + vbCrLf
        fun &= "g_(0)=" & f + vbCrLf
        fun &= x & "=-h_+" & x0 + vbCrLf
        fun &= "g_(0)-=" & f + vbCrLf
        fun += "g_(0)=g_(0)/(2*h_)" + vbCrLf
        fun &= x & "=h_/2+" & x0 + vbCrLf
        fun &= "g_(1)=" & f + vbCrLf
        fun &= x & "=-h_/2+" & x0 + vbCrLf
        fun &= "g_(1)-=" & f + vbCrLf
        fun += "g_(1)=g_(1)/h_" & vbCrLf
        fun &= x & "=h_/4+" & x0 + vbCrLf
        fun &= "g_(2)=" & f + vbCrLf
        fun &= x & "=-h_/4+" & x0 + vbCrLf
        fun &= "g_(2)-=" & f + vbCrLf
        fun += "g_(2)=g_(2)*2/h_" & vbCrLf
        ' These two lines and the two below cancel the h² error term. For example, (4·g1 − g0)/3
        ' keeps the more accurate step-h/2 estimate with the step-h error removed.
        fun += "g_(3)=4*g_(1)-g_(0)" + vbCrLf
        fun += "g_(3)=g_(3)/3" + vbCrLf
        fun += "g_(4)=4*g_(2)-g_(1)" + vbCrLf
        fun += "g_(4)=g_(4)/3" + vbCrLf
        ' The final 16:1 weighting over 15 removes the next (h⁴) error term from the two
        ' already-extrapolated values.
        fun += "g_(0)=16*g_(4)-g_(3)" + vbCrLf
        fun += "g_(0)=g_(0)/15" + vbCrLf
        fun += "Return g_(0).ToString" + vbCrLf
        fun += "End Function" & vbCrLf
        fun = RunCode(fun)
        ' RunCode yields an empty string when the generated code fails, which is reported here
        ' with the expression text.
        If fun <> "" Then
            RunComment3(fun, name_)
            Return True
        Else
            RichTextBox_math1.Text &= vbCrLf & "表达式计算失败:" & f
            Return False
        End If
    End Function

    ''' <summary>
    ''' Scans x from starts to ends in steps of steps. It keeps the point where |f| is smallest and
    ''' returns "x value" as text to RunComment3.
    ''' </summary>
    Private Function Searchx(ByVal f As String, ByVal x As String, ByVal steps As String, ByVal starts As String, ByVal ends As String, ByVal retName As String) As Boolean
        ' Only the literal texts "0" and "0.0" are caught here, because steps is compared as text.
        If steps = "0" Or steps = "0.0" Then Return False
        Dim fun As String = "Public Function Main() As String" & vbCrLf
        fun += "Dim " & x & " As Double=" & starts & vbCrLf
        fun += "Dim min_ As Double=" & f & vbCrLf
        fun += "Dim minx_ As Double=" & x & vbCrLf
        fun += "Dim temp_ As Double" & vbCrLf
        ' f is evaluated at starts and at a second, fixed offset point. Equal values are treated
        ' as a constant function: a constant 0 returns "0", and any other constant returns "",
        ' which counts as failure.
        fun += x & "=" & starts & "+2.34278912" + vbCrLf
        fun += "temp_=" & f & vbCrLf
        fun += "if temp_=min_" + vbCrLf
        fun += "if temp_=0 then" + vbCrLf
        fun += "return Cstr(0)" + vbCrLf
        fun += "else" + vbCrLf
        fun += "return """"" + vbCrLf
        fun += "end if" + vbCrLf
        fun += "end if" + vbCrLf

        ' min_ starts as |f(starts)|, so the start point competes with the scanned points.
        fun += "min_=abs(min_)" + vbCrLf
        ' Example: f = x^2−4 on 0..10 with step (10−0)/100 = 0.1 reaches x ≈ 2, where |f| ≈ 0. The
        ' step is accumulated, so x is only approximately 2.
        fun += "For " & x & "=" & starts & " To " & ends & " Step " & steps & vbCrLf
        fun += "temp_=abs(" & f & ")" + vbCrLf
        fun += "If temp_<min_ then" + vbCrLf
        fun += "min_=temp_" + vbCrLf
        fun += "minx_=" & x & vbCrLf
        fun += "End If" & vbCrLf
        fun += "Next" & vbCrLf
        ' The result text is the best x, a space, and the smallest |f|.
        fun += "Dim ret_ As String=minx_.ToString+"" """ + vbCrLf
        fun += "ret_+=min_.ToString" & vbCrLf
        fun += "Return ret_" & vbCrLf & "End Function"
        fun = RunCode(fun)
        If fun = "" Then Return False
        RunComment3(fun, retName)
        Return True
    End Function

    ''' <summary>
    ''' Finds a root of f between starts and ends by bisection, stopping once |f(x)| ≤ |True_is|.
    ''' The text "0" is rejected as a tolerance before any code is built.
    ''' </summary>
    Private Function Dichotomy(ByVal f As String, ByVal x As String, ByVal starts As String, ByVal ends As String, ByVal True_is As String, ByVal retname As String) As Boolean
        If True_is = "0" Then Return False
        Dim fun As String = "Public Function Main() As String" & vbCrLf
        fun += "Dim " & x & " As Double" & vbCrLf
        fun += "Dim starts_ As Double=" & starts & vbCrLf
        fun += "Dim ends_ As Double=" & ends & vbCrLf
        fun += "Dim Isover_ As Double=abs(" & True_is & ")" & vbCrLf
        fun += "Dim startstemp_ As Double" & vbCrLf
        fun += "Dim endstemp_ As Double" & vbCrLf
        fun += "Dim temp1_ As Double" & vbCrLf
        ' As in Searchx, equal values at two fixed points mark f as constant. A constant 0 gives
        ' "0", and any other constant fails with "".
        fun += x & "=1.2369278" & vbCrLf
        fun += "temp1_=" & f & vbCrLf
        fun += x & "=11.78231694" & vbCrLf
        fun += "endstemp_=" & f & vbCrLf
        fun += "if temp1_=endstemp_ then" + vbCrLf
        fun += "if temp1_=0 then" + vbCrLf
        fun += "return Cstr(0)" + vbCrLf
        fun += "else" + vbCrLf
        fun += "return """"" + vbCrLf
        fun += "End If" + vbCrLf
        fun += "End If" + vbCrLf
        fun += x & "=starts_" & vbCrLf
        fun += "startstemp_=" & f & vbCrLf
        ' An endpoint that already meets the tolerance is returned at once, and no bisection is
        ' done.
        fun += "If abs(startstemp_)<=Isover_ then" & vbCrLf
        fun += "Return " & x & ".ToString+"" ""+startstemp_.ToString" & vbCrLf
        fun += "End If" & vbCrLf
        fun += x & "=ends_" & vbCrLf
        fun += "endstemp_=" & f & vbCrLf
        ' When both endpoints have the same sign there is no bracketed root, and "" signals
        ' failure.
        fun += "If sign(endstemp_)=sign(startstemp_) then" + vbCrLf
        fun += "Return """"" + vbCrLf
        fun += "End If" & vbCrLf
        fun += "If abs(endstemp_)<=Isover_ then" & vbCrLf
        fun += "Return " & x & ".ToString+"" ""+endstemp_.ToString" & vbCrLf
        fun += "End If" & vbCrLf
        fun += x & "=(starts_+ends_)/2" & vbCrLf
        fun += "temp1_=" & f & vbCrLf
        ' Each step keeps the half whose ends differ in sign. Example: x^2−2 on 0..2 with
        ' tolerance 0.01 visits 1, 1.5, 1.25, 1.375, 1.4375, 1.40625, 1.421875, then 1.4140625,
        ' where |f| ≈ 0.0004 ends the loop.
        fun += "while abs(temp1_)>Isover_" & vbCrLf
        fun += "If sign(temp1_)=sign(endstemp_) then" & vbCrLf
        fun += "ends_=" & x & vbCrLf
        fun += "Else" & vbCrLf
        fun += "starts_=" & x & vbCrLf
        fun += "End If" + vbCrLf
        fun += x & "=(ends_+starts_)/2" & vbCrLf
        fun += "temp1_=" & f & vbCrLf
        fun += "End While" + vbCrLf
        fun += "Return " & x & ".ToString+"" ""+temp1_.ToString" & vbCrLf
        fun += "End Function" + vbCrLf
        fun = RunCode(fun)
        If fun = "" Then Return False
        RunComment3(fun, retname)
        Return True
    End Function

    ''' <summary>
    ''' Composite Simpson rule over n subintervals of width h = (b−a)/n. f(a)+f(b), twice the
    ''' interior nodes and four times the midpoints are summed, then multiplied by h/6. Example: x^2
    ''' on 0..1 with n = 1 gives (0+1+4·0.25)/6 = 1/3.
    ''' </summary>
    Private Function SimpsonInt(ByVal f As String, ByVal x As String, ByVal a As String, ByVal b As String, ByVal n As String, ByVal retname As String) As Boolean
        Dim fun As String = "Public Function Main() As String" + vbCrLf
        fun += "dim steps_ as double=(" & b & "-" & a & ")/" & n & vbCrLf
        fun += "dim steps2_ as double=steps_/2" + vbCrLf
        fun += "dim ret_ as double=10" + vbCrLf
        fun += "dim temp3_ as double" + vbCrLf
        fun += "dim " & x & " as double" + vbCrLf
        fun += "dim i_ as integer=1" + vbCrLf
        fun += "dim temp4_ as double=0" + vbCrLf
        fun += "dim temp2_ as double=0" + vbCrLf
        fun += "dim starts_ as double=" & a & vbCrLf
        fun += "" & x & "=" & a & vbCrLf
        fun += "temp3_=" & f & vbCrLf
        ' "非数字" is the NaN symbol of Double.ToString under a culture that uses that text. Under
        ' such a culture, points where f is NaN add 0 instead of poisoning the sum.
        fun += "if ""非数字""=temp3_.tostring then" & vbCrLf
        fun += "temp3_=0" & vbCrLf
        fun += "end if" + vbCrLf
        fun += "ret_=temp3_" + vbCrLf
        fun += "" & x & "=" & b & vbCrLf
        fun += "temp3_=" & f & vbCrLf
        fun += "if ""非数字""=temp3_.tostring then" & vbCrLf
        fun += "temp3_=0" & vbCrLf
        fun += "end if" + vbCrLf
        fun += "ret_+=temp3_" + vbCrLf
        ' The loop runs n−1 times. Each pass adds one midpoint and the next interior node, so the
        ' final midpoint is still missing afterwards.
        fun += "while i_<" & n & vbCrLf
        fun += x & "=starts_+steps2_" + vbCrLf
        fun += "temp3_=" & f & vbCrLf
        fun += "if ""非数字""=temp3_.tostring then" & vbCrLf
        fun += "temp3_=0" & vbCrLf
        fun += "end if" + vbCrLf
        fun += "temp4_+=temp3_" + vbCrLf
        fun += x & "=starts_+steps_" + vbCrLf
        fun += "starts_=" & x & vbCrLf
        fun += "temp3_=" & f & vbCrLf
        fun += "if ""非数字""=temp3_.tostring then" & vbCrLf
        fun += "temp3_=0" & vbCrLf
        fun += "end if" + vbCrLf
        fun += "temp2_+=temp3_" + vbCrLf
        fun += "i_+=1" + vbCrLf
        fun += "End While" + vbCrLf
        fun += "temp2_*=2" + vbCrLf
        ' Adds the last subinterval's midpoint, bringing the midpoint count to n.
        fun += "" & x & "=" & b & "-steps2_" + vbCrLf
        fun += "temp3_=" & f & vbCrLf
        fun += "if ""非数字""=temp3_.tostring then" & vbCrLf
        fun += "temp3_=0" & vbCrLf
        fun += "end if" + vbCrLf
        fun += "temp4_+=temp3_" + vbCrLf
        fun += "ret_+=temp2_+temp4_*4" + vbCrLf
        fun += "ret_=ret_*steps_/6" & vbCrLf
        fun += "Return ret_.ToString" & vbCrLf & "End Function"
        fun = RunCode(fun)
        If fun = "" Then Return False
        RunComment3(fun, retname)
        Return True
    End Function

    ''' <summary>
    ''' Two-point Gauss–Legendre rule on each of n subintervals. Nodes lie at the midpoint ±
    ''' h/(2√3), and the sum of f at the nodes is multiplied by h/2.
    ''' </summary>
    Private Function GaussInt(ByVal f As String, ByVal x As String, ByVal a As String, ByVal b As String, ByVal n As String, ByVal retname As String) As Boolean
        Dim index As Integer = GetSymIndex(f)
        If index > -1 Then
            f = SymsMath(1, index)
        End If
        Dim fun As String = "Public Function Main() As String" & vbCrLf
        fun += "Dim " & x & " As Double=" & a & vbCrLf
        fun += "dim b_a_ as double=" & b & "-" & a & vbCrLf
        fun += "dim h_ as double=b_a_/" & n & vbCrLf
        fun += "dim h2_ as double=h_/2" + vbCrLf
        ' Example: x^3 on 0..1 with n = 1 uses nodes 0.7887 and 0.2113. Their cubes sum to 0.5,
        ' and 0.5·1/2 = 0.25 is exact.
        fun += "dim h23_ as double=h2_/sqrt(3)" + vbCrLf
        fun += "dim n_ as integer=" & n & vbCrLf
        fun += "dim ret_ as double=0" + vbCrLf
        fun += "dim x_ as double=" & a & vbCrLf
        fun += "While n_>0" + vbCrLf
        fun += "" & x & "=x_+h2_+h23_" + vbCrLf
        fun += "ret_+=" & f + vbCrLf
        fun += "" & x & "=x_+h2_-h23_" + vbCrLf
        fun += "ret_+=" & f + vbCrLf
        fun += "x_+=h_" + vbCrLf
        fun += "n_-=1" + vbCrLf
        fun += "End While" + vbCrLf
        fun += "ret_*=h_" + vbCrLf
        fun += "ret_/=2" + vbCrLf
        fun += "Return ret_.ToString" + vbCrLf & "End Function"
        fun = RunCode(fun)
        If fun = "" Then RichTextBox_math1.Text &= vbCrLf & "请检查积分表达式是否正确" : Return False
        RunComment3(fun, retname)
        Return True
    End Function

    ''' <summary>
    ''' Builds the n×n matrix with k(i,j) = 1/(i+j+1) for 0-based i and j. The upper triangle is
    ''' filled and mirrored to the lower one.
    ''' </summary>
    Private Sub Hilbert(ByVal n As Integer, ByRef k(,) As Double) 'Hilbert矩阵
        n -= 1
        ReDim k(n, n)
        For i As Integer = 0 To n
            ' temp starts at 2i+1 on the diagonal and rises by one per column, so it always equals
            ' i+j+1. Example: n = 3 gives row 0 as 1, 1/2, 1/3.
            Dim temp As Double = i * 2 + 1
            k(i, i) = 1 / temp
            Dim j As Integer = i
            While j < n
                j += 1
                temp += 1
                k(i, j) = 1 / temp
                k(j, i) = k(i, j)
            End While
        Next
    End Sub

    ''' <summary>
    ''' Builds the symmetric Pascal matrix. Row 0 and column 0 are all 1s, and every other entry is
    ''' the sum of its left and upper neighbours.
    ''' </summary>
    Private Sub Pascal(ByVal n As Integer, ByRef k(,) As Double) 'pascal矩阵
        n -= 1
        ReDim k(n, n)
        Dim i, j As Integer
        For i = 0 To n
            k(0, i) = 1
            k(i, 0) = 1
        Next
        ' Example: n = 3 gives rows 1 1 1 / 1 2 3 / 1 3 6.
        For i = 1 To n
            For j = 1 To n
                k(i, j) = k(i, j - 1) + k(i - 1, j)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Computes a numeric derivative through Diff_Call and stores it as a 1×1 matrix under name_.
    ''' </summary>
    Private Sub Diff(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal h As String, ByVal Type_ As String, ByVal name_ As String)
        Dim index As Integer = GetSymIndex(f)
        If index <> -1 Then f = SymsMath(1, index)
        f = Diff_Call(f, x, x0, h, Type_)
        If f = "" Then
            RichTextBox_math1.Text &= vbCrLf & "请检查表达式是否有误."
            Exit Sub
        End If
        index = MathIndex(name_)
        Math1(index).m = 1
        Dim number2(0, 0) As Double
        ' The result text is converted to Double by implicit conversion.
        number2(0, 0) = f
        Math1(index).SetK(number2)
        RichTextBox_math1.Text &= vbCrLf & name_ & " = [ " & f & " ]"
    End Sub

    ''' <summary>
    ''' Builds and runs code for a first-derivative difference formula at x0 with step h. A Type_ of
    ''' "0" selects a one-sided forward formula; any other value selects a five-point central
    ''' formula.
    ''' </summary>
    Private Function Diff_Call(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal h As String, ByVal Type_ As String) As String
        ' The generated code always names the variable x, so whole-word occurrences of the user's
        ' variable are renamed first.
        If x <> "x" Then f = RegReplace(f, "\b" & x & "\b", "x")
        Dim fun As String = "Public Function Main() As String"
        fun += vbCrLf & "dim x as double"
        fun += vbCrLf & "dim h as double=" & h
        fun += vbCrLf & "dim f(3) as double"
        ' A zero step returns "" from the generated code, which signals failure.
        fun += vbCrLf & "If h=0 then"
        fun += vbCrLf & "Return """""
        fun += vbCrLf & "End If"
        ' Central formula (f(x−2h) − 8f(x−h) + 8f(x+h) − f(x+2h))/(12h). Example: x^2 at 1 with h
        ' = 0.1 gives (0.64 − 6.48 + 9.68 − 1.44)/1.2 = 2.
        If Type_ <> "0" Then
            fun += vbCrLf & "x=" & x0 & "-h-h"
            fun += vbCrLf & "f(0)=" & f
            fun += vbCrLf & "x=" & x0 & "-h"
            fun += vbCrLf & "f(1)=" & f
            fun += vbCrLf & "x=" & x0 & "+h"
            fun += vbCrLf & "f(2)=" & f
            fun += vbCrLf & "x=" & x0 & "+h+h"
            fun += vbCrLf & "f(3)=" & f
            fun += vbCrLf & "f(0)=f(0)-8*f(1)+8*f(2)-f(3)"
            fun += vbCrLf & "f(0)=f(0)/(12*h)"
        Else
            ' Forward formula (−11f0 + 18f1 − 9f2 + 2f3)/(6h), where f3 is added twice. Example:
            ' x^2 at 1 with h = 0.1 gives (−11 + 21.78 − 12.96 + 3.38)/0.6 = 2.
            fun += vbCrLf & "x=" & x0
            fun += vbCrLf & "f(0)=" & f
            fun += vbCrLf & "x=" & x0 & "+h"
            fun += vbCrLf & "f(1)=" & f
            fun += vbCrLf & "x=" & x0 & "+h+h"
            fun += vbCrLf & "f(2)=" & f
            fun += vbCrLf & "x=" & x0 & "+h+h+h"
            fun += vbCrLf & "f(3)=" & f
            fun += vbCrLf & "f(0)=-11*f(0)+18*f(1)-9*f(2)+f(3)+f(3)"
            fun += vbCrLf & "f(0)=f(0)/(6*h)"
        End If
        fun += vbCrLf & "Return f(0).ToString"
        fun += vbCrLf & "End Function"
        Return RunCode(fun)
    End Function

    ''' <summary>
    ''' Builds a Toeplitz matrix. The elements of x, read row by row, form the first column, and the
    ''' elements of y after the first form the rest of the first row.
    ''' </summary>
    Private Sub Toeplitz(ByVal x As String, ByVal y As String, ByVal name_ As String)
        Dim t As Integer
        Dim n2(0, 0) As Double
        t = GetMathIndex(x)
        If t = -1 Then
            RichTextBox_math1.Text &= vbCrLf & "非矩阵变量:" & x
            Exit Sub
        End If
        Math1(t).GetK(n2)

        Dim i, j, l1, l2 As Integer
        ' Flattens the first matrix row-major. The loop variable t reuses the slot index, which is
        ' no longer needed.
        Dim m1(n2.Length - 1) As Double
        l2 = CInt(n2.Length / Math1(t).m - 1)
        l1 = Math1(t).m - 1
        j = 0
        For i = 0 To l1
            For t = 0 To l2
                m1(j) = n2(i, t)
                j += 1
            Next
        Next
        t = GetMathIndex(y)
        If t = -1 Then
            RichTextBox_math1.Text &= vbCrLf & "非矩阵变量:" & y
            Exit Sub
        End If
        Math1(t).GetK(n2)
        Dim m2(n2.Length - 1) As Double
        l2 = CInt(n2.Length / Math1(t).m - 1)
        l1 = Math1(t).m - 1
        j = 0
        For i = 0 To l1
            For t = 0 To l2
                m2(j) = n2(i, t)
                j += 1
            Next
        Next
        ' The result has one row per element of x and one column per element of y.
        l1 = m1.Length - 1
        l2 = m2.Length - 1
        ReDim n2(l1, l2)
        For i = 0 To l1
            n2(i, 0) = m1(i)
        Next
        i = 0
        ' m2(0) is skipped, so the top-left corner comes from x.
        While i < l2
            i += 1
            n2(0, i) = m2(i)
        End While
        i = 0
        ' Each entry copies its upper-left neighbour, which makes every diagonal constant.
        ' Example: x = [1 2 3], y = [9 4 5] gives 1 4 5 / 2 1 4 / 3 2 1.
        While i < l1
            i += 1
            t = 0
            While t < l2
                t += 1
                n2(i, t) = n2(i - 1, t - 1)
            End While
        End While
        t = MathIndex(name_)
        Math1(t).m = l1 + 1
        Math1(t).SetK(n2)
        显示矩阵(n2, Math1(t).m, t)
    End Sub

    ''' <summary>
    ''' Evaluates the peaks surface element by element over paired grids x and y. m is the row count
    ''' of x, and y must be at least as large.
    ''' </summary>
    Private Function Peaks(ByVal x(,) As Double, ByVal y(,) As Double, ByVal m As Integer) As Double(,)
        Dim i, j As Integer
        Dim n As Integer = x.Length \ m - 1
        m -= 1
        Dim k(m, n) As Double
        For i = 0 To m
            For j = 0 To n
                ' In VB, ^ binds tighter than unary minus, so -x^2 means −(x²).
                k(i, j) = 3 * (1 - x(i, j)) ^ 2 * Math.Exp(-x(i, j) ^ 2 - (y(i, j) + 1) ^ 2)
                k(i, j) -= 10 * (x(i, j) / 5 - x(i, j) ^ 3 - y(i, j) ^ 5) * Math.Exp(-x(i, j) ^ 2 - y(i, j) ^ 2)
                k(i, j) -= Math.Exp(-(x(i, j) + 1) ^ 2 - y(i, j) ^ 2) / 3
            Next
        Next
        Return k
    End Function

    ''' <summary>
    ''' With b_m = 0 this is the variance of all elements of a. Otherwise it is Σ a·(a·b) − Σ (a·b)²
    ''' over same-shaped a and b, and a_m is a's row count.
    ''' </summary>
    Private Function Variance(ByVal a(,) As Double, ByVal a_m As Double, ByVal b(,) As Double, ByVal b_m As Integer) As Double
        Dim i, j As Integer
        Dim ret As Double = 0
        Dim avg As Double = 0
        Dim ey As Double
        If b_m = 0 Then
            b_m = CInt(a.Length \ CLng(a_m) - 1)
            a_m -= 1
            For i = 0 To a_m
                For j = 0 To b_m
                    avg += a(i, j)
                Next
            Next
            avg = avg / a.Length
            For i = 0 To a_m
                For j = 0 To b_m
                    ret = ret + (avg - a(i, j)) * (avg - a(i, j))
                Next
            Next
            ' The divisor is Length−1 for more than 5 elements and Length otherwise. Examples:
            ' 1..6 gives 17.5/5 = 3.5, and 1..4 gives 5/4 = 1.25.
            If a.Length > 5 Then
                a_m = a.Length - 1
            Else
                a_m = a.Length
            End If
            ret = ret / a_m

        Else '拟合方差

            b_m = CInt(a.Length \ CLng(a_m) - 1)
            a_m -= 1

            For i = 0 To a_m
                For j = 0 To b_m
                    ey = a(i, j) * b(i, j)
                    ret += a(i, j) * ey
                    avg += ey * ey
                Next
            Next
            ret -= avg
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Builds a square grid whose columns each hold one value, stepping from min towards max.
    ''' comment is empty, "min:max" (step (max−min)/10), or "min:step:max".
    ''' </summary>
    Private Sub Meshgrid(ByVal comment As String, ByVal name_ As String)
        Dim min, max, step_ As Double
        Dim i, j As Integer
        Dim n As Double
        Dim k(,) As Double

        If comment = "" Then
            min = -5
            max = 5
            step_ = 1
        Else
            Dim t() As String = comment.Split(":")
            Try
                If t.Length = 2 Then
                    min = CDbl(t(0))
                    max = CDbl(t(1))
                    step_ = (max - min) / 10
                ElseIf t.Length = 3 Then
                    min = CDbl(t(0))
                    step_ = CDbl(t(1))
                    max = CDbl(t(2))
                    ' The step must point from min towards max. Equal min and max fail here unless
                    ' step is also 0, which the check below catches.
                    If Math.Sign(step_) <> Math.Sign(max - min) Then
                        RichTextBox_math1.Text &= vbCrLf & "错误的数字参数"
                        Exit Sub
                    End If
                Else
                    RichTextBox_math1.Text &= vbCrLf & "错误的参数"
                    Exit Sub
                End If
            Catch ex As Exception
                RichTextBox_math1.Text &= vbCrLf & "错误的非数字参数"
                Exit Sub
            End Try
        End If
        If step_ = 0 Then
            RichTextBox_math1.Text &= vbCrLf & "步长不能为0"
            Exit Sub
        End If
        ' The last index is rounded down, so no value passes max (1:2:4 gives 1, 3).
        n = Int((max - min) / step_ + 0.0000000001)
        ' n is the last index. The added 1e-10 lets a quotient such as 0.3/0.1, which evaluates to
        ' 2.9999999999999996, still give 3.
        ReDim k(n, n)

        ' Column j holds min + j·step, built by repeated addition, so every row is the same
        ' sequence. Example: the default gives 11×11 rows of −5..5.
        For j = 0 To n
            For i = 0 To n
                k(i, j) = min
            Next
            min += step_
        Next
        j = MathIndex(name_)
        Math1(j).m = n + 1
        Math1(j).SetK(k)
        显示矩阵(k, n + 1, j)
    End Sub

    ''' <summary>
    ''' Fills an n×n magic square with start..start+n²−1. The method is chosen for doubly even,
    ''' singly even or odd n.
    ''' </summary>
    Private Sub Magic(ByVal n As Integer, ByVal start As Double, ByRef k(,) As Double)
        ReDim k(n - 1, n - 1)
        If n Mod 4 = 0 Then
            Magic_4(n, start, k)
        ElseIf n Mod 2 = 0 Then
            Magic_2(n, start, k)
        Else
            Magic_1(n, start, k)
        End If
    End Sub

    ''' <summary>
    ''' Odd-order construction. It starts at the top middle and moves up-right with wrap-around;
    ''' when that cell is taken, the value goes directly below the previous cell instead.
    ''' </summary>
    Private Sub Magic_1(ByVal n As Integer, ByVal start As Double, ByRef k(,) As Double)
        Dim i, j As Integer

        n -= 1

        j = n \ 2
        k(0, j) = start
        i = 0
        For t As Integer = 1 To k.Length - 1
            j += 1
            i -= 1
            If i < 0 Then i = n
            If j > n Then j = 0
            ' A cell counts as taken when it holds a value above 0. Unfilled cells are 0, so start
            ' must be positive; the callers pass 1 or a checked value ≥ 1.
            If k(i, j) > 0 Then
                If i = n Then
                    i = 1
                Else
                    i = i + 2
                    If i > n Then i = 0
                End If
                If j = 0 Then
                    j = n
                Else
                    j -= 1
                    If j < 0 Then j = n
                End If
            End If
            ' Example: n = 3 with start 1 gives 8 1 6 / 3 5 7 / 4 9 2.
            k(i, j) = t + start
        Next
    End Sub

    ''' <summary>
    ''' Singly even order. Four odd squares of half order are built with consecutive value ranges,
    ''' entries are swapped between them, and the results are placed as quadrants.
    ''' </summary>
    Private Sub Magic_2(ByVal n As Integer, ByVal start As Double, ByRef k(,) As Double)
        n = n \ 2 - 1
        Dim k1(n, n) As Double
        Dim k2(n, n) As Double
        Dim k3(n, n) As Double
        Dim k4(n, n) As Double
        Dim i, j, temp As Integer
        ' t is the size of one quadrant's value range, so k2, k3 and k4 continue where the
        ' previous square ended.
        Dim t As Double = (n + 1) * (n + 1)
        Magic_1(n + 1, start, k1)
        start += t
        Magic_1(n + 1, start, k2)
        start += t
        Magic_1(n + 1, start, k3)
        start += t
        Magic_1(n + 1, start, k4)
        start += t
        '交换但不写进k
        temp = n / 2
        ' temp = n/2 is exact because n is even here. k1 and k4 exchange the first temp columns of
        ' each row, except the middle row, which exchanges columns temp..2·temp−1. Example: order
        ' 6 gives temp 1.
        For i = 0 To n
            If i <> temp Then

                For j = 0 To temp - 1
                    t = k1(i, j)
                    k1(i, j) = k4(i, j)
                    k4(i, j) = t
                Next
            Else
                For j = i To i + temp - 1
                    t = k1(i, j)
                    k1(i, j) = k4(i, j)
                    k4(i, j) = t
                Next
            End If
        Next
        ' k2 and k3 exchange their rightmost temp−1 columns. For order 6 the start column exceeds
        ' n, so nothing is exchanged.
        temp = n - temp + 2
        For i = 0 To n
            For j = temp To n
                t = k2(i, j)
                k2(i, j) = k3(i, j)
                k3(i, j) = t
            Next
        Next

        ' Quadrant layout: k1 top-left, k3 top-right, k4 bottom-left, k2 bottom-right.
        For i = 0 To n
            For j = 0 To n
                k(i, j) = k1(i, j)
                k(i, j + n + 1) = k3(i, j)

                k(i + n + 1, j) = k4(i, j)
                k(i + n + 1, j + n + 1) = k2(i, j)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Doubly even order. Values are filled in reading order, then selected top-half cells are
    ''' exchanged with their point-reflected cells.
    ''' </summary>
    Private Sub Magic_4(ByVal n As Integer, ByVal start As Double, ByRef k(,) As Double)
        Dim i, j, m As Integer
        Dim t As Double
        n -= 1

        For i = 0 To n
            m = i * (n + 1)
            For j = 0 To n
                k(i, j) = m + j + start
            Next
        Next
        m = n \ 2

        ' The reflected cell holds the complementary value. Example: order 4 with start 1 swaps
        ' 1↔16, 6↔11, 4↔13 and 7↔10, giving 16 2 3 13 / 5 11 10 8 / 9 7 6 12 / 4 14 15 1.
        For i = 0 To m
            For j = 0 To m
                If (i + j) Mod 2 = 0 Then
                    t = k(i, j)
                    k(i, j) = k(n - i, n - j)
                    k(n - i, n - j) = t
                End If
            Next
        Next

        For i = 0 To m
            For j = m + 1 To n
                If (i + j) Mod 2 = 1 Then
                    t = k(i, j)
                    k(i, j) = k(n - i, n - j)
                    k(n - i, n - j) = t
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds a square Hankel matrix whose order is the element count of k. The first column holds
    ''' k read column by column.
    ''' </summary>
    Private Sub Hankel(ByVal k(,) As Double, ByVal m As Integer, ByRef ret(,) As Double)
        Dim i, j, n As Integer
        n = k.Length \ m - 1
        m -= 1
        Dim t As Integer = k.Length - 1
        ReDim ret(t, t)
        t = 0
        For j = 0 To n
            For i = 0 To m
                ret(t, 0) = k(i, j)
                t += 1
            Next
        Next
        t -= 1
        ' Each entry copies the one below-left, so anti-diagonals are constant and the cells past
        ' the data stay 0. Example: [1 2 3] gives 1 2 3 / 2 3 0 / 3 0 0.
        For j = 1 To t
            For i = 0 To t - 1
                ret(i, j) = ret(i + 1, j - 1)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds a square matrix whose row i holds every element of k, read row by row, raised to
    ''' power i. Row 0 is all 1s.
    ''' </summary>
    Private Sub Vandermonde(ByVal k(,) As Double, ByVal m As Integer, ByRef ret(,) As Double)
        Dim i, j, n As Integer
        n = CInt(k.Length / m - 1)
        Dim t As Integer = k.Length - 1
        m -= 1
        ReDim ret(t, t)
        Dim temp(t) As Double
        For i = 0 To t
            ret(0, i) = 1
        Next
        t = 0
        For i = 0 To m
            For j = 0 To n
                temp(t) = k(i, j)
                t += 1
            Next
        Next
        t -= 1
        For i = 0 To t
            ret(1, i) = temp(i)
        Next
        ' n is reused as the exponent, so row i gets power i. Example: [1 2 3] gives 1 1 1 / 1 2 3
        ' / 1 4 9.
        i = 2 : n = 1
        While i <= t
            n += 1
            For j = 0 To t
                ret(i, j) = temp(j) ^ n
            Next
            i += 1
        End While

    End Sub

End Class
