' Matrix commands of the calculator form: cubic-spline interpolation, building a sparse matrix and
' finding its rank or solving with it, Schur decomposition, Jordan normal form, and element-wise
' Ai, Bi and Bessel evaluation. Each command receives variable names or literals as strings and
' looks names up with GetMathIndex, where -1 means unknown. It reads the data from Math1 with GetK
' and usually flattens it row by row into the vectors the Math_Matrix_* routines take. Math1(i).m
' holds a variable's row count, so the column count is derived as Length \ m. Results are
' reshaped, stored through MathIndex(name_), m and SetK, and shown with 显示矩阵; bad input appends a
' message to RichTextBox_math1 and returns before anything is stored.
Imports System.Math
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

#Region "二维插值"
    ''' <summary>
    ''' Reads knots x and values y as equal-shaped matrices, the two end derivatives, and the points
    ''' valse, then passes them to Math_Matrix_Spline3. The interpolated values are returned in the
    ''' shape of valse.
    ''' </summary>
    Private Sub Spline3(ByVal x As String, ByVal y As String, ByVal y_StartDiff As String, ByVal y_EndDiff As String, ByVal valse As String, ByVal name_ As String)
        'x,y为第一个矩阵的数据
        Dim i, x_K, m, n, row As Integer, xi1(0) As Double, yi(0, 0) As Double, rp(0, 0) As Double
        Dim xi(0, 0) As Double, dyn As Double, ff1(,) As Double, dy0 As Double
        i = GetMathIndex(x)
        If i = -1 Then
            RichTextBox_math1.Text += vbCrLf & "无法识别的矩阵变量:" & x
            Exit Sub
        End If
        Math1(i).GetK(rp)

        m = Math1(i).m
        ' n becomes the last column index and m the last row index. For a 2x3 matrix, rp.Length is
        ' 6, so n = 6\2 - 1 = 2 and m = 1.
        n = (rp.Length \ m) - 1
        m = m - 1
        ' The knots are gathered into a single column, row by row, so [1 2;3 4] gives knots 1, 2,
        ' 3, 4.
        ReDim xi(rp.Length - 1, 0)
        x_K = 0
        For row = 0 To m
            For i = 0 To n
                xi(x_K, 0) = rp(row, i)
                x_K += 1
            Next
        Next
        i = GetMathIndex(y)
        If i = -1 Then
            RichTextBox_math1.Text += vbCrLf & "无法识别的矩阵变量:" & y
            Exit Sub
        End If
        Math1(i).GetK(rp)
        ' y must match x in element count and in row count, so each knot pairs with the value at
        ' the same flattened position.
        If Not (rp.Length = xi.Length) Or Not (m = Math1(i).m - 1) Then
            RichTextBox_math1.Text += vbCrLf & "矩阵变量维数不一致:" & x & "、" & y
            Exit Sub
        End If
        ReDim yi((xi.Length - 1), 0)
        x_K = 0
        For row = 0 To m
            For i = 0 To n
                yi(x_K, 0) = rp(row, i)
                x_K += 1
            Next
        Next

        ' A derivative is either a one-element matrix variable or a literal. The literal goes
        ' through VB's implicit String-to-Double conversion, which throws on non-numeric text, and
        ' that exception is caught here.
        i = GetMathIndex(y_StartDiff)
        If i = -1 Then
            Try
                dy0 = y_StartDiff
            Catch ex As Exception
                RichTextBox_math1.Text += vbCrLf & "错误的导数数值:" & y_StartDiff
                Exit Sub
            End Try
        Else
            Math1(i).GetK(rp)
            If rp.Length <> 1 Then
                RichTextBox_math1.Text += vbCrLf & "错误的导数数值:" & y_StartDiff & ",当其为矩阵变量时只能由一个数据."
                Exit Sub
            End If
            dy0 = rp(0, 0)
        End If

        i = GetMathIndex(y_EndDiff)
        If i = -1 Then
            Try
                dyn = y_EndDiff
            Catch ex As Exception
                RichTextBox_math1.Text += vbCrLf & "错误的导数数值:" & y_EndDiff
                Exit Sub
            End Try
        Else
            Math1(i).GetK(rp)
            If rp.Length <> 1 Then
                RichTextBox_math1.Text += vbCrLf & "错误的导数数值:" & y_EndDiff & ",当其为矩阵变量时只能由一个数据."
                Exit Sub
            End If
            dyn = rp(0, 0)
        End If

        ' A literal gives a single point and sets m = n = 0, so the result is 1x1. A matrix
        ' variable is flattened and keeps its m and n, so the results fold back into its shape.
        i = GetMathIndex(valse)
        If i = -1 Then
            Try
                xi1(0) = valse
            Catch ex As Exception
                RichTextBox_math1.Text += vbCrLf & "无法识别的变量:" & valse
                Exit Sub
            End Try
            m = 0 : n = 0
        Else
            Math1(i).GetK(rp)
            m = Math1(i).m
            n = (rp.Length \ m) - 1
            m = m - 1
            x_K = 0
            ReDim xi1(rp.Length - 1)
            For row = 0 To m
                For i = 0 To n
                    xi1(x_K) = rp(row, i)
                    x_K += 1
                Next
            Next
        End If
        ReDim ff1(0, 0)

        ' xi.Length is the knot count. ff1 returns one value per point in column 0, in flattened
        ' order, which the loop below refolds row by row.
        If Math_Matrix_Spline3(xi, yi, dy0, dyn, xi.Length, xi1, ff1) Then
            ReDim rp(m, n)
            x_K = 0
            For row = 0 To m
                For i = 0 To n
                    rp(row, i) = ff1(x_K, 0)
                    x_K += 1
                Next
            Next
            ' The target is resolved only after success, so a failed call leaves name_ untouched.
            i = MathIndex(name_)
            Math1(i).m = (m + 1)
            Math1(i).SetK(rp)
            显示矩阵(rp, m + 1, i)
        Else
            RichTextBox_math1.Text += vbCrLf & "函数执行有误.请仔细检查第一个矩阵变量的数据是否超过4个,且其大小是否按由小到大排列,且没有重复的数据出现!"
        End If
    End Sub
#End Region

#Region "稀疏矩阵"
    ''' <summary>
    ''' data, col and row are same-shaped matrices, flattened row by row into parallel arrays, so
    ''' position K describes one nonzero entry. With IsRank = 1, a scalar b goes to
    ''' Math_Matrix_Sparse_Rank. With IsRank = 0, a right-hand-side matrix b goes to
    ''' Math_Matrix_SparseSolveGauss.
    ''' </summary>
    Private Sub SparseMatrixSolve_Or_Rank(ByVal data_ As String, ByVal col_ As String, ByVal row_ As String, _
                                          ByVal b_ As String, ByVal name_ As String, ByVal IsRank As Short)
        Dim i, n, m, K, j As Integer, rp(,) As Double, data() As Double, col() As Integer, row() As Integer
        Dim b() As Double, b1 As Double, b_1(,) As Double
        ' b starts as one zero slot, so an empty b_ with IsRank > 0 leaves b(0) = 0.
        ReDim rp(0, 0), data(0), col(0), row(0), b(0)
        '获取data数据
        i = GetMathIndex(data_)
        If i = -1 Then
            RichTextBox_math1.Text += vbCrLf & "无法识别的矩阵变量:" & data_
            Exit Sub
        End If
        Math1(i).GetK(rp)
        m = Math1(i).m
        n = (rp.Length \ m) - 1
        m -= 1
        ReDim data(rp.Length - 1)
        K = 0
        For i = 0 To m
            For j = 0 To n
                data(K) = rp(i, j)
                K += 1
            Next
        Next
        '获取col信息
        i = GetMathIndex(col_)
        If i = -1 Then
            RichTextBox_math1.Text += vbCrLf & "无法识别的矩阵变量:" & col_
            Exit Sub
        End If
        Math1(i).GetK(rp)
        ' col must match data in element count and row count, which keeps data(K), col(K) and
        ' row(K) aligned.
        If Not (rp.Length = data.Length) Or Not (Math1(i).m = m + 1) Then
            RichTextBox_math1.Text += vbCrLf & "矩阵变量维数不一致:" & col_
            Exit Sub
        End If
        ReDim col(data.Length - 1)
        K = 0
        For i = 0 To m
            For j = 0 To n
                ' col is Integer, so each Double index is converted implicitly, which rounds to
                ' the nearest integer (ties to even).
                col(K) = rp(i, j)
                K += 1
            Next
        Next
        '获取row信息
        i = GetMathIndex(row_)
        If i = -1 Then
            RichTextBox_math1.Text += vbCrLf & "无法识别的矩阵变量:" & row_
            Exit Sub
        End If
        Math1(i).GetK(rp)
        If Not (rp.Length = data.Length) Or Not (Math1(i).m = m + 1) Then
            RichTextBox_math1.Text += vbCrLf & "矩阵变量维数不一致:" & row_
            Exit Sub
        End If
        ReDim row(data.Length - 1)
        K = 0
        For i = 0 To m
            For j = 0 To n
                row(K) = rp(i, j)
                K += 1
            Next
        Next
        '计算-Rank或者求解矩阵
        If IsRank > 0 Then
            ' "e" and "pi" map to E and PI from the imported System.Math.
            If b_ = "e" Then
                b(0) = E
            ElseIf b_ = "pi" Then
                b(0) = PI
            ElseIf b_ <> "" Then
                Try
                    b(0) = b_
                Catch ex As Exception
                    RichTextBox_math1.Text += vbCrLf & "无法识别的数字变量:" & b_
                    Exit Sub
                End Try
            End If
        Else
            i = GetMathIndex(b_)
            If i = -1 Then
                RichTextBox_math1.Text += vbCrLf & "无法识别的矩阵变量:" & b_
                Exit Sub
            End If
            Math1(i).GetK(rp)
            ' m and n are overwritten with the shape of b, and the solution reuses that shape
            ' below.
            m = Math1(i).m
            n = (rp.Length \ m) - 1
            m -= 1
            ReDim b(rp.Length - 1)
            K = 0
            For i = 0 To m
                For j = 0 To n
                    b(K) = rp(i, j)
                    K += 1
                Next
            Next
        End If
        If IsRank = 1 Then '求rank值
            b1 = 0
            ' Only b(0) is passed in, and the routine writes the result into b1. The output is
            ' stored as a 1x1 matrix with m = 1.
            If Math_Matrix_Sparse_Rank(data, col, row, b(0), b1) Then
                ReDim rp(0, 0) : rp(0, 0) = b1 : m = 1
            Else
                RichTextBox_math1.Text += vbCrLf & "运算出错.请仔细检查稀疏矩阵求解格式是否正确."
                Exit Sub
            End If
        ElseIf IsRank = 0 Then '求解线性方程
            ReDim b_1(0, 0)
            ' rp still has the shape of b from the GetK above, so the solution column b_1 is
            ' folded back row by row into that shape. m then becomes the row count of b.
            If Math_Matrix_SparseSolveGauss(data, col, row, b, b_1) Then
                K = 0
                For i = 0 To m
                    For j = 0 To n
                        rp(i, j) = b_1(K, 0)
                        K += 1
                    Next
                Next
                m += 1
            Else
                RichTextBox_math1.Text += vbCrLf & "运算出错.请仔细检查稀疏矩阵求解格式是否正确."
                Exit Sub
            End If
        ElseIf IsRank = 2 Then
        End If
        i = MathIndex(name_)
        Math1(i).m = m
        Math1(i).SetK(rp)

        显示矩阵(rp, m, i)

    End Sub
#End Region

#Region "创建稀疏矩阵"
    ''' <summary>
    ''' Has two modes. With c empty, it splits the dense matrix k into its nonzero values and their
    ''' 1-based column and row numbers. Otherwise it builds a dense matrix from the values k,
    ''' columns c and rows r, sized by the largest index or by the explicit col_max and row_max.
    ''' </summary>
    Private Sub SparseCreate(ByVal k As String, ByVal c As String, ByVal r As String, ByVal col_max As String, _
                             ByVal row_max As String, ByVal name_ As String)


        Dim M(0, 0) As Double, i, n As Integer, mk(,) As Double, n_ As Integer, M1(,) As Double, M2(,) As Double, j As Integer

        i = GetMathIndex(k)
        If i = -1 Then
            RichTextBox_math1.Text += vbCrLf & "无法识别的矩阵变量:" & k
            Exit Sub
        End If
        ' n is the row count of k and n_ its column count; each branch lowers them to last indices
        ' where it needs to.
        n = Math1(i).m : Math1(i).GetK(M) : n_ = (M.Length \ n)
        If c = "" Then
            Dim it As Integer
            it = 0
            '获取第一个维数的非0元素的个数
            n -= 1 : n_ -= 1
            ' The first pass counts the nonzeros so the three one-row results are sized exactly.
            ' The second pass fills them in row-major order. For example, [0 5;7 0] gives values
            ' [5 7], col [2 1] and row [1 2].
            For i = 0 To n
                For j = 0 To n_
                    If M(i, j) <> 0 Then
                        it += 1
                    End If
                Next
            Next
            it -= 1
            ReDim mk(0, it), M1(0, it), M2(0, it)
            it = 0
            For i = 0 To n
                For j = 0 To n_
                    If M(i, j) <> 0 Then
                        mk(0, it) = M(i, j)
                        M1(0, it) = j + 1
                        M2(0, it) = i + 1
                        it += 1
                    End If
                Next
            Next
            i = MathIndex(name_)
            Math1(i).m = 1
            Math1(i).SetK(mk)
            显示矩阵(mk, 1, i)
            ' The indices go to the fixed names col and row. When name_ is one of those, the
            ' indices are stored as col_ or row_ instead, so they don't overwrite the values just
            ' stored.
            If name_ = "col" Then
                k = "col_"
            Else
                k = "col"
            End If
            i = MathIndex(k)
            Math1(i).m = 1
            Math1(i).SetK(M1)
            显示矩阵(M1, 1, i)
            If name_ = "row" Then
                k = "row_"
            Else
                k = "row"
            End If
            i = MathIndex(k)
            Math1(i).m = 1
            Math1(i).SetK(M2)
            显示矩阵(M2, 1, i)
        Else
            Dim M1_(0, 0) As Double, m_max As Integer, M2_(0, 0) As Double, n_max As Integer
            m_max = 0 : n_max = 0
            i = GetMathIndex(c)
            If i = -1 Then
                RichTextBox_math1.Text += vbCrLf & "无法识别的矩阵变量:" & c
                Exit Sub
            End If
            Math1(i).GetK(M1_)
            ' c must have as many elements and rows as k, so each value has its own column number.
            If Not (M1_.Length = M.Length) Or Not (n = Math1(i).m) Then
                RichTextBox_math1.Text += vbCrLf & "无矩阵维数不一致:" & c
                Exit Sub
            End If
            ' Every index must be at least 1. m_max collects the largest column and n_max the
            ' largest row, after CInt rounding, and these set the default size of the result.
            For i = 0 To n - 1
                For j = 0 To n_ - 1
                    If M1_(i, j) < 1 Then
                        RichTextBox_math1.Text += vbCrLf & c & "矩阵里的下标数据不能小于1"
                        Exit Sub
                    End If
                    If CInt(M1_(i, j)) > m_max Then m_max = CInt(M1_(i, j))
                Next
            Next
            i = GetMathIndex(r)
            If i = -1 Then
                RichTextBox_math1.Text += vbCrLf & "无法识别的矩阵变量:" & r
                Exit Sub
            End If
            Math1(i).GetK(M2_)
            If Not (M2_.Length = M.Length) Or Not (n = Math1(i).m) Then
                RichTextBox_math1.Text += vbCrLf & "无矩阵维数不一致:" & r
                Exit Sub
            End If
            For i = 0 To n - 1
                For j = 0 To n_ - 1
                    If M2_(i, j) < 1 Then
                        RichTextBox_math1.Text += vbCrLf & r & "矩阵里的下标数据不能小于1"
                        Exit Sub
                    End If
                    If CInt(M2_(i, j)) > n_max Then n_max = CInt(M2_(i, j))
                Next
            Next
            ' An explicit size can enlarge the result but may not be below the largest index; "e"
            ' and "pi" count as 2 and 3 here.
            If col_max <> "" Then
                If col_max = "e" Then
                    i = 2
                ElseIf col_max = "pi" Then
                    i = 3
                Else
                    Try
                        i = col_max
                    Catch ex As Exception
                        RichTextBox_math1.Text += vbCrLf & "错误的数字变量:" & col_max
                        Exit Sub
                    End Try
                End If
                If m_max > i Then
                    RichTextBox_math1.Text += vbCrLf & "矩阵设置的列数的维数小于给定的列里的最大值:" & m_max.ToString
                    Exit Sub
                Else
                    m_max = i
                End If
            End If
            If row_max <> "" Then
                If row_max = "e" Then
                    j = 2
                ElseIf row_max = "pi" Then
                    j = 3
                Else
                    Try
                        j = row_max
                    Catch ex As Exception
                        RichTextBox_math1.Text += vbCrLf & "错误的数字变量:" & row_max
                        Exit Sub
                    End Try
                End If
                If n_max > j Then
                    RichTextBox_math1.Text += vbCrLf & "矩阵设置的行数的维数小于给定的行里的最大值:" & n_max.ToString
                    Exit Sub
                Else
                    n_max = j
                End If
            End If
            m_max -= 1 : n_max -= 1
            ' mk has n_max rows and m_max columns and starts all zero; each value lands at (row-1,
            ' col-1). When two entries share a position, the later one in row-major order wins.
            ' For example, values [5 7] with cols [1 3] and rows [2 1] give a 2x3 matrix with 5 at
            ' (2,1) and 7 at (1,3).
            ReDim mk(n_max, m_max)
            n -= 1 : n_ -= 1
            For i = 0 To n
                For j = 0 To n_
                    mk(CInt(M2_(i, j)) - 1, CInt(M1_(i, j)) - 1) = M(i, j)
                Next
            Next
            n_max += 1
            i = MathIndex(name_)
            Math1(i).m = n_max
            Math1(i).SetK(mk)
            显示矩阵(mk, n_max, i)
        End If
    End Sub
#End Region

#Region "Schur分解"
    Private Sub Schur(ByVal k As String, ByVal loopnumber As String, ByVal erro As String, ByVal name_ As String)
        Dim i, m, n As Integer, rp(,) As Double, erro_ As Double, ret(,) As Double
        ReDim rp(0, 0), ret(0, 0)
        i = GetMathIndex(k)
        If i = -1 Then
            RichTextBox_math1.Text += vbCrLf & "无法识别的矩阵变量:" & k
            Exit Sub
        End If
        Math1(i).GetK(rp)
        m = Math1(i).m
        ' The matrix is square only when its element count is m*m.
        If m * m <> rp.Length Then
            RichTextBox_math1.Text += vbCrLf & "只支持方阵的Schur分解:" & k
            Exit Sub
        End If
        ' "e" and "pi" become 2 and 3, but the lower bound applied below lifts both to 100.
        If loopnumber = "e" Then
            n = 2
        ElseIf loopnumber = "pi" Then
            n = 3
        Else
            Try
                n = loopnumber
            Catch ex As Exception
                RichTextBox_math1.Text += vbCrLf & "错误的循环次数:" & loopnumber
                Exit Sub
            End Try
        End If
        If erro = "e" Then
            erro_ = 2
        ElseIf erro = "pi" Then
            erro_ = 3
        Else
            Try
                ' CInt rounds, so "10.6" becomes 11.
                erro_ = CInt(erro)
            Catch ex As Exception
                RichTextBox_math1.Text += vbCrLf & "错误的0控制变量:" & erro
                Exit Sub
            End Try
        End If
        ' At least 100 iterations are used, and an error control outside 1..16 is replaced by 12.
        ' For example, loopnumber 50 becomes 100 and erro 20 becomes 12.
        If n < 100 Then
            n = 100
        End If
        If erro_ < 1 Or erro_ > 16 Then
            erro_ = 12
        End If
        ' ret is stored as an m x m matrix; n is reused as the target index.
        If Math_Matrix_Schur(rp, m, n, erro_, ret, False) Then
            n = MathIndex(name_)
            Math1(n).m = m
            Math1(n).SetK(ret)
            显示矩阵(ret, m, n)
        Else
            RichTextBox_math1.Text += vbCrLf & "Schur分解失败.请仔细检查矩阵是否有误."
        End If
    End Sub
#End Region

#Region "若尔当标准型"
    ''' <summary>
    ''' Returns 0 when k is not square or the eigenvalues cannot be found. Returns -1 when some
    ''' eigenvalue is complex, after only printing a diagonal form. Returns 1 when ret holds the
    ''' real Jordan form. At entry, a refers to the same array object as k.
    ''' </summary>
    Private Function Jordan(ByVal k(,) As Double, ByVal m As Integer, ByRef ret(,) As Double) As Short
        Dim bl(,) As Double, i As Integer, s As String, j As Integer, a(,) As Double = k
        If m * m <> k.Length Then
            Return 0
        End If
        ReDim bl(0, 0)
        If Math_Matrix_EigenValue(k, m, 1000, 10, bl, False) Then
            ' From here on, k is read as m rows of eigenvalues: column 0 holds the real part and
            ' column 1 the imaginary part. a keeps the matrix.
            Int2(bl, m, k)
        Else
            Return 0
        End If
        m -= 1
        ' i is set to -1 before Exit For to flag a complex eigenvalue. A loop that completes
        ' leaves i at m + 1, so -1 can only come from this flag.
        For i = 0 To m
            If k(i, 1) <> 0 Then
                i = -1 : Exit For
            End If
        Next
        If i = -1 Then
            s = ""
            ' Row i gets i leading "0  " and m - i trailing "  0" around its eigenvalue written as
            ' a+bi. For eigenvalues 1±2i this gives [1+2i  0 / 0  1-2i].
            For i = 0 To m
                j = i
                While j > 0
                    j -= 1 : s += "0  "
                End While
                s = s & k(i, 0).ToString
                If k(i, 1) > 0 Then
                    s = s & "+" & k(i, 1).ToString & "i"
                ElseIf k(i, 1) < 0 Then
                    s = s & k(i, 1).ToString & "i"
                End If
                j = m - i
                While j > 0
                    j -= 1 : s += "  0"
                End While
                If i < m Then
                    s = s & vbCrLf
                End If
            Next
            s = "[" & s & "]"
            RichTextBox_math1.Text += vbCrLf & "原矩阵在复数域内的约当标准型 =" & vbCrLf & s
            ' Moves the caret to the end of the output.
            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
            Return -1
        End If
        ReDim ret(m, m)
        ' An exchange sort puts the real parts in ascending order, using bl(0,0) as the swap
        ' temporary. This makes equal eigenvalues adjacent, which the run scan below needs. Runs
        ' are found by exact equality, so values that differ in their last digits form separate
        ' runs.
        For i = 0 To m
            j = i
            While j < m
                j += 1
                If k(i, 0) > k(j, 0) Then
                    bl(0, 0) = k(i, 0) : k(i, 0) = k(j, 0) : k(j, 0) = bl(0, 0)
                End If
            End While
            ret(i, i) = k(i, 0)
        Next
        ' k(0,0) is reused to hold the value of the current run, and j marks where the run starts.
        ' Each run of exactly equal diagonal values gets the 1s of its Jordan blocks on the
        ' superdiagonal. For example, [2 1;0 2] gives ret(0,1) = 1, and the identity none.
        j = -1
        For i = 0 To m
            If j = -1 Then
                k(0, 0) = ret(i, i) : j = i
            ElseIf ret(i, i) <> k(0, 0) Then
                JordanBlocks(a, ret, j, i - 1)
                j = i
                k(0, 0) = ret(i, i)
            End If
        Next
        ' The last run is never closed inside the loop, so it is handled here.
        JordanBlocks(a, ret, j, m)
        Return 1
    End Function

    ''' <summary>
    ''' Puts the 1s of the Jordan blocks of the eigenvalue on rows s..e of ret on the superdiagonal,
    ''' largest block first. With N = a - ret(s,s)*I, d(t) = rank(N^(t-1)) - rank(N^t) blocks are at
    ''' least t long.
    ''' </summary>
    Private Sub JordanBlocks(ByVal a(,) As Double, ByVal ret(,) As Double, ByVal s As Integer, ByVal e As Integer)
        ' nt is a clone, so subtracting the eigenvalue leaves a unchanged for the caller's later
        ' runs. d has a slot for each t from 1 to the run length e - s + 1.
        Dim n As Integer = a.GetLength(0), nt(,) As Double = a.Clone, p(,) As Double, d(e - s + 2) As Integer, t, r, b As Integer
        For t = 0 To n - 1 : nt(t, t) -= ret(s, s) : Next
        p = nt.Clone : r = n
        For t = 1 To e - s + 1
            ' r holds rank(N^(t-1)), starting at n for N^0, so d(t) is the drop in rank. p is then
            ' multiplied by nt so that the next pass uses the next power.
            d(t) = r - Math_Matrix_Rank(p, 8) : r -= d(t)
            Math_Matrix_Mul(p, nt, n, p)
        Next
        ' Block b is as long as the number of t with d(t) >= b.
        For b = 1 To d(1)
            r = 0
            For t = 1 To e - s + 1
                If d(t) >= b Then r += 1
            Next
            For t = 2 To r
                ' ret is passed ByVal, but it is an array, so element writes reach the caller's
                ' matrix. The s < e guard keeps the 1s inside the run.
                If s < e Then ret(s, s + 1) = 1
                s += 1
            Next
            ' Steps past the block's last row, which has no 1 to its right.
            s += 1
        Next
    End Sub
#End Region

#Region "Bi Or Ai"
    ''' <summary>
    ''' Applies Ai or Bi to each element of the m-row matrix k, and ret takes the same shape.
    ''' </summary>
    Private Sub Ai_Or_Bi(ByVal k(,) As Double, ByVal m As Integer, ByVal Is_Ai As Boolean, ByRef ret(,) As Double)
        Dim i, n, j As Integer
        n = (k.Length \ m) - 1 : m -= 1
        ReDim ret(m, n)
        If Is_Ai Then
            For i = 0 To m
                For j = 0 To n
                    ret(i, j) = Ai(k(i, j))
                Next
            Next
        Else
            For i = 0 To m
                For j = 0 To n
                    ret(i, j) = Bi(k(i, j))
                Next
            Next
        End If
    End Sub
#End Region

#Region "贝塞尔函数"
    Private Sub Bessel(ByVal k1 As String, ByVal a1 As String, ByVal n1 As String, ByVal name_ As String)
        Dim rp(0, 0) As Double, m, n As Integer, TF As Boolean
        m = GetMathIndex(k1)
        If m = -1 Then
            Try
                ' A literal becomes a 1x1 matrix with one row.
                rp(0, 0) = k1
            Catch ex As Exception
                RichTextBox_math1.Text += vbCrLf & "错误的变量:" & k1
                Exit Sub
            End Try
            m = 1
        Else
            Math1(m).GetK(rp)
            m = Math1(m).m
        End If
        Try
            ' a1 must convert to an Integer, and that value is passed on as n.
            n = a1
        Catch ex As Exception
            RichTextBox_math1.Text += vbCrLf & "错误的数字变量:" & a1
            Exit Sub
        End Try
        ' A whole number that rounds to 0, such as "0.4", selects Bessel1. Any other number, or
        ' "e" or "pi", selects Bessel2.
        If n1 = "e" Or n1 = "pi" Then
            TF = False
        Else
            Try
                If CInt(n1) = 0 Then
                    TF = True
                Else
                    TF = False
                End If
            Catch ex As Exception
                RichTextBox_math1.Text += vbCrLf & "错误的数字变量:" & n1
                Exit Sub
            End Try
        End If
        If TF Then
            Bessel1(rp, m, n)
        Else
            Bessel2(rp, m, n)
        End If
        ' rp, as left by the routine called above, is stored with m rows; n is reused as the
        ' target index.
        n = MathIndex(name_)
        Math1(n).m = m
        Math1(n).SetK(rp)
        显示矩阵(rp, m, n)
    End Sub
#End Region

End Class
