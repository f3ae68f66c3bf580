Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 线性规划
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Linprog(ByVal A As String, ByVal B As String, ByVal X As String, ByVal B_Type As String, ByVal Z As String, ByVal IsMax As String, ByVal name_ As String)
        '用于数组循环
        Dim I As Integer
        ' K is both the index returned by GetMathIndex and a loop counter, so each matrix's m must
        ' be read right after its lookup, before a loop overwrites K.
        Dim K As Integer
        '输出表述
        Dim Str As String
        '新的约束系数矩阵
        Dim Cons(,) As Double
        '矩阵A的数据
        Dim t(,) As Double = New Double(0, 0) {}
        ' Bvec holds the right-hand sides, BSign the kind of each constraint, XSign the sign rule
        ' of each variable and Zvec the objective costs, all read from stored matrices.
        Dim Bvec() As Double = New Double(0) {}
        Dim BSign() As Short = New Short(0) {}
        Dim XSign() As Short = New Short(0) {}
        Dim Zvec() As Double = New Double(0) {}
        Dim J As Integer
        Dim N As Integer
        ' Temp is scratch space: it receives B, Z, X and B_Type in turn, then the parsed IsMax,
        ' and finally the N x 1 result.
        Dim Temp(,) As Double = New Double(0, 0) {}
        '优化的结果
        Dim ret() As Double
        '求最小值函数
        Dim Isforward As Boolean = True
        '把A的行赋值到新矩阵的数组
        K = GetMathIndex(A)
        If K = -1 Then
            RichTextBox_math1.Text += vbCrLf & "无法识别的矩阵句柄:" & A
            Exit Sub
        End If
        ' J is the row count of A, the number of constraints, and N its column count, the number
        ' of original variables.
        J = Math1(K).m
        Math1(K).GetK(t)
        N = t.Length \ J
        '把B的行赋值到新矩阵的数组
        K = GetMathIndex(B)
        If K = -1 Then
            RichTextBox_math1.Text += vbCrLf & "无法识别的矩阵句柄:" & B
            Exit Sub
        End If
        Math1(K).GetK(Temp)
        ' A vector must have exactly J elements, but it may be stored either as 1 x J or as J x 1;
        ' the branches below read whichever shape it has.
        If Temp.Length <> J Then
            RichTextBox_math1.Text += vbCrLf & "矩阵维数不对应:" & B
            Exit Sub
        End If
        If Math1(K).m = 1 Then
            ReDim Bvec(J - 1)
            For K = 0 To J - 1
                Bvec(K) = Temp(0, K)
            Next
        ElseIf Math1(K).m = J Then
            ReDim Bvec(J - 1)
            For K = 0 To J - 1
                Bvec(K) = Temp(K, 0)
            Next
        Else
            RichTextBox_math1.Text += vbCrLf & "矩阵维数不对应:" & B
            Exit Sub
        End If
        '把Z的行赋值到新矩阵的数组
        K = GetMathIndex(Z)
        If K = -1 Then
            RichTextBox_math1.Text += vbCrLf & "无法识别的矩阵句柄:" & Z
            Exit Sub
        End If
        Math1(K).GetK(Temp)
        If Temp.Length <> N Then
            RichTextBox_math1.Text += vbCrLf & "矩阵维数不对应:" & Z
            Exit Sub
        End If
        If Math1(K).m = 1 Then
            ReDim Zvec(N - 1)
            For K = 0 To N - 1
                Zvec(K) = Temp(0, K)
            Next
        ElseIf Math1(K).m = N Then
            ReDim Zvec(N - 1)
            For K = 0 To N - 1
                Zvec(K) = Temp(K, 0)
            Next
        Else
            RichTextBox_math1.Text += vbCrLf & "矩阵维数不对应:" & Z
            Exit Sub
        End If
        ' An empty X makes every variable non-negative. Otherwise 0 marks a free variable, a
        ' negative value x ≤ 0 and a positive value x ≥ 0.
        If X = "" Then
            ReDim XSign(N - 1)
            For K = 0 To N - 1
                XSign(K) = 1
            Next
        Else
            '把X的行赋值到新矩阵的数组
            K = GetMathIndex(X)
            If K = -1 Then
                RichTextBox_math1.Text += vbCrLf & "无法识别的矩阵句柄:" & X
                Exit Sub
            End If
            Math1(K).GetK(Temp)
            If Temp.Length <> N Then
                RichTextBox_math1.Text += vbCrLf & "矩阵维数不对应:" & X
                Exit Sub
            End If
            If Math1(K).m = N Then
                ReDim XSign(N - 1)
                For K = 0 To N - 1
                    XSign(K) = CShort(Temp(K, 0))
                Next
            ElseIf Math1(K).m = 1 Then
                ReDim XSign(N - 1)
                For K = 0 To N - 1
                    XSign(K) = CShort(Temp(0, K))
                Next
            Else
                RichTextBox_math1.Text += vbCrLf & "矩阵维数不对应:" & X
                Exit Sub
            End If
        End If
        '把B_Type的行赋值到新矩阵的数组
        If B_Type = "" Then
            ReDim BSign(J - 1)
            For K = 0 To J - 1
                BSign(K) = 0
            Next
        Else
            K = GetMathIndex(B_Type)
            If K = -1 Then
                RichTextBox_math1.Text += vbCrLf & "无法识别的矩阵句柄:" & B_Type
                Exit Sub
            End If
            Math1(K).GetK(Temp)
            If Temp.Length <> J Then
                RichTextBox_math1.Text += vbCrLf & "矩阵维数不对应:" & B_Type
                Exit Sub
            End If
            If Math1(K).m = 1 Then
                ReDim BSign(J - 1)
                For K = 0 To J - 1
                    BSign(K) = CShort(Temp(0, K))
                Next
            ElseIf Math1(K).m = J Then
                ReDim BSign(J - 1)
                For K = 0 To J - 1
                    BSign(K) = CShort(Temp(K, 0))
                Next
            Else
                RichTextBox_math1.Text += vbCrLf & "矩阵维数不对应:" & B_Type
                Exit Sub
            End If
        End If
        ' IsMax must parse as a number. Any positive value asks for a maximum, and zero or a
        ' negative value asks for a minimum.
        Try
            Temp(0, 0) = CDbl(IsMax)
            If Temp(0, 0) > 0 Then
                Isforward = False
            Else
                Isforward = True
            End If
        Catch ex As Exception
            RichTextBox_math1.Text += vbCrLf & "错误的参数:" & IsMax
            Exit Sub
        End Try

        ' N now counts the extra columns: one for each free variable and one for each inequality.
        ' For example, 3 variables with X = [1,0,1] and B_Type = [0,1] give N = 2, so ret has 5
        ' entries.
        N = 0
        For I = 0 To XSign.Length - 1
            If XSign(I) = 0 Then
                N += 1
            End If
        Next
        For I = 0 To BSign.Length - 1
            If BSign(I) <> 0 Then
                N += 1
            End If
        Next
        ReDim ret(t.Length \ J + N - 1)

        '构建新的约束方程组
        ReDim Cons(J - 1, ret.Length - 1)
        ' N goes back to the original column count, and from here it marks the next free column in
        ' Cons.
        N = t.Length \ J
        For I = 0 To J - 1
            For K = 0 To N - 1
                Cons(I, K) = t(I, K)
            Next
        Next
        '目标函数系数
        For I = 0 To N - 1
            ret(I) = Zvec(I)
        Next
        '无符号限制的未知数拆分为两个非负未知数之差
        For I = 0 To XSign.Length - 1
            ' A free variable xi becomes u - v. Column N gets the negated column i and cost -zi.
            ' For example, with 3 variables and x2 free, column 3 = -column 1, and the later step
            ' forms x2 as Rets(1) - Rets(3).
            If XSign(I) = 0 Then
                For K = 0 To J - 1
                    Cons(K, N) = -Cons(K, I)
                Next
                ret(N) = -Zvec(I)
                N += 1
            ElseIf XSign(I) < 0 Then
                '不大于0的未知数取反为非负未知数
                For K = 0 To J - 1
                    ' A variable with xi ≤ 0 is replaced by -xi ≥ 0, so its column and cost change
                    ' sign; the sign is restored after solving.
                    Cons(K, I) = -Cons(K, I)
                Next
                ret(I) = -Zvec(I)
            End If
        Next
        '不等式约束加入松弛变量
        For I = 0 To BSign.Length - 1
            ' Each inequality gets its own column after the split variables: -1 as a surplus for ≥
            ' and +1 as a slack for ≤. Equalities add no column.
            If BSign(I) > 0 Then
                Cons(I, N) = -1
                N += 1
            ElseIf BSign(I) < 0 Then
                Cons(I, N) = 1
                N += 1
            End If
        Next
        '把目标函数取反
        If Isforward = False Then
            ' For a maximum every cost is negated, since max f equals -min(-f).
            For I = 0 To ret.Length - 1
                ret(I) = -ret(I)
            Next
        End If
        '开始求解
        Dim Rets(0) As Double
        ' A False return stops the method with a failure message, and nothing is stored under
        ' name_.
        If Not Math_Matrix_LinerarProgramming(Cons, J, Bvec, ret, Rets) Then
            RichTextBox_math1.Text += vbCrLf & "求解失败"
            Exit Sub
        End If
        '合并拆分的未知数
        N = XSign.Length
        ' J now counts the free variables seen so far. Their u - v partners were appended from
        ' column N onward in the same order, so Rets(J + N) is the partner of Rets(I).
        J = 0
        ReDim Temp(N - 1, 0)
        ' ret(0) is reused as the objective value. It is summed with the original Zvec after the
        ' signs are restored, so it matches the user's f for both a minimum and a maximum.
        ret(0) = 0
        For I = 0 To N - 1
            If XSign(I) = 0 Then
                Rets(I) -= Rets(J + N)
                J += 1
            ElseIf XSign(I) < 0 Then
                Rets(I) = -Rets(I)
            End If
            Temp(I, 0) = Rets(I)
            '计算目标值
            ret(0) += Rets(I) * Zvec(I)
        Next
        '输出表述
        Str = "本问题求解要求如下:" & vbCrLf & "{" & vbCrLf & "1、求解目的函数"
        If Isforward = True Then
            Str += vbCrLf & "min(f)="
        Else
            Str += vbCrLf & "max(f)="
        End If
        For I = 0 To Zvec.Length - 1
            If Zvec(I) <> 0 Then
                Str += Zvec(I).ToString & "*x" & (I + 1).ToString & "+"
            End If
        Next
        ' Each term ends with "+", so the last one is cut off before the next part of the text.
        If Str.EndsWith("+") = True Then
            Str = Mid(Str, 1, Str.Length - 1)
        End If
        Str += vbCrLf & "2、其中未知数需满足的条件:" & vbCrLf
        J = Bvec.Length - 1
        ' N becomes the last column index of A, so the loops below run over every original
        ' variable.
        N = t.Length \ Bvec.Length - 1
        For I = 0 To J
            For K = 0 To N
                If t(I, K) <> 0 Then
                    Str += t(I, K).ToString & "*x" & (K + 1).ToString & "+"
                End If
            Next
            If Str.EndsWith("+") = True Then
                Str = Mid(Str, 1, Str.Length - 1)
            End If
            If BSign(I) < 0 Then
                Str += "≤"
            ElseIf BSign(I) = 0 Then
                Str += "="
            Else
                Str += "≥"
            End If
            Str += Bvec(I).ToString & vbCrLf
        Next
        ' Negative coefficients print as "+-"; the replacement turns "2*x1+-3*x2" into
        ' "2*x1-3*x2".
        Str = Str.Replace("+-", "-") & "-------------------------" & vbCrLf
        For I = 0 To N
            Str += "x" & (I + 1).ToString
            If XSign(I) < 0 Then
                Str += "≤0"
            ElseIf XSign(I) > 0 Then
                Str += "≥0"
            Else
                Str += "∈R"
            End If
            Str += vbCrLf
        Next

        Str += "3、问题的求解为下:"
        For I = 0 To Temp.Length - 1
            Str += vbCrLf & "x" & (I + 1).ToString & "=" & Temp(I, 0).ToString
        Next
        If Isforward = True Then
            Str += vbCrLf & "min=" & ret(0).ToString
        Else
            Str += vbCrLf & "max=" & ret(0).ToString
        End If
        RichTextBox_math1.Text += vbCrLf & Str & vbCrLf & "}"

        '输出到数组
        I = MathIndex(name_)
        ' The solution is stored as an N x 1 column, so m equals its element count.
        Math1(I).m = Temp.Length
        Math1(I).SetK(Temp)
        显示矩阵(Temp, Math1(I).m, I)
    End Sub
#Region "曲线函数拟合分析"
    ''' <summary>
    ''' 曲线函数拟合分析
    ''' </summary>
    ''' <param name="f"></param>
    ''' <param name="a"></param>
    ''' <param name="b"></param>
    ''' <param name="n"></param>
    ''' <param name="x"></param>
    ''' <param name="name_"></param>
    ''' <remarks></remarks>
    Private Sub Fit2(ByVal f As String, ByVal a As String, ByVal b As String, ByVal n As String, ByVal x As String, ByVal name_ As String)
        '取出表达式
        Dim I As Integer
        ' f may name a stored symbol, and then its expression text is used instead.
        Dim S As String
        '
        I = GetSymIndex(f)
        If I > -1 Then
            f = SymsMath(1, I)
        End If
        ' Every whole-word occurrence of the user's variable becomes x, the name used in the
        ' generated code below.
        f = RegReplace(f, "\b" & x & "\b", "x")
        f = f.Replace("+-", "-")
        '
        Dim j As Integer
        Dim Q As Integer
        Dim Str As String
        Dim Vals() As String
        ' j records which argument is being converted, so the Catch can name the one that failed.
        ' Q ends as the polynomial degree from n.
        Try
            j = 0
            Q = CInt(a)
            j = 1
            Q = CInt(b)
            j = 2
            Q = CInt(n)
        Catch ex2 As Exception
            If j = 0 Then
                f = a
            ElseIf j = 1 Then
                f = b
            Else
                f = n
            End If
            RichTextBox_math1.Text += vbCrLf & "错误的数据参数:" & f
            Exit Sub
        End Try
        ' Normal equations on [a,b]: C(i,j) is the integral of x^(i+j) from a to b.
        Dim C(Q, Q) As Double
        For I = 0 To Q
            For j = 0 To Q
                ' C is the Gram matrix of the powers of x on [a,b]: C(i,j) = (b^k - a^k)/k with k
                ' = i+j+1. For example, a = 0 and b = 1 give C(0,0) = 1, C(0,1) = 1/2 and C(1,1) =
                ' 1/3.
                C(I, j) = (CDbl(b) ^ (I + j + 1) - CDbl(a) ^ (I + j + 1)) / (I + j + 1)
            Next
        Next
        Dim ret_() As String
        ReDim ret_(Q)
        ' The source text of a Main function is built here and run by RunCode. It returns the Q+1
        ' integrals as text, each followed by a comma.
        S = "public function Main() as string"
        S += vbCrLf & "dim x as double"
        S += vbCrLf & "dim temp as double"
        S += vbCrLf & "dim f(" & Q.ToString & ") as double"
        ' For each power q, ret_(q) is (f)*x^q with every x, the power included, replaced by the
        ' map of [-1,1] onto [a,b]. For example, a = 0 and b = 2 give x → (((2-0)*x+2+0)/2), so -1
        ' maps to 0 and 1 maps to 2.
        While Q >= 0
            Str = f
            If Q > 1 Then
                Str = "(" & Str & ")*x^" & Q.ToString
            ElseIf Q = 1 Then
                Str = "(" & Str & ")*x"
            End If
            Str = RegReplace(Str, "\bx\b", "(((" & b & "-" & a & ")*x+" & b & "+" & a & ")/2)")
            ret_(Q) = Str.Replace("+-", "-")
            Q -= 1
        End While
        '
        S += vbCrLf & "x=-0.861136311594054"
        ' At each of four fixed x values, each ret_(j) is added to f(j) with that point's weight.
        ' The weighted sums approximate the integrals over [-1,1].
        j = ret_.Length
        While j > 0
            j -= 1
            S += vbCrLf & "temp=" & ret_(j)
            S += vbCrLf & "f(" & j.ToString & ")+=temp*0.347854845137452"
        End While
        S += vbCrLf & "x=0.861136311594054"
        j = ret_.Length
        While j > 0
            j -= 1
            S += vbCrLf & "temp=" & ret_(j)
            S += vbCrLf & "f(" & j.ToString & ")+=temp*0.347854845137452"
        End While
        '
        S += vbCrLf & "x=-0.339981043584857"
        j = ret_.Length
        While j > 0
            j -= 1
            S += vbCrLf & "temp=" & ret_(j)
            S += vbCrLf & "f(" & j.ToString & ")+=temp*0.652145154862546"
        End While
        S += vbCrLf & "x=0.339981043584857"
        j = ret_.Length
        While j > 0
            j -= 1
            S += vbCrLf & "temp=" & ret_(j)
            S += vbCrLf & "f(" & j.ToString & ")+=temp*0.652145154862546"
        End While
        S += vbCrLf & "dim ret as string"
        For j = 0 To ret_.Length - 1
            S += vbCrLf & "ret+=f(" & j.ToString & ").tostring+"","""
        Next
        S += vbCrLf & "return ret" & vbCrLf & "end function"
        ' An empty result from RunCode is treated as failure.
        S = RunCode(S)
        If S = "" Then
            RichTextBox_math1.Text += vbCrLf & "函数执行失败"
            Exit Sub
        Else
            ' The trailing comma is removed, so Split gives exactly Q+1 values.
            S = Mid(S, 1, S.Length - 1)
            Vals = S.Split(","c)
            j = ret_.Length - 1
            Dim F_(j, 0) As Double
            Do While j >= 0
                ' The factor (b-a)/2 rescales each integral from [-1,1] to [a,b], giving the
                ' right-hand side, the integral of f*x^j on [a,b].
                F_(j, 0) = CDbl(Vals(j)) * (CDbl(b) - CDbl(a)) / 2
                j -= 1
            Loop
            '
            Dim R(0, 0) As Double
            S = ""
            ' A return of 1 is treated as success, and R(j,0) is read as the coefficient of x^j.
            If Math_Matrix_Cholesky2(C, F_, R) = 1 Then
                j = R.Length
                ' Terms are written from the highest power down and zero coefficients are skipped;
                ' the leading "+" is cut off afterwards.
                While j > 0
                    j -= 1
                    If R(j, 0) <> 0 Then
                        If j > 1 Then
                            S &= "+" & R(j, 0).ToString & "*x^" & j.ToString
                        ElseIf j = 1 Then
                            S += "+" & R(j, 0).ToString & "*x"
                        Else
                            S += "+" & R(j, 0).ToString
                        End If
                    End If
                End While
                If S = "" Then
                    S = "0"
                Else
                    S = Mid(S, 2, S.Length - 1)
                End If
                S = S.Replace("+-", "-")
                '
                j = SymIndex(name_)
                SymsMath(1, j) = S
                RichTextBox_math1.Text += vbCrLf & name_ & "=" & vbCrLf & """" & S & """"
            Else
                RichTextBox_math1.Text += vbCrLf & "函数执行失败"
            End If
        End If
    End Sub
    ''' <summary>
    ''' 伸缩函数拟合分析
    ''' </summary>
    ''' <param name="f"></param>
    ''' <param name="x"></param>
    ''' <param name="a"></param>
    ''' <param name="b"></param>
    ''' <param name="n_"></param>
    ''' <param name="erro_"></param>
    ''' <param name="name_"></param>
    ''' <remarks></remarks>
    Private Sub Fit(ByVal f As String, ByVal x As String, ByVal a As String, ByVal b As String, ByVal n_ As String, ByVal erro_ As String, ByVal name_ As String)
        '取出表达式
        Dim I As Integer
        Dim n As Integer
        Dim erro_sq As Double
        Dim S As String
        '
        I = GetSymIndex(f)
        If I > -1 Then
            f = SymsMath(1, I)
        End If
        ' a and b must convert with CInt and n_ must be at least 1; j names the argument whose
        ' conversion failed.
        erro_sq = 0
        Dim j As Integer
        Dim ret_() As String
        Try
            j = 0
            n = CInt(a)
            j = 1
            n = CInt(b)
            j = 2
            erro_sq = CDbl(erro_)
            j = 3
            n = CInt(n_)
            If n < 1 Then
                RichTextBox_math1.Text += vbCrLf & "逼近多项式系数必须大于0"
                Exit Sub
            End If
        Catch ex2 As Exception
            RichTextBox_math1.Text += vbCrLf & "错误的数字参数:"
            If j = 0 Then
                RichTextBox_math1.Text += a
            ElseIf j = 1 Then
                RichTextBox_math1.Text += b
            ElseIf j = 2 Then
                RichTextBox_math1.Text += erro_
            Else
                RichTextBox_math1.Text += n_
            End If
            Exit Sub
        End Try
        ' The variable x of f is replaced by the map of [-1,1] onto [a,b], so the generated code
        ' evaluates f on [-1,1].
        S = "(((" & b & "-" & a & ")*x+" & b & "+" & a & ")/2)"
        S = S.Replace("+-", "-")
        f = RegReplace(f, "\b" & x & "\b", S)
        '
        '求解多项式
        ReDim ret_(n)
        ' ret_(I) holds GetPoly's text for index I, and index 0 is fixed at "1".
        I = n
        Do While I > 0
            ret_(I) = GetPoly(I, "2")
            I -= 1
        Loop
        ret_(0) = "1"
        '
        '转换f
        S = "public function Main() as string"
        S += vbCrLf & "dim x as double"
        S += vbCrLf & "dim tempf_ as double"
        S += vbCrLf & "dim tempf2_ as double"
        S += vbCrLf & "dim atemp_(" & n.ToString & ") as double"
        S += vbCrLf & "dim a_(" & n.ToString & ") as double"
        S += vbCrLf & "x=-0.861136311594054"
        S += vbCrLf & "tempf_=" & f
        For I = 0 To n
            S += vbCrLf & "tempf2_=" & ret_(I)
            S += vbCrLf & "tempf2_*=tempf_"
            S += vbCrLf & "a_(" & I.ToString & ")=tempf2_*0.347854845137452"
        Next
        '
        S += vbCrLf & "x=0.861136311594054"
        S += vbCrLf & "tempf_=" & f
        For I = 0 To n
            S += vbCrLf & "tempf2_=" & ret_(I)
            S += vbCrLf & "tempf2_*=tempf_"
            S += vbCrLf & "a_(" & I.ToString & ")+=tempf2_*0.347854845137452"
        Next
        '
        S += vbCrLf & "x=-0.339981043584857"
        S += vbCrLf & "tempf_=" & f
        For I = 0 To n
            S += vbCrLf & "tempf2_=" & ret_(I)
            S += vbCrLf & "tempf2_*=tempf_"
            S += vbCrLf & "a_(" & I.ToString & ")+=tempf2_*0.652145154862546"
        Next
        '
        S += vbCrLf & "x=0.339981043584857"
        S += vbCrLf & "tempf_=" & f
        For I = 0 To n
            S += vbCrLf & "tempf2_=" & ret_(I)
            S += vbCrLf & "tempf2_*=tempf_"
            S += vbCrLf & "a_(" & I.ToString & ")+=tempf2_*0.652145154862546"
            ' After the last point, a_(I) is scaled by I + 0.5, which equals (2I+1)/2.
            S += vbCrLf & "a_(" & I.ToString & ")*=" & (I + 0.5).ToString
        Next
        '
        S += vbCrLf & "dim ret_ as string"
        For I = 0 To n
            S += vbCrLf & "ret_+=a_(" & I.ToString & ").tostring+"","""
        Next
        S += vbCrLf & "return ret_"
        S += vbCrLf & "end function"
        S = RunCode(S)
        If S = "" Then
            RichTextBox_math1.Text += vbCrLf & "运算出错"
            Exit Sub
        End If
        ' The trailing comma is removed before splitting, so D has n+1 entries.
        S = Mid(S, 1, S.Length - 1)
        Dim D() As String = S.Split(","c)
        Dim ret() As Double
        ReDim ret(n)
        Dim e(0) As Double
        Dim erro_2(n) As Double
        ' erro_2(j) collects the coefficient of x^j. Index 0 starts with ret(0), and each higher
        ' term adds e(j)*ret(I).
        ret(0) = CDbl(D(0))
        erro_2(0) = ret(0)
        '
        For I = 1 To n
            ret(I) = CDbl(D(I))
            '求I次Legendre多项式
            ReDim e(I)
            Legendre(I, e)
            For j = 0 To e.Length - 1
                erro_2(j) += e(j) * ret(I)
            Next
        Next
        '
        '求取函数表达式
        S = ""
        ' A nonzero erro_ becomes the threshold 0.1^erro_; for example, 6 gives 1e-6. With 0, only
        ' exact zero coefficients are dropped.
        If Math.Abs(erro_sq) > 0 Then
            erro_sq = 0.1 ^ erro_sq
        End If
        ' The polynomial is in the x used inside the generated code, on [-1,1]. Terms are written
        ' from degree n down.
        While n >= 0
            If Math.Abs(erro_2(n)) > erro_sq Then
                S += erro_2(n).ToString & "*x^" & n.ToString & "+"
            End If
            n -= 1
        End While
        If S = "" Then
            S = "0"
        Else
            ' These replacements tidy the text; for example, "2*x^2+-1*x^1+3*x^0+" becomes
            ' "2*x^2-1*x+3".
            S = S.Replace("*x^0", "")
            S = S.Replace("x^1+", "x+")
            S = S.Replace("+-", "-")
            If S.EndsWith("+") = True Then
                S = Mid(S, 1, S.Length - 1)
            End If
        End If
        I = SymIndex(name_)
        SymsMath(1, I) = S
        RichTextBox_math1.Text += vbCrLf & name_ & "=" & vbCrLf & """" & S & """"
    End Sub
    ''' <summary>
    ''' Takes the covariance of two same-shaped matrices with m rows, using the mean over all their
    ''' elements. The loops write products into x, and since arrays are references the caller's x
    ''' array changes too.
    ''' </summary>
    Private Function Cov(ByVal x(,) As Double, ByVal y(,) As Double, ByVal m As Integer) As Double
        Dim I As Integer
        Dim K As Integer
        Dim N As Integer
        ' N becomes the last column index and m the last row index.
        N = x.Length \ m - 1
        m -= 1
        Dim sum_x As Double = 0
        Dim sum_y As Double = 0
        '求X和Y的平均值
        For I = 0 To m
            For K = 0 To N
                sum_x += x(I, K)
                sum_y += y(I, K)
            Next
        Next
        ' Both sums are divided by the total element count, giving the means of x and y.
        sum_x /= x.Length
        sum_y /= x.Length
        '求分子,把XY都和其平均值之差
        For I = 0 To m
            For K = 0 To N
                x(I, K) = (x(I, K) - sum_x) * (y(I, K) - sum_y)
            Next
        Next
        '
        sum_x = 0
        For I = 0 To m
            For K = 0 To N
                sum_x += x(I, K)
            Next
        Next
        ' With more than 5 elements the divisor is the count minus 1, otherwise the count itself.
        ' For example, a 2 x 3 input is divided by 5.
        If x.Length > 5 Then
            m = x.Length - 1
        Else
            m = x.Length
        End If
        Cov = sum_x / m
    End Function
#End Region

    ''' <summary>
    ''' 在区域内搜索二元方程组的近似解
    ''' </summary>
    ''' <param name="f1"></param>
    ''' <remarks></remarks>
    Private Sub Searchxy(ByVal f1 As String, ByVal f2 As String, ByVal x1 As String, ByVal x2 As String, ByVal x1_0 As String, ByVal x2_0 As String, ByVal x1_end As String, ByVal x2_end As String, ByVal x1_h As String, ByVal x2_h As String, ByVal name_ As String)
        Dim I As Integer
        Dim Str As String
        ' The two unknown names must be non-empty and different, because both are declared as
        ' variables in the generated code.
        If x1 = x2 Or x1 = "" Or x2 = "" Then
            RichTextBox_math1.Text += vbCrLf & "未知数名称有问题,无法求解!"
            Exit Sub
        End If
        ' Each empty step defaults to one hundredth of its range, written as an expression in the
        ' generated code.
        If x1_h = "" Then
            x1_h = "(" & x1_end & "-" & x1_0 & ")/100"
        End If
        If x2_h = "" Then
            x2_h = "(" & x2_end & "-" & x2_0 & ")/100"
        End If
        '表达式1如果是名称则取之
        I = GetSymIndex(f1)
        If I > -1 Then
            f1 = SymsMath(1, I)
        End If
        '表达式2如果是名称则取之
        I = GetSymIndex(f2)
        ' f1 may be an expression or a symbol name, but f2 must name a stored symbol.
        If I = -1 Then
            RichTextBox_math1.Text += vbCrLf & "无法识别的函数句柄:" & f2
            Exit Sub
        End If
        f2 = SymsMath(1, I)
        '
        Str = "public function Main() as string"
        Str += vbCrLf & "dim temp as double"
        Str += vbCrLf & "dim temp2 as double"
        Str += vbCrLf & "dim retx as double=" & x1_0
        Str += vbCrLf & "dim rety as double=" & x2_0
        Str += vbCrLf & "dim minerro as double"
        Str += vbCrLf & "dim " & x1 & " as double"
        Str += vbCrLf & "dim " & x2 & " as double"
        Str += vbCrLf & "dim h1 as double=" & x1_h
        Str += vbCrLf & "dim h2 as double=" & x2_h
        Str += vbCrLf & "dim x1_0 as double=" & x1_0
        Str += vbCrLf & "dim x2_0 as double=" & x2_0
        Str += vbCrLf & "dim x1_end as double=" & x1_end
        Str += vbCrLf & "dim x2_end as double=" & x2_end
        ' A step whose sign differs from its range's direction, a zero step included, makes Main
        ' return "" and not enter the loops, so such a step cannot cause an endless loop.
        Str += vbCrLf & "if sign(x1_end-x1_0)<>sign(h1) or sign(x2_end-x2_0)<>sign(h2) then"
        Str += vbCrLf & "return """""
        Str += vbCrLf & "end if"
        Str += vbCrLf & x1 & "=" & "x1_0"
        Str += vbCrLf & x2 & "=" & "x2_0"
        Str += vbCrLf & "temp=" & f1
        Str += vbCrLf & "minerro=temp*temp"
        Str += vbCrLf & "temp=" & f2
        Str += vbCrLf & "minerro=minerro+temp*temp"
        Str += vbCrLf & "while " & x1 & "<x1_end"
        ' x2 is reset to its start value for each new x1, so every row of the grid is scanned.
        Str += vbCrLf & x2 & "=" & x2_0
        Str += vbCrLf & "while " & x2 & "<x2_end"
        Str += vbCrLf & "temp=" & f1
        Str += vbCrLf & "temp2=temp*temp"
        Str += vbCrLf & "temp=" & f2
        Str += vbCrLf & "temp2=temp2+temp*temp"
        Str += vbCrLf & "if temp2<minerro then"
        Str += vbCrLf & "minerro=temp2"
        Str += vbCrLf & "retx=" & x1
        Str += vbCrLf & "rety=" & x2
        Str += vbCrLf & "end if"
        Str += vbCrLf & x2 & "+=h2"
        Str += vbCrLf & "end while"
        Str += vbCrLf & x1 & "+=h1"
        Str += vbCrLf & "end while"
        ' The result is "x1 x2 error" separated by spaces.
        Str += vbCrLf & "dim ret as string=retx.tostring+"" ""+rety.tostring+"" ""+minerro.tostring"
        Str += vbCrLf & "return ret"
        Str += vbCrLf & "end function"
        ' An empty result, which Main itself returns when the step check fails, is reported as a
        ' failure.
        Str = RunCode(Str)
        If Str = "" Then
            RichTextBox_math1.Text += vbCrLf & "表达式计算失败！"
        Else
            ' The text result and the target name are passed to RunComment3 for storage.
            RunComment3(Str, name_)
        End If
    End Sub

End Class
