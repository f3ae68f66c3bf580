Imports System.Math
''' <summary>
''' The routines share private helpers defined at the end. Dec_Tol sets the relative zero threshold,
''' Dec_House and Dec_House2 apply Householder reflections, and Dec_Rot rotates or swaps pairs of
''' columns. Dec_Francis runs the shifted QR iteration that both the Schur and the eigenvalue
''' routines call.
''' </summary>
Module Module_Math_Decompose
    ' 各函数中的digits为"0控制变量": 结果保留digits位小数, 小于10^-digits的量即为0.

    ''' <summary>LU分解(杜利特尔法, 不选主元): A=LU, L为单位下三角阵. 主元为0时返回False.</summary>
    Function Math_Matrix_LU(ByVal a(,) As Double, ByVal m As Integer, ByRef L(,) As Double, ByRef U(,) As Double) As Boolean
        ' e is 1e-12 times the largest absolute entry of a, so with a largest entry of 5 any pivot
        ' of magnitude at most 5e-12 counts as zero.
        Dim i, j, k As Integer, e As Double = Dec_Tol(a)
        ' m turns from a size into an upper bound, so the ReDim and every loop below run over
        ' 0..m.
        m -= 1
        ReDim L(m, m), U(m, m)
        For k = 0 To m
            For j = k To m
                ' Row k of U must be finished before column k of L, because each L(i,k) below is
                ' divided by U(k,k). Each entry subtracts the dot product of the known part of row
                ' k of L with column j of U.
                U(k, j) = a(k, j)
                For i = 0 To k - 1 : U(k, j) -= L(k, i) * U(i, j) : Next
            Next
            ' On a zero pivot the function stops with L and U only partly filled, so they must not
            ' be used after False.
            If Abs(U(k, k)) <= e Then Return False
            L(k, k) = 1
            For i = k + 1 To m
                ' Example a = [[2,1],[4,3]]: U row 0 is [2,1], L(1,0) = 4/2 = 2, then U(1,1) = 3 -
                ' 2*1 = 1, giving L = [[1,0],[2,1]].
                L(i, k) = a(i, k)
                For j = 0 To k - 1 : L(i, k) -= L(i, j) * U(j, k) : Next
                L(i, k) /= U(k, k)
            Next
        Next
        Return True
    End Function

    ''' <summary>列主元LU分解: A=LU, U为上三角阵, L为按行交换还原后的单位下三角阵(P'L). 奇异时返回False.</summary>
    Function Math_Matrix_LU2(ByVal a(,) As Double, ByVal m As Integer, ByRef L(,) As Double, ByRef U(,) As Double) As Boolean
        ' Rows of w are never moved; r maps logical row positions to physical rows of w.
        ' Multipliers are stored in w in place of the entries they eliminate, and w is a copy, so
        ' the caller's array is untouched.
        Dim i, j, k, p As Integer, e As Double = Dec_Tol(a), w(,) As Double = a.Clone, r(m - 1) As Integer
        For i = 0 To m - 1 : r(i) = i : Next
        For k = 0 To m - 1
            p = k
            For i = k + 1 To m - 1
                ' Partial pivoting: among the remaining logical rows, the one with the largest
                ' magnitude in column k becomes the pivot row.
                If Abs(w(r(i), k)) > Abs(w(r(p), k)) Then p = i
            Next
            ' Only indices in r are swapped, and the singularity test comes after the swap, so it
            ' checks the largest available pivot.
            j = r(k) : r(k) = r(p) : r(p) = j
            If Abs(w(r(k), k)) <= e Then Return False
            For i = k + 1 To m - 1
                ' The multiplier overwrites the entry it eliminates and the update touches only
                ' columns right of k, so the left part of each physical row ends up holding its
                ' row of L.
                w(r(i), k) /= w(r(k), k)
                For j = k + 1 To m - 1 : w(r(i), j) -= w(r(i), k) * w(r(k), j) : Next
            Next
        Next
        ReDim L(m - 1, m - 1), U(m - 1, m - 1)
        For k = 0 To m - 1
            For j = 0 To m - 1
                ' L is filled at physical row r(k) while U uses logical row k, so L comes out
                ' row-permuted and L*U equals a directly. Example a = [[1,2],[3,4]]: r = [1,0], U
                ' = [[3,4],[0,2/3]], L = [[1/3,1],[1,0]].
                If j < k Then L(r(k), j) = w(r(k), j) Else U(k, j) = w(r(k), j)
            Next
            L(r(k), k) = 1
        Next
        Return True
    End Function

    ''' <summary>施密特正交化QR分解: A=QR, 只对满秩方阵. 否则返回False.</summary>
    Function Math_Matrix_QR(ByVal a(,) As Double, ByRef Q(,) As Double, ByRef R(,) As Double) As Boolean
        ' n is the upper bound of the row index, not the row count.
        Dim n As Integer = a.GetUpperBound(0), i, j, k As Integer, e As Double = Dec_Tol(a)
        If a.GetUpperBound(1) <> n Then Return False
        ' Modified Gram-Schmidt: once column k of Q is normalized, its component is removed from
        ' every later column at once. R is accumulated with += and relies on the ReDim having
        ' zeroed it.
        Q = a.Clone
        ReDim R(n, n)
        For k = 0 To n
            For i = 0 To n : R(k, k) += Q(i, k) * Q(i, k) : Next
            R(k, k) = Sqrt(R(k, k))
            ' A column whose remaining length is within the tolerance means a is rank-deficient; Q
            ' and R are then incomplete.
            If R(k, k) <= e Then Return False
            For i = 0 To n : Q(i, k) /= R(k, k) : Next
            For j = k + 1 To n
                For i = 0 To n : R(k, j) += Q(i, k) * Q(i, j) : Next
                For i = 0 To n : Q(i, j) -= R(k, j) * Q(i, k) : Next
            Next
        Next
        Return True
    End Function

    ''' <summary>豪斯霍尔德QR分解, 任意矩阵: A=QR, Q为m*m正交阵, R为m*n上三角阵. m、n返回Q的行数与R的列数.</summary>
    Function Math_Matrix_QR22(ByVal a(,) As Double, ByRef Q(,) As Double, ByRef R(,) As Double, ByRef m As Integer, ByRef n As Short) As Boolean
        ' m and n are returned as counts, not upper bounds.
        m = a.GetUpperBound(0) + 1 : n = a.GetUpperBound(1) + 1
        R = a.Clone : Q = Dec_Eye(m)
        ' Each step reflects rows k.. of column k onto a multiple of the k-th unit vector and
        ' multiplies the reflection into Q from the right. Each reflection is symmetric and
        ' orthogonal, so Q*R equals a after every step. The last row needs no reflection, so the
        ' loop stops at m-2 or the last column, whichever is smaller; the function always returns
        ' True.
        For k As Integer = 0 To Min(m - 2, n - 1)
            Dec_House(R, k, k, False, Q)
        Next
        Return True
    End Function

    ''' <summary>平方根法(A=LL')解对称正定方程组AX=B. 返回1成功, 0维数不符, -1不对称, -3不正定.</summary>
    Function Math_Matrix_Cholesky(ByVal a(,) As Double, ByVal b(,) As Double, ByRef x(,) As Double) As Integer
        Dim n As Integer = a.GetUpperBound(0), L(,) As Double, i, j, k As Integer
        ' A check result of 0 or -1 is passed straight back; only 1 continues.
        i = Dec_CholCheck(a, b) : If i < 1 Then Return i
        ' The factorization reads only the lower triangle of a; symmetry was verified just above.
        If Math_Matrix_LLt(a, L, False) = False Then Return -3
        x = b.Clone
        For j = 0 To b.GetUpperBound(1)
            ' Forward substitution L*y = b, done in place in x, one right-hand column at a time.
            For i = 0 To n
                For k = 0 To i - 1 : x(i, j) -= L(i, k) * x(k, j) : Next
                x(i, j) /= L(i, i)
            Next
            ' Back substitution L'*x = y reads L(k,i), so the transpose is never formed. Example a
            ' = [[4,2],[2,3]], b = [[2],[1]]: L = [[2,0],[1,√2]], y = [1,0], x = [0.5,0].
            For i = n To 0 Step -1
                For k = i + 1 To n : x(i, j) -= L(k, i) * x(k, j) : Next
                x(i, j) /= L(i, i)
            Next
        Next
        Return 1
    End Function

    ''' <summary>改进平方根法(A=LDL')解对称正定方程组AX=B. 返回值同Math_Matrix_Cholesky.</summary>
    Function Math_Matrix_Cholesky2(ByVal a(,) As Double, ByVal b(,) As Double, ByRef x(,) As Double) As Integer
        Dim n As Integer = a.GetUpperBound(0), i, j, k As Integer
        i = Dec_CholCheck(a, b) : If i < 1 Then Return i
        Dim L(n, n), d(n) As Double
        ' Square-root-free variant: d(j) is the pivot of the LDL' factorization, and L has an
        ' implied unit diagonal that is never stored or read.
        For j = 0 To n
            d(j) = a(j, j)
            For k = 0 To j - 1 : d(j) -= L(j, k) * L(j, k) * d(k) : Next
            ' Exact comparison with zero and no tolerance: a zero or negative pivot means a is not
            ' positive definite.
            If d(j) <= 0 Then Return -3
            For i = j + 1 To n
                L(i, j) = a(i, j)
                For k = 0 To j - 1 : L(i, j) -= L(i, k) * L(j, k) * d(k) : Next
                L(i, j) /= d(j)
            Next
        Next
        x = b.Clone
        For j = 0 To b.GetUpperBound(1)
            ' With the unit diagonal, the forward pass needs no division.
            For i = 0 To n
                For k = 0 To i - 1 : x(i, j) -= L(i, k) * x(k, j) : Next
            Next
            ' Going from the bottom row up, x(i) is first divided by d(i) and then reduced by the
            ' already final entries below it. This solves D*L'*x = z in one pass.
            For i = n To 0 Step -1
                x(i, j) /= d(i)
                For k = i + 1 To n : x(i, j) -= L(k, i) * x(k, j) : Next
            Next
        Next
        Return 1
    End Function

    ''' <summary>乔累斯基分解A=LL', L为下三角阵(upper为True时返回L'). 不正定时返回False.</summary>
    Function Math_Matrix_LLt(ByVal a(,) As Double, ByRef L(,) As Double, ByVal upper As Boolean) As Boolean
        Dim n As Integer = a.GetUpperBound(0), i, j, k As Integer, s As Double
        ReDim L(n, n)
        ' Columns are built left to right. Because i starts at j, each diagonal entry is computed
        ' before the entries under it that divide by it. Only the lower triangle of a is read.
        For j = 0 To n
            For i = j To n
                s = a(i, j)
                For k = 0 To j - 1 : s -= L(i, k) * L(j, k) : Next
                If i > j Then
                    L(i, j) = s / L(j, j)
                ElseIf s > 0 Then
                    L(j, j) = Sqrt(s)
                Else
                    ' A diagonal remainder at or below zero means a is not positive definite; the
                    ' partial L is left behind.
                    Return False
                End If
            Next
        Next
        If upper Then
            ' Each lower entry moves to its mirrored upper position and the original is zeroed,
            ' giving L' in the same array.
            For i = 0 To n : For j = 0 To i - 1 : L(j, i) = L(i, j) : L(i, j) = 0 : Next : Next
        End If
        Return True
    End Function

    ''' <summary>非零奇异值(降序)放在s的第0列. 返回其个数, 0表示没有奇异值, -1表示失败.</summary>
    Function Math_Matrix_Svd(ByVal a(,) As Double, ByVal m As Integer, ByRef s(,) As Double) As Integer
        Dim U(,), V(,), d(,) As Double, mU, mv, ms As Short, r As Integer
        If Math_Matrix_SvdSplit(a, m, V, mv, d, ms, U, mU) = False Then Return -1
        ' SvdSplit sorts the diagonal of d in descending order and leaves negligible values at
        ' zero, so the positive ones form a leading run that this loop counts. Min(ms,mv) is the
        ' number of diagonal positions.
        Do While r < Min(ms, mv) AndAlso d(r, r) > 0
            r += 1
        Loop
        If r = 0 Then Return 0
        ' s is returned as a single column of r rows.
        ReDim s(r - 1, 0)
        For i As Integer = 0 To r - 1 : s(i, 0) = d(i, i) : Next
        Return r
    End Function

    ''' <summary>奇异值分解A=USV'(单边雅可比法): U为m*m、S为m*n、V为n*n, mU、ms、mv返回各自的行数.</summary>
    Function Math_Matrix_SvdSplit(ByVal a(,) As Double, ByVal m As Integer, ByRef V(,) As Double, ByRef mv As Short, ByRef S(,) As Double, ByRef ms As Short, ByRef U(,) As Double, ByRef mU As Short) As Boolean
        ' n is the column count, derived from the total length and the row count m.
        Dim n As Integer = a.Length \ m, i, j, k, p, q As Integer
        Dim t As Double, w(,) As Double = a.Clone, sg() As Double
        If m < n Then '行数少于列数时分解A', 再交换U与V
            ReDim w(n - 1, m - 1)
            For i = 0 To m - 1 : For j = 0 To n - 1 : w(j, i) = a(i, j) : Next : Next
            ' For a wide matrix the transpose is decomposed with the U and V arguments swapped,
            ' since A' = U2*S2*V2' gives A = V2*S2'*U2'. The recursive call sets mU to m and mv to
            ' n. Its S is n×m, so only its diagonal is copied into a fresh m×n S.
            If Math_Matrix_SvdSplit(w, n, U, mU, S, ms, V, mv) = False Then Return False
            w = S : ReDim S(m - 1, n - 1) : ms = m
            For i = 0 To m - 1 : S(i, i) = w(i, i) : Next
            Return True
        End If
        ' Jacobi rotates w into a*V with mutually orthogonal columns; the column norms in sg are
        ' the singular values, not yet ordered.
        sg = Jacobi(a, w, V) '各列的模即奇异值, 按降序交换各列
        For j = 0 To n - 1
            k = j
            For i = j + 1 To n - 1 : If sg(i) > sg(k) Then k = i
            Next
            t = sg(j) : sg(j) = sg(k) : sg(k) = t
            ' Selection sort into descending order. Dec_Rot with c=0, s=1 swaps two columns and
            ' negates one. Applying it to both w and V keeps w = a*V, and with j = k it leaves the
            ' column unchanged.
            Dec_Rot(w, j, k, 0, 1) : Dec_Rot(V, j, k, 0, 1)
        Next
        ReDim U(m - 1, m - 1), S(m - 1, n - 1)
        mU = m : ms = m : mv = n
        k = 0
        For j = 0 To m - 1
            ' A singular value below 1e-13 times the largest is treated as zero, and S keeps 0
            ' there. Otherwise the U column is the w column scaled to unit length. When a is all
            ' zero, every U column comes from the branch below.
            If j < n AndAlso sg(j) > 0.0000000000001 * sg(0) Then
                S(j, j) = sg(j)
                For i = 0 To m - 1 : U(i, j) = w(i, j) / sg(j) : Next
            Else '零奇异值: 用单位向量正交化补足U的各列
                ' k runs across all zero columns, so each unit vector e_k is tried at most once.
                ' It is orthogonalized twice against the U columns already made. It is discarded
                ' when its remaining squared length is under 0.25/m, since it then lies too close
                ' to their span, and the next unit vector is tried.
                Do
                    For i = 0 To m - 1 : U(i, j) = If(i = k, 1, 0) : Next
                    k += 1
                    For p = 1 To 2
                        For q = 0 To j - 1
                            t = 0
                            For i = 0 To m - 1 : t += U(i, q) * U(i, j) : Next
                            For i = 0 To m - 1 : U(i, j) -= t * U(i, q) : Next
                        Next
                    Next
                    t = 0
                    For i = 0 To m - 1 : t += U(i, j) * U(i, j) : Next
                Loop While t < 0.25 / m
                For i = 0 To m - 1 : U(i, j) /= Sqrt(t) : Next
            End If
        Next
        Return True
    End Function

    ''' <summary>豪斯霍尔德正交相似变换, 把方阵化为上海森伯格阵h.</summary>
    Sub Math_Matrix_Hessenberg(ByVal a(,) As Double, ByVal m As Integer, ByRef h(,) As Double)
        h = a.Clone
        ' Each reflection is applied from both sides, so h stays orthogonally similar to a and
        ' keeps its eigenvalues. Step k clears column k below the subdiagonal. For m below 3 the
        ' loop does not run and h is just a copy.
        For k As Integer = 0 To m - 3
            Dec_House(h, k, k + 1, True, Nothing)
        Next
    End Sub

    ''' <summary>Schur分解: t为与a正交相似的实Schur型(拟上三角阵, 复特征值对应对角线上的2*2块).
    ''' loops为每个特征值的最大迭代次数; isHess为True表示a已是上海森伯格阵. 不收敛时返回False.</summary>
    Function Math_Matrix_Schur(ByVal a(,) As Double, ByVal m As Integer, ByVal loops As Integer, ByVal digits As Double, ByRef t(,) As Double, ByVal isHess As Boolean) As Boolean
        Dim wr(), wi() As Double
        If isHess Then t = a.Clone Else Math_Matrix_Hessenberg(a, m, t)
        ' The eigenvalues in wr and wi are discarded here; only the reduced matrix is kept.
        If Dec_Francis(t, m, loops, wr, wi) = False Then Return False
        ' Math.Round accepts at most 15 decimals, so digits is capped at 15.
        For i As Integer = 0 To m - 1 : For j As Integer = 0 To m - 1 : t(i, j) = Round(t(i, j), CInt(Min(digits, 15))) : Next : Next
        Return True
    End Function

    ''' <summary>用正交相似变换把实对称阵化为对称三对角阵t. 非对称阵返回False. flag未用(调用处均为False).</summary>
    Function Math_Matrix_SymTridMatrix(ByVal a(,) As Double, ByVal m As Integer, ByVal flag As Boolean, ByRef t(,) As Double) As Boolean
        If m * m <> a.Length OrElse Dec_IsSym(a) = False Then Return False
        ' For symmetric input the Hessenberg form is tridiagonal in exact arithmetic. The loop
        ' below copies the subdiagonal into the superdiagonal and zeroes everything further right,
        ' so t is exactly symmetric tridiagonal despite rounding residue.
        Math_Matrix_Hessenberg(a, m, t)
        For i As Integer = 0 To m - 1
            For j As Integer = i + 1 To m - 1 : t(i, j) = If(j = i + 1, t(j, i), 0) : Next
        Next
        Return True
    End Function

    ''' <summary>QR法求一般实方阵的全部特征值: ret为m行2列, 第0列实部, 第1列虚部.
    ''' loops为每个特征值的最大迭代次数; isHess为True表示a已是上海森伯格阵. 非方阵或不收敛时返回False.</summary>
    Function Math_Matrix_EigenValue(ByVal a(,) As Double, ByVal m As Integer, ByVal loops As Short, ByVal digits As Short, ByRef ret(,) As Double, ByVal isHess As Boolean) As Boolean
        Dim h(,), wr(), wi() As Double
        If m * m <> a.Length Then Return False
        If isHess Then h = a.Clone Else Math_Matrix_Hessenberg(a, m, h)
        ' Real eigenvalues get wi = 0 from the ReDim. A complex pair occupies consecutive entries
        ' with imaginary parts of opposite sign.
        If Dec_Francis(h, m, loops, wr, wi) = False Then Return False
        ReDim ret(m - 1, 1)
        For i As Integer = 0 To m - 1
            ret(i, 0) = Round(wr(i), Min(digits, 15)) : ret(i, 1) = Round(wi(i), Min(digits, 15))
        Next
        Return True
    End Function

    ''' <summary>雅可比法求实对称阵的特征值values(m行1列, 升序)及对应的特征向量vectors(各列). 非对称阵返回False.</summary>
    Function Math_Matrix_EigSym(ByVal a(,) As Double, ByVal m As Integer, ByVal digits As Short, ByRef values(,) As Double, ByRef vectors(,) As Double) As Boolean
        If m * m <> a.Length OrElse Dec_IsSym(a) = False Then Return False
        Dim d(,) As Double = a.Clone, e, t, c, s, x As Double, i, j, p, q As Integer
        ' The convergence threshold is 1e-15 times the Frobenius norm of a.
        For Each t In a : e += t * t : Next
        e = Sqrt(e) * 0.000000000000001
        vectors = Dec_Eye(m)
        ' Cyclic Jacobi with at most 100 sweeps. t is reset every sweep, and a sweep that performs
        ' no rotation leaves it at 0 and ends the loop.
        For i = 1 To 100
            t = 0
            For p = 0 To m - 2
                For q = p + 1 To m - 1
                    If Abs(d(p, q)) > e Then
                        ' t first holds (d(q,q)-d(p,p))/(2d(p,q)) and then the root of smaller
                        ' magnitude of x² + 2tx - 1 = 0, so the tangent stays within ±1.
                        t = (d(q, q) - d(p, p)) / (2 * d(p, q))
                        t = If(t < 0, -1, 1) / (Abs(t) + Sqrt(1 + t * t))
                        c = 1 / Sqrt(1 + t * t) : s = c * t
                        ' Columns p and q of d and vectors are rotated here, and rows p and q of d
                        ' just below, so d becomes J'dJ. vectors accumulates the product of all
                        ' rotations; its columns become the eigenvectors.
                        Dec_Rot(d, p, q, c, s) : Dec_Rot(vectors, p, q, c, s)
                        For j = 0 To m - 1 : x = d(p, j) : d(p, j) = c * x - s * d(q, j) : d(q, j) = s * x + c * d(q, j) : Next
                        ' Both entries are zero in exact arithmetic and are set so to drop
                        ' rounding residue.
                        d(p, q) = 0 : d(q, p) = 0
                    End If
                Next
            Next
            If t = 0 Then Exit For
        Next
        ReDim values(m - 1, 0)
        For p = 0 To m - 1 '升序排列
            q = p
            For i = p + 1 To m - 1 : If d(i, i) < d(q, q) Then q = i
            Next
            t = d(p, p) : d(p, p) = d(q, q) : d(q, q) = t
            ' Swapping eigenvector columns through Dec_Rot negates one of them, which is still an
            ' eigenvector for the same value. Only the values are rounded, not the vectors.
            Dec_Rot(vectors, p, q, 0, 1)
            values(p, 0) = Round(d(p, p), Min(digits, 15))
        Next
        Return True
    End Function

    ''' <summary>求特征值lambda对应的特征向量x(m行1列): 取A-lambda*I最小奇异值的右奇异向量.
    ''' unit为True时x为单位向量, 否则最大分量为1. 返回误差max|Ax-lambda*x|, 非方阵返回-1.</summary>
    Function Math_Matrix_GetEigTor(ByVal a(,) As Double, ByVal m As Integer, ByVal lambda As Double, ByVal digits As Short, ByVal unit As Boolean, ByRef x(,) As Double) As Double
        If m * m <> a.Length Then Return -1
        Dim b(,) As Double = a.Clone, U(,), S(,), V(,) As Double, mU, ms, mv As Short, i, j, k As Integer, c, r As Double
        ' The eigenvector is the null vector of A - λI. SvdSplit sorts singular values in
        ' descending order, so column m-1 of V belongs to the smallest one.
        For i = 0 To m - 1 : b(i, i) -= lambda : Next
        If Math_Matrix_SvdSplit(b, m, V, mv, S, ms, U, mU) = False Then Return -1
        ' k starts at 0 and ends at the component of largest magnitude.
        For i = 0 To m - 1 : If Abs(V(i, m - 1)) > Abs(V(k, m - 1)) Then k = i
        Next
        ' With unit set, dividing by the sign keeps length 1 and makes that component positive;
        ' otherwise dividing by the component itself makes it 1.
        c = If(unit, Sign(V(k, m - 1)), V(k, m - 1))
        ReDim x(m - 1, 0)
        For i = 0 To m - 1 : x(i, 0) = Round(V(i, m - 1) / c, Min(digits, 15)) : Next
        ' The residual is computed from the rounded x. Example A = diag(1,2), λ = 2: b =
        ' diag(-1,0), V is the identity, x = [0,1], and the returned error is 0.
        For i = 0 To m - 1
            c = -lambda * x(i, 0)
            For j = 0 To m - 1 : c += a(i, j) * x(j, 0) : Next
            r = Max(r, Abs(c))
        Next
        Return r
    End Function

    '---------------------------------------------------------------- 内部函数
    Private Function Dec_Eye(ByVal n As Integer) As Double(,)
        Dim e(n - 1, n - 1) As Double
        For i As Integer = 0 To n - 1 : e(i, i) = 1 : Next
        Return e
    End Function

    Private Function Dec_T(ByVal a(,) As Double) As Double(,)
        ' Transposing lets Dec_House and Dec_Francis apply a column operation as a row operation:
        ' transpose, operate on columns, transpose back.
        Dim t(a.GetUpperBound(1), a.GetUpperBound(0)) As Double
        For i As Integer = 0 To a.GetUpperBound(0) : For j As Integer = 0 To a.GetUpperBound(1) : t(j, i) = a(i, j) : Next : Next
        Return t
    End Function

    '主元等小于此值视为0
    Private Function Dec_Tol(ByVal a(,) As Double) As Double
        Dim e As Double
        For Each x As Double In a : e = Max(e, Abs(x)) : Next
        ' An all-zero matrix yields 0, so then only exactly zero pivots are rejected.
        Return e * 0.000000000001
    End Function

    Private Function Dec_IsSym(ByVal a(,) As Double) As Boolean
        For i As Integer = 0 To a.GetUpperBound(0)
            ' Exact equality with no tolerance, so a matrix that is symmetric only up to rounding
            ' is rejected.
            For j As Integer = 0 To i - 1 : If a(i, j) <> a(j, i) Then Return False
            Next
        Next
        Return True
    End Function

    '乔累斯基解方程组的检查: 0维数不符, -1不对称, 1通过
    Private Function Dec_CholCheck(ByVal a(,) As Double, ByVal b(,) As Double) As Integer
        ' b may have any number of columns; only its row count must match a.
        If a.GetUpperBound(1) <> a.GetUpperBound(0) Or b.GetUpperBound(0) <> a.GetUpperBound(0) Then Return 0
        Return If(Dec_IsSym(a), 1, -1)
    End Function

    '对w的第p、q列作平面旋转: 新p列=c*p-s*q, 新q列=s*p+c*q (c=0, s=1时为交换两列并变号一列)
    Private Sub Dec_Rot(ByRef w(,) As Double, ByVal p As Integer, ByVal q As Integer, ByVal c As Double, ByVal s As Double)
        Dim x As Double
        ' w is changed in place for every row it has.
        For i As Integer = 0 To w.GetUpperBound(0)
            x = w(i, p)
            w(i, p) = c * x - s * w(i, q) : w(i, q) = s * x + c * w(i, q)
        Next
    End Sub

    '用h第col列第k行以下的元素构造豪斯霍尔德阵H=I-2vv'/(v'v), 令h=Hh(right为True时h=HhH), q非Nothing时q=qH
    Private Sub Dec_House(ByRef h(,) As Double, ByVal col As Integer, ByVal k As Integer, ByVal right As Boolean, ByVal q(,) As Double)
        Dim m As Integer = h.GetUpperBound(0), i As Integer, s, b As Double, v(m) As Double
        ' v holds rows k..m of column col, and entries above k stay zero from the declaration. The
        ' reflection therefore touches only rows or columns from k on. A zero segment needs no
        ' reflection.
        For i = k To m : v(i) = h(i, col) : s += v(i) * v(i) : Next
        If s = 0 Then Exit Sub
        ' s takes the sign opposite to v(k), so v(k) - s does not cancel; then v'v = -2*s*v(k).
        ' Example column [3,4], k=0: s = -5, v = [8,4], b = -40, and the reflection maps [3,4] to
        ' [-5,0].
        s = If(v(k) > 0, -Sqrt(s), Sqrt(s))
        v(k) -= s : b = s * v(k) '2/(v'v)=-1/b
        ' H is symmetric, so H*h = (h'*H)'. The transposes let the right-multiplying Dec_House2
        ' apply H from the left.
        h = Dec_T(h) : Dec_House2(h, v, k, b) : h = Dec_T(h)
        If right Then Dec_House2(h, v, k, b)
        If q IsNot Nothing Then Dec_House2(q, v, k, b)
        ' The cleared column is written directly as s and zeros instead of keeping computed values
        ' with rounding residue.
        For i = k + 1 To m : h(i, col) = 0 : Next
        h(k, col) = s
    End Sub

    'x=xH
    Private Sub Dec_House2(ByVal x(,) As Double, ByVal v() As Double, ByVal k As Integer, ByVal b As Double)
        Dim t As Double
        ' Each row x_i becomes x_i - 2(x_i·v)v/(v'v) = x_i + (x_i·v/b)v, using 2/(v'v) = -1/b. x
        ' is passed by value, but an array is a reference, so the caller's matrix changes.
        For i As Integer = 0 To x.GetUpperBound(0)
            t = 0
            For j As Integer = k To v.Length - 1 : t += x(i, j) * v(j) : Next
            t /= b
            For j As Integer = k To v.Length - 1 : x(i, j) += t * v(j) : Next
        Next
    End Sub

    '双重步QR迭代(Francis), 把上海森伯格阵h就地化为实Schur型; wr、wi返回特征值的实部与虚部
    Private Function Dec_Francis(ByRef h(,) As Double, ByVal n As Integer, ByVal loops As Integer, ByRef wr() As Double, ByRef wi() As Double) As Boolean
        Dim hi As Integer = n - 1, l, k, i, j, nr, its As Integer
        Dim x, y, w, s, t, v0, v1, v2, u0, u1, u2, al, b As Double
        ReDim wr(n - 1), wi(n - 1)
        ' hi is the bottom row of the block still being reduced; eigenvalues are found from the
        ' bottom up as rows deflate.
        Do While hi >= 0
            l = hi
            Do While l > 0 '寻找可忽略的次对角元
                s = Abs(h(l - 1, l - 1)) + Abs(h(l, l))
                ' A subdiagonal entry counts as zero when adding it to the sum of its two
                ' neighbouring diagonal magnitudes leaves that sum unchanged in floating point. l
                ' is then the top of the unreduced block ending at hi.
                If Abs(h(l, l - 1)) + s = s Then h(l, l - 1) = 0 : Exit Do
                l -= 1
            Loop
            If l = hi Then '一个特征值
                wr(hi) = h(hi, hi) : hi -= 1 : its = 0
            ElseIf l = hi - 1 Then '2*2块
                k = hi - 1
                ' The 2×2 block has eigenvalues x ± sqrt(s), with x half its trace and s = t² +
                ' h(k,hi)*h(hi,k).
                x = (h(k, k) + h(hi, hi)) / 2 : t = (h(k, k) - h(hi, hi)) / 2
                s = t * t + h(k, hi) * h(hi, k)
                If s >= 0 Then '两个实特征值: 旋转成上三角
                    ' Adding sqrt(s) with the sign of t avoids cancellation. The rotation is
                    ' applied to rows k and hi (through the transposes) and to columns k and hi of
                    ' the whole matrix, so the rest of h stays consistent.
                    y = t + If(t < 0, -Sqrt(s), Sqrt(s))
                    w = Sqrt(y * y + h(hi, k) * h(hi, k)) : u0 = y / w : u1 = h(hi, k) / w
                    h = Dec_T(h) : Dec_Rot(h, k, hi, u0, -u1) : h = Dec_T(h)
                    Dec_Rot(h, k, hi, u0, -u1)
                    h(hi, k) = 0 : wr(k) = h(k, k) : wr(hi) = h(hi, hi)
                Else
                    ' For a complex pair, the 2×2 block is left on the diagonal.
                    wr(k) = x : wr(hi) = x : wi(k) = Sqrt(-s) : wi(hi) = -wi(k)
                End If
                hi -= 2 : its = 0
            Else
                its += 1
                ' its counts iterations since the last deflation, so loops bounds the work per
                ' eigenvalue.
                If its > loops Then Return False
                x = h(hi, hi) : y = h(hi - 1, hi - 1) : w = h(hi, hi - 1) * h(hi - 1, hi)
                ' Every 10th iteration uses an exceptional shift built from subdiagonal
                ' magnitudes. With s as that sum, the shift pair has trace 1.5s and product s²,
                ' which breaks cycles the ordinary shift can fall into.
                If its Mod 10 = 0 Then '特殊位移
                    s = Abs(h(hi, hi - 1)) + Abs(h(hi - 1, hi - 2)) : x = 0.75 * s : y = x : w = -0.4375 * s * s
                End If
                ' s and t are the trace and determinant of the trailing 2×2 block. v0..v2 are then
                ' the nonzero entries of the first column of (H-σ1)(H-σ2) within the active block.
                s = x + y : t = x * y - w
                v0 = h(l, l) * h(l, l) + h(l, l + 1) * h(l + 1, l) - s * h(l, l) + t
                v1 = h(l + 1, l) * (h(l, l) + h(l + 1, l + 1) - s)
                v2 = h(l + 1, l) * h(l + 2, l + 1)
                For k = l To hi - 1
                    ' Each step reflects three rows, except the last step at k = hi-1, which
                    ' reflects two.
                    nr = Min(3, hi - k + 1)
                    ' After the first step, the vector is taken from the bulge in column k-1 that
                    ' the previous reflection created.
                    If k > l Then v0 = h(k, k - 1) : v1 = h(k + 1, k - 1) : v2 = If(nr = 3, h(k + 2, k - 1), 0)
                    al = Sqrt(v0 * v0 + v1 * v1 + v2 * v2)
                    ' A zero vector needs no reflection, so the step is skipped.
                    If al = 0 Then Continue For
                    If v0 > 0 Then al = -al
                    u0 = v0 - al : u1 = v1 : u2 = v2 : b = 2 / (u0 * u0 + u1 * u1 + u2 * u2)
                    ' The row update runs to the last column, including columns right of the
                    ' block. The column update covers rows from the top down to k+3 or hi,
                    ' whichever is smaller.
                    For j = Max(l, k - 1) To n - 1
                        t = u0 * h(k, j) + u1 * h(k + 1, j)
                        If nr = 3 Then t += u2 * h(k + 2, j)
                        t *= b : h(k, j) -= t * u0 : h(k + 1, j) -= t * u1
                        If nr = 3 Then h(k + 2, j) -= t * u2
                    Next
                    If k > l Then
                        ' The bulge entries are set to their exact values al and 0.
                        h(k, k - 1) = al : h(k + 1, k - 1) = 0
                        If nr = 3 Then h(k + 2, k - 1) = 0
                    End If
                    For i = 0 To Min(k + 3, hi)
                        t = u0 * h(i, k) + u1 * h(i, k + 1)
                        If nr = 3 Then t += u2 * h(i, k + 2)
                        t *= b : h(i, k) -= t * u0 : h(i, k + 1) -= t * u1
                        If nr = 3 Then h(i, k + 2) -= t * u2
                    Next
                Next
            End If
        Loop
        Return True
    End Function
End Module
