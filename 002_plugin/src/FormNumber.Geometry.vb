' Geometric calculations on named matrix variables. Each routine looks up its operands with
' GetMathIndex and reads them with GetK, as 1×3 points or as 1×4 planes (a, b, c, D) that satisfy
' a·x+b·y+c·z+D=0. It then computes a point, an angle in radians or a distance, and stores the
' result under name_ through MathIndex, m set to 1, SetK and 显示矩阵. On failure it stores nothing
' and instead jumps to labels at the end of the Sub, which append the message held in the first
' string parameter to RichTextBox_math1. Two menu handlers open web pages. Two BigNumberLog
' members take the base-10 or natural logarithm of a decimal string that may exceed the range of
' Double, and store the result as symbol text.
Imports System.Text.RegularExpressions

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

#Region "几何函数"
    Private Sub GeometryLine(ByVal par1 As String, ByVal par2 As String, ByVal par3 As String, ByVal par4 As String, ByVal IsType As Short, ByVal name_ As String)
        '几何直线------------par1和par2 表示第一条直线所经过的2个点的坐标,par3和par4 表示第二条直线所经过的2个点的坐标.
        '当isType为1是求交点,为2是求夹角,为3是求2直线的距离.par3和par4可以为空.
        '如果在合成中,此函数只能用于unit.
        Dim Unit(,), Unit1(,), Unit2(,), Unit3(,), F(,) As Double
        Dim Coef() As Double
        Dim i As Integer

        ReDim Unit(0, 0)
        ReDim Unit1(0, 0)
        ReDim Unit2(0, 0)
        ReDim Unit3(0, 0)
        i = GetMathIndex(par1)
        If i <> -1 Then
            Math1(i).GetK(Unit)
            ' Every operand must hold exactly three elements with m of 1. On a mismatch, the
            ' offending name is copied into par1 so that label 10001 can report it.
            If Unit.Length = 3 And Math1(i).m = 1 Then
                i = GetMathIndex(par2)
                If i = -1 Then
                    par1 = par2
                    GoTo 10001
                End If
                Math1(i).GetK(Unit1)
                If Unit1.Length <> 3 Or Math1(i).m <> 1 Then
                    par1 = par2
                    GoTo 10001
                End If

                If par3 IsNot Nothing Then
                    i = GetMathIndex(par3)
                    If i = -1 Then
                        par1 = par3
                        GoTo 10001
                    End If
                    Math1(i).GetK(Unit2)
                    If Unit2.Length <> 3 Or Math1(i).m <> 1 Then
                        par1 = par3
                        GoTo 10001
                    End If
                    If par4 IsNot Nothing Then
                        i = GetMathIndex(par4)
                        If i = -1 Then
                            par1 = par4
                            GoTo 10001
                        End If
                        Math1(i).GetK(Unit3)
                        If Unit3.Length <> 3 Or Math1(i).m <> 1 Then
                            par1 = par4
                            GoTo 10001
                        End If
                    Else
                        ReDim Unit3(0, 2)
                    End If
                Else
                    ' With only two operands, i still indexes par2, so Unit2 receives par2 while
                    ' Unit1 is zeroed. After the subtractions below, par1 and par2 act as the
                    ' directions of two lines through the origin; for example, IsType 2 then gives
                    ' the angle between par1 and par2 themselves.
                    ReDim Unit3(0, 2)
                    Unit1(0, 0) = 0
                    Unit1(0, 1) = 0
                    Unit1(0, 2) = 0
                    Math1(i).GetK(Unit2)
                End If
                If IsType = 1 Then
                    '求直线交点
                    For i = 0 To 2
                        ' Unit becomes d1 = P1 - P2 and Unit2 becomes d2 = P3 - P4. Setting P2 +
                        ' t·d1 equal to P4 + s·d2 gives t·d1 - s·d2 = P4 - P2. F is the augmented
                        ' 3×3 matrix of that system with the right side negated, which leaves its
                        ' rank unchanged.
                        Unit2(0, i) -= Unit3(0, i)
                        Unit(0, i) -= Unit1(0, i)
                    Next i
                    ReDim F(2, 2)
                    For i = 0 To 2
                        F(i, 0) = Unit(0, i)
                        F(i, 1) = -Unit2(0, i)
                        F(i, 2) = Unit1(0, i) - Unit3(0, i)
                    Next i
                    ' Rank 3 means the system is inconsistent, as for skew lines. Rank 1 means
                    ' both directions and the offset are parallel, so the lines coincide.
                    i = Math_Matrix_Rank(F, 10)
                    If i = 3 Then
                        par1 = "2直线没有交点"
                        GoTo 10000
                    ElseIf i = 1 Then
                        par1 = "2直线已经重合"
                        GoTo 10000
                    End If
                    ' Unit1 becomes the 3×2 coefficient matrix [d1, -d2] and Unit becomes the
                    ' right side P4 - P2.
                    ReDim Unit(2, 0)
                    ReDim Unit1(2, 1)
                    For i = 0 To 2
                        Unit1(i, 0) = F(i, 0)
                        Unit1(i, 1) = F(i, 1)
                        Unit(i, 0) = -F(i, 2)
                    Next i
                    ' Rank 2 with parallel d1 and d2 means two parallel, distinct lines.
                    If Math_Matrix_Rank(Unit1, 10) = 1 Then
                        par1 = "2直线没有交点"
                        GoTo 10000
                    End If

                    Math_Matrix_Pinv(Unit1, F)
                    Math_Matrix_Mul(F, Unit, 3, Unit1)
                    ReDim Unit(0, 2)
                    For i = 0 To 2
                        Unit(0, i) = Unit3(0, i) + Unit2(0, i) * Unit1(1, 0)
                    Next i
                ElseIf IsType = 2 Then
                    '求夹角
                    For i = 0 To 2
                        ' In one pass, Unit3 collects the products of d1 and d2, Unit the squares
                        ' of d1, and Unit2 the squares of d2. The next three lines sum each into
                        ' element 0, giving d1·d2, |d1|² and |d2|².
                        Unit2(0, i) -= Unit3(0, i)
                        Unit(0, i) -= Unit1(0, i)
                        Unit3(0, i) = Unit2(0, i) * Unit(0, i)
                        Unit(0, i) = Unit(0, i) * Unit(0, i)
                        Unit2(0, i) = Unit2(0, i) * Unit2(0, i)
                    Next i
                    Unit(0, 0) += Unit(0, 1) + Unit(0, 2)
                    Unit2(0, 0) += Unit2(0, 1) + Unit2(0, 2)
                    Unit3(0, 0) += Unit3(0, 1) + Unit3(0, 2)
                    If Unit(0, 0) = 0 Or Unit2(0, 0) = 0 Then
                        par1 = "提供的直线数据有问题.因为在夹角的运算中产生了0向量"
                        GoTo 10000
                    End If
                    ' Taking the absolute dot product keeps the angle between 0 and π/2 whatever
                    ' the order of the points. Example: d1=(1,0,0) and d2=(1,1,0) give 1/(1·√2) ≈
                    ' 0.7071, and Acos gives ≈ 0.7854.
                    Unit1(0, 0) = Math.Abs(Unit3(0, 0)) / (Math.Sqrt(Unit(0, 0)) * Math.Sqrt(Unit2(0, 0)))
                    ReDim Unit(0, 0)
                    Unit(0, 0) = Math.Acos(Unit1(0, 0))

                ElseIf IsType = 3 Then
                    '求距离
                    For i = 0 To 2
                        Unit2(0, i) -= Unit3(0, i)
                        Unit(0, i) -= Unit1(0, i)
                    Next i
                    ' A zero direction means a line's two points coincide. That would make F(1,1)
                    ' or F(0,0) below zero.
                    If Unit2(0, 0) = 0 And Unit2(0, 1) = 0 And Unit2(0, 2) = 0 Then
                        par1 = "提供的直线坐标数据有误."
                        GoTo 10000
                    End If
                    If Unit(0, 0) = 0 And Unit(0, 1) = 0 And Unit(0, 2) = 0 Then
                        par1 = "提供的直线坐标数据有误."
                        GoTo 10000
                    End If
                    ' The closest points are P2 + a·d1 and P4 + b·d2. Setting the derivative of
                    ' their squared distance to zero, once against d1 and once against d2, gives
                    ' two equations. Each row of F is one equation in the form coefficient of a,
                    ' coefficient of b, constant, summing to 0.
                    ReDim F(1, 2)
                    For i = 0 To 2
                        F(0, 0) -= Unit(0, i) * Unit(0, i)
                        F(0, 1) += Unit(0, i) * Unit2(0, i)
                        F(0, 2) += Unit(0, i) * (Unit3(0, i) - Unit1(0, i))
                        F(1, 0) -= Unit2(0, i) * Unit(0, i)
                        F(1, 1) += Unit2(0, i) * Unit2(0, i)
                        F(1, 2) += Unit2(0, i) * (Unit3(0, i) - Unit1(0, i))
                    Next i
                    ReDim Coef(1)
                    ' Cross-multiplying the rows eliminates a and gives b = Coef(1)/Coef(0).
                    ' Coef(0) equals (d1·d2)² - |d1|²|d2|², which is zero exactly when the
                    ' directions are parallel; in exact arithmetic Coef(1) is then zero as well.
                    Coef(0) = F(0, 1) * F(1, 0) - F(1, 1) * F(0, 0)
                    Coef(1) = F(1, 2) * F(0, 0) - F(0, 2) * F(1, 0)
                    If Coef(0) = 0 And Coef(1) = 0 Then
                        F(0, 0) = Unit2(0, 0) * Unit2(0, 0) + Unit2(0, 1) * Unit2(0, 1) + Unit2(0, 2) * Unit2(0, 2)
                        F(0, 1) = (Unit3(0, 0) - Unit1(0, 0)) * Unit2(0, 0) + (Unit3(0, 1) - Unit1(0, 1)) * Unit2(0, 1) + (Unit3(0, 2) - Unit1(0, 2)) * Unit2(0, 2)
                        If F(0, 0) <> 0 Then
                            Coef(0) = F(0, 1) / F(0, 0)
                            F(0, 0) = 0
                            For i = 0 To 2
                                Unit3(0, i) = Unit3(0, i) - Unit2(0, i) * Coef(0)
                                F(0, 0) += (Unit1(0, i) - Unit3(0, i)) ^ 2.0#
                            Next i
                        End If
                    Else
                        If Coef(0) <> 0 Then
                            Coef(1) /= Coef(0)
                        End If
                        ' a follows by substituting b back into the first row. F(0,0) is -|d1|²,
                        ' which is nonzero after the zero-direction check above.
                        If F(0, 0) <> 0 Then
                            Coef(0) = (-F(0, 2) - F(0, 1) * Coef(1)) / F(0, 0)
                        ElseIf F(1, 0) <> 0 Then
                            Coef(0) = (-F(1, 2) - F(1, 1) * Coef(1)) / F(0, 0)
                        End If
                        F(0, 0) = 0
                        ' Unit and Unit2 become the two closest points, and F(0,0) their squared
                        ' distance. Example: P1=(1,0,0), P2=(0,0,0), P3=(0,1,1), P4=(0,0,1) give
                        ' a=b=0, closest points (0,0,0) and (0,0,1), and distance 1.
                        For i = 0 To 2
                            Unit(0, i) = Unit1(0, i) + Unit(0, i) * Coef(0)
                            Unit2(0, i) = Unit3(0, i) + Unit2(0, i) * Coef(1)
                            F(0, 0) += (Unit(0, i) - Unit2(0, i)) ^ 2.0#
                        Next i
                    End If
                    ReDim Unit(0, 0)
                    Unit(0, 0) = Math.Sqrt(F(0, 0))
                End If
                '写入结果
                i = MathIndex(name_)
                Math1(i).m = 1
                Math1(i).SetK(Unit)
                显示矩阵(Unit, 1, i)
                Exit Sub
            End If
        End If
10001:  par1 = "错误的变量:" + par1
10000:  RichTextBox_math1.Text += vbCrLf + par1
    End Sub
    ''' <summary>
    ''' The line runs through point1 (P1) and point2 (P2); Unit becomes the direction d = P1 - P2
    ''' and Unit1 keeps P2. With IsTyep 3, the line is intersected with a surface equation f in x, y
    ''' and z. Otherwise f names a 1×4 plane: IsTyep 1 gives the angle between the line and the
    ''' plane in radians, and any other value gives their intersection point.
    ''' </summary>
    Private Sub GeometryLineInterFace(ByVal point1 As String, ByVal point2 As String, ByVal f As String, ByVal IsTyep As Short, ByVal name_ As String)
        Dim Unit(,), Unit1(,), Unit2(,) As Double
        Dim Strs() As String
        Dim Strs1(), Strs2() As Double
        Dim i As Integer

        ReDim Unit(0, 0)
        ReDim Unit1(0, 0)
        ReDim Unit2(0, 0)
        i = GetMathIndex(point1)
        If i <> -1 Then
            Math1(i).GetK(Unit)
            If Unit.Length <> 3 Or Math1(i).m <> 1 Then
                point1 += " 变量的维数必须是1*3的."
                GoTo 10000
            End If
            i = GetMathIndex(point2)
            If i = -1 Then
                point1 = point2
                GoTo 10001
            End If
            Math1(i).GetK(Unit1)
            If Unit1.Length <> 3 Or Math1(i).m <> 1 Then
                point1 = point2 + " 变量的维数必须是1*3的."
                GoTo 10000
            End If
            ' Equal points would give a zero direction, making the line degenerate.
            If Unit(0, 0) = Unit1(0, 0) And Unit(0, 1) = Unit1(0, 1) And Unit(0, 2) = Unit1(0, 2) Then
                point1 = "提供的坐标数据不能构成一条直线"
                GoTo 10000
            End If
            Unit(0, 0) -= Unit1(0, 0)
            Unit(0, 1) -= Unit1(0, 1)
            Unit(0, 2) -= Unit1(0, 2)

            ' The line's parametric form is substituted into f, with x serving as the parameter. x
            ' must be replaced first, because the y and z replacements introduce new x's that must
            ' survive. Example: P2=(1,2,3) and d=(2,0,-1) turn x into (1+2*x), y into (2) and z
            ' into (3-1*x).
            If IsTyep = 3 Then
                ' If f names a stored symbol, that symbol's expression string is used instead.
                i = GetSymIndex(f)
                If i > -1 Then
                    f = SymsMath(1, i)
                End If
                f = f.ToLower
                point1 = "(" + Unit1(0, 0).ToString
                If Unit(0, 0) < 0 Then
                    point1 += Unit(0, 0).ToString() + "*x"
                ElseIf Unit(0, 0) > 0 Then
                    point1 += "+" + Unit(0, 0).ToString() + "*x"
                End If
                point1 += ")"
                f = RegReplace(f, "\bx\b", point1)

                point1 = "(" + Unit1(0, 1).ToString
                If Unit(0, 1) < 0 Then
                    point1 += Unit(0, 1).ToString() + "*x"
                ElseIf Unit(0, 1) > 0 Then
                    point1 += "+" + Unit(0, 1).ToString() + "*x"
                End If
                point1 += ")"
                f = RegReplace(f, "\by\b", point1)

                point1 = "(" + Unit1(0, 2).ToString
                If Unit(0, 2) < 0 Then
                    point1 += Unit(0, 2).ToString() + "*x"
                ElseIf Unit(0, 2) > 0 Then
                    point1 += "+" + Unit(0, 2).ToString() + "*x"
                End If
                point1 += ")"
                f = RegReplace(f, "\bz\b", point1)

                ' Aitken_Call and Root_Call receive the same equation and the same settings. An
                ' empty Aitken result is treated as a failure.
                point1 = Aitken_Call(f, "x", "1.728", "0.0001", "2000")

                If point1 = "" Then
                    point1 = "请注意你的曲面方程是否有问题."
                    GoTo 10000
                End If
                point2 = Root_Call(f, "x", "1.728", "0.0001", "2000")
                ReDim Unit2(1, 2)
                ReDim Strs1(1)
                ReDim Strs2(1)
                ' Each result is split on spaces. The first token is taken as the parameter, and
                ' the second tokens are compared by magnitude: the parameter comes from whichever
                ' call has the smaller one. The tokens become Doubles by implicit conversion when
                ' assigned.
                Strs = point1.Split(" "c)
                Strs1(0) = Strs(0)
                Strs1(1) = Strs(1)
                Strs = point2.Split(" "c)
                Strs2(0) = Strs(0)
                Strs2(1) = Strs(1)
                If Math.Abs(Strs2(1)) < Math.Abs(Strs1(1)) Then
                    Strs1(0) = Strs2(0)
                End If
                ReDim Unit2(0, 2)
                ' The chosen parameter t gives the point P2 + t·(P1 - P2).
                Unit2(0, 0) = Unit(0, 0) * Strs1(0) + Unit1(0, 0)
                Unit2(0, 1) = Unit(0, 1) * Strs1(0) + Unit1(0, 1)
                Unit2(0, 2) = Unit(0, 2) * Strs1(0) + Unit1(0, 2)

            Else
                i = GetMathIndex(f)
                If i = -1 Then
                    point1 = f
                    GoTo 10001
                End If
                Math1(i).GetK(Unit2)
                ' The plane must be a single row of four values, and its normal (a, b, c) must not
                ' be zero.
                If Unit2.Length <> 4 Or Math1(i).m <> 1 Then
                    point1 = f + " 变量的维数必须是1*4的."
                    GoTo 10000
                End If
                If Unit2(0, 0) = 0 And Unit2(0, 1) = 0 And Unit2(0, 2) = 0 Then
                    point1 = f + ":里面的参数数据无法构成一个平面."
                    GoTo 10000
                End If
                If IsTyep = 1 Then
                    '求直线和面的夹角
                    For i = 0 To 2
                        ' The sine of the angle between line and plane is |n·d|/(|n||d|). This
                        ' loop forms n·d, |n|² and |d|² in element 0 of Unit1, Unit2 and Unit.
                        ' Example: n=(0,0,1) and d=(1,0,1) give 1/√2, and Asin gives ≈ 0.7854
                        ' radians.
                        Unit1(0, i) = Unit2(0, i) * Unit(0, i)
                        Unit2(0, i) = Unit2(0, i) * Unit2(0, i)
                        Unit(0, i) = Unit(0, i) * Unit(0, i)
                    Next i
                    Unit1(0, 0) += Unit1(0, 1) + Unit1(0, 2)
                    Unit(0, 0) += Unit(0, 1) + Unit(0, 2)
                    Unit2(0, 0) += Unit2(0, 1) + Unit2(0, 2)
                    If Unit2(0, 0) = 0 Then
                        point1 = "提供平面的法向量是错误的.请重新提供."
                        GoTo 10000
                    End If
                    Unit1(0, 0) = Math.Abs(Unit1(0, 0)) / (Math.Sqrt(Unit2(0, 0)) * Math.Sqrt(Unit(0, 0)))
                    ReDim Unit2(0, 0)
                    Unit2(0, 0) = Math.Asin(Unit1(0, 0))
                Else
                    '求直线和面的交点
                    ReDim Strs2(1)
                    ' ReDim has zeroed Strs2, so the sums start at 0. Strs2(1) becomes n·P2 + D
                    ' and Strs2(0) becomes n·d, and solving n·(P2 + t·d) + D = 0 gives t =
                    ' -Strs2(1)/Strs2(0). Example: plane (0,0,1,-1) with P1=(0,0,2) and P2=(0,0,0)
                    ' gives -1 and 2, so t=0.5 and the point is (0,0,1).
                    For i = 0 To 2
                        Strs2(1) += Unit2(0, i) * Unit1(0, i)
                        Strs2(0) += Unit2(0, i) * Unit(0, i)
                    Next i
                    Strs2(1) += Unit2(0, 3)
                    ' n·d = 0 means the line is parallel to the plane. Whether P2 satisfies the
                    ' plane equation then decides between lying in the plane and missing it.
                    If Strs2(0) = 0 Then
                        Strs2(0) = Unit2(0, 0) * Unit1(0, 0) + Unit2(0, 1) * Unit1(0, 1) + Unit2(0, 2) * Unit1(0, 2) + Unit2(0, 3)
                        If Strs2(0) = 0 Then
                            point1 = "直线在平面内,因此有无数交点"
                            GoTo 10000
                        Else
                            point1 = "直线平行于平面,但直线不在平面内.因此直线与平面没有交点."
                            GoTo 10000
                        End If
                    End If
                    Strs2(0) = -Strs2(1) / Strs2(0)
                    ReDim Unit2(0, 2)
                    Unit2(0, 0) = Unit1(0, 0) + Unit(0, 0) * Strs2(0)
                    Unit2(0, 1) = Unit1(0, 1) + Unit(0, 1) * Strs2(0)
                    Unit2(0, 2) = Unit1(0, 2) + Unit(0, 2) * Strs2(0)
                End If
            End If
            ' On success the 1×3 point or the 1×1 angle is stored under name_ and displayed. Exit
            ' Sub keeps the error labels from running.
            i = MathIndex(name_)
            Math1(i).m = 1
            Math1(i).SetK(Unit2)
            显示矩阵(Unit2, 1, i)
            Exit Sub
        End If
10001:  point1 = "错误的变量:" + point1
10000:  RichTextBox_math1.Text += vbCrLf + point1
    End Sub


    ''' <summary>
    ''' Stores the shortest distance from point_ as a 1×1 value under name_. When line2 is Nothing,
    ''' the distance is to the 1×4 plane line1; otherwise it is to the line through line1 and line2.
    ''' </summary>
    Private Sub GeomertyPoint(ByVal point_ As String, ByVal line1 As String, ByVal line2 As String, ByVal name_ As String)
        Dim Unit(,) As Double
        Dim Unit1(,), Unit2(,) As Double
        Dim i As Integer
        Dim strs() As Double

        '点到直线或平面的最短距离
        ReDim Unit(0, 0)
        ReDim Unit1(0, 0)
        ReDim Unit2(0, 0)
        i = GetMathIndex(point_)
        If i <> -1 Then
            Math1(i).GetK(Unit)
            If Unit.Length <> 3 Or Math1(i).m <> 1 Then
                GoTo 10001
            End If
            i = GetMathIndex(line1)
            If i = -1 Then
                point_ = line1
                GoTo 10001
            End If
            Math1(i).GetK(Unit1)
            ReDim strs(1)
            If line2 Is Nothing Then
                If Unit1.Length <> 4 Or Math1(i).m <> 1 Then
                    point_ = line1
                    GoTo 10001
                End If
                If Unit1(0, 0) = 0 And Unit1(0, 1) = 0 And Unit1(0, 2) = 0 Then
                    point_ = line1 + ":此参数的数据无法构成一个平面"
                    GoTo 10002
                End If
                ' If the point satisfies the plane equation, the jump to 10000 skips the square
                ' root and stores strs(1), which is 0.
                strs(1) = Unit1(0, 0) * Unit(0, 0) + Unit1(0, 1) * Unit(0, 1) + Unit1(0, 2) * Unit(0, 2) + Unit1(0, 3)
                If strs(1) = 0 Then GoTo 10000
                ' strs(0) becomes (n·P + D)/|n|². Unit is then the vector along n from the plane
                ' to P, and its squared length is (n·P + D)²/|n|², so the square root below gives
                ' |n·P + D|/|n|. Example: plane (0,0,2,-2) and P=(0,0,3) give 4/4 = 1,
                ' Unit=(0,0,2) and distance 2.
                strs(0) = 0
                strs(1) = 0
                For i = 0 To 2
                    strs(0) += Unit(0, i) * Unit1(0, i)
                    strs(1) += Unit1(0, i) * Unit1(0, i)
                Next i
                strs(0) += Unit1(0, 3)
                strs(0) /= strs(1)
                strs(1) = 0
                For i = 0 To 2
                    Unit(0, i) = Unit1(0, i) * strs(0)
                    strs(1) += Unit(0, i) * Unit(0, i)
                Next i
            Else
                '指定2个点的距离
                If Unit1.Length <> 3 Or Math1(i).m <> 1 Then
                    point_ = line1
                    GoTo 10001
                End If
                i = GetMathIndex(line2)
                If i = -1 Then
                    point_ = line2
                    GoTo 10001
                Else
                    Math1(i).GetK(Unit2)
                    If Math1(i).m <> 1 Or Unit2.Length <> 3 Then
                        point_ = line2
                        GoTo 10001
                    Else
                        ' Unit1 becomes the direction d = A - B of the line through line1 (A) and
                        ' line2 (B).
                        Unit1(0, 0) -= Unit2(0, 0)
                        Unit1(0, 1) -= Unit2(0, 1)
                        Unit1(0, 2) -= Unit2(0, 2)
                        If Unit1(0, 0) = 0 And Unit1(0, 1) = 0 And Unit1(0, 2) = 0 Then
                            point_ = "提供的直线坐标无法构成一条直线,因为2个坐标一样了,只能构成点."
                            GoTo 10002
                        End If
                        ' strs was zeroed by the ReDim above, so strs(0) starts at 0. With t = -(B
                        ' - P)·d/|d|², B + t·d is the foot of the perpendicular from P, and
                        ' strs(1) ends as the squared distance to it. Example: A=(1,0,0),
                        ' B=(0,0,0), P=(2,3,0) give t=2, foot (2,0,0) and distance 3.
                        For i = 0 To 2
                            strs(0) += (Unit2(0, i) - Unit(0, i)) * Unit1(0, i)
                            strs(1) += Unit1(0, i) * Unit1(0, i)
                        Next i
                        If strs(1) = 0 Then GoTo 10000
                        strs(0) = -strs(0) / strs(1)
                        strs(1) = 0
                        For i = 0 To 2
                            Unit2(0, i) += Unit1(0, i) * strs(0)
                            strs(1) += (Unit2(0, i) - Unit(0, i)) ^ 2.0#
                        Next i
                    End If
                End If
            End If
            strs(1) = Math.Sqrt(strs(1))
10000:      ReDim Unit(0, 0)
            Unit(0, 0) = strs(1)
            i = MathIndex(name_)
            Math1(i).m = 1
            Math1(i).SetK(Unit)
            显示矩阵(Unit, 1, i)
            Exit Sub
        End If
10001:  point_ = "错误的矩阵变量:" + point_
10002:  RichTextBox_math1.Text += vbCrLf + point_
    End Sub

#End Region

    ''' <summary>
    ''' Opens an online math site in the default browser. A Win32Exception from Process.Start is
    ''' caught and ignored, so the item then does nothing.
    ''' </summary>
    Private Sub 数的帝国ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 数的帝国ToolStripMenuItem.Click
        Try : Process.Start("http://zh.numberempire.com/") : Catch ex As ComponentModel.Win32Exception : End Try ' Mono opens no browser here

    End Sub

    ''' <summary>
    ''' Opens an online integral page with an expression preset in its query. A Win32Exception is
    ''' ignored the same way.
    ''' </summary>
    Private Sub WolframToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WolframToolStripMenuItem.Click
        Try : Process.Start("http://integrals.wolfram.com/index.jsp?expr=x%5E2*sin%28x%29*cos%28x%29*exp%28x%29&random=false") : Catch ex As ComponentModel.Win32Exception : End Try ' Mono opens no browser here

    End Sub
    ''' <summary>
    ''' 小数的自然对数运算.
    ''' 理论上,大数的log和ln运算可能超出double的范围.因此可以计算大数的对数
    ''' 可处理的范围是10^(+无穷大) 到 10^(-10^16)
    ''' </summary>
    ''' <param name="str1">小数点字符串,仅可以包含数字,"-",".". 第一位数不能是0</param>
    ''' <param name="name_">计算完的数据放在那里去</param>
    ''' <param name="IsLog">为True时计算自然对数,否则计算以10为底的对数</param>
    Public Sub BigNumberLog(ByVal str1 As String, ByVal name_ As String, ByVal IsLog As Boolean)
        Dim index As String

        ' If str1 names a stored symbol, that symbol's string is used as the number. A non-empty
        ' result is written to the symbol slot that SymIndex gives for name_ and echoed in quotes;
        ' an empty result prints 数据有误 instead.
        index = GetSymIndex(str1)
        If index <> -1 Then str1 = SymsMath(1, index)

        str1 = BigNumberLog(str1, IsLog)

        If str1 = "" Then
            str1 = "数据有误"
        Else
            index = SymIndex(name_)
            SymsMath(1, index) = str1
            str1 = name_ + " =" + vbCrLf + """" + str1 + """"
        End If

        RichTextBox_math1.Text += vbCrLf + str1
        ' Puts the caret after the newest output.
        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
    End Sub
    ''' <summary>
    ''' 小数的自然对数运算.
    ''' 理论上,大数的log和ln运算可能超出double的范围.因此可以计算大数的对数
    ''' 可处理的范围是10^(+无穷大) 到 10^(-10^16)
    ''' </summary>
    ''' <param name="str1">小数点字符串,仅可以包含数字,"-",".". 第一位数不能是0</param>
    ''' <param name="IsLog">为True时计算自然对数,否则计算以10为底的对数</param>
    Public Function BigNumberLog(ByVal str1 As String, ByVal IsLog As Boolean) As String
        Dim index As String, str2 As String, count As Integer
        Dim ret As Double
        Dim reg As Regex

        ' Splits at the first '.' into integer digits str1 and fraction digits str2; the 1-based
        ' Mid call skips the dot. A dot in the first or last position returns empty. With no dot,
        ' the fraction becomes "0".
        index = str1.IndexOf(".")
        If index = 0 Or index = str1.Length - 1 Then
            Return ""
        End If
        If index = -1 Then
            str2 = "0"
        Else
            str2 = Mid(str1, index + 2, str1.Length - index - 1)
            str1 = Mid(str1, 1, index)
        End If

        ' Leading zeros of the integer part and trailing zeros of the fraction are stripped, but
        ' one character always stays, so "000.500" becomes "0" and "5".
        index = str1.Length
        '过滤掉前面的0
        Do While index > 1
            If str1.StartsWith("0") Then
                index -= 1
                str1 = Mid(str1, 2, index)
            Else
                Exit Do
            End If
        Loop
        index = str2.Length
        '过滤掉小数后面的0
        Do While index > 1
            If str2.EndsWith("0") Then
                index -= 1
                str2 = Mid(str2, 1, index)
            Else
                Exit Do
            End If
        Loop

        ' Both parts must consist only of digits. Anything else, including a second dot left in
        ' str2, returns empty.
        reg = New Regex("\d+")
        If reg.IsMatch(str1) = False Or reg.IsMatch(str2) = False Then
            Return ""
        End If
        If reg.Match(str1).Value <> str1 Or reg.Match(str2).Value <> str2 Then
            Return ""
        End If


        index = str1.Length

        ' Three cases. Under 16 integer digits with either more than 4 integer digits or a
        ' fraction under 9 digits, the number parses directly as a Double. A short integer part
        ' with a long fraction is rescaled. An integer part of 16 or more digits is rescaled the
        ' other way.
        If index < 16 Then
            If str1.Length > 4 Or str2.Length < 9 Then
                str1 = str1 + "." + str2
                ret = CDbl(str1)
                ' Zero has no logarithm, so it returns empty.
                If ret = 0 Then
                    Return ""
                Else
                    ret = Math.Log10(ret)
                End If
            Else
                ' The decimal point moves right until only 8 fraction digits remain, and ret
                ' records the matching power of ten, 8 - count. Example: 0.000000000123 has 12
                ' fraction digits, giving str1 "00000", str2 "00000123" and ret -4. After
                ' stripping, log10(0.00000123) ≈ -5.91, so the total is about -9.91, the log10 of
                ' 1.23e-10.
                count = str2.Length
                str1 += Mid(str2, 1, count - 8)
                str2 = Mid(str2, count - 7, 8)
                ret = 8 - count
                index = str1.Length
                '过滤掉前面的0
                Do While index > 1
                    If str1.StartsWith("0") Then
                        index -= 1
                        str1 = Mid(str1, 2, index)
                    Else
                        Exit Do
                    End If
                Loop
                index = str1.Length
                ' If the shifted integer part has more than 9 digits, all but its first 8 move
                ' back into the fraction, and ret rises by the number of digits moved.
                If index > 9 Then
                    count = index - 8
                    str2 = Mid(str1, 9, count) + str2
                    str1 = Mid(str1, 1, 8)
                    ret += count
                End If
                str1 += "." + str2
                ret += Math.Log10(CDbl(str1))
            End If
        Else
            ' Only the first 9 integer digits stay before the point, and the number of remaining
            ' digits is added as a power of ten. Example: a 20-digit integer starting 123456789
            ' becomes 123456789.01… with index 11, giving about 8.09 + 11 = 19.09.
            index = str1.Length

            str2 = Mid(str1, 10, str1.Length - 9) + str2
            str1 = Mid(str1, 1, 9) + "." + str2
            index -= 9

            ret = Math.Log10(CDbl(str1)) + index
        End If
        ' When IsLog is True, ln x is obtained as log10 x · ln 10. Otherwise the base-10 value is
        ' returned as text.
        If IsLog Then ret *= 2.30258509299405    'Math.Log(10)
        Return ret.ToString
    End Function
End Class
