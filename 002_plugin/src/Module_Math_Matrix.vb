''' <summary>
''' 矩阵运算库(一):基本运算与特殊矩阵。矩阵均为Double(,),行数m(或列数)按调用处的习惯另行传入。
''' </summary>
Module Module_Math_Matrix
    '矩阵相加,m返回行数;维数不同时返回False
    Function Math_Matrix_Add(ByVal a(,) As Double, ByVal b(,) As Double, ByRef m As Integer, ByRef ret(,) As Double) As Boolean
        ' m is the row count. Matching row counts and total lengths imply matching column counts.
        ' Or evaluates both tests.
        m = a.GetLength(0)
        If m <> b.GetLength(0) Or a.Length <> b.Length Then Return False
        Dim i, j, n As Integer
        ' n is the last column index, derived from the length.
        n = a.Length \ m - 1
        ReDim ret(m - 1, n)
        For i = 0 To m - 1
            For j = 0 To n
                ret(i, j) = a(i, j) + b(i, j)
            Next
        Next
        Return True
    End Function
    '矩阵的每个元素加上数num
    Function Math_Matrix_AddNumber(ByVal a(,) As Double, ByVal num As Double, ByVal m As Integer, ByRef ret(,) As Double) As Boolean
        Dim i, j As Integer
        ' Only m is passed; the column count is derived as Length \ m.
        ret = a.Clone
        For i = 0 To m - 1
            For j = 0 To a.Length \ m - 1
                ret(i, j) += num
            Next
        Next
        Return True
    End Function
    '矩阵相乘a*b,b_m为b的行数,须等于a的列数。ret重新分配,故ret可以与a或b是同一个变量
    Function Math_Matrix_Mul(ByVal a(,) As Double, ByVal b(,) As Double, ByVal b_m As Integer, ByRef ret(,) As Double) As Boolean
        ' m and n are upper bounds of the result's indices; b's column count comes from its length
        ' and b_m.
        Dim m As Integer = a.GetLength(0) - 1, n As Integer = b.Length \ b_m - 1, i, j, k As Integer
        If a.GetLength(1) <> b_m Then Return False
        ReDim ret(m, n)
        For i = 0 To m
            For j = 0 To n
                For k = 0 To b_m - 1
                    ' Accumulation relies on the ReDim having zeroed ret.
                    ret(i, j) += a(i, k) * b(k, j)
                Next
            Next
        Next
        Return True
    End Function
    '对应元素相除,返回行数,维数不一致返回0。IsAll为False时,右边元素为0的位置不除,保留左边元素
    Function Math_Matrix_Div(ByVal a(,) As Double, ByVal b(,) As Double, ByVal a_m As Integer, ByVal b_m As Integer, ByRef ret(,) As Double, ByVal IsAll As Boolean) As Integer
        If a_m <> b_m Or a.Length <> b.Length Then Return 0
        Dim i, j As Integer
        ret = a.Clone
        For i = 0 To a_m - 1
            For j = 0 To a.Length \ a_m - 1
                ' With IsAll True, a zero in b gives Infinity or NaN by IEEE division rather than
                ' an error.
                If IsAll Or b(i, j) <> 0 Then ret(i, j) = a(i, j) / b(i, j)
            Next
        Next
        Return a_m
    End Function
    '转置,n为a的列数(即结果的行数)
    Sub Math_Matrix_T(ByVal a(,) As Double, ByVal n As Integer, ByRef ret(,) As Double)
        Dim i, j, m As Integer
        ' m is the row count of a, derived from its length and the column count n.
        m = a.Length \ n
        ReDim ret(n - 1, m - 1)
        For i = 0 To m - 1
            For j = 0 To n - 1
                ret(j, i) = a(i, j)
            Next
        Next
    End Sub
    '按行依次累加前num个元素之和;num不在1到元素个数之间时返回0
    Function Math_Matrix_Sum(ByVal a(,) As Double, ByVal m As Integer, ByVal num As Integer) As Double
        If num < 1 Or num > a.Length Then Return 0
        Dim i As Integer, s As Double = 0
        For i = 0 To num - 1
            ' Elements are counted in row-major order, index i mapping to row i \ columns and
            ' column i Mod columns. Example: for a 2×3 matrix and num = 4 the sum is
            ' a(0,0)+a(0,1)+a(0,2)+a(1,0).
            s += a(i \ (a.Length \ m), i Mod (a.Length \ m))
        Next
        Return s
    End Function
    '方阵的迹
    Function Math_Matrix_Trace(ByVal a(,) As Double, ByVal n As Integer) As Double
        Dim i As Integer, s As Double = 0
        For i = 0 To n - 1
            s += a(i, i)
        Next
        Return s
    End Function
    '返回矩阵的列数
    Function Math_Matrix_GetSize(ByVal a(,) As Double) As Integer
        Return a.GetLength(1)
    End Function
    '列主元高斯消去法求行列式
    Function Math_Matrix_Det(ByVal a(,) As Double, ByVal n As Integer) As Double
        Return Det(a, n, False)
    End Function
    '全选主元高斯消去法求行列式
    Function Math_Matrix_Det2(ByVal a(,) As Double, ByVal n As Integer) As Double
        Return Det(a, n, True)
    End Function
    '按第一行展开(拉普拉斯展开)递归求行列式,不做除法,整数矩阵得到精确值;运算量随阶数阶乘增长
    Function Math_Matrix_Det4(ByVal a(,) As Double, ByVal n As Integer) As Double
        If n = 1 Then Return a(0, 0)
        Dim j As Integer, s As Double = 0
        For j = 0 To n - 1
            ' (1 - 2*(j Mod 2)) alternates +1 and -1 along the first row, and zero entries skip
            ' their recursion. For 2×2 this reduces to a(0,0)a(1,1) - a(0,1)a(1,0).
            If a(0, j) <> 0 Then s += (1 - 2 * (j Mod 2)) * a(0, j) * Math_Matrix_Det4(Minor(a, n, 0, j), n - 1)
        Next
        Return s
    End Function
    Private Function Det(ByVal a(,) As Double, ByVal n As Integer, ByVal IsFull As Boolean) As Double
        Dim i, j, k, p, q As Integer, t As Double, s As Double = 1
        ' Works on a copy, so the caller's matrix is unchanged; n becomes the last index.
        a = a.Clone : n -= 1
        For k = 0 To n
            p = k : q = k
            For i = k To n
                ' With IsFull the pivot search covers the whole remaining submatrix; otherwise it
                ' covers only column k.
                For j = k To If(IsFull, n, k)
                    If Math.Abs(a(i, j)) > Math.Abs(a(p, q)) Then p = i : q = j
                Next
            Next
            ' Only an exact zero pivot returns 0; there is no tolerance.
            If a(p, q) = 0 Then Return 0
            ' Swapping rows p and k, then columns q and k, brings the pivot to (k,k). Each swap of
            ' two distinct lines negates the determinant, which is tracked in s.
            For j = 0 To n
                t = a(k, j) : a(k, j) = a(p, j) : a(p, j) = t
            Next
            For j = 0 To n
                t = a(j, k) : a(j, k) = a(j, q) : a(j, q) = t
            Next
            If p <> k Then s = -s
            If q <> k Then s = -s
            ' s accumulates the product of pivots, which together with the swap signs gives the
            ' determinant.
            s *= a(k, k)
            ' Elimination starts at column k because entries left of k in these rows were
            ' eliminated in earlier steps.
            For i = k + 1 To n
                t = a(i, k) / a(k, k)
                For j = k To n
                    a(i, j) -= t * a(k, j)
                Next
            Next
        Next
        Return s
    End Function
    '去掉第r行第c列后的n-1阶余子式矩阵
    Private Function Minor(ByVal a(,) As Double, ByVal n As Integer, ByVal r As Integer, ByVal c As Integer) As Double(,)
        Dim i, j As Integer, b(n - 2, n - 2) As Double
        For i = 0 To n - 2
            For j = 0 To n - 2
                ' Row and column indices at or past the removed ones shift by one.
                b(i, j) = a(If(i < r, i, i + 1), If(j < c, j, j + 1))
            Next
        Next
        Return b
    End Function
    '伴随矩阵:代数余子式矩阵的转置
    Function Math_Matrix_Adj(ByVal a(,) As Double, ByVal n As Integer, ByRef ret(,) As Double) As Boolean
        Dim i, j As Integer
        ReDim ret(n - 1, n - 1)
        For i = 0 To n - 1
            For j = 0 To n - 1
                ' The cofactor of (i,j) is stored at (j,i), giving the transpose. Example
                ' [[a,b],[c,d]] yields [[d,-b],[-c,a]]. For n = 1 the minor is empty and Det
                ' returns 1, so the result is [1].
                ret(j, i) = (1 - 2 * ((i + j) Mod 2)) * Math_Matrix_Det(Minor(a, n, i, j), n - 1)
            Next
        Next
        Return True
    End Function
    '列主元高斯-约当法求逆:把[a I]化为行最简形;奇异时返回False
    Function Math_Matrix_Inv(ByVal a(,) As Double, ByRef ret(,) As Double) As Boolean
        ' b is the augmented matrix [a | I], with n rows and 2n columns.
        Dim n As Integer = a.GetLength(0), i, j As Integer, b(n - 1, 2 * n - 1) As Double, piv As List(Of Integer) = Nothing
        For i = 0 To n - 1
            For j = 0 To n - 1
                b(i, j) = a(i, j)
            Next
            b(i, n + i) = 1
        Next
        b = Rref(b, Tol(a, 0), piv)
        ' The inverse exists only if the first n pivots fall in columns 0..n-1. Pivot columns
        ' increase, so the last one being n-1 proves this. The left half is then the identity and
        ' the right half is the inverse.
        If piv.Count < n OrElse piv(n - 1) <> n - 1 Then Return False
        ReDim ret(n - 1, n - 1)
        For i = 0 To n - 1
            For j = 0 To n - 1
                ret(i, j) = b(i, n + j)
            Next
        Next
        Return True
    End Function
    '全选主元高斯-约当法原地求逆;奇异时返回False
    Function Math_Matrix_Inv2(ByVal a(,) As Double, ByRef ret(,) As Double, ByVal n As Integer) As Boolean
        ' r(k) and c(k) record the pivot row and column chosen at step k, so the permutations can
        ' be undone at the end.
        Dim i, j, k As Integer, t As Double, e As Double = Tol(a, 0), r(n - 1), c(n - 1) As Integer
        ret = a.Clone : n -= 1
        For k = 0 To n
            t = 0
            For i = k To n
                For j = k To n
                    ' Full pivoting over the remaining submatrix; t ends as the largest magnitude
                    ' found.
                    If Math.Abs(ret(i, j)) > t Then t = Math.Abs(ret(i, j)) : r(k) = i : c(k) = j
                Next
            Next
            If t <= e Then Return False
            For j = 0 To n
                t = ret(k, j) : ret(k, j) = ret(r(k), j) : ret(r(k), j) = t
            Next
            For i = 0 To n
                t = ret(i, k) : ret(i, k) = ret(i, c(k)) : ret(i, c(k)) = t
            Next
            ' Gauss-Jordan in place: the pivot becomes its reciprocal, its row is scaled, every
            ' other entry is updated, and its column is scaled by the negative reciprocal. No
            ' separate identity matrix is needed.
            ret(k, k) = 1 / ret(k, k)
            For j = 0 To n
                If j <> k Then ret(k, j) *= ret(k, k)
            Next
            For i = 0 To n
                For j = 0 To n
                    If i <> k And j <> k Then ret(i, j) -= ret(i, k) * ret(k, j)
                Next
            Next
            For i = 0 To n
                If i <> k Then ret(i, k) *= -ret(k, k)
            Next
        Next
        ' Permutations are undone in reverse order with roles swapped: a row swap of the input
        ' becomes a column swap of the inverse, and a column swap becomes a row swap.
        For k = n To 0 Step -1
            For i = 0 To n
                t = ret(i, k) : ret(i, k) = ret(i, r(k)) : ret(i, r(k)) = t
            Next
            For i = 0 To n
                t = ret(k, i) : ret(k, i) = ret(c(k), i) : ret(c(k), i) = t
            Next
        Next
        Return True
    End Function
    '消元求秩。k>0时绝对值不大于0.1^k(k最大取16)的主元视为0;k≤0(如-1)时用默认精度
    Function Math_Matrix_Rank(ByVal a(,) As Double, ByVal k As Integer) As Integer
        Dim piv As List(Of Integer) = Nothing
        ' Rref works on its own copy, so a is left unchanged; the rank is the number of pivots.
        Rref(a, Tol(a, k), piv)
        Return piv.Count
    End Function
    '判0的精度:k>0时为0.1^k,否则为 max(行数,列数)*机器精度*最大元素绝对值
    Private Function Tol(ByVal a(,) As Double, ByVal k As Integer) As Double
        ' Example: k = 3 gives 0.001, and k = 20 is capped at 1e-16. The default for a 3×4 matrix
        ' with largest entry 10 is 10*4*2.2e-16 = 8.8e-15.
        If k > 0 Then Return 0.1 ^ Math.Min(k, 16)
        Dim t As Double = 0
        For Each v As Double In a
            t = Math.Max(t, Math.Abs(v))
        Next
        Return t * Math.Max(a.GetLength(0), a.GetLength(1)) * 0.00000000000000022
    End Function
    '列主元高斯-约当消元化为行最简形,piv返回各主元所在的列
    Private Function Rref(ByVal a(,) As Double, ByVal e As Double, ByRef piv As List(Of Integer)) As Double(,)
        Dim m As Integer = a.GetLength(0) - 1, n As Integer = a.GetLength(1) - 1, r As Integer = 0, i, j, c, p As Integer, t As Double
        a = a.Clone : piv = New List(Of Integer)
        For c = 0 To n
            ' r is the next pivot row; once every row holds a pivot, the remaining columns are
            ' left as they are.
            If r > m Then Exit For
            p = r
            For i = r + 1 To m
                If Math.Abs(a(i, c)) > Math.Abs(a(p, c)) Then p = i
            Next
            ' A column whose largest remaining entry is within e gets no pivot and r stays put, so
            ' it becomes a free column.
            If Math.Abs(a(p, c)) <= e Then Continue For
            For j = c To n
                t = a(p, j) : a(p, j) = a(r, j) : a(r, j) = t
            Next
            t = a(r, c)
            ' The pivot row is scaled to put 1 at the pivot. Column c is then cleared in every
            ' other row, above and below, which gives the reduced form; rows already zero there
            ' are skipped.
            For j = c To n
                a(r, j) /= t
            Next
            For i = 0 To m
                t = a(i, c)
                If i <> r And t <> 0 Then
                    For j = c To n
                        a(i, j) -= t * a(r, j)
                    Next
                End If
            Next
            piv.Add(c) : r += 1
        Next
        Return a
    End Function
    '满秩分解a=g*s:g取a中主元所在的列(m×r),s取行最简形的非零行(r×n),返回秩r(零矩阵按r=1)
    Function Math_Matrix_SG(ByVal a(,) As Double, ByRef g(,) As Double, ByRef s(,) As Double) As Integer
        Return FullRank(a, 0, g, s)
    End Function
    Private Function FullRank(ByVal a(,) As Double, ByVal k As Integer, ByRef g(,) As Double, ByRef s(,) As Double) As Integer
        Dim piv As List(Of Integer) = Nothing, b(,) As Double = Rref(a, Tol(a, k), piv), i, j As Integer
        ' For a zero matrix the rank is reported as 1, using column 0 of a for g and row 0 of b
        ' for s, so both outputs keep a valid shape.
        If piv.Count = 0 Then piv.Add(0)
        ReDim g(a.GetLength(0) - 1, piv.Count - 1), s(piv.Count - 1, a.GetLength(1) - 1)
        ' g takes the original columns of a at the pivot positions, and s takes the first r rows
        ' of the reduced form. Example a = [[1,2],[2,4]]: piv = [0], g = [[1],[2]], s = [[1,2]],
        ' and g*s = a.
        For i = 0 To piv.Count - 1
            For j = 0 To a.GetLength(0) - 1
                g(j, i) = a(j, piv(i))
            Next
            For j = 0 To a.GetLength(1) - 1
                s(i, j) = b(i, j)
            Next
        Next
        Return piv.Count
    End Function
    '由奇异值分解a*v=u*σ求伪逆:pinv(a)=v*σ^-1*u',小于精度的奇异值按0处理;返回结果的行数(a的列数)
    Function Math_Matrix_Pinv(ByVal a(,) As Double, ByRef ret(,) As Double) As Integer
        Dim m As Integer = a.GetLength(0), n As Integer = a.GetLength(1), i, j, k As Integer, u(,), v(,) As Double
        ' Jacobi returns u = a*v with orthogonal columns of length e(k). So u(:,k)/e(k) is a left
        ' singular vector, and pinv is the sum of v(:,k)*u(:,k)'/e(k)², taken only over e(k) above
        ' the relative threshold t.
        Dim e() As Double = Jacobi(a, u, v), t As Double = e.Max * Math.Max(m, n) * 0.00000000000000022
        ReDim ret(n - 1, m - 1)
        For i = 0 To n - 1
            For j = 0 To m - 1
                For k = 0 To n - 1
                    If e(k) > t Then ret(i, j) += v(i, k) * u(j, k) / (e(k) * e(k))
                Next
            Next
        Next
        Return n
    End Function
    '由满秩分解a=g*s求伪逆:pinv(a)=s'(ss')^-1(g'g)^-1g'。k>0时以0.1^k为判秩精度,0为默认精度
    Function Math_Matrix_Pinv2(ByVal a(,) As Double, ByVal k As Integer, ByVal m As Integer, ByRef ret(,) As Double) As Integer
        Dim n As Integer = a.Length \ m, r As Integer, g(,), s(,), t(,), x(,), y(,) As Double
        r = FullRank(a, k, g, s)
        ReDim ret(n - 1, m - 1)
        ' t = g', x = g'g, y = (g'g)^-1, then x = (g'g)^-1*g', which is r×m. If the inverse fails,
        ' ret keeps the zeros from the ReDim.
        Math_Matrix_T(g, r, t)
        Math_Matrix_Mul(t, g, m, x)
        If Not Math_Matrix_Inv(x, y) Then Return n '零矩阵的伪逆为零矩阵
        Math_Matrix_Mul(y, t, r, x)
        ' t = s', y = ss', g is reused for (ss')^-1, y = s'(ss')^-1 (n×r), and ret = y*x, which is
        ' n×m.
        Math_Matrix_T(s, n, t)
        Math_Matrix_Mul(s, t, n, y)
        Math_Matrix_Inv(y, g)
        Math_Matrix_Mul(t, g, r, y)
        Math_Matrix_Mul(y, x, r, ret)
        Return n
    End Function
    '单边雅可比法奇异值分解:把a的各列两两旋转至正交,得u=a*v(u的第j列长度即第j个奇异值),返回各奇异值
    Function Jacobi(ByVal a(,) As Double, ByRef u(,) As Double, ByRef v(,) As Double) As Double()
        Dim m As Integer = a.GetLength(0) - 1, n As Integer = a.GetLength(1) - 1, i, p, q, loop_ As Integer
        Dim x, y, z, t, c, sn As Double, e(n) As Double, done As Boolean
        ' v starts as the identity and receives every rotation applied to u, so u = a*v holds
        ' throughout and v stays orthogonal.
        u = a.Clone : ReDim v(n, n)
        For i = 0 To n
            v(i, i) = 1
        Next
        For loop_ = 1 To 100
            done = True
            For p = 0 To n - 1
                For q = p + 1 To n
                    x = 0 : y = 0 : z = 0
                    For i = 0 To m
                        x += u(i, p) * u(i, p) : y += u(i, q) * u(i, q) : z += u(i, p) * u(i, q)
                    Next
                    ' A pair is skipped when the cosine of the angle between its two columns is at
                    ' most 1e-15. done stays True only for a sweep in which every pair was
                    ' skipped, and at most 100 sweeps are made.
                    If Math.Abs(z) <= 0.000000000000001 * Math.Sqrt(x * y) Then Continue For
                    done = False
                    ' Same tangent formula as the symmetric Jacobi eigen routine, applied to the
                    ' Gram entries x, y, z of the two columns, so |t| ≤ 1.
                    t = (y - x) / (2 * z)
                    t = If(t < 0, -1, 1) / (Math.Abs(t) + Math.Sqrt(t * t + 1))
                    c = 1 / Math.Sqrt(t * t + 1) : sn = t * c
                    ' One loop updates u (m+1 rows) and v (n+1 rows) together, each guarded by its
                    ' own bound.
                    For i = 0 To Math.Max(m, n)
                        If i <= m Then x = u(i, p) : y = u(i, q) : u(i, p) = c * x - sn * y : u(i, q) = sn * x + c * y
                        If i <= n Then x = v(i, p) : y = v(i, q) : v(i, p) = c * x - sn * y : v(i, q) = sn * x + c * y
                    Next
                Next
            Next
            If done Then Exit For
        Next
        ' There is one value per column of a, in column order and unsorted; the columns of u are
        ' not normalized.
        For p = 0 To n
            For i = 0 To m
                e(p) += u(i, p) * u(i, p)
            Next
            e(p) = Math.Sqrt(e(p))
        Next
        Return e
    End Function
    '克罗内克积,返回行数a_m*b_m
    Function Math_Matrix_Kronecker(ByVal a(,) As Double, ByVal b(,) As Double, ByVal a_m As Integer, ByVal b_m As Integer, ByRef ret(,) As Double) As Integer
        Dim an As Integer = a.Length \ a_m, bn As Integer = b.Length \ b_m, i, j As Integer
        ReDim ret(a_m * b_m - 1, an * bn - 1)
        For i = 0 To a_m * b_m - 1
            For j = 0 To an * bn - 1
                ' Example with 2×2 a and b: ret(3,2) = a(1,1)*b(1,0), since 3 \ 2 = 1, 2 \ 2 = 1,
                ' 3 Mod 2 = 1, and 2 Mod 2 = 0.
                ret(i, j) = a(i \ b_m, j \ bn) * b(i Mod b_m, j Mod bn)
            Next
        Next
        Return a_m * b_m
    End Function
    '1-范数(列和范数)下的条件数 ||a||*||a^-1||;非方阵或奇异时返回0
    Function Math_Matrix_Cond(ByVal a(,) As Double, ByVal m As Integer) As Double
        Dim b(,) As Double = Nothing
        If m * m <> a.Length OrElse Not Math_Matrix_Inv(a, b) Then Return 0
        ' Example [[1,2],[3,4]]: its 1-norm is 6, and the inverse [[-2,1],[1.5,-0.5]] has 1-norm
        ' 3.5, so the result is 21.
        Return Norm1(a) * Norm1(b)
    End Function
    Private Function Norm1(ByVal a(,) As Double) As Double
        Dim i, j As Integer, s, ret As Double
        ' The 1-norm is the largest absolute column sum.
        For j = 0 To a.GetLength(1) - 1
            s = 0
            For i = 0 To a.GetLength(0) - 1
                s += Math.Abs(a(i, j))
            Next
            ret = Math.Max(ret, s)
        Next
        Return ret
    End Function
    '谱范数下的条件数:最大奇异值/最小奇异值;最小奇异值为0时返回0
    Function Math_Matrix_Spectral_norm_Cond(ByVal a(,) As Double, ByVal m As Integer) As Double
        Dim u(,), v(,) As Double, e() As Double
        ' Jacobi returns one value per column, and for a wide matrix some column norms would be
        ' zero even at full rank. The transpose has the same singular values, so it is used
        ' instead.
        If m < a.Length \ m Then Math_Matrix_T(a, a.Length \ m, u) : a = u '宽矩阵按其转置算
        e = Jacobi(a, u, v)
        ' The smallest value counts as zero when it is at most the largest times the count times
        ' 2.2e-16.
        If e.Min <= e.Max * e.Length * 0.00000000000000022 Then Return 0
        Return e.Max / e.Min
    End Function
    '判断正定:1对称正定,0对称非正定,-1非对称(含非方阵)。用乔累斯基分解判定
    Function Math_Matrix_SPD(ByVal a(,) As Double) As Integer
        Dim n As Integer = a.GetLength(0) - 1, i, j, k As Integer, l(n, n) As Double, s As Double
        If a.GetLength(1) <> n + 1 Then Return -1
        For i = 0 To n
            For j = 0 To i - 1
                If a(i, j) <> a(j, i) Then Return -1
            Next
        Next
        ' Same column-by-column Cholesky as Math_Matrix_LLt, with an exact zero test; l serves
        ' only as scratch space.
        For j = 0 To n
            For i = j To n
                s = a(i, j)
                For k = 0 To j - 1
                    s -= l(i, k) * l(j, k)
                Next
                If i = j Then
                    If s <= 0 Then Return 0
                    l(j, j) = Math.Sqrt(s)
                Else
                    l(i, j) = s / l(j, j)
                End If
            Next
        Next
        Return 1
    End Function
    '值域的标准正交基:奇异值分解中非0奇异值对应的u的各列(单位化),按奇异值从大到小;返回行数m,零矩阵返回0
    Function Math_Matrix_Orth(ByVal a(,) As Double, ByVal m As Integer, ByRef ret(,) As Double) As Integer
        Dim u(,), v(,) As Double, i, j As Integer
        Dim e() As Double = Jacobi(a, u, v), t As Double = e.Max * Math.Max(m, e.Length) * 0.00000000000000022
        ' Indices of values above the relative threshold, ordered by value descending, choose
        ' which u columns are kept. Dividing by e gives each one unit length.
        Dim idx As List(Of Integer) = Enumerable.Range(0, e.Length).Where(Function(x) e(x) > t).OrderByDescending(Function(x) e(x)).ToList
        If idx.Count = 0 Then Return 0
        ReDim ret(m - 1, idx.Count - 1)
        For i = 0 To m - 1
            For j = 0 To idx.Count - 1
                ret(i, j) = u(i, idx(j)) / e(idx(j))
            Next
        Next
        Return m
    End Function
    '施密特正交化:方阵的各列依次正交化并单位化;非方阵或各列线性相关时返回False
    Function Math_Matrix_Schmidt(ByVal a(,) As Double, ByRef ret(,) As Double) As Boolean
        Dim n As Integer = a.GetLength(0) - 1, i, j, k As Integer, s As Double, e As Double = Tol(a, 0)
        If a.GetLength(1) <> n + 1 Then Return False
        ret = a.Clone
        ' Modified Gram-Schmidt: each projection coefficient uses the column as already reduced by
        ' the earlier ones.
        For j = 0 To n
            For k = 0 To j - 1
                s = 0
                For i = 0 To n
                    s += ret(i, k) * ret(i, j)
                Next
                For i = 0 To n
                    ret(i, j) -= s * ret(i, k)
                Next
            Next
            s = 0
            For i = 0 To n
                s += ret(i, j) * ret(i, j)
            Next
            s = Math.Sqrt(s)
            ' A column left with length within the default tolerance depends on the earlier ones;
            ' ret is then only partly processed.
            If s <= e Then Return False
            For i = 0 To n
                ret(i, j) /= s
            Next
        Next
        Return True
    End Function
    '离差方阵:各行为样本、各列为变量,返回 Σ(x-均值)'(x-均值),行数为列数n
    Function Math_Matrix_Scatter(ByVal a(,) As Double, ByVal m As Integer, ByRef ret(,) As Double) As Integer
        Dim n As Integer = a.Length \ m, i, j, k As Integer, avg(n - 1) As Double
        For j = 0 To n - 1
            For i = 0 To m - 1
                ' Each column mean is built by adding a/m over the rows. Example: a column [1,3]
                ' has mean 2 and deviations -1 and 1, so its diagonal entry is 2.
                avg(j) += a(i, j) / m
            Next
        Next
        ReDim ret(n - 1, n - 1)
        For j = 0 To n - 1
            For k = 0 To n - 1
                For i = 0 To m - 1
                    ret(j, k) += (a(i, j) - avg(j)) * (a(i, k) - avg(k))
                Next
            Next
        Next
        Return n
    End Function
    '9宫格数独求解(0为空格)。返回:0非9*9,1有非0-9的数,2已给数字相互冲突,3无解,9成功
    Function Sudoku9(ByVal a(,) As Double, ByVal m As Integer, ByRef ret(,) As Double) As Integer
        If m <> 9 Or a.Length <> 81 Then Return 0
        Dim i, j As Integer
        For Each v As Double In a
            ' Each entry must be an integer from 0 to 9.
            If v < 0 Or v > 9 Or v <> Int(v) Then Return 1
        Next
        ret = a.Clone
        For i = 0 To 8
            For j = 0 To 8
                ' The cell is cleared while it is checked, so a given does not conflict with
                ' itself. ret already holds every given from the clone, so each given is checked
                ' against all others; it is restored afterwards.
                ret(i, j) = 0
                If a(i, j) <> 0 And Not SudokuOk(ret, i, j, a(i, j)) Then Return 2
                ret(i, j) = a(i, j)
            Next
        Next
        ' SudokuFill fills ret in place through the shared array reference.
        Return If(SudokuFill(ret, 0), 9, 3)
    End Function
    '数字v能否填入(i,j):同行、同列、同宫均无v
    Private Function SudokuOk(ByVal g(,) As Double, ByVal i As Integer, ByVal j As Integer, ByVal v As Double) As Boolean
        For k As Integer = 0 To 8
            ' k walks the row, the column and the 3×3 box together. The box cell is at row i - i
            ' Mod 3 + k \ 3 and column j - j Mod 3 + k Mod 3; for example, i = 4, j = 7, k = 5
            ' gives (4,8).
            If g(i, k) = v Or g(k, j) = v Or g(i - i Mod 3 + k \ 3, j - j Mod 3 + k Mod 3) = v Then Return False
        Next
        Return True
    End Function
    '回溯法从第p格(按行计数)起填满g
    Private Function SudokuFill(ByVal g(,) As Double, ByVal p As Integer) As Boolean
        If p = 81 Then Return True
        ' p counts cells row by row, cell p being (p \ 9, p Mod 9); given cells are skipped.
        If g(p \ 9, p Mod 9) <> 0 Then Return SudokuFill(g, p + 1)
        For v As Integer = 1 To 9
            If SudokuOk(g, p \ 9, p Mod 9, v) Then
                g(p \ 9, p Mod 9) = v
                If SudokuFill(g, p + 1) Then Return True
            End If
        Next
        ' Resetting the cell to 0 before returning False lets earlier levels retry with the board
        ' as it was.
        g(p \ 9, p Mod 9) = 0
        Return False
    End Function
End Module
