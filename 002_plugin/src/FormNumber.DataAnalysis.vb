' Runs the calculator's data-analysis and numeric commands: a second-order ODE system,
' fixed-length and formula-built sequences, quantiles, skewness and kurtosis, polygon area,
' centroid and moments of inertia, histogram plots, Pearson or Spearman correlation, nonlinear
' systems and a variable-bandwidth sparse solve. Each routine resolves its argument names through
' GetMathIndex against the shared Math1 store, where .m is the row count, and copies data out with
' GetK, usually flattening it row by row. It then calls a numeric helper and writes the result to
' the slot given by MathIndex(name_) through .m and SetK before showing it with 显示矩阵. Parse or
' shape errors are appended as a new line to RichTextBox_math1 and end the routine before anything
' is stored.
Imports System.Text.RegularExpressions
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    '这里是常微分方程中的二阶常微分方程组
    Private Sub OrdDifferential2(ByVal f As String, ByVal p As String, ByVal q As String, ByVal ua As String, ByVal ub As String, ByVal a As String, ByVal b As String, ByVal x0 As String, ByVal x As String, ByVal n As String, ByVal name_ As String)
        Dim min As Double, max As Double, par As Integer, c As Double, d As Double, m1 As Double
        Dim k As Integer
        ' A name that GetSymIndex recognises is replaced by the expression text held in
        ' SymsMath(1, k), so f, p and q may be given either as expressions or as names of stored
        ' symbolic expressions.
        k = GetSymIndex(f)
        If k > -1 Then f = SymsMath(1, k)
        k = GetSymIndex(p)
        If k > -1 Then p = SymsMath(1, k)
        k = GetSymIndex(q)
        If k > -1 Then q = SymsMath(1, k)
        Dim kk(0, 0) As Double
        '初值,初值中有变量的必须已经定义好了
        k = GetMathIndex(x0)
        If k = -1 Then
            Try
                kk(0, 0) = CDbl(x0)
            Catch ex As Exception
                RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "错误的变量:" + x0
                Return
            End Try
            m1 = 1
        Else
            m1 = Math1(k).m
            Math1(k).GetK(kk)
        End If

        '计算
        Try
            min = CDbl(ua)
            max = CDbl(ub)
            d = CDbl(b)
            c = CDbl(a)
            par = CInt(n)
        Catch ex As Exception
            RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "参数中有错误的数字变量"
            Return
        End Try
        ' ua, ub, a and b go to the solver in the order min, max, x, c, d. The kk array, as left
        ' after the call, is what gets stored, keeping the row count m1 of the initial data.
        If Module_Math_CopyCode.OrdDifferential2(f, p, q, min, max, x, c, d, par, kk, CInt(m1)) Then
            k = MathIndex(name_)
            Math1(k).m = m1
            Math1(k).SetK(kk)
            显示矩阵(kk, m1, k)
        Else
            RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "计算出错,请仔细检查参数设置是否符合要求."
        End If

    End Sub

    '定长的数列
    Private Sub sequence(ByVal a0 As String, ByVal q As String, ByVal n1 As String, ByVal name_ As String, ByVal isMul As String)
        Dim a As Double, n As Integer, b(,) As Double, i As Integer, d As Double
        Try
            a = CDbl(a0)
            d = CDbl(q)
            n = CInt(n1)
        Catch ex As Exception
            RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "错误的数据"
            Return
        End Try

        ' n is the number of terms, so it must be at least 1 before it is turned into the last
        ' column index.
        If n < 1 Then
            RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "数据数不能小于1:" + n1
            Return
        End If
        n = n - 1
        ReDim b(0, n)
        i = 1
        b(0, 0) = a
        ' For a String, VB treats Nothing and "" as equal here, so an empty isMul also takes the
        ' multiplying branch. With a0 2, q 3 and n1 4 this branch gives 2, 6, 18, 54, while the
        ' other branch gives 2, 2/3, 2/9, 2/27.
        If isMul = Nothing Then
            '单数列一组数据
            While (i <= n)
                b(0, i) = b(0, i - 1) * d
                i = i + 1
            End While
        Else
            '等比数列一组数据
            If d = 0.0# Then
                RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "除数不能为0:" + q
                Return
            End If
            While (i <= n)
                b(0, i) = b(0, i - 1) / d
                i = i + 1
            End While
        End If
        i = MathIndex(name_)
        Math1(i).m = 1
        Math1(i).SetK(b)
        显示矩阵(b, 1, i)
    End Sub
    '数列构造
    Private Sub sequence2(ByVal f As String, ByVal a0 As String, ByVal n_ As String, ByVal name_ As String)
        Dim n As Integer, i As Integer, t As String, a() As String, b(,) As Double
        ' As in OrdDifferential2, a stored symbolic name is swapped for its expression text, which
        ' must be written in terms of x.
        i = GetSymIndex(f)
        If i > -1 Then
            f = SymsMath(1, i)
        End If
        Try
            n = CInt(n_)
            If n < 1 Then
                RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "数列构造的数据不能小于1:" + n_
                Return
            End If
        Catch ex As Exception
            RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "错误的数据:" + n_
            Return
        End Try

        ' Builds VB source that starts at x = a0 and applies x = f n-1 times, collecting each
        ' value before it is replaced. With a0 1, f "x*2" and n 4 the text returned is "1,2,4,8".
        ' a0 and f are pasted in verbatim, so they must be valid VB expressions.
        t = "Public Function Main() as string"
        t = t + vbCrLf + "dim x as double=" + a0
        t = t + vbCrLf + "dim i as integer=" + (n - 1).ToString
        t = t + vbCrLf + "dim ret as string"
        t = t + vbCrLf + "while i>0"
        t = t + vbCrLf + "i-=1"
        t = t + vbCrLf + "ret+=Cstr(x)+"","""
        t = t + vbCrLf + "x=" + f
        t = t + vbCrLf + "end while"
        t = t + vbCrLf + "ret+=Cstr(x)"
        t = t + vbCrLf + "return ret"
        t = t + vbCrLf + "End Function"
        ' An empty string from RunCode is treated as a failure to compile or run the generated
        ' code.
        f = RunCode(t)
        If f = "" Then
            RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "命令执行出错,请仔细检查参数设置是否有误!"
            Return
        End If
        ReDim b(0, n - 1)
        a = f.Split(","c)
        For i = 0 To a.Length - 1
            ' These three words are the text forms that non-finite values take when the loop
            ' output is converted, so finding one means f produced an infinity or a NaN.
            If a(i) = "正无穷大" Or a(i) = "非数字" Or a(i) = "负无穷大" Then
                RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "你的表达式出现除0的情况,请仔细检查!"
                Return
            End If
            b(0, i) = CDbl(a(i))
        Next
        i = MathIndex(name_)
        Math1(i).m = 1
        Math1(i).SetK(b)
        显示矩阵(b, 1, i)
    End Sub


    '数据分析-求分位数
    Private Sub DataAnalysisQuantile(ByVal np As String, ByVal k As String, ByVal name_ As String)
        Dim t(0, 0) As Double, m As Integer, a() As Double
        m = GetMathIndex(k)
        If m = -1 Then
            RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "此变量非矩阵变量:" + k
            Return
        End If
        Dim n, i, j, l, e As Integer, q_d, d As Double
        Try
            q_d = CDbl(np)
            '只要求在[0,1)之间!注意这里没有包含1
            If q_d < 0 Or q_d >= 1 Then
                RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "此参数的范围必须是在[0,1)之间:" + np
                Return
            End If
        Catch ex As Exception
            RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "此参数必须为数字变量:" + np
            Return
        End Try
        l = Math1(m).m
        Math1(m).GetK(t)
        ' After these two lines n is the last column index and l the last row index. For a 2x5
        ' matrix, n is 4 and l is 1.
        n = t.Length \ l - 1
        l = l - 1
        ReDim a(t.Length - 1)
        '转一维的方便排序
        j = 0
        For i = 0 To l
            For e = 0 To n
                a(j) = t(i, e)
                j = j + 1
            Next e
        Next i
        '冒泡排序
        j = j - 1
        ' This is an exchange sort: each pass compares position i with every later position and
        ' swaps whenever a(i) is larger, so a ends up in ascending order.
        For i = 0 To j
            e = i
            While (e < j)
                e = e + 1
                If a(i) > a(e) Then
                    d = a(i)
                    a(i) = a(e)
                    a(e) = d
                End If
            End While
        Next i
        '求p分位数
        d = q_d * a.Length
        ' CInt rounds half to even, so it can land above d, and the step back makes i the floor of
        ' d. Example: with 10 values and p 0.35, d is 3.5, CInt gives 4, i becomes 3, and the
        ' result is a(3).
        i = CInt(d)
        If i > d Then i = i - 1
        ' When p times the count is not whole, the element at its floor (0-based) is taken; when
        ' it is whole, the mean of that element and the one before. For example, p 0.5 of 10
        ' values gives (a(5)+a(4))/2. Because p is below 1, i stays inside the array.
        If CDbl(i) <> d Then
            d = a(i)
        Else
            If i > 0 Then
                d = a(i) + a(i - 1)
                d = d / 2.0#
            Else
                d = a(0)
            End If
        End If
        '输出结果显示
        i = MathIndex(name_)
        Math1(i).m = 1
        ReDim t(0, 0)
        t(0, 0) = d
        Math1(i).SetK(t)
        显示矩阵(t, 1, i)
    End Sub


    '数据分析-求数字特征
    Private Sub DataAnalysisFeatures(ByVal k As String, ByVal name_ As String)
        Dim m As Integer, n As Integer, j As Integer, i As Integer, a(,) As Double, mean As Double, b_second As Double
        Dim b_third As Double, b_fourth As Double, s As Double
        m = GetMathIndex(k)
        If m = -1 Then
            RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "无法识别的矩阵变量:" + k
            Return
        End If
        ReDim a(0, 0)
        Math1(m).GetK(a)
        ' The checks here use the total element count, not the row count. At least 10 values also
        ' keeps the (n-2)(n-3) denominators below well away from zero.
        If a.Length < 10 Then
            RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "本程序规定,在进行数据分析求其数字偏度与峰度特征时,数据个数不能少于10:" + k
            Return
        End If
        n = Math1(m).m
        j = a.Length \ n - 1
        n = n - 1
        '先求平均值
        mean = 0.0#
        For m = 0 To n
            For i = 0 To j
                mean = mean + a(m, i)
            Next i
        Next m
        b_second = 0.0#
        b_third = 0.0#
        b_fourth = 0.0#
        ' Every element of every row counts as one observation, so the mean divides by the total
        ' element count.
        mean = mean / a.Length
        For m = 0 To n
            For i = 0 To j
                s = a(m, i) - mean
                s = s * s
                b_second = b_second + s
                b_third = b_third + s * (a(m, i) - mean)
                b_fourth = b_fourth + s * s
            Next i
        Next m
        ' b_second becomes the sample variance with divisor n-1. From here on it is s squared in
        ' the formulas below.
        b_second = b_second / (a.Length - 1)
        ' This is the bias-adjusted sample skewness, n/((n-1)(n-2)) times the sum of cubed
        ' deviations divided by s cubed.
        b_third = b_third * (a.Length / ((a.Length - 1) * (a.Length - 2) * b_second * Math.Sqrt(b_second)))
        '四阶中心矩阵.
        b_fourth = (b_fourth * a.Length * (a.Length + 1)) / (b_second * b_second) - 3.0# * (a.Length - 1) ^ 3
        b_fourth = b_fourth / ((a.Length - 1) * (a.Length - 2) * (a.Length - 3))
        '显示
        ReDim a(0, 1)
        a(0, 0) = b_third
        a(0, 1) = b_fourth
        m = MathIndex(name_)
        Math1(m).m = 1
        Math1(m).SetK(a)
        显示矩阵(a, 1, m)
    End Sub

    '求平面图形的面积或者惯性矩  面积:1 质心:2 惯性矩:0
    Private Sub Momentofinertia(ByVal pox As String, ByVal poy As String, ByVal drx As String, ByVal dry As String, ByVal name_ As String, ByVal IsArea As Short)
        Dim m As Integer, n As Integer, i As Integer, j As Integer, k As Integer
        Dim kk(0, 0) As Double, b() As Double
        Dim poy_() As Double, pox_() As Double, dr1(1), dr2(1) As Double
        ReDim poy_(0), pox_(0), dr1(1), dr2(1)
        ' pox and poy name the vertex x and y coordinate matrices. Both are flattened row by row
        ' into parallel arrays, so the i-th entries form one vertex.
        m = GetMathIndex(pox)
        If m <> -1 Then
            Math1(m).GetK(kk)
            If kk.Length < 3 Then
                RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "矩阵里的数据个数必须大于2"
                Exit Sub
            End If
            '转一维
            m = Math1(m).m
            n = kk.Length \ m - 1
            m = m - 1
            ReDim pox_(kk.Length - 1)
            j = 0
            For i = 0 To m
                For k = 0 To n
                    pox_(j) = kk(i, k)
                    j = j + 1
                Next
            Next
            i = GetMathIndex(poy)
            If i = -1 Then
                pox = poy
                RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "非矩阵变量:" + pox
                Exit Sub
            Else
                Math1(i).GetK(kk)
                ' The y matrix must match the x matrix in both total size and row count, so that
                ' the flattened arrays pair up element by element.
                If kk.Length <> pox_.Length Or m + 1 <> Math1(i).m Then
                    RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "矩阵维数不对应:" + poy
                    Exit Sub
                End If
                '转一维
                ReDim poy_(kk.Length - 1)
                j = 0
                For i = 0 To m
                    For k = 0 To n
                        poy_(j) = kk(i, k)
                        j = j + 1
                    Next
                Next
            End If
        Else
            RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "非矩阵变量:" + pox
            Exit Sub
        End If
        ' IsArea picks the output: 1 gives a 1x1 area, 2 gives whatever matrix PolyCentroid
        ' returns, and any other value gives moments of inertia.
        If IsArea = 1 Then
            ReDim kk(0, 0)
            kk(0, 0) = PolyArea(pox_, poy_)
        ElseIf IsArea = 2 Then
            kk = PolyCentroid(pox_, poy_)
        Else
            ''求平面图形的的惯质量距
            If drx = "" And dry = "" Then
                '默认x轴
                dr1(1) = 10.0#
            Else
                m = GetMathIndex(drx)
                If m = -1 Then
                    pox = drx
                    RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "非矩阵变量:" + pox
                    Exit Sub
                Else
                    '转dr1
                    n = Math1(m).m
                    Math1(m).GetK(kk)
                    If kk.Length <> 2 Then
                        RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "方向向量矩阵只能包含2个数据:" + drx
                        Exit Sub
                    End If
                    ' A direction vector may be a 1x2 row or a 2x1 column. n keeps the row count
                    ' of drx, and dry must have the same shape.
                    If n = 1 Then
                        dr1(0) = kk(0, 0)
                        dr1(1) = kk(0, 1)
                    Else
                        dr1(0) = kk(0, 0)
                        dr1(1) = kk(1, 0)
                    End If
                    '转dr2
                    m = GetMathIndex(dry)
                    If m = -1 Then
                        pox = dry
                        RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "非矩阵变量:" + pox
                        Exit Sub
                    Else
                        Math1(m).GetK(kk)
                        If kk.Length <> 2 Or n <> Math1(m).m Then
                            RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "方向向量矩阵维数不对应:" + dry
                            Exit Sub
                        End If
                        If n = 1 Then
                            dr2(0) = kk(0, 0)
                            dr2(1) = kk(0, 1)
                        Else
                            dr2(0) = kk(0, 0)
                            dr2(1) = kk(1, 0)
                        End If
                    End If
                End If
            End If
            ' When drx and dry are both empty, dr1 is (0, 10) and dr2 stays (0, 0). The output
            ' column holds the two values from TriangleInertiaMoment followed by their sum.
            ReDim kk(2, 0)
            b = TriangleInertiaMoment(pox_, poy_, dr1, dr2)
            kk(0, 0) = b(0)
            kk(1, 0) = b(1)
            kk(2, 0) = b(0) + b(1)
        End If

        m = MathIndex(name_)
        ' The row count is set to the element count, so the stored result is treated as one column
        ' of kk.Length rows.
        Math1(m).m = kk.Length
        Math1(m).SetK(kk)
        显示矩阵(kk, kk.Length, m)
    End Sub

    '数据分析-求序列的函数图
    Private Sub DataAnsysPlot(ByVal k As String, ByVal b As String, ByVal n As Integer, ByVal name_ As String)
        Dim c(0, 0) As Double, m As Integer, x As Integer, y As Integer, a() As Double
        Dim i As Integer, e As Integer, o As Integer
        m = GetMathIndex(k)
        If m = -1 Then
            RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "无法识别的矩阵变量:" + k
        ElseIf n = 1 Then
            '简单的单序列画图
            Dim p As New FormFPlot
            ' With n = 1 the stored matrix is handed to the plot form unchanged, with no binning.
            Dim q(0) As Matrix
            q(0) = Math1(m)
            p.x = q
            p.Number = True
            p.Show()
        Else
            ' The data matrix k is flattened row by row into a. The bin-edge matrix b is read into
            ' c further down.
            Math1(m).GetK(c)
            y = Math1(m).m
            n = c.Length \ y - 1
            y = y - 1
            ReDim a(c.Length - 1)
            x = 0
            For m = 0 To y
                For e = 0 To n
                    a(x) = c(m, e)
                    x = x + 1
                Next e
            Next m
            m = GetMathIndex(b)
            If m = -1 Then
                RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "无法识别的矩阵变量:" + b
                Exit Sub
            End If
            Math1(m).GetK(c)
            If c.Length = 1 Then
                RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + b + ":矩阵变量里的数据不能少于2个"
                Exit Sub
            End If
            y = Math1(m).m
            n = c.Length \ y - 1
            y = y - 1
            '判断是否是由小到大的排列
            For m = 0 To y
                For e = 0 To n
                    If m = 0 Then
                        If e <= 0 Then Continue For
                        If Not (c(m, e - 1) >= c(m, e)) Then Continue For
                    ElseIf e = 0 Then
                        If Not (c(m - 1, n) >= c(m, 0)) Then Continue For
                    Else
                        If Not (c(m, e - 1) >= c(m, e)) Then Continue For
                    End If
                    RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + b + ":矩阵变量里的数据不是由小到大排列的"
                    Exit Sub
                Next e
            Next m
            '然后x的,一个序列从小到大排列,用冒泡排序法,c是y的个数,求y的值
            m = a.Length - 1
            ' This uses the same exchange sort as DataAnalysisQuantile, which puts the data into
            ' ascending order.
            For i = 0 To m
                x = i
                While (x < m)
                    x = x + 1
                    If a(i) > a(x) Then
                        Dim d As Double
                        d = a(i)
                        a(i) = a(x)
                        a(x) = d
                    End If
                End While
            Next i
            '经验分布函数,f(X)
            Dim counts(0, c.Length) As Double
            ' For each value, x counts how many edges it has reached before meeting the first edge
            ' above it. counts therefore has c.Length+1 slots: slot 0 holds values below the first
            ' edge and the last slot holds values at or above the last edge. With edges 0, 1, 2
            ' and data 0.5, 1.5, 1.7, 3, counts is [0, 1, 2, 1].
            For i = 0 To m
                x = 0
                For e = 0 To y
                    For o = 0 To n
                        If a(i) < c(e, o) Then GoTo x4
                        x = x + 1
                    Next o
                Next e
' The jump lands here with x equal to the number of edges at or below a(i). If no edge is greater,
' the loops end and x equals c.Length.
x4:
                counts(0, x) = counts(0, x) + 1
            Next i
            '经验分布密度函数,f(x)
            m = c.Length - 2
            ' The plot has one point per interval between neighbouring edges, so there are
            ' c.Length-1 points. a is reused here to hold the edges flattened row by row.
            Dim xs(0, m) As Double, freq(0, m) As Double
            ReDim a(c.Length - 1)
            x = 0
            For i = 0 To y
                For e = 0 To n
                    a(x) = c(i, e)
                    x = x + 1
                Next e
            Next i
            ' Each point pairs an interval midpoint with its raw count, which skips slot 0 and the
            ' last slot. In the example above, xs is [0.5, 1.5] and freq is [1, 2], and the value
            ' 3 is not plotted.
            For x = 0 To m
                freq(0, x) = counts(0, x + 1)
                xs(0, x) = (a(x) + a(x + 1)) / 2.0#
            Next x
            '输出函数图
            Dim q3(1) As Matrix
            q3(0) = New Matrix
            q3(0).m = 1
            q3(0).SetK(xs)
            q3(1) = New Matrix
            q3(1).m = 1
            q3(1).SetK(freq)
            Dim pc As New FormFPlot
            pc.x = q3
            pc.Number = True
            pc.Show()
        End If
    End Sub

    ''' <summary>
    ''' Correlates several equally shaped matrix variables named in k by packing them into one table
    ''' and passing it to DataPearson or DataSpearman. It reports the first unrecognised name
    ''' through the x label.
    ''' </summary>
    Private Sub DataPearsonOrSpearman(ByVal k() As String, ByVal IsPearson As Boolean, ByVal name_ As String)
        Dim m As Integer, l As Integer, n As Integer, i As Integer, j As Integer, n1 As Integer, n2 As Integer
        Dim kk(0, 0) As Double, kk2(0, 0) As Double
        m = GetMathIndex(k(0))
        If m = -1 Then GoTo x
        l = Math1(m).m
        Math1(m).GetK(kk)
        If kk.Length < 2 Then
            RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "测试数据的矩阵里的数据个数本程序规定不能少于2个:" + k(0)
            Exit Sub
        End If
        n = kk.Length \ l - 1
        n1 = kk.Length
        ' kk2 has one row per observation and one column per variable. Each variable is flattened
        ' row by row into its own column, and all of them must match the first variable's size and
        ' row count.
        ReDim kk2(kk.Length - 1, k.Length - 1)
        For i = 0 To k.Length - 1
            m = GetMathIndex(k(i))
            If m = -1 Then
                k(0) = k(i)
                GoTo x
            End If
            Math1(m).GetK(kk)
            If kk.Length <> n1 Or l <> Math1(m).m Then
                RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + k(i) + ":矩阵变量维数与前面的矩阵变量的维数不对应"
                Exit Sub
            End If
            n2 = 0
            For m = 0 To l - 1
                For j = 0 To n
                    kk2(n2, i) = kk(m, j)
                    n2 = n2 + 1
                Next
            Next
        Next
        l = k.Length - 1
        If IsPearson Then
            ' kk here is the last variable read, which has the same length as every other, so the
            ' second argument is the last observation index and l is the last variable index.
            kk = DataPearson(kk2, kk.Length - 1, l)
        Else
            kk = DataSpearman(kk2, kk.Length - 1, l)
        End If
        m = MathIndex(name_)
        ' The stored result gets one row per input variable.
        Math1(m).m = k.Length
        Math1(m).SetK(kk)
        显示矩阵(kk, k.Length, m)
        Return
x:
        RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "无法识别的矩阵变量:" + k(0)
    End Sub


    '非线性方程组----多元方程组.注意:这个函数没有考虑表达式有变量的情况.
    Private Sub NonLineSolve(ByVal arry() As String, ByVal name_ As String)
        Dim i As Integer, e As Double, n As Integer, init(,) As Double, c() As String, d() As String, f As Double, m As Short
        Dim p As Integer
        '把可能的tex公式转为每row一个表达式的格式
        i = arry.Length
        ' Each entry that names a stored symbolic expression is replaced by that expression's text
        ' before the list is parsed.
        Do While (i > 0)
            i -= 1
            p = GetSymIndex(arry(i))
            If p > -1 Then
                arry(i) = SymsMath(1, p)
            End If
        Loop
        ' The trailing entries are read from the end as optional numbers e, f and m. The first
        ' entry that fails to parse stops the scan, defaults are set for it and the remaining
        ' ones, and control jumps to x3 without stepping i, so that entry is read next as the
        ' variable or initial-value list. If e fails, the defaults are e 1e-5, f 0.001 and m 400;
        ' if only m fails, m is 100.
        i = arry.Length - 1
        Try
            e = CDbl(arry(i))
        Catch ex As Exception
            e = 0.00001
            m = 400
            f = 0.001
            GoTo x3
        End Try
        i -= 1
        If i < 2 Then
            RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "参数有误."
            Exit Sub
        End If
        Try
            f = CDbl(arry(i))
        Catch ex As Exception
            f = 0.001
            m = 400
            GoTo x3
        End Try
        i -= 1
        If i < 2 Then
            RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "参数有误."
            Exit Sub
        End If
        Try
            m = CInt(arry(i))
        Catch ex As Exception
            m = 100
            GoTo x3
        End Try
        i -= 1
x3:
        ' At least two equation entries must remain in front of position i.
        If i < 2 Then
            RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "参数有误."
            Exit Sub
        End If
        '设置初始值与方程的计算顺序
        If arry(i - 1).IndexOf(",") = -1 Then
            c = arry(i).Split(","c)
            ReDim d(c.Length - 1)
            For n = 0 To d.Length - 1
                d(n) = "1.123457"
            Next
        Else
            d = arry(i).Split(","c)
            i -= 1
            If i < 2 Then
                RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "参数有误."
                Exit Sub
            End If
            c = arry(i).Split(","c)
        End If
        If d.Length <> c.Length Then
            RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "数据初始化个数不正确"
            Exit Sub
        End If
        ' At this point i is the position of the variable list, which equals the number of
        ' equation entries in front of it.
        If i > c.Length Then
            RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "方程组个数不能大于未知数个数"
            Exit Sub
        End If
        ' The entries at positions 0 to i-1 are copied into b as the equations, keeping their
        ' order.
        i -= 1
        Dim b(i) As String
        Do While (i >= 0)
            b(i) = arry(i)
            i -= 1
        Loop
        init = NonLinerSolve(b, c, d, e.ToString, f.ToString, m)
        If init Is Nothing Then
            RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "计算出错,请仔细检查表达式是否有误!"
        Else
            i = MathIndex(name_)
            Math1(i).m = 1
            Math1(i).SetK(init)
            显示矩阵(init, 1, i)
        End If
    End Sub

    Private Sub ToolStripMenuItem8_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem8.Click
        ' The menu caption doubles as the toggle state: whichever of the two captions is showing
        ' decides the new WordWrap value, and the caption is swapped so that the next click
        ' reverses it.
        If ToolStripMenuItem8.Text = "自动换行" Then
            RichTextBox_math1.WordWrap = False
            ToolStripMenuItem8.Text = "取消自动换行"
        Else
            ToolStripMenuItem8.Text = "自动换行"
            RichTextBox_math1.WordWrap = True
        End If
    End Sub

    '稀疏矩阵求解
    Private Sub SparseSolve_variable_bandwidth(ByVal A As String, ByVal A_index As String, ByVal B As String, ByVal name_ As String)
        Dim array_1() As Double
        Dim array_2() As Integer
        Dim matrix_1(0, 0) As Double
        Dim matrix_2() As Double
        ReDim array_1(0)
        ReDim array_2(0)
        ReDim matrix_2(0)
        Dim m As Integer = GetMathIndex(A)
        Dim n As Integer
        Dim mm As Integer
        Dim nn As Integer
        Dim i As Integer
        Dim j As Integer
        If m = -1 Then
            RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "无法识别的矩阵变量:" + A
            Exit Sub
        Else
            ' A is flattened row by row into array_1 as the stored matrix values.
            nn = Math1(m).m
            Math1(m).GetK(matrix_1)
            mm = matrix_1.Length \ nn - 1
            nn = nn - 1
            n = 0
            ReDim array_1(matrix_1.Length - 1)
            For i = 0 To nn
                For j = 0 To mm
                    array_1(n) = matrix_1(i, j)
                    n = n + 1
                Next j
            Next i
        End If
        m = GetMathIndex(A_index)
        If m = -1 Then
            RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "无法识别的矩阵变量:" + A_index
            Exit Sub
        Else
            nn = Math1(m).m
            Math1(m).GetK(matrix_1)
            mm = matrix_1.Length \ nn - 1
            nn = nn - 1
            n = 0
            ReDim array_2(matrix_1.Length - 1)
            For i = 0 To nn
                For j = 0 To mm
                    ' CType from Double to Integer rounds to the nearest integer, with halves
                    ' going to the even value, so the index entries should be stored as whole
                    ' numbers.
                    array_2(n) = CType(matrix_1(i, j), Integer)
                    n = n + 1
                Next j
            Next i
        End If
        m = GetMathIndex(B)
        If m = -1 Then
            RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "无法识别的矩阵变量:" + B
            Exit Sub
        ElseIf Math1(m).m + 1 <> array_2.Length Then
            RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + A_index + " 与 " + B + " 矩阵变量的维数有问题."
            Exit Sub
        Else
            Math1(m).GetK(matrix_1)
            nn = Math1(m).m
            mm = matrix_1.Length \ nn - 1
            n = 0
            ReDim matrix_2(matrix_1.Length - 1)
            For i = 0 To nn - 1
                For j = 0 To mm
                    matrix_2(n) = matrix_1(i, j)
                    n = n + 1
                Next j
            Next i
        End If
        ' The values left in matrix_2 after a successful call are copied into a single column and
        ' stored with one row per value.
        If Math_Matrix_Sparse_var_bandwidth(array_1, array_2, matrix_2) = False Then
            RichTextBox_math1.Text = RichTextBox_math1.Text + vbCrLf + "程序执行失败,请检查输入的矩阵是否有误以及是否满足正定标准."
            Exit Sub
        Else
            i = matrix_2.Length - 1
            ReDim matrix_1(i, 0)
            Do While (i >= 0)
                matrix_1(i, 0) = matrix_2(i)
                i = i - 1
            Loop
        End If
        i = MathIndex(name_)
        Math1(i).m = matrix_2.Length
        Math1(i).SetK(matrix_1)
        显示矩阵(matrix_1, matrix_2.Length, i)
    End Sub

    Private Function ReplaceI(ByVal temp As Match) As String
        ' This is shaped as a regex MatchEvaluator. It drops the last character of the match and
        ' wraps the rest as a product with i, so "3i" becomes "(3*i)".
        Return "(" + Mid(temp.Value, 1, temp.Length - 1) + "*i)"
    End Function

    Private Function ReplaceData(ByVal temp As Match) As String
        ' This MatchEvaluator appends a multiplication sign after the matched text.
        Return temp.Value + "*"
    End Function

    Private Function ReplaceData2(ByVal temp As Match) As String
        ' This MatchEvaluator puts a multiplication sign in front of the matched text.
        Return "*" + temp.Value
    End Function
End Class
