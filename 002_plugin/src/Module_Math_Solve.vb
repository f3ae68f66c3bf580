''' <summary>
''' Numerical routines on 2-D Double arrays: dense, banded, tridiagonal and skyline linear solvers,
''' a two-phase simplex for linear programs, polynomial arithmetic, factoring and real-root
''' counting, least-squares and interpolation fits, discrete and fast Fourier transforms, and
''' orthogonal-polynomial generation. Polynomials travel as 1*n arrays with the highest power first.
''' Public functions report failure through their return value (False, 0, 2, Nothing or "") and do
''' not throw on the checked cases. Private helpers carry the shared work: GaussSolve backs the
''' dense solvers and the polynomial fit, Simplex and Pivot drive both phases of the linear program,
''' and PolyDiv, PolyTrim, PolyScale and PolyDer feed the GCD, factoring and Sturm routines.
''' Math_Matrix_Sove2 and Math_Matrix_Sparse_var_bandwidth write into arrays the caller passed,
''' because arrays share storage even when passed ByVal.
''' </summary>
Module Module_Math_Solve
    '高斯消元法(列主元)求解A*X=B,A必须是非奇异方阵
    Function Math_Matrix_Gauss(ByVal A(,) As Double, ByVal A_m As Integer, ByVal B(,) As Double, ByVal B_m As Integer, ByRef X(,) As Double) As Boolean
        ' A_m is the row count of A and B_m that of B; True makes GaussSolve reject a non-square
        ' or numerically singular A.
        Return GaussSolve(A, A_m, B, B_m, X, True)
    End Function
    '克莱姆法则求解A*X=B,A为m阶方阵,B为m*1
    Function Math_Matrix_Cramer(ByVal A(,) As Double, ByVal B(,) As Double, ByVal m As Integer, ByRef X(,) As Double) As Boolean
        Return Cramer_(A, B, m, X, False)
    End Function
    '克莱姆法则,行列式用全选主元法求
    Function Math_Matrix_Cramer2(ByVal A(,) As Double, ByVal B(,) As Double, ByVal m As Integer, ByRef X(,) As Double) As Boolean
        Return Cramer_(A, B, m, X, True)
    End Function
    '一般线性方程组A*X=B(A为m行,可以不是方阵或奇异),自由未知数取0;方程组矛盾时返回False
    Function Math_Matrix_Cramer22(ByVal A(,) As Double, ByVal B(,) As Double, ByVal m As Integer, ByRef X(,) As Double) As Boolean
        ' General mode of GaussSolve: rectangular or rank-deficient A is accepted, unknowns
        ' without a pivot keep the 0 that ReDim gives them, and the row count of B is read from B
        ' itself.
        Return GaussSolve(A, m, B, B.GetLength(0), X, False)
    End Function
    ''' <summary>
    ''' Each unknown X(j) is det(A with column j replaced by B)/det(A); IsDet2 picks the determinant
    ''' routine for both. Example: A={{2,1},{1,3}}, B={5,10} gives d=5, X(0)=(5*3-1*10)/5=1,
    ''' X(1)=(2*10-5*1)/5=3.
    ''' </summary>
    Private Function Cramer_(ByVal A(,) As Double, ByVal B(,) As Double, ByVal m As Integer, ByRef X(,) As Double, ByVal IsDet2 As Boolean) As Boolean
        If A.Length <> m * m OrElse B.Length <> m Then Return False
        Dim i, j As Integer, T(,) As Double = A.Clone
        Dim d As Double = If(IsDet2, Math_Matrix_Det2(T, m), Math_Matrix_Det(T, m))
        ' Only an exact zero determinant is rejected; a tiny nonzero one still divides.
        If d = 0 Then Return False
        ReDim X(m - 1, 0)
        For j = 0 To m - 1
            ' A fresh copy per column keeps the column replaced on the previous pass out of this
            ' determinant.
            T = A.Clone
            For i = 0 To m - 1 : T(i, j) = B(i, 0) : Next
            X(j, 0) = If(IsDet2, Math_Matrix_Det2(T, m), Math_Matrix_Det(T, m)) / d
        Next
        Return True
    End Function
    '高斯-约当消元(列主元):A为m行n列,B为m行k列,X为n行k列.IsSquare为True时A必须是非奇异方阵
    Private Function GaussSolve(ByVal A(,) As Double, ByVal m As Integer, ByVal B(,) As Double, ByVal B_m As Integer, ByRef X(,) As Double, ByVal IsSquare As Boolean) As Boolean
        ' n and k are the column counts of A and B derived from total length; r counts pivots
        ' found and is the rank after the loop.
        Dim n As Integer = A.Length \ m, k As Integer = B.Length \ B_m, r As Integer = 0, i, j, c, p As Integer, t, e As Double
        If B_m <> m OrElse (IsSquare AndAlso n <> m) Then Return False
        Dim G(m - 1, n + k - 1) As Double, col(m - 1) As Integer
        For i = 0 To m - 1
            For j = 0 To n + k - 1
                G(i, j) = If(j < n, A(i, j), B(i, j - n))
                If j < n Then e = Math.Max(e, Math.Abs(A(i, j)))
            Next
        Next
        ' The pivot tolerance is relative to the largest entry of A: with max|A|=1000, entries up
        ' to 1e-9 count as zero. An all-zero A gives tolerance 0.
        e *= 0.000000000001
        For j = 0 To n - 1
            If r = m Then Exit For
            ' The row at or below r with the largest magnitude in column j becomes the pivot row.
            p = r
            For i = r + 1 To m - 1
                If Math.Abs(G(i, j)) > Math.Abs(G(p, j)) Then p = i
            Next
            ' No usable pivot: in square mode A is singular; otherwise column j is a free unknown,
            ' skipped without advancing r.
            If Math.Abs(G(p, j)) <= e Then
                If IsSquare Then Return False
                Continue For
            End If
            ' The swap spans all n+k columns so the right-hand side moves with its equation.
            For c = 0 To n + k - 1
                t = G(p, c) : G(p, c) = G(r, c) : G(r, c) = t
            Next
            ' Rows above r are cleared too; earlier columns are already eliminated, so each update
            ' starts at j.
            For i = 0 To m - 1
                If i <> r Then
                    t = G(i, j) / G(r, j)
                    For c = j To n + k - 1 : G(i, c) -= t * G(r, c) : Next
                End If
            Next
            ' col maps pivot row r to its unknown, since skipped free columns make row and column
            ' indices differ.
            col(r) = j : r += 1
        Next
        '余下的方程必须是0=0,否则方程组无解
        For i = r To m - 1
            For c = n To n + k - 1
                ' Right sides of the leftover rows are judged against 100*e, looser than the pivot
                ' test.
                If Math.Abs(G(i, c)) > e * 100 Then Return False
            Next
        Next
        ' ReDim zeroes X, so free unknowns stay 0.
        ReDim X(n - 1, k - 1)
        For i = 0 To r - 1
            For c = 0 To k - 1 : X(col(i), c) = G(i, n + c) / G(i, col(i)) : Next
        Next
        Return True
    End Function
    '求解A*X=b(A为A_m行,列数不少于行数),全选主元消元;自由未知数取1,不相容时返回False
    Function Math_Matrix_Sove2(ByVal A(,) As Double, ByVal b(,) As Double, ByVal A_m As Integer, ByVal B_m As Integer, ByRef X(,) As Double) As Boolean
        ' b must be one column with one value per row of A.
        If A_m <> B_m Or B_m <> b.Length Then
            Return False
        End If
        Dim n As Integer = A.Length \ A_m
        If n < A_m Then
            Return False
        End If
        ' From here n and A_m are the last column and row indices, not counts.
        n -= 1
        A_m -= 1
        Dim i As Integer
        Dim Indez_i As Integer
        Dim Index_j As Integer
        Dim temp_i As Integer
        Dim temp_j As Integer
        Dim max As Double
        Dim temp As Double
        Dim Index(n) As Integer
        ReDim X(n, 0)
        For i = 0 To n
            Index(i) = i
        Next
        ' Each step searches the whole remaining submatrix for the largest magnitude and moves it
        ' to (i,i) with one row swap and one column swap.
        For i = 0 To A_m
            max = 0
            For temp_i = i To A_m
                For temp_j = i To n
                    temp = Math.Abs(A(temp_i, temp_j))
                    If temp > max Then
                        max = temp
                        Index_j = temp_j
                        Indez_i = temp_i
                    End If
                Next
            Next
            ' A zero maximum means the rest is all zero; elimination stops and back substitution
            ' handles those rows.
            If max > 0 Then
                If Indez_i > i Then
                    For temp_j = i To n
                        temp = A(i, temp_j)
                        A(i, temp_j) = A(Indez_i, temp_j)
                        A(Indez_i, temp_j) = temp
                    Next
                    temp = b(i, 0)
                    b(i, 0) = b(Indez_i, 0)
                    b(Indez_i, 0) = temp
                End If
                ' A column swap reorders unknowns, so Index(i) is swapped to name the original
                ' unknown now in column i.
                If Index_j > i Then
                    temp_i = Index(i)
                    Index(i) = Index(Index_j)
                    Index(Index_j) = temp_i
                    For temp_i = 0 To A_m
                        temp = A(temp_i, i)
                        A(temp_i, i) = A(temp_i, Index_j)
                        A(temp_i, Index_j) = temp
                    Next
                End If
                ' Rows below are rescaled, not just subtracted: row_t becomes
                ' row_t*(A(i,i)/A(t,i)) - row_i, which zeros column i (left unwritten, as the
                ' inner loop starts past i) and scales b alike.
                temp_i = i
                While temp_i < A_m
                    temp_i += 1
                    If A(temp_i, i) <> 0 Then
                        temp = A(i, i) / A(temp_i, i)
                        'A(temp_i, i)=0
                        temp_j = i
                        While temp_j < n
                            temp_j += 1
                            A(temp_i, temp_j) = A(temp_i, temp_j) * temp - A(i, temp_j)
                        End While
                        b(temp_i, 0) = b(temp_i, 0) * temp - b(i, 0)
                    End If
                End While
            Else
                Exit For
            End If
        Next
        If A_m > n Then
            For temp_i = A_m + 1 To n
                If b(temp_i, 0) <> 0 Then
                    Return False
                End If
            Next
        End If
        ' With more unknowns than equations, those beyond the last row are set to 1 and their
        ' columns moved to the right side as b -= A*1.
        If n > A_m Then
            For temp_i = A_m + 1 To n
                X(Index(temp_i), 0) = 1
            Next
            For temp_i = 0 To A_m
                For temp_j = A_m + 1 To n
                    b(temp_i, 0) -= A(temp_i, temp_j)
                Next
            Next
        End If
        ' A zero diagonal is consistent only with a zero right side, and then that unknown is set
        ' to 1.
        For temp_i = A_m To 0 Step -1
            If A(temp_i, temp_i) = 0 Then
                If b(temp_i, 0) <> 0 Then
                    Return False
                End If
                X(Index(temp_i), 0) = 1
            Else
                X(Index(temp_i), 0) = b(temp_i, 0) / A(temp_i, temp_i)
            End If
            ' The solved unknown's term is removed from every row above.
            temp_j = temp_i
            While temp_j > 0
                temp_j -= 1
                b(temp_j, 0) -= A(temp_j, temp_i) * X(Index(temp_i), 0)
            End While
        Next
        Return True
    End Function
    '带状矩阵(不选主元)求解A*X=B,A为m阶方阵;主元绝对值不大于0.1^n时视为奇异
    Function Math_Matrix_BandWidthSolve(ByVal A(,) As Double, ByVal B(,) As Double, ByVal m As Integer, ByVal n As Integer, ByRef X(,) As Double) As Boolean
        If A.Length <> m * m OrElse B.GetLength(0) <> m Then Return False
        Dim k As Integer = B.Length \ m, p, q, i, j, c As Integer, t As Double
        ' Local copies leave the caller's A and B untouched; X starts as B and is reduced into the
        ' solution.
        A = A.Clone : X = B.Clone
        '求下、上半带宽
        For i = 0 To m - 1
            For j = 0 To m - 1
                If A(i, j) <> 0 Then p = Math.Max(p, i - j) : q = Math.Max(q, j - i)
            Next
        Next
        For j = 0 To m - 1
            ' With n=10 any pivot of magnitude 1e-10 or less fails.
            If Math.Abs(A(j, j)) <= 0.1 ^ n Then Return False
            For i = j + 1 To Math.Min(j + p, m - 1)
                t = A(i, j) / A(j, j)
                For c = j To Math.Min(j + q, m - 1) : A(i, c) -= t * A(j, c) : Next
                For c = 0 To k - 1 : X(i, c) -= t * X(j, c) : Next
            Next
        Next
        For i = m - 1 To 0 Step -1
            For c = 0 To k - 1
                ' Back substitution only reaches q columns right of the diagonal, the width of the
                ' upper band.
                For j = i + 1 To Math.Min(i + q, m - 1) : X(i, c) -= A(i, j) * X(j, c) : Next
                X(i, c) /= A(i, i)
            Next
        Next
        Return True
    End Function
    '三对角方程组(追赶法):A为m*3,每行依次是下对角、对角、上对角元素,A(0,0)与A(m-1,2)必须为0;B为m*1
    Function Math_Matrix_Sparse_3DiagSolve(ByVal A(,) As Double, ByVal B(,) As Double, ByVal m As Integer, ByRef X(,) As Double) As Boolean
        If m < 3 OrElse A.Length <> 3 * m OrElse B.Length <> m OrElse A(0, 0) <> 0 OrElse A(m - 1, 2) <> 0 Then Return False
        Dim c(m - 1), t As Double, i As Integer
        ReDim X(m - 1, 0)
        For i = 0 To m - 1
            t = A(i, 1) : X(i, 0) = B(i, 0)
            ' t is the diagonal left after eliminating the sub-diagonal with the previous reduced
            ' row.
            If i > 0 Then t -= A(i, 0) * c(i - 1) : X(i, 0) -= A(i, 0) * X(i - 1, 0)
            If t = 0 Then Return False
            c(i) = A(i, 2) / t : X(i, 0) /= t
        Next
        For i = m - 2 To 0 Step -1
            X(i, 0) -= c(i) * X(i + 1, 0)
        Next
        Return True
    End Function
    '变带宽存储的对称正定方程组(Cholesky分解):A按行存放下三角每行从第一个非零元到对角元的元素,
    '第i行占A(Index(i))~A(Index(i+1)-1),对角元在最后;Index有n+1个元素.B传入右端项,传出解
    Function Math_Matrix_Sparse_var_bandwidth(ByVal A() As Double, ByVal Index() As Integer, ByRef B() As Double) As Boolean
        Dim n As Integer = B.Length, i, j, k As Integer, s As Double, f(n - 1) As Integer
        If Index.Length <> n + 1 OrElse Index(0) <> 0 OrElse Index(n) <> A.Length Then Return False
        For i = 0 To n - 1
            ' Row i holds Index(i+1)-Index(i) values ending at the diagonal. Example:
            ' Index={0,1,3,4} gives f={0,0,2}.
            f(i) = i + 1 - Index(i + 1) + Index(i) '第i行第一个元素的列号
            If f(i) < 0 OrElse f(i) > i Then Return False
            For j = f(i) To i
                s = A(Index(i) + j - f(i))
                ' The dot product starts at the later first column of rows i and j, since entries
                ' before a row's first stored column are zero.
                For k = Math.Max(f(i), f(j)) To j - 1
                    s -= A(Index(i) + k - f(i)) * A(Index(j) + k - f(j))
                Next
                If j < i Then
                    A(Index(i) + j - f(i)) = s / A(Index(j + 1) - 1)
                ElseIf s <= 0 Then
                    Return False
                Else
                    A(Index(i + 1) - 1) = Math.Sqrt(s)
                End If
            Next
        Next
        For i = 0 To n - 1
            For k = f(i) To i - 1 : B(i) -= A(Index(i) + k - f(i)) * B(k) : Next
            B(i) /= A(Index(i + 1) - 1)
        Next
        ' Column-wise solve with L^T: divide by the diagonal, then remove this unknown from
        ' earlier ones touched by row i's stored entries.
        For i = n - 1 To 0 Step -1
            B(i) /= A(Index(i + 1) - 1)
            For k = f(i) To i - 1 : B(k) -= A(Index(i) + k - f(i)) * B(i) : Next
        Next
        Return True
    End Function
    '线性规划(两阶段单纯形法):求min(c*x),A*x=b,x≥0,A为m行.无可行解或无界时返回False
    Function Math_Matrix_LinerarProgramming(ByVal A(,) As Double, ByVal m As Integer, ByVal b() As Double, ByVal c() As Double, ByRef x() As Double) As Boolean
        Dim n As Integer = A.Length \ m, i, j As Integer, s As Double
        Dim T(m, n + m) As Double, bs(m - 1) As Integer
        ReDim x(n - 1)
        '第一阶段:每个约束加人工变量,求人工变量之和的最小值
        For i = 0 To m - 1
            ' Rows with negative b are negated so right sides start non-negative and the
            ' artificials form a feasible basis.
            s = If(b(i) < 0, -1, 1)
            For j = 0 To n - 1
                ' Subtracting each row from the objective row gives phase-one reduced costs with
                ' all artificials basic.
                T(i, j) = A(i, j) * s : T(m, j) -= T(i, j)
            Next
            T(i, n + m) = b(i) * s : T(m, n + m) -= T(i, n + m)
            T(i, n + i) = 1 : bs(i) = n + i
        Next
        ' The objective row's last entry is minus the sum of artificials; below -1e-9 at the
        ' optimum means no feasible x.
        If Not Simplex(T, bs, n + m) OrElse T(m, n + m) < -0.000000001 Then Return False
        ' Artificials still basic are pivoted out on any original column with a nonzero entry in
        ' their row; a row with none keeps its artificial.
        For i = 0 To m - 1
            If bs(i) >= n Then
                For j = 0 To n - 1
                    If Math.Abs(T(i, j)) > 0.000000001 Then Pivot(T, i, j) : bs(i) = j : Exit For
                Next
            End If
        Next
        '第二阶段
        For j = 0 To n + m
            T(m, j) = If(j < n, c(j), 0)
        Next
        ' Reducing against the basis makes basic columns show zero reduced cost.
        For i = 0 To m - 1
            If bs(i) < n Then
                s = T(m, bs(i))
                For j = 0 To n + m : T(m, j) -= s * T(i, j) : Next
            End If
        Next
        ' Passing n as cols keeps artificial columns out of the basis in phase two.
        If Not Simplex(T, bs, n) Then Return False
        For i = 0 To m - 1
            If bs(i) < n Then x(bs(i)) = T(i, n + m)
        Next
        Return True
    End Function
    '单纯形迭代(Bland规则),只让前cols列进基;无界时返回False
    Private Function Simplex(ByVal T(,) As Double, ByVal bs() As Integer, ByVal cols As Integer) As Boolean
        Dim m As Integer = bs.Length, w As Integer = T.GetLength(1) - 1, i, j, p As Integer
        Do
            j = 0
            Do While j < cols AndAlso T(m, j) >= -0.0000000001 : j += 1 : Loop
            If j = cols Then Return True
            p = -1
            For i = 0 To m - 1
                If T(i, j) > 0.0000000001 AndAlso (p < 0 OrElse T(i, w) / T(i, j) < T(p, w) / T(p, j)) Then p = i
            Next
            If p < 0 Then Return False
            Pivot(T, p, j) : bs(p) = j
        Loop
    End Function
    ''' <summary>
    ''' Scales row p so T(p,q)=1, then clears column q in every other row, objective row included.
    ''' </summary>
    Private Sub Pivot(ByVal T(,) As Double, ByVal p As Integer, ByVal q As Integer)
        Dim i, j As Integer, s As Double = T(p, q), w As Integer = T.GetLength(1) - 1
        For j = 0 To w : T(p, j) /= s : Next
        For i = 0 To T.GetLength(0) - 1
            s = T(i, q)
            If i <> p AndAlso s <> 0 Then
                For j = 0 To w : T(i, j) -= s * T(p, j) : Next
            End If
        Next
    End Sub
    '多项式均为1*n的矩阵,系数从最高次方开始排列
    Function Math_Matrix_PolyMul(ByVal A(,) As Double, ByVal B(,) As Double, ByRef Ret(,) As Double) As Integer
        Dim i, j As Integer
        ReDim Ret(0, A.Length + B.Length - 2)
        For i = 0 To A.Length - 1
            For j = 0 To B.Length - 1 : Ret(0, i + j) += A(0, i) * B(0, j) : Next
        Next
        Return Ret.Length
    End Function
    '多项式除法A=Ret*B+R,返回商Ret的长度;绝对值不大于0.1^n的系数视为0
    Function Math_Matrix_PolyDiv(ByVal A(,) As Double, ByVal B(,) As Double, ByRef R(,) As Double, ByRef Ret(,) As Double, ByVal n As Integer) As Integer
        Dim i, j As Integer, a_ As Integer = A.Length, b_ As Integer = B.Length, e As Double = 0.1 ^ n
        If a_ < b_ Then
            Ret = New Double(0, 0) {} : R = PolyTrim(A, e)
            Return 1
        End If
        R = A.Clone : ReDim Ret(0, a_ - b_)
        For i = 0 To a_ - b_
            Ret(0, i) = R(0, i) / B(0, 0)
            For j = 0 To b_ - 1 : R(0, i + j) -= Ret(0, i) * B(0, j) : Next
        Next
        ' Math.Max keeps one slot when B is a constant, so the remainder is then [0].
        Dim t(0, Math.Max(b_ - 2, 0)) As Double
        For j = 0 To b_ - 2 : t(0, j) = R(0, a_ - b_ + 1 + j) : Next
        ' Trimming shrinks a near-zero remainder to [0], which stops the GCD and Sturm loops.
        R = PolyTrim(t, e) : Ret = PolyTrim(Ret, e)
        Return Ret.Length
    End Function
    '求余式
    Function Math_Matrix_PolyMod(ByVal A(,) As Double, ByVal B(,) As Double, ByRef Ret(,) As Double, ByVal n As Integer) As Integer
        Math_Matrix_PolyDiv(A, B, Ret, Nothing, n)
        Return Ret.Length
    End Function
    '辗转相除求最大公因式(首项系数为1)
    Function Math_Matrix_PolyGCF(ByVal A(,) As Double, ByVal A_m As Integer, ByVal B(,) As Double, ByVal B_m As Integer, ByRef Ret(,) As Double, ByVal n As Integer) As Integer
        Dim r(,) As Double = Nothing
        Do Until B.Length = 1 AndAlso B(0, 0) = 0
            Math_Matrix_PolyDiv(A, B, r, Nothing, n)
            A = PolyScale(B, 1 / B(0, 0)) : B = r
        Loop
        Ret = PolyScale(A, 1 / A(0, 0))
        Return Ret.Length
    End Function
    '求首一多项式A的实因式:P1为2行,每列(c,k)表示(x+c)^k;P2为3行,每列(p,q,k)表示(x^2+p*x+q)^k.
    '返回1只有一次因式,-1只有二次因式,0两者都有,2失败
    Function Math_Matrix_PolyRoots(ByVal A(,) As Double, ByRef P1(,) As Double, ByRef P2(,) As Double) As Short
        Dim L1 As New List(Of Double), L2 As New List(Of Double), g As New List(Of Double(,)) From {A}
        Dim f(,), r(,) As Double, i, k As Integer, p, q As Double
        '先分出各重数的无重根因式:g(i)=(g(i-1),g(i-1)'),h(i)=g(i-1)/g(i)是重数不小于i的因式之积
        Do While g(g.Count - 1).Length > 1
            Math_Matrix_PolyGCF(g(g.Count - 1), 0, PolyDer(g(g.Count - 1)), 0, r, 10) : g.Add(r)
        Loop
        k = g.Count - 1
        Dim h(k + 1)(,) As Double
        ' h(k+1)=1 makes the last quotient h(k) itself.
        h(k + 1) = New Double(0, 0) {{1}}
        For i = 1 To k : Math_Matrix_PolyDiv(g(i - 1), g(i), Nothing, h(i), 10) : Next
        For i = 1 To k
            Math_Matrix_PolyDiv(h(i), h(i + 1), Nothing, f, 10)
            ' Each Bairstow call removes one quadratic factor and leaves the quotient in f.
            Do While f.Length > 3
                If Not Bairstow(f, p, q) Then Return 2
                PolyRoots_Add(p, q, i, L1, L2)
            Loop
            If f.Length = 3 Then PolyRoots_Add(f(0, 1) / f(0, 0), f(0, 2) / f(0, 0), i, L1, L2)
            ' A linear ax+b is stored as (b/a, i), meaning (x+b/a)^i.
            If f.Length = 2 Then L1.AddRange({f(0, 1) / f(0, 0), i})
        Next
        ReDim P1(1, L1.Count \ 2 - 1), P2(2, L2.Count \ 3 - 1)
        For i = 0 To L1.Count - 1 : P1(i Mod 2, i \ 2) = Math.Round(L1(i), 10) : Next
        For i = 0 To L2.Count - 1 : P2(i Mod 3, i \ 3) = Math.Round(L2(i), 10) : Next
        Return If(L2.Count = 0, 1, If(L1.Count = 0, -1, 0))
    End Function
    '二次因式x^2+p*x+q有实根时分成两个一次因式
    Private Sub PolyRoots_Add(ByVal p As Double, ByVal q As Double, ByVal k As Integer, ByVal L1 As List(Of Double), ByVal L2 As List(Of Double))
        ' Roots are (-p±sqrt d)/2, so the factors are x+(p±sqrt d)/2. Example: p=-3, q=2 gives x-1
        ' and x-2.
        Dim d As Double = p * p - 4 * q
        If d >= 0 Then
            d = Math.Sqrt(d) : L1.AddRange({(p + d) / 2, k, (p - d) / 2, k})
        Else
            L2.AddRange({p, q, k})
        End If
    End Sub
    'Bairstow法从首一多项式a(次数≥3)中分出二次因式x^2+p*x+q,a换成商式
    Private Function Bairstow(ByRef a(,) As Double, ByRef p As Double, ByRef q As Double) As Boolean
        Dim n As Integer = a.Length - 1, b(n), c(n), d, dp, dq As Double, k, t As Integer
        For t = 0 To 1999
            If t Mod 200 = 0 Then p = 2 * Math.Sin(t + 1) : q = 2 * Math.Cos(t + 1) '换初值
            For k = 0 To n
                b(k) = a(0, k) - If(k > 0, p * b(k - 1), 0) - If(k > 1, q * b(k - 2), 0)
                c(k) = b(k) - If(k > 0, p * c(k - 1), 0) - If(k > 1, q * c(k - 2), 0)
            Next
            d = c(n - 2) * c(n - 2) - c(n - 1) * c(n - 3)
            dp = (b(n - 1) * c(n - 2) - b(n) * c(n - 3)) / d
            dq = (b(n) * c(n - 2) - b(n - 1) * c(n - 1)) / d
            p += dp : q += dq
            If Math.Abs(dp) + Math.Abs(dq) <= 0.00000000000001 * (1 + Math.Abs(p) + Math.Abs(q)) Then
                ReDim a(0, n - 2)
                For k = 0 To n - 2 : a(0, k) = b(k) : Next
                Return True
            End If
        Next
        Return False
    End Function
    '多项式因式分解:Ret每行(c0,c1,c2,c3)表示(c0*x^2+c1*x+c2)^c3,首项系数不为1时第一行是常数因子;返回行数,0表示失败
    Function Math_Matrix_PolyFactor(ByVal A(,) As Double, ByVal m As Integer, ByRef Ret(,) As Double) As Integer
        Dim P1(,), P2(,) As Double, i, k As Integer, a0 As Double = A(0, 0)
        If Math_Matrix_PolyRoots(PolyScale(A, 1 / a0), P1, P2) = 2 Then Return 0
        k = If(a0 <> 1, 1, 0)
        ReDim Ret(k + P1.Length \ 2 + P2.Length \ 3 - 1, 3)
        If k = 1 Then Ret(0, 2) = a0 : Ret(0, 3) = 1
        For i = 0 To P1.Length \ 2 - 1
            Ret(k, 1) = 1 : Ret(k, 2) = P1(0, i) : Ret(k, 3) = P1(1, i) : k += 1
        Next
        For i = 0 To P2.Length \ 3 - 1
            Ret(k, 0) = 1 : Ret(k, 1) = P2(0, i) : Ret(k, 2) = P2(1, i) : Ret(k, 3) = P2(2, i) : k += 1
        Next
        Return k
    End Function
    '同上,A可以有为0的高次系数,m为A的元素个数
    Function Math_Matrix_PolyFactor2(ByVal A(,) As Double, ByVal m As Integer, ByRef Ret(,) As Double) As Integer
        Return Math_Matrix_PolyFactor(PolyTrim(A, 0), m, Ret)
    End Function
    'Sturm定理求多项式A在[x,+∞)上不同实根的个数
    Function Math_Matrix_PolySturm(ByVal A(,) As Double, ByVal x As Double) As Integer
        If A.Length = 1 Then Return 0
        Dim s As New List(Of Double(,)) From {A, PolyDer(A)}, r(,) As Double = Nothing
        Dim i, k, v1, v2 As Integer, y, y0, l1, l2 As Double
        Do
            Math_Matrix_PolyDiv(s(s.Count - 2), s(s.Count - 1), r, Nothing, 10)
            If r.Length = 1 AndAlso r(0, 0) = 0 Then Exit Do
            s.Add(PolyScale(r, -1 / Math.Abs(r(0, 0))))
        Loop
        For i = 0 To s.Count - 1
            y = 0
            For k = 0 To s(i).Length - 1 : y = y * x + s(i)(0, k) : Next
            If i = 0 Then y0 = y
            If y * l1 < 0 Then v1 += 1
            If y <> 0 Then l1 = y
            If s(i)(0, 0) * l2 < 0 Then v2 += 1
            l2 = s(i)(0, 0)
        Next
        Return v1 - v2 + If(y0 = 0, 1, 0)
    End Function
    '去掉绝对值不大于e的高次系数(至少留一个),其余绝对值不大于e的系数置0
    Private Function PolyTrim(ByVal a(,) As Double, ByVal e As Double) As Double(,)
        Dim i, j As Integer, n As Integer = a.Length - 1
        Do While i < n AndAlso Math.Abs(a(0, i)) <= e : i += 1 : Loop
        Dim r(0, n - i) As Double
        For j = i To n
            If Math.Abs(a(0, j)) > e Then r(0, j - i) = a(0, j)
        Next
        Return r
    End Function
    Private Function PolyScale(ByVal a(,) As Double, ByVal k As Double) As Double(,)
        Dim i As Integer, r(0, a.Length - 1) As Double
        For i = 0 To a.Length - 1 : r(0, i) = a(0, i) * k : Next
        Return r
    End Function
    '求导
    Private Function PolyDer(ByVal a(,) As Double) As Double(,)
        Dim i As Integer, n As Integer = a.Length - 1, r(0, Math.Max(n - 1, 0)) As Double
        For i = 0 To n - 1 : r(0, i) = a(0, i) * (n - i) : Next
        Return r
    End Function
    '最小二乘法多项式拟合:x、y同维(m行),n为次数;Ret为(n+1)*1,Ret(i,0)是x^i的系数
    Function Math_Matrix_PolyFit(ByVal x(,) As Double, ByVal y(,) As Double, ByVal m As Integer, ByVal n As Integer, ByRef Ret(,) As Double) As Boolean
        If n < 0 Then Return False
        Dim A(n, n), B(n, 0) As Double, i, j, r, c As Integer
        For i = 0 To m - 1
            For j = 0 To x.Length \ m - 1
                For r = 0 To n
                    B(r, 0) += x(i, j) ^ r * y(i, j)
                    For c = 0 To n : A(r, c) += x(i, j) ^ (r + c) : Next
                Next
            Next
        Next
        Return GaussSolve(A, n + 1, B, n + 1, Ret, True)
    End Function
    '直线拟合y=a+b*x
    Function Math_Matrix_LineFit(ByVal x(,) As Double, ByVal y(,) As Double, ByVal m As Integer, ByRef a As Double, ByRef b As Double) As Boolean
        Dim r(,) As Double = Nothing
        If x.Length <> y.Length OrElse Not Math_Matrix_PolyFit(x, y, m, 1, r) Then Return False
        ' PolyFit returns ascending powers, so r(0,0) is the intercept and r(1,0) the slope.
        a = r(0, 0) : b = r(1, 0)
        Return True
    End Function
    '拉格朗日插值:x、y同维(x_m行,每行一组数据),z的列数与x的行数相同,第c列在第c组数据上插值;返回结果行数,0表示失败
    Function Math_Matrix_LagrangeInterplation(ByVal x(,) As Double, ByVal y(,) As Double, ByVal x_m As Integer, ByVal y_m As Integer, ByVal z(,) As Double, ByVal z_m As Integer, ByRef Ret(,) As Double) As Integer
        Dim n As Integer = y.Length \ y_m, i, j, k, c As Integer, l As Double
        If x_m <> y_m OrElse x.Length <> y.Length OrElse z.Length <> z_m * y_m OrElse n < 2 Then Return 0
        ReDim Ret(z_m - 1, y_m - 1)
        For c = 0 To y_m - 1
            For k = 0 To z_m - 1
                For i = 0 To n - 1
                    l = y(c, i)
                    For j = 0 To n - 1
                        If j <> i Then l *= (z(k, c) - x(c, j)) / (x(c, i) - x(c, j))
                    Next
                    Ret(k, c) += l
                Next
            Next
        Next
        Return z_m
    End Function
    '三次样条插值(给定两端一阶导数dy0、dyn):x、y为n*1,x由小到大且不重复,n≥4;t为插值点,结果Ret为t.Length*1
    Function Math_Matrix_Spline3(ByVal x(,) As Double, ByVal y(,) As Double, ByVal dy0 As Double, ByVal dyn As Double, ByVal n As Integer, ByVal t() As Double, ByRef Ret(,) As Double) As Boolean
        If n < 4 Then Return False
        Dim i, k As Integer, h, u, v As Double, T3(n - 1, 2), d(n - 1, 0), M(,) As Double
        ' End rows encode the slopes: 2h*M(0)+h*M(1)=6(u(0)-dy0), and likewise with dyn at the
        ' last node.
        d(0, 0) = -6 * dy0
        For i = 0 To n - 2
            h = x(i + 1, 0) - x(i, 0)
            If h <= 0 Then Return False
            u = (y(i + 1, 0) - y(i, 0)) / h
            ' Interior row i is h(i-1)M(i-1)+2(h(i-1)+h(i))M(i)+h(i)M(i+1)=6(u(i)-u(i-1)); row i+1
            ' is set with = before the next pass adds with +=.
            T3(i, 1) += 2 * h : T3(i, 2) = h : d(i, 0) += 6 * u
            T3(i + 1, 0) = h : T3(i + 1, 1) = 2 * h : d(i + 1, 0) = -6 * u
        Next
        d(n - 1, 0) += 6 * dyn
        '求各节点的二阶导数M
        If Not Math_Matrix_Sparse_3DiagSolve(T3, d, n, M) Then Return False
        ReDim Ret(t.Length - 1, 0)
        For i = 0 To t.Length - 1
            k = 0
            ' Points outside [x(0),x(n-1)] use the first or last interval's cubic.
            Do While k < n - 2 AndAlso t(i) > x(k + 1, 0) : k += 1 : Loop
            h = x(k + 1, 0) - x(k, 0) : u = x(k + 1, 0) - t(i) : v = t(i) - x(k, 0)
            Ret(i, 0) = (M(k, 0) * u ^ 3 + M(k + 1, 0) * v ^ 3) / (6 * h) + (y(k, 0) - M(k, 0) * h * h / 6) * u / h + (y(k + 1, 0) - M(k + 1, 0) * h * h / 6) * v / h
        Next
        Return True
    End Function
    '离散傅里叶变换:x为m*2(实部,虚部),取前n个点;Ret为n*2
    Function Math_Matrix_DFT(ByVal x(,) As Double, ByVal m As Integer, ByVal n As Integer, ByRef Ret(,) As Double) As Boolean
        Return DFT_(x, m, n, Ret, -1)
    End Function
    '离散傅里叶逆变换
    Function Math_Matrix_IDFT(ByVal x(,) As Double, ByVal m As Integer, ByVal n As Integer, ByRef Ret(,) As Double) As Boolean
        Return DFT_(x, m, n, Ret, 1)
    End Function
    ''' <summary>
    ''' Direct sum Ret(k)=Σx(j)e^(i*s*2πjk/n) over the first n rows; s=-1 forward, s=1 inverse with
    ''' division by n.
    ''' </summary>
    Private Function DFT_(ByVal x(,) As Double, ByVal m As Integer, ByVal n As Integer, ByRef Ret(,) As Double, ByVal s As Integer) As Boolean
        If n < 1 OrElse n > m Then Return False
        Dim j, k As Integer, w As Double
        ReDim Ret(n - 1, 1)
        For k = 0 To n - 1
            For j = 0 To n - 1
                w = s * 2 * Math.PI * j * k / n
                Ret(k, 0) += x(j, 0) * Math.Cos(w) - x(j, 1) * Math.Sin(w)
                Ret(k, 1) += x(j, 0) * Math.Sin(w) + x(j, 1) * Math.Cos(w)
            Next
            If s > 0 Then Ret(k, 0) /= n : Ret(k, 1) /= n
        Next
        Return True
    End Function
    '基2快速傅里叶变换(IsFFT为False时是逆变换):x为m*2,取前n个点,n必须是2的整数次幂且不大于m;失败返回Nothing
    Function Math_Matrix_FFT_IFFT(ByVal x(,) As Double, ByVal n As Integer, ByVal IsFFT As Boolean) As Double(,)
        ' (n And (n-1))=0 holds only for powers of two.
        If n < 1 OrElse n > x.Length \ 2 OrElse (n And (n - 1)) <> 0 Then Return Nothing
        Dim r(n - 1, 1) As Double, i, j, k, l As Integer, w, tr, ti As Double
        For i = 0 To n - 1 '按位倒序存放
            ' Reverses log2(n) low bits: for n=8, i=3 (011) goes to k=6 (110).
            k = 0 : j = i : l = 1
            Do While l < n : k = k * 2 + (j And 1) : j >>= 1 : l *= 2 : Loop
            r(k, 0) = x(i, 0) : r(k, 1) = x(i, 1)
        Next
        l = 2
        Do While l <= n
            For i = 0 To n - 1 Step l
                For j = i To i + l \ 2 - 1
                    w = If(IsFFT, -2, 2) * Math.PI * (j - i) / l : k = j + l \ 2
                    ' tr+i*ti is the upper element times the twiddle; the pair becomes (lower+t,
                    ' lower-t).
                    tr = r(k, 0) * Math.Cos(w) - r(k, 1) * Math.Sin(w) : ti = r(k, 0) * Math.Sin(w) + r(k, 1) * Math.Cos(w)
                    r(k, 0) = r(j, 0) - tr : r(k, 1) = r(j, 1) - ti
                    r(j, 0) += tr : r(j, 1) += ti
                Next
            Next
            l *= 2
        Loop
        If Not IsFFT Then
            For i = 0 To n - 1 : r(i, 0) /= n : r(i, 1) /= n : Next
        End If
        Return r
    End Function
    '生成n次正交多项式的表达式:type_="1"切比雪夫(第一类),"2"勒让德,"3"拉盖尔,"4"埃尔米特;参数有误时返回""
    Function GetPoly(ByVal n As Integer, ByVal type_ As String) As String
        If n < 0 OrElse Not {"1", "2", "3", "4"}.Contains(type_) Then Return ""
        ' Example: n=2, type "1" gives [-1,0,2], then "+2*x^2-1*x^0", finally "2*x^2-1".
        Dim e() As Double = OrthPoly(n, CInt(type_)), s As String = "", i As Integer
        For i = n To 0 Step -1
            If e(i) > 0 Then s &= "+"
            If e(i) <> 0 Then s &= e(i).ToString & "*x^" & i.ToString
        Next
        s = s.Replace("*x^0", "").Replace("+1*x", "+x").Replace("-1*x", "-x").Replace("x^1+", "x+").Replace("x^1-", "x-")
        If s.EndsWith("x^1") Then s = Mid(s, 1, s.Length - 2)
        Return s.TrimStart("+"c)
    End Function
    'n次勒让德多项式的系数,e(i)是x^i的系数
    Sub Legendre(ByVal n As Integer, ByRef e() As Double)
        e = OrthPoly(n, 2)
    End Sub
    '三项递推P(k+1)=(a*x+b)*P(k)-c*P(k-1)求正交多项式,系数按升幂排列
    Private Function OrthPoly(ByVal n As Integer, ByVal type_ As Integer) As Double()
        Dim p0(n), p1(n), p2() As Double, a, b, c As Double, j, k As Integer
        p1(0) = 1
        For k = 0 To n - 1
            Select Case type_
                ' a=1 at k=0 makes the first Chebyshev step give x.
                Case 1 : a = If(k = 0, 1, 2) : b = 0 : c = 1
                Case 2 : a = (2 * k + 1) / (k + 1) : b = 0 : c = k / (k + 1)
                Case 3 : a = -1 / (k + 1) : b = (2 * k + 1) / (k + 1) : c = k / (k + 1)
                Case Else : a = 2 : b = 0 : c = 2 * k
            End Select
            ' A new array each pass keeps p1, now aliased as p0, intact.
            ReDim p2(n)
            For j = 0 To n
                p2(j) = b * p1(j) - c * p0(j) + If(j > 0, a * p1(j - 1), 0)
            Next
            p0 = p1 : p1 = p2
        Next
        Return p1
    End Function
End Module
