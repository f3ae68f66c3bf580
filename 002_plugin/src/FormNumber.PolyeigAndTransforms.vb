' Implements calculator commands that turn symbolic polynomial strings into coefficient matrices,
' find polynomial roots and count real roots, and build Hurwitz, Lehmer, Givens and Hamiltonian
' matrices, DFT/FFT results and row sums. Symbolic variables live in the two-row SymsMath table,
' with names in row 0 and text in row 1. Numeric matrices live in Math1 slots, which hold a row
' count m and data through GetK/SetK. Most commands first resolve input handles with
' GetMathIndex/GetSymIndex, where -1 means not found. They then compute into local arrays, and
' only on success take the target slot via MathIndex/SymIndex, set m before SetK, and echo the
' result. Errors are appended to RichTextBox_math1 and the command returns without writing a
' result. PolyGetMatrixFromSym is the shared parser behind Hurwitz, Polyeig, PolySymToMatrix and
' PolySturm_.
Imports System.Math
Partial Public Class FormNumber
    Inherits Form

    ''' <summary>
    ''' 将符号转换为矩阵
    ''' </summary>
    ''' <param name="f">符号变量句柄</param>
    ''' <param name="Name_">结果的矩阵句柄</param>
    Private Sub SymToMatrix(ByVal f As String, ByVal Name_ As String)
        ' Looks up symbol f by name, scanning SymsMath columns from the last one down. Because the
        ' loop decrements while i >= 2, the lowest column compared is 1 and column 0 is never
        ' matched.
        Dim i As Integer
        i = SymsMath.Length \ 2
        While i >= 2
            i = i - 1
            If SymsMath(0, i) = f Then
                Dim st As String
                st = SymsMath(1, i)
                ' Normalises the text into a row-separated form: CR is dropped, LF becomes the ';'
                ' row separator, commas become spaces, and runs of spaces collapse to one. For
                ' example, "1,2" CRLF "3  4" becomes "1 2;3 4".
                st = st.Replace(vbCr, "")
                st = st.Replace(vbLf, ";")
                st = st.Replace(",", " ")
                While st.IndexOf("  ") <> -1
                    st = st.Replace("  ", " ")
                End While
                Dim ss() As String
                ss = st.Split(";")

                Dim a, b, m As Integer
                i = ss.Length
                Try
                    ' Since spaces were already collapsed, each row can carry at most one leading
                    ' and one trailing space, and a single trim of each suffices.
                    While i > 0
                        i = i - 1
                        If ss(i).EndsWith(" ") Then
                            ss(i) = Mid(ss(i), 1, ss(i).Length - 1)
                        End If
                        If ss(i).StartsWith(" ") Then
                            ss(i) = Mid(ss(i), 2, ss(i).Length - 1)
                        End If
                    End While
                    m = ss.Length - 1

                    ' The column count comes from the first row. Any later row with a different
                    ' token count aborts before anything is stored.
                    Dim str() As String
                    str = ss(0).Split(" ")
                    i = str.Length
                    Dim dat(m, i - 1) As Double

                    b = i
                    While m >= 0
                        str = ss(m).Split(" ")
                        If str.Length <> b Then
                            RichTextBox_math1.Text &= vbCrLf & "symtomatrix函数转换的数据不符合格式要求"
                            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                            Exit Sub
                        End If
                        a = b
                        While a > 0
                            a = a - 1
                            ' CDbl throws on a non-numeric token, and the Catch below reports the
                            ' same format error.
                            dat(m, a) = CDbl(str(a))
                        End While
                        m = m - 1
                    End While

                    ' m is set before SetK so that the slot's row count agrees with the first
                    ' dimension of dat.
                    i = MathIndex(Name_)
                    Math1(i).m = ss.Length
                    Math1(i).SetK(dat)
                    显示矩阵(dat, ss.Length, i)
                Catch ex As Exception
                    RichTextBox_math1.Text &= vbCrLf & "symtomatrix函数转换的数据不符合格式要求"
                    RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                End Try
                Exit Sub
            End If
        End While
        ' Reached only when no SymsMath column matched f.
        RichTextBox_math1.Text &= vbCrLf & "symtomatrix函数接收的符号句柄有误"
        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
    End Sub

    ''' <summary>
    ''' 求取矩阵的Hamiltonian增广矩阵
    ''' </summary>
    ''' <returns>
    ''' 0:成功计算
    ''' 其他:各种错误
    ''' </returns>
    Private Function Hamiltonian(ByVal k(,) As Double, ByVal m As Integer, ByRef ret(,) As Double) As Short
        ' Return codes: 1 for an odd order, 2 when Math_Matrix_SPD reports -1 for k, and 0 on
        ' success. On success ret = J·k, where J is the block matrix [[0,-I],[I,0]] built below.
        If m Mod 2 = 1 Then Hamiltonian = 1 : Exit Function
        If Math_Matrix_SPD(k) = -1 Then Hamiltonian = 2 : Exit Function

        Dim v As Integer
        Dim dat(,) As Double
        ' v is the half size, and m becomes the last index. For m=4, v=2, so dat(2,0)=dat(3,1)=1
        ' and dat(0,2)=dat(1,3)=-1.
        v = m \ 2 : m -= 1
        ReDim dat(m, m)
        For i As Integer = v To m
            dat(i, i - v) = 1.0
        Next i

        For i As Integer = 0 To v - 1
            dat(i, i + v) = -1.0
        Next i
        ' Passes m+1 so that the original order is restored for the multiply.
        Math_Matrix_Mul(dat, k, m + 1, ret)
        Return 0
    End Function
    ''' <summary>
    ''' 进行DFT或者IDFT运算
    ''' </summary>
    ''' <param name="x">x语句</param>
    ''' <param name="n_">n_语句</param>
    ''' <param name="name_">name_语句</param>
    ''' <param name="IsDFT">
    ''' 计算是DFT还是IDFT,
    ''' =1时是DFT.
    ''' =2时是IDFT.
    ''' =3时是FFT.
    ''' =4时是IFFT.
    ''' </param>
    Private Sub DFTandIDFT(ByVal x As String, ByVal n_ As String, ByVal name_ As String, ByVal IsDFT As Short)
        '先求取x的值
        Dim i As Integer = GetMathIndex(x)
        ' Only a numeric matrix handle is accepted as input; symbolic variables are not searched.
        If i = -1 Then RichTextBox_math1.Text &= vbCrLf & "无法识别的矩阵句柄:" & x : Exit Sub
        Dim k(,) As Double, n As Integer
        ReDim k(0, 0)
        Math1(i).GetK(k)
        ' With no length given, n defaults to k.Length/2, which equals the row count for a
        ' two-column matrix. The Double result is converted to Integer on assignment.
        If n_ = "" Then
            n = k.Length / 2
        Else
            Try
                n = CInt(n_)
            Catch ex As Exception
                RichTextBox_math1.Text &= vbCrLf & "错误的数字变量:" & n_
                Exit Sub
            End Try
        End If

        '定义输出矩阵
        Dim ret(,) As Double
        ReDim ret(0, 0)    '输出矩阵
        Dim nn As Integer  '行数
        Dim c As Integer   '列数
        Dim b As Boolean   '结果

        Dim kk(,) As Double
        ReDim kk(0, 0)
        ' The column count decides the interpretation. One column means real samples with a zero
        ' imaginary part, and two columns mean real and imaginary parts. kk is always built as
        ' (rows)×2.
        nn = Math1(i).m : c = k.Length \ nn  '列数
        nn -= 1
        If c = 1 Then
            ReDim kk(nn, 1)
            ' c is reused as the row counter here after it has served its test.
            For c = 0 To nn
                kk(c, 0) = k(c, 0)          '实部
            Next
        ElseIf c = 2 Then
            ReDim kk(nn, 1)
            For c = 0 To nn
                kk(c, 0) = k(c, 0)          '实部
                kk(c, 1) = k(c, 1)          '虚部
            Next
        Else
            RichTextBox_math1.Text &= vbCrLf & "矩阵变量维数出错"
            Exit Sub
        End If

        If IsDFT = 1 Then
            ' DFT and IDFT report failure through their Boolean result, which is shown below as n
            ' being out of range. The FFT routines instead signal failure by returning Nothing.
            b = Math_Matrix_DFT(kk, kk.Length \ 2, n, ret) '得到ret的值
        ElseIf IsDFT = 2 Then
            b = Math_Matrix_IDFT(kk, kk.Length \ 2, n, ret) '得到ret的值
        ElseIf IsDFT = 3 Then
            ret = Math_Matrix_FFT_IFFT(kk, n, True)
            If ret Is Nothing Then RichTextBox_math1.Text &= vbCrLf & "请检查输入的格式是否符合本程序标准." : Exit Sub
            b = True
        ElseIf IsDFT = 4 Then
            ret = Math_Matrix_FFT_IFFT(kk, n, False)
            If ret Is Nothing Then RichTextBox_math1.Text &= vbCrLf & "请检查输入的格式是否符合本程序标准." : Exit Sub
            b = True
        Else
            ' Mode values other than 1 to 4 end the command without any message.
            Exit Sub
        End If

        If b = False Then
            RichTextBox_math1.Text &= vbCrLf & "数字变量超出范围:" & n_
            Exit Sub
        End If

        '将ret赋值到name_中.并展示
        i = MathIndex(name_)
        ' The result row count is ret.Length\2, which relies on ret holding real and imaginary
        ' columns.
        n = ret.Length \ 2
        Math1(i).m = n
        Math1(i).SetK(ret)
        显示矩阵(ret, n, i)
    End Sub
    ''' <summary>
    ''' 显示help信息
    ''' </summary>
    ''' <param name="name_">命令名称</param>
    Private Sub HelpCommand(ByVal name_ As String)
        Dim path, path2 As String
        path = Application.ExecutablePath
        ' The help folder is Calculator_Data beside the running executable, and help.exe must
        ' exist in it.
        path2 = My.Computer.FileSystem.GetFileInfo(path).DirectoryName & IO.Path.DirectorySeparatorChar & "Calculator_Data" & IO.Path.DirectorySeparatorChar
        path = path2 & "help.exe"
        If My.Computer.FileSystem.FileExists(path) Then
            ' A command counts as documented only if a matching .sk file exists under the 矩阵运算
            ' subfolder. help.exe is then started with the argument "矩阵运算:" followed by the
            ' command name.
            path2 &= "矩阵运算\" & name_ & ".sk"
            If Not My.Computer.FileSystem.FileExists(path2) Then
                RichTextBox_math1.Text &= vbCrLf & "没有收录的命令:" & name_
                Exit Sub
            End If
            System.Diagnostics.Process.Start(path, "矩阵运算:" & name_)   '启动帮助文档
        Else
            RichTextBox_math1.Text &= vbCrLf & "Help文件丢失."
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' 创建符号多项式
    ''' </summary>
    ''' <param name="code">输入的命令行</param>
    Private Sub 创建符号变量(ByVal code As String)
        ' Keeps only the last line of the command text. InStrRev gives 0 when there is no LF, so
        ' i=1. The length code.Length-i also drops the final character, which is normally the
        ' closing quote.
        Dim i As Integer = InStrRev(code, vbLf) + 1
        code = Mid(code, i, code.Length - i)
        ' Worked example: s="x^2+1" becomes s="x^2+1 after the cut above. The quote is found at
        ' index 2, the name part is "s=", and the Mid below yields x^2+1.
        i = code.IndexOf(ControlChars.Quote)
        ' Exits silently if there is no quote or nothing follows it.
        If i <= -1 Or i >= code.Length - 1 Then Exit Sub

        Dim st As String = Mid(code, 1, i).Replace(" ", "").ToLower
        code = Mid(code, i + 2, code.Length - i - 1)
        If code.Trim = "" Then Exit Sub
        If st.EndsWith("=") Then st = Mid(st, 1, st.Length - 1)
        ' An empty name falls back to the default variable ans. Spaces are stripped from both the
        ' name and the content before storing.
        If st = "" Then st = "ans"
        i = SymIndex(st)
        code = code.Replace(" ", "")
        SymsMath(1, i) = code
        RichTextBox_math1.Text &= vbCrLf & st & "=" & vbCrLf & """" & code & """"
        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
    End Sub
    ''' <summary>
    ''' 以多项式系数矩阵p建立n阶Hurwitz矩阵
    ''' </summary>
    ''' <param name="x">x语句</param>
    ''' <param name="y">多项式参量</param>
    ''' <param name="name_">name_语句</param>
    Private Sub Hurwitz(ByVal x As String, ByVal y As String, ByVal name_ As String)
        Dim A, B, C As Integer
        Dim k(,) As Double, i, j As Integer
        ReDim k(0, 0)   '临时矩阵
        ' The coefficients come either from a one-row matrix or from a symbolic polynomial parsed
        ' with y as its variable.
        i = GetMathIndex(x)
        If i > -1 Then
            If Math1(i).m > 1 Then
                RichTextBox_math1.Text &= vbCrLf & "创建Hurwitz矩阵时,多项式系数矩阵必须是行数为1的矩阵"
                Exit Sub
            End If
            Math1(i).GetK(k)    '源发矩阵
        Else
            i = GetSymIndex(x)
            If i = -1 Then
                RichTextBox_math1.Text &= vbCrLf & "无法识别的句柄:" & x
                Exit Sub
            End If
            If Not PolyGetMatrixFromSym(SymsMath(1, i), y, k) Then
                RichTextBox_math1.Text &= vbCrLf & "非多项式句柄:" & x
                Exit Sub
            End If
        End If
        If k.Length < 2 Then
            RichTextBox_math1.Text &= vbCrLf & "用本函数创建矩阵时,多项式系数不能少于2个."
            Exit Sub
        End If

        '构造矩阵
        Dim dat(,) As Double    '目标矩阵
        Dim m, n As Integer
        n = k.Length
        m = n - 1

        ' Builds an (n+1)×n matrix from the n coefficients, filling columns from right to left.
        ' Each column places coefficients k(0,C..B) upward starting at row A.
        ReDim dat(n, m)
        A = n   '行数
        B = m
        C = m
        ' Trace for k=[a0,a1,a2]: the rows come out as [a1 0 0], [a0 a2 0], [0 a1 0] and [0 a0
        ' a2].
        For j = m To 0 Step -1
            i = A
            For p As Integer = C To B
                ' Stops a column once its run walks past row 0.
                If i < 0 Then Exit For
                dat(i, j) = k(0, p)   '按照要求构造次矩阵
                i -= 1
            Next
            C -= 2
            ' Once C would fall below 0, the starting row moves up by the overshoot and the
            ' coefficient run restarts at index 0.
            If C < 0 Then A += C : C = 0
        Next
        i = MathIndex(name_)
        '将结果赋值到目标矩阵,复制到name_函数中.
        Math1(i).m = n + 1
        Math1(i).SetK(dat)
        显示矩阵(dat, Math1(i).m, i)
    End Sub
    ''' <summary>
    ''' 生成n阶的Lehmer矩阵
    ''' </summary>
    ''' <param name="n">阶数</param>
    ''' <param name="k">目标矩阵n阶</param>
    Private Sub Lehmer(ByVal n As Integer, ByRef k(,) As Double)
        Dim i, j As Integer
        ' n becomes the last index. ReDim yields a zeroed array, so each += below adds to 0
        ' exactly once per cell.
        n -= 1
        ReDim k(n, n) '腾出空间
        '计算各对角线上及其以下的元素
        For j = 0 To n '这是在控制对角线
            k(j, j) = 1
            For i = j To n - 1 '这是控制对角线以下n-1次循环
                ' Cell (j,i+1) with i ≥ j gets (j+1)/(i+2), which is the smaller 1-based index
                ' over the larger, and it is mirrored across the diagonal. For n=3 the rows are [1
                ' 1/2 1/3], [1/2 1 2/3] and [1/3 2/3 1].
                k(j, i + 1) += (j + 1) / (i + 2) '按列赋值
                k(i + 1, j) = k(j, i + 1) '按行赋值
            Next
        Next
    End Sub
    ''' <summary>
    ''' 求取矩阵各行元素之和.
    ''' </summary>
    ''' <param name="k">矩阵K,输入的矩阵</param>
    ''' <param name="m">行数m</param>
    ''' <param name="ret">目标矩阵</param>
    Private Sub ColSum(ByVal k(,) As Double, ByVal m As Integer, ByRef ret(,) As Double)
        'k有m行n+1列
        Dim i, j, n As Integer
        ' n is the last column index, derived from the element count and the given row count m.
        n = k.Length \ m - 1
        m = m - 1
        ' ret is an m×1 column, zeroed by ReDim before accumulation. For [[1,2,3],[4,5,6]] it
        ' becomes [6;15].
        ReDim ret(m, 0)
        For j = 0 To m
            For i = 0 To n
                ret(j, 0) += k(j, i)
            Next
        Next
    End Sub
    ''' <summary>
    ''' 在Givens变换中根据已知x与y求取正交阵T，使得TX=Y
    ''' 其中x与y允许为向量或者标量
    ''' </summary>
    ''' <param name="xf">x语句</param>
    ''' <param name="yf">y语句</param>
    ''' <param name="name_">name_语句</param>
    Private Sub Givens(ByVal xf As String, ByVal yf As String, ByVal name_ As String)
        Dim i As Integer = GetMathIndex(xf)
        Dim j As Integer
        Dim x(,) As Double '变量数组.x
        Dim y(,) As Double '变量数组.y
        Dim m(,) As Double '中间变量
        Dim z(,) As Double '中间变量
        Dim p(,) As Double '中间变量,x的绝对值
        Dim q(,) As Double '中间变量
        ReDim x(0, 0)
        ReDim y(0, 0)
        ReDim m(0, 0)
        ReDim z(0, 0)

        Dim m1, n, i1, j1 As Integer
        ' Each of x and y may be a matrix handle or a literal number; a number is treated as a 1×1
        ' matrix.
        If i = -1 Then
            Try
                x(0, 0) = CDbl(xf)  '数字变量
                i1 = 1              '行数为1
            Catch ex As Exception
                RichTextBox_math1.Text &= vbCrLf & "非矩阵变量或者非数字变量:" & xf
                Exit Sub
            End Try
        Else
            Math1(i).GetK(x)        '矩阵变量
            i1 = Math1(i).m         '行数为i_行数
        End If

        j = GetMathIndex(yf)
        If j = -1 Then
            Try
                y(0, 0) = CDbl(yf)  '数字变量
                j1 = 1              '行数为1
            Catch ex As Exception
                RichTextBox_math1.Text &= vbCrLf & "非矩阵变量或者非数字变量:" & yf
                Exit Sub
            End Try
        Else
            Math1(j).GetK(y)        '矩阵变量
            j1 = Math1(j).m         '矩阵y的行数j_行数
        End If

        If i1 <> j1 Then
            RichTextBox_math1.Text &= vbCrLf & "矩阵维数不对应,行数必须一致"
            Exit Sub
        End If

        ' n is the last column index of x, and i1 becomes the last row index. p holds |x| element
        ' by element, and a records whether every element is zero.
        n = x.Length \ i1 - 1
        i1 = i1 - 1
        ReDim p(i1, n)   '中间变量

        Dim a As Boolean = True
        For i = 0 To i1      '是否x都是0
            For j = 0 To n
                p(i, j) = Abs(x(i, j))
                If a AndAlso p(i, j) > 0 Then a = False
            Next
        Next

        ' When every element of x is zero, the result is the fixed 2×2 matrix [[0,1],[-1,0]].
        If a Then  '如果x的每个值都是0,设置为标准Givens变换
            ReDim z(1, 1)
            z(0, 1) = 1
            z(1, 0) = -1
            i1 = 2
        Else
            Dim m3 As Double = 0   '范数
            ' j1 now changes meaning from y's row count to y's column count.
            j1 = y.Length \ j1
            ' m3 is the scale factor. For a single row it is the Euclidean norm of x and y
            ' together. Otherwise it is the largest value returned by Math_Matrix_Svd for the
            ' side-by-side matrix [x y].
            If i1 = 0 Then
                For j = 0 To n
                    m3 += x(0, j) * x(0, j)  '此时只需要计算向量x的模
                Next
                For j = 0 To y.Length - 1
                    m3 += y(0, j) * y(0, j)  '数字时只需要计算向量y的模
                Next
                m3 = Sqrt(m3)
            Else
                ReDim z(i1, x.Length + y.Length - 1)
                For i = 0 To i1
                    For j = 0 To n
                        z(i, j) = x(i, j)            '在同一个矩阵中放置矩阵x
                    Next
                    For j = n + 1 To n + j1
                        z(i, j) = y(i, j - n - 1)    '在同一个矩阵中放置矩阵y
                    Next
                Next

                ' A return value below 1 from Math_Matrix_Svd is treated as failure.
                If Math_Matrix_Svd(z, i1 + 1, m) < 1 Then        '取矩阵的最大奇异值
                    RichTextBox_math1.Text &= vbCrLf & "函数运行失败."
                    Exit Sub
                End If

                m1 = m.Length
                m3 = m(0, 0)
                ' Takes the maximum over column 0 of the singular-value array m.
                While m1 > 1
                    m1 = m1 - 1
                    If m(m1, 0) > m3 Then m3 = m(m1, 0)
                End While
            End If
            '按比例缩小
            For i = 0 To i1
                ' Both y and |x| (as q) are divided by the same m3 so that the blocks of the
                ' result share one scale.
                For j = 0 To j1 - 1
                    y(i, j) /= m3
                Next
            Next

            '计算T都必须计算的值
            ReDim q(i1, n)
            For i = 0 To i1
                For j = 0 To n
                    q(i, j) = p(i, j) / m3
                Next
            Next

            '计算伪逆,存入m.
            Math_Matrix_Pinv(p, m)
            Math_Matrix_Mul(x, m, n + 1, p)
            Math_Matrix_Mul(p, y, i1 + 1, x)

            '计算其他的零值
            ReDim z(i1 + i1 + 1, n + j1)   '先设置长度是原矩阵的两倍

            For i = 0 To i1
                For j = 0 To n
                    z(i, j) = q(i, j)
                Next
                For j = n + 1 To n + j1
                    z(i, j) = x(i, j - n - 1)
                Next
            Next
            ' i1 now holds the real row count, which offsets the bottom block. The count is then
            ' doubled to give the number of output rows.
            i1 += 1
            For i = i1 To i1 + i1 - 1
                For j = 0 To j1 - 1
                    z(i, j) = -x(i - i1, j)
                Next
                For j = j1 To j1 + n Step 1
                    z(i, j) = q(i - i1, j - j1)
                Next
            Next
            i1 = i1 + i1
        End If

        ' The resulting matrix, or the fixed 2×2 matrix, is stored with i1 rows.
        i = MathIndex(name_)
        Math1(i).m = i1
        Math1(i).SetK(z)
        显示矩阵(z, i1, i)
    End Sub
    ''' <summary>
    ''' 求取多项式方程的特征根,
    ''' 要求多项式系数ｐ必须按照Ｘ的下标顺序排列,即ｐ= [p(n)  p(n-1)   ...   p(1)   p(0)].name_为特征根
    ''' 本函数调用EigenValue()函数.
    ''' </summary>
    ''' <param name="f">f语句,符号变量句柄</param>
    ''' <param name="x">x语句,符号变量系数</param>
    ''' <param name="name_">name_语句,结果的矩阵句柄</param>
    Private Sub Polyeig(ByVal f As String, ByVal x As String, ByVal name_ As String)
        '求取矩阵f
        Dim m As Integer = GetMathIndex(f)
        Dim p(,) As Double
        ReDim p(0, 0)
        ' A name not found among matrices is looked up among symbols and parsed with x as the
        ' variable.
        If m = -1 Then
            m = GetSymIndex(f) '在符号变量中求取f
            If m = -1 Then RichTextBox_math1.Text &= vbCrLf & "无法识别的变量:" & f : Exit Sub
            f = SymsMath(1, m) '取出符号变量f
            If Not PolyGetMatrixFromSym(f, x, p) Then
                RichTextBox_math1.Text &= vbCrLf & "符号变量有误" : Exit Sub
            End If
        Else
            If Math1(m).m > 1 Then
                RichTextBox_math1.Text &= vbCrLf & "多项式系数矩阵必须是行数为1的矩阵"
                Exit Sub
            End If
            Math1(m).GetK(p)
            ' Drops leading zero coefficients from a matrix input, for example [0,0,2,4] becomes
            ' [2,4]. If only the last coefficient is nonzero, p collapses to a single element and
            ' is rejected below.
            m = 0
            While m < p.Length '计算首位为0的个数
                If p(0, m) <> 0 Then Exit While
                m += 1
            End While
            If m > 0 Then
                If m = p.Length - 1 Then
                    ReDim p(0, 0)
                Else
                    Dim a As Integer = 0
                    While m < p.Length
                        p(0, a) = p(0, m)
                        m += 1 : a += 1
                    End While
                    a -= 1
                    ReDim Preserve p(0, a)
                End If
            End If
        End If

        Dim r(,) As Double       '矩阵的特征根
        ReDim r(0, 1)
        If p.Length = 1 Then
            RichTextBox_math1.Text &= vbCrLf & "多项式系数个数必须大于1才有意义"
            Exit Sub
        ElseIf p.Length = 2 Then
            ' The output loop negates each root, so the root -p1/p0 is stored as p1/p0.
            r(0, 0) = p(0, 1) / p(0, 0)
        Else
            ' Divides every coefficient by the leading one so that the polynomial is monic. The
            ' loop stops at index 1 and leaves p(0,0) unchanged.
            m = p.Length             '一维数组长度
            While m > 1
                m = m - 1        '长度递减
                p(0, m) = p(0, m) / p(0, 0)    '除以首位系数
            End While
            m = p.Length - 2         '这是计算友矩阵时需要的行列数
            Dim t(,) As Double       '生成伴随矩阵t
            ReDim t(m, m)            '将向量长度保存在变量m中，将动态矩阵t生成mXm的矩阵，这是计算伴随矩阵所需要
            Dim pq As Boolean = True
            '定义伴随矩阵第一行
            For m = 1 To p.Length - 1
                If m < p.Length - 1 Then t(m, m - 1) = 1  '次对角线全为1 
                If pq Then
                    t(0, m - 1) = p(0, m)   '伴随矩阵第一行
                    pq = False
                Else
                    pq = True
                    t(0, m - 1) = -p(0, m)  '伴随矩阵第一行
                End If
            Next
            ' m is the order of t, which is the polynomial degree. A False result from
            ' Math_Matrix_EigenValue aborts with no output.
            m = p.Length - 1    '使用m计算动态数组的特征根的行列数
            If Math_Matrix_EigenValue(t, m, 400, 7, r, True) = False Then RichTextBox_math1.Text &= vbCrLf & "求解失败" : Exit Sub
        End If
        ' r holds one row per root, with real and imaginary columns. The text is built from the
        ' last root to the first by prepending, so the output lists x(1) first.
        m = r.Length / 2     '特征根个数
        f = ""
        While m > 0
            x = "x(" & m.ToString & ")="
            m = m - 1
            r(m, 0) = -r(m, 0)
            r(m, 1) = -r(m, 1)
            ' Formats each negated root as "0", "bi", "a" or "a+bi".
            If r(m, 0) = 0 Then
                If r(m, 1) = 0 Then
                    x &= "0"
                Else
                    x &= r(m, 1).ToString & "i"
                End If
            Else
                x &= r(m, 0).ToString
                If r(m, 1) <> 0 Then
                    x &= "+" & r(m, 1).ToString & "i"
                End If
            End If
            f = x & vbCrLf & f
        End While
        ' Removes the trailing CRLF and rewrites "+-" as "-" for negative imaginary parts. The
        ' roots are stored as a symbolic string rather than as a matrix.
        f = Mid(f, 1, f.Length - 2).Replace("+-", "-") '去除末尾的回车换行
        m = SymIndex(name_)
        SymsMath(1, m) = f
        RichTextBox_math1.Text &= vbCrLf & name_ & "=" & vbCrLf & f
    End Sub

    ''' <summary>
    ''' 将符号多项式传化为系数矩阵
    ''' </summary>
    ''' <param name="f">多项式符号变量</param>
    ''' <param name="x">多项式参量,缺省默认为x</param>
    ''' <param name="k">输出系数矩阵,从最高次方系数开始排列</param>
    ''' <returns>False表示失败</returns>
    Private Function PolyGetMatrixFromSym(ByVal f As String, ByVal x As String, ByRef k(,) As Double) As Boolean
        ' Renames a non-default variable to x through RegReplace with a \b-delimited pattern, so
        ' that the rest of the parser only has to handle x.
        If x <> "x" Then
            f = RegReplace(f, "\b" & x & "\b", "x")
        End If
        ' Normalises the text so that every term has an explicit coefficient and a '+' before it.
        ' Each '-' becomes "+-", which lets a split on '+' keep the signs. For example, 3*x^2-x+5
        ' becomes 3x^2+-1x+5.
        f = f.Replace("*", "") '去除所有符号*
        f = f.Replace("+x", "+1x")
        f = f.Replace("-x", "-1x")
        If f.StartsWith("x") Then f = "1" & f '首位的x变为1x
        f = f.Replace("-", "+-") '添加+符号
        If f.StartsWith("+") Then f = Mid(f, 2, f.Length - 1)
        Dim s() As String = f.Split("+") '将f按照“+”分开
        Dim i As Integer = s.Length - 1
        Dim j As Integer
        ' k2 holds a coefficient and a power for each term. Constant terms keep power 0 from the
        ' zeroed array.
        Dim k2(i, 1) As Double
        Try
            Dim d As Double = 0
            While i >= 0
                j = s(i).IndexOf("x") '查找x的位置
                If j = -1 Then
                    k2(i, 0) = CDbl(s(i))
                Else
                    ' The coefficient is everything before x, and the power is read after "x^" or
                    ' defaults to 1. An empty or non-numeric part throws, and the function returns
                    ' False.
                    k2(i, 0) = CDbl(Mid(s(i), 1, j)) '获得系数X前面的数
                    s(i) = Mid(s(i), j + 1, s(i).Length - j) '去除前面的数
                    If s(i).StartsWith("x^") Then
                        k2(i, 1) = CDbl(Mid(s(i), 3, s(i).Length - 2))
                    Else
                        k2(i, 1) = 1
                    End If
                End If
                ' d tracks the highest power, which sets the length of the output.
                If k2(i, 1) > d Then d = k2(i, 1)
                i -= 1
            End While
            i = d
            ' The output row has d+1 entries, highest power first. Terms with the same power add
            ' together, so 3x^2-x+5 gives [3,-1,5].
            ReDim k(0, i)
            Dim n As Integer = i
            i = s.Length
            While i > 0
                i -= 1
                ' A negative or out-of-range power gives an invalid index, and the resulting
                ' exception makes the function return False.
                j = n - CInt(k2(i, 1))
                k(0, j) += k2(i, 0)
            End While
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 将符号变量代表的多项式转换为系数矩阵
    ''' </summary>
    ''' <param name="f">多项式符号变量</param>
    ''' <param name="x">多项式参量,缺省默认为x</param>
    ''' <param name="name_">输出多项式变量名</param>
    ''' <returns>False表示失败</returns>
    Private Function PolySymToMatrix(ByVal f As String, ByVal x As String, ByVal name_ As String) As Boolean
        Dim i As Integer = GetSymIndex(f)
        If i = -1 Then
            Return False '找不到符号变量
        End If
        f = SymsMath(1, i)
        ' Spaces are removed here because the parser does not skip them.
        f = f.Replace(" ", "")  '去除所有符号空格
        Dim k(,) As Double
        ReDim k(0, 0)
        If PolyGetMatrixFromSym(f, x, k) Then
            i = MathIndex(name_)
            ' The coefficient row is stored as a one-row matrix.
            Math1(i).m = 1
            Math1(i).SetK(k)
            显示矩阵(k, 1, i)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 使用Sturm定理求取符号多项式f在[value_,+无穷]上的实根个数.name_代表实数.
    ''' </summary>
    ''' <param name="f">输入的符号句柄</param>
    ''' <param name="x">多项式参量</param>
    ''' <param name="value_">区间下限</param>
    ''' <param name="name_">name_语句,传出的矩阵句柄</param>
    Private Sub PolySturm_(ByVal f As String, ByVal x As String, ByVal value_ As String, ByVal name_ As String)
        '求取矩阵f的内容
        Dim i As Integer = GetMathIndex(f)
        Dim k(,) As Double
        Dim b As Double
        ' The lower bound is validated before the polynomial is looked up, so a bad number is
        ' reported first.
        Try
            b = CDbl(value_)
        Catch ex As Exception
            RichTextBox_math1.Text &= vbCrLf & "错误的数据" & value_
            Exit Sub
        End Try
        ReDim k(0, 0)
        If i = -1 Then '在符号变量中求取f
            i = GetSymIndex(f)
            If i = -1 Then RichTextBox_math1.Text &= vbCrLf & "无法识别的变量名称:" & f : Exit Sub
            If Not PolyGetMatrixFromSym(SymsMath(1, i), x, k) Then
                RichTextBox_math1.Text &= vbCrLf & "此符号句柄不是正规的符号多项式" & f
                Exit Sub
            End If
        Else
            ' A matrix input must have exactly one row.
            If Math1(i).m <> 1 Then
                RichTextBox_math1.Text &= vbCrLf & "多项式系数矩阵必须是行数为1的矩阵"
                Exit Sub
            End If
            Math1(i).GetK(k)
        End If
        '计算结果
        b = PolySturm(k, 1, f, b)
        If b < 0 Then
            RichTextBox_math1.Text &= vbCrLf & "求解失败"
        Else
            i = MathIndex(name_)
            ReDim k(0, 0)
            k(0, 0) = b
            Math1(i).m = 1
            Math1(i).SetK(k)
            显示矩阵(k, 1, i)
        End If
    End Sub
    ''' <summary>
    ''' 生成符号多项式
    ''' </summary>
    ''' <param name="type_">多项式类型</param>
    ''' <param name="n_">前量数字</param>
    ''' <param name="name_">生成的矩阵名称</param>
    Private Sub PolyCreate(ByVal type_ As String, ByVal n_ As String, ByVal name_ As String)
        '查找矩阵type_
        Dim i As Integer = GetMathIndex(type_)
        ' If type_ is not a matrix handle, it is taken as a polynomial kind whose order is given
        ' by n_. GetPoly returns an empty string for unsupported input, and the result is stored
        ' as a symbolic variable. A non-integer n_ is caught and reported as a parameter error.
        If i = -1 Then
            Try
                i = CInt(n_)
                type_ = GetPoly(i, type_)
                If type_ = "" Then RichTextBox_math1.Text &= vbCrLf & "参数有误" : Exit Sub
                i = SymIndex(name_)
                SymsMath(1, i) = type_
                RichTextBox_math1.Text &= vbCrLf & name_ & "=" & vbCrLf & """" & type_ & """"
            Catch ex As Exception
                RichTextBox_math1.Text &= vbCrLf & "参数有误"
            End Try
        Else
            Dim k(,) As Double
            ReDim k(0, 0)
            ' When a matrix is given, its data and row count are passed on to PolyCreate2.
            Math1(i).GetK(k)
            PolyCreate2(k, Math1(i).m, name_)
        End If
    End Sub
End Class
