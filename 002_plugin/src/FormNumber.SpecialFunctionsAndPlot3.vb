' Implements command handlers that evaluate special functions, Lagrange interpolation, big-number
' operations, element lookup, a MATLAB session and plotting on the named matrices held in Math1.
' Most handlers resolve each argument to a stored matrix through GetMathIndex, which yields -1 for
' an unknown name, or else to a parsed literal. They then compute, store the result under name_
' through MathIndex by setting the row count m and calling SetK, and echo it with 显示矩阵. A matrix's
' column count is read as its Length divided by m. Most failures append a message to
' RichTextBox_math1 and leave the handler before any result is stored, while big-number results go
' to the string table SymsMath instead.
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    '数学计算函数SinInt(x,y)积分和ExpInt(x_,y_)积分
    '使用数学计算函数SinInt(x,y)积分和ExpInt(x_,y_)积分
    Private Sub SinIntOrCosInt(ByVal a As String, ByVal b As String, ByVal name_ As String, ByVal IsType As Short)
        Dim c As Integer
        Dim d(,) As Double
        Dim x, y As Double
        ' The first argument must parse as a number; on failure the message is written and nothing
        ' is stored.
        Try
            x = CDbl(a)
        Catch ex As Exception
            Me.RichTextBox_math1.Text &= vbCrLf & "错误的数字变量:" & a
            Exit Sub
        End Try
        ' A missing second argument makes the second parameter 0, so single-argument calls still
        ' reach the integral routines.
        If b Is Nothing Then
            y = 0
        Else
            Try
                y = CDbl(b)
            Catch ex As Exception
                Me.RichTextBox_math1.Text &= vbCrLf & "错误的数字变量:" & b
                Exit Sub
            End Try
        End If
        ' IsType 1, 2 and 3 select SinInt, CosInt and ExpInt; any other value leaves x as the
        ' parsed first argument, which is then stored unchanged.
        If IsType = 1 Then
            x = Module_Math_CopyCode.SinInt(x, y)
        ElseIf IsType = 2 Then
            x = Module_Math_CopyCode.CosInt(x, y)
        ElseIf IsType = 3 Then
            x = Module_Math_CopyCode.ExpInt(x, y)
        End If
        ' The scalar result is stored as a 1x1 matrix with one row.
        c = MathIndex(name_)
        Me.Math1(c).m = 1
        ReDim d(0, 0)
        d(0, 0) = x
        Me.Math1(c).SetK(d)
        显示矩阵(d, 1, c)
    End Sub

    '数学计算函数BETA(x,y)函数:
    Private Sub Beta(ByVal x_ As String, ByVal y_ As String, ByVal name_ As String)
        Dim tmp(,) As Double = New Double(0, 0) {}
        Dim i, j, k, i1, j1, m As Integer
        Dim IsX() As Double = New Double(0) {}
        Dim IsY() As Double = New Double(0) {}
        ' Mx and My hold each argument's row count (m); a scalar argument counts as one row.
        Dim Mx As Integer = 1 '即维数减一.
        Dim My As Integer = 1
        ' A named matrix is flattened row by row into IsX, with Length \ Mx columns per row, so a
        ' 2x3 matrix gives six entries in the order (0,0),(0,1),(0,2),(1,0),(1,1),(1,2).
        i1 = GetMathIndex(x_)
        If i1 <> -1 Then
            Math1(i1).GetK(tmp)
            Mx = Math1(i1).m
            k = tmp.Length - 1
            ReDim IsX(k)
            k = 0
            For i = 0 To Mx - 1
                For j = 0 To tmp.Length \ Mx - 1
                    IsX(k) = tmp(i, j)
                    k += 1
                Next
            Next
        Else
            ' Otherwise the argument is the constant e, the constant pi or a numeric literal, held
            ' in a one-element array.
            If x_ = "e" Then
                IsX(0) = Math.E
            ElseIf x_ = "pi" Then
                IsX(0) = Math.PI
            Else
                Try
                    IsX(0) = CDbl(x_)
                Catch ex As Exception
                    Me.RichTextBox_math1.Text &= vbCrLf & "错误的参数:" & x_
                    Me.RichTextBox_math1.SelectionStart = Me.RichTextBox_math1.TextLength
                    Exit Sub
                End Try
            End If
            Mx = 1
        End If

        j1 = GetMathIndex(y_)
        If j1 <> -1 Then
            Math1(j1).GetK(tmp)
            My = Math1(j1).m
            k = tmp.Length - 1
            ReDim IsY(k)
            k = 0
            For i = 0 To My - 1
                For j = 0 To tmp.Length \ My - 1
                    IsY(k) = tmp(i, j)
                    k += 1
                Next
            Next
        Else
            If y_ = "e" Then
                IsY(0) = Math.E
            ElseIf y_ = "pi" Then
                IsY(0) = Math.PI
            Else
                Try
                    IsY(0) = CDbl(y_)
                Catch ex As Exception
                    Me.RichTextBox_math1.Text &= vbCrLf & "错误的参数:" & y_
                    Me.RichTextBox_math1.SelectionStart = Me.RichTextBox_math1.TextLength
                    Exit Sub
                End Try
            End If
            My = 1
        End If

        ' Scalars are broadcast: a scalar x is repeated to y's length and takes y's row count, and
        ' a scalar y is repeated to x's length; two matrices must match in both element count and
        ' row count.
        If i1 = -1 Then
            If j1 <> -1 Then
                k = IsY.Length - 1
                ReDim Preserve IsX(k)
                For i = 0 To k
                    IsX(i) = IsX(0)
                Next
                Mx = My
            End If
        Else
            If j1 = -1 Then
                k = IsX.Length - 1
                ReDim Preserve IsY(k)
                For i = 0 To k
                    IsY(i) = IsY(0)
                Next
            ElseIf IsX.Length <> IsY.Length Or Mx <> My Then
                Me.RichTextBox_math1.Text &= vbCrLf & "矩阵" & x_ & "与矩阵" & y_ & "维数不一致"
                Me.RichTextBox_math1.SelectionStart = Me.RichTextBox_math1.TextLength
                Exit Sub
            End If
        End If
        ' From here Mx and My are the last row and last column indexes of the result, e.g. six
        ' elements in two rows give Mx = 1 and My = 2.
        My = IsX.Length \ Mx - 1
        Mx -= 1
        '矩阵补齐
        m = 0
        ReDim tmp(Mx, My)

        ' m walks the flat arrays in the same row-major order used to fill them, so each cell
        ' pairs the matching elements of x and y.
        For i = 0 To Mx
            For j = 0 To My
                tmp(i, j) = Module_Math_CopyCode.Beta(IsX(m), IsY(m))
                m += 1
            Next
        Next
        k = MathIndex(name_)
        ' Mx is turned back into a row count before it is stored as m.
        Mx += 1
        Me.Math1(k).m = Mx
        Math1(k).SetK(tmp)
        显示矩阵(tmp, Mx, k)
    End Sub

    '使用数学计算函数Gamma(x)函数
    Private Sub Gamma(ByVal f As String, ByVal name_ As String)
        Dim i, j, k, n As Integer
        Dim tmp(,) As Double = New Double(0, 0) {}
        ' A named matrix is processed whole; otherwise f must be a numeric literal, and unlike
        ' Beta the names e and pi are not accepted.
        k = GetMathIndex(f)
        If k <> -1 Then
            Math1(k).GetK(tmp)
            ' i starts as the row count so that j gets the last column index (Length \ rows - 1),
            ' then i becomes the last row index.
            i = Math1(k).m '即维数减一.
            j = tmp.Length \ i - 1
            i -= 1
        Else
            Try
                tmp(0, 0) = CDbl(f)
                i = 0
                j = 0
            Catch ex As Exception
                Me.RichTextBox_math1.Text &= vbCrLf & "错误的变量:" & f
                Exit Sub
            End Try
        End If
        ' Gamma is applied element by element, overwriting tmp, which is then stored with i + 1
        ' rows.
        For k = 0 To i
            For n = 0 To j
                tmp(k, n) = Module_Math_CopyCode.Gamma(tmp(k, n))
            Next
        Next
        k = MathIndex(name_)
        Me.Math1(k).m = i + 1
        Math1(k).SetK(tmp)
        显示矩阵(tmp, i + 1, k)
    End Sub
    '调用Matlab

    Private Sub MatlabONorOFF(ByVal comment As String)
        '通过代码控制MATLAB应用程序 
        '创建代码< MATLAB 对象> (Matlab.Application) 
        Dim i, m, n, j, k As Integer

        ' comment is reused: it arrives as on or off, then holds the MATLAB script, and finally
        ' the status message written to the output box.
        If comment = "on" Then
            ' A session is created only once; a repeated on only reports that MATLAB is already
            ' open.
            If Matlab Is Nothing Then
                Try
                    ' CreateObject starts MATLAB through COM automation; any failure leaves Matlab
                    ' as Nothing, which selects the failure message below.
                    Matlab = CreateObject("Matlab.Application")
                Catch ex As Exception
                    Matlab = Nothing
                End Try
                If Matlab Is Nothing Then
                    comment = "启动失败:Matlab请仔细检查你电脑上是否已经安装Matlab或者安装的Matlab是否已经在系统注册."
                Else
                    Matlab.MinimizeCommandWindow()
                    Matlab.Visible = False
                    ' On start, every stored matrix is sent to MATLAB as an assignment in one
                    ' script so MATLAB sees the same variables, walked from the last index to the
                    ' first.
                    comment = "format long;"
                    i = Me.Math1.Length
                    Dim tmp(0, 0) As Double
                    While i > 0
                        i -= 1
                        comment &= vbCrLf & Math1(i).Name & "=["
                        m = Math1(i).m
                        Math1(i).GetK(tmp)
                        n = tmp.Length \ m - 1
                        m -= 1
                        ' Rows are written as space-separated values with ; only between rows, so
                        ' a 2x2 matrix A holding 1, 2, 3, 4 becomes A=[1 2 ;3 4 ];.
                        For j = 0 To m
                            For k = 0 To n
                                comment &= tmp(j, k).ToString & " "
                            Next
                            If j < m Then comment &= ";"
                        Next
                        comment &= "];"
                    End While
                    Matlab.Execute(comment)
                    comment = "Matlab已经开启"
                End If
            Else
                comment = "Matlab已经开启"
            End If
        ElseIf comment = "off" Then
            ' Off quits MATLAB and clears the reference so a later on starts a new session; the
            ' closed message is shown even when no session was open.
            If Not (Matlab Is Nothing) Then
                Me.Matlab.Quit()
                Me.Matlab = Nothing
            End If
            comment = "Matlab调用已经关闭"
        Else
            comment = "Matlab命令只接受参数为:on或者off的参数"
        End If
        Me.RichTextBox_math1.Text &= vbCrLf & comment
        Me.RichTextBox_math1.SelectionStart = Me.RichTextBox_math1.TextLength
    End Sub

    Private Sub Plot3(ByVal x As String, ByVal y As String, ByVal z As String, ByVal Value_ As String, ByVal IsPlot3 As Boolean)
        Dim iy, iz, i, j, ix As Integer
        Dim Mx(,), My_(,), mz(,) As Double
        Dim str As String()
        ' All three arguments must name stored matrices; numeric literals are not accepted.
        ix = GetMathIndex(x)
        If ix = -1 Then
            Me.RichTextBox_math1.Text &= vbCrLf & "无法识别的矩阵变量:" & x
            Return
        End If
        iy = GetMathIndex(y)
        If iy = -1 Then
            Me.RichTextBox_math1.Text &= vbCrLf & "无法识别的矩阵变量:" & y
            Return
        End If
        iz = GetMathIndex(z)
        If iz = -1 Then
            Me.RichTextBox_math1.Text &= vbCrLf & "无法识别的矩阵变量:" & z
            Return
        End If
        ReDim Mx(0, 0), My_(0, 0), mz(0, 0)
        Math1(ix).GetK(Mx)
        Math1(iy).GetK(My_)
        Math1(iz).GetK(mz)
        ' With more than one row, x's Length may not exceed its row count, so only a single row or
        ' a single column passes; the same rule holds for y.
        If Mx.Length > Math1(ix).m And Math1(ix).m > 1 Then
            Me.RichTextBox_math1.Text &= vbCrLf & "矩阵维数不对应:" & x
            Return
        End If
        If My_.Length > Math1(iy).m And Math1(iy).m > 1 Then
            Me.RichTextBox_math1.Text &= vbCrLf & "矩阵维数不对应:" & y
            Return
        End If
        ' z must have one row per element of x and Length equal to len(x) * len(y), so its columns
        ' line up with y; e.g. x of 2 and y of 3 elements require a 2x3 z.
        If Math1(iz).m <> Mx.Length Or mz.Length <> My_.Length * Mx.Length Then
            Me.RichTextBox_math1.Text &= vbCrLf & "矩阵维数不对应:" & z
            Return
        End If
        ReDim str(2)
        Dim mmx, mmy As Integer
        '行 = Math1(ix).m
        mmx = Math1(ix).m - 1
        'i*行 = Mx.Length
        mmy = Mx.Length \ Math1(ix).m - 1
        ' The elements of x are joined with spaces in row-major order, and the trailing space is
        ' cut off by Mid.
        For i = 0 To mmx
            For j = 0 To mmy
                str(0) &= Mx(i, j).ToString & " "
            Next
        Next
        str(0) = Mid(str(0), 1, str(0).Length - 1)
        '行 = Math1(iy).m.
        mmx = Math1(iy).m - 1
        mmy = My_.Length \ Math1(iy).m - 1
        For i = 0 To mmx
            For j = 0 To mmy
                str(1) &= My_(i, j).ToString & " "
            Next
        Next
        str(1) = Mid(str(1), 1, str(1).Length - 1)
        ' z is written as a text grid, one line per x element, with values separated by single
        ' spaces and no trailing separator.
        mmy = My_.Length - 1
        mmx = Mx.Length - 1
        ' ix and iy are reused as loop counters here, because their index values are not needed
        ' after this point.
        For ix = 0 To mmx
            For iy = 0 To mmy
                str(2) &= mz(ix, iy).ToString
                If iy < mmy Then str(2) &= " "
            Next
            If ix < mmx Then str(2) &= vbCrLf
        Next
        ' Files go to Calculator_Data\Plot3 beside the executable; x becomes the base path ending
        ' in plot3. and the extensions x, y, z, info and exe are appended to it.
        x = Application.ExecutablePath
        x = IO.Path.Combine(My.Computer.FileSystem.GetFileInfo(x).DirectoryName, "Calculator_Data", "Plot3", "plot3.")
        y = x & "y"
        z = x & "z"


        My.Computer.FileSystem.WriteAllText(x & "x", str(0), False)
        My.Computer.FileSystem.WriteAllText(y, str(1), False)
        My.Computer.FileSystem.WriteAllText(z, str(2), False)
        ' The info file starts with 1| when IsPlot3 is True and 0| otherwise, followed by Value_
        ' as given.
        If IsPlot3 = True Then
            y = "1|"
        Else
            y = "0|"
        End If
        y &= Value_
        My.Computer.FileSystem.WriteAllText(x & "info", y, False)
        ' plot3.exe in the same folder is started only if it exists; otherwise the data files are
        ' just left on disk.
        If My.Computer.FileSystem.FileExists(x & "exe") Then
            Process.Start(x & "exe")
        End If
    End Sub

    '拉格朗日插值法:
    Private Sub LagrangeInterp(ByVal x As String, ByVal y As String, ByVal z As String, ByRef name_ As String)
        Dim Mx(0, 0) As Double
        Dim intx As Integer
        Dim My(0, 0) As Double
        Dim inty As Integer
        Dim Mz(0, 0) As Double
        Dim intz As Integer
        Dim i As Integer
        ' x and y must name stored matrices, while z may be a matrix or a numeric literal treated
        ' as a 1x1 matrix with one row.
        i = GetMathIndex(x)
        If i = -1 Then
            Me.RichTextBox_math1.Text &= vbCrLf & "无法识别的矩阵变量:" & x
            Exit Sub
        End If
        Math1(i).GetK(Mx)
        intx = Math1(i).m

        i = GetMathIndex(y)
        If i = -1 Then
            Me.RichTextBox_math1.Text &= vbCrLf & "无法识别的矩阵变量:" & y
            Exit Sub
        End If
        Math1(i).GetK(My)
        inty = Math1(i).m
        i = GetMathIndex(z)
        If i = -1 Then
            Try
                Mz(0, 0) = CDbl(z)
                intz = 1
            Catch ex As Exception
                Me.RichTextBox_math1.Text &= vbCrLf & "非矩阵和非数字变量:" & z
                Exit Sub
            End Try
        Else
            Math1(i).GetK(Mz)
            intz = Math1(i).m
        End If
        '维数的意思为： 假设我需要在x插值的0.25,1.5,0.7,对这三个值分别插值.
        'n=1的时候x=[0.25;1.5;0.7],n=2的时候x=[0.25,0.25:1.5,1.5;0.7,0.7]
        '矩阵的结果Y = [y11,y12,...,y1n;y21,y22,...,y2n;...;ym1,.ym2,...,ymn]
        Dim tmp(0, 0) As Double
        ' The row counts are passed with the data; the return value is the row count of the result
        ' in tmp, and 0 means failure, for which the message names mismatched dimensions or fewer
        ' than two data points.
        intz = Math_Matrix_LagrangeInterplation(Mx, My, intx, inty, Mz, intz, tmp)
        If intz = 0 Then
            Me.RichTextBox_math1.Text &= vbCrLf & "插值失败<请仔细检查矩阵维数是否对应和矩阵数据必须不小于2个"
            Exit Sub
        End If

        i = MathIndex(name_)
        Me.Math1(i).m = CShort(intz)
        Math1(i).SetK(tmp)
        显示矩阵(tmp, intz, i)
    End Sub

    '大数运算
    '大数输出到界面上.
    Private Sub BigNumberFunction(ByVal comment1 As String, ByVal comment2 As String, _
                                  ByVal np As String, ByVal IsTyp As Integer, ByVal name_ As String)
        Dim i As Integer
        '判断帮个变量是不是符号变量?
        i = GetSymIndex(comment1)
        ' An operand that names a symbolic variable is replaced by the string stored for it in
        ' SymsMath row 1; otherwise it is used as written.
        If i > -1 Then
            comment1 = SymsMath(1, i)
        End If
        i = GetSymIndex(comment2)
        If i > -1 Then
            comment2 = SymsMath(1, i)
        End If
        '判断
        i = GetMathIndex(np)
        ' np gives the integer parameter: a matrix name supplies its element (0,0), rounded on
        ' assignment to Integer, otherwise np is parsed as an integer.
        If i > -1 Then
            Dim as1(0, 0) As Double
            Math1(i).GetK(as1)
            i = as1(0, 0)
        Else
            Try
                i = CInt(np)
            Catch ex As Exception
                ' CInt fails on an empty string, so an empty np is allowed only for IsTyp 21,
                ' where the parameter defaults to 100.
                If IsTyp = 21 And np = "" Then
                    i = 100
                Else
                    Me.RichTextBox_math1.Text &= vbCrLf & "错误的数据:" & np
                    Exit Sub
                End If
            End Try
        End If
        Dim j As Integer
        ' IsTyp selects the operation: below 9 BigNumberRun with the type itself, 9 to 14
        ' Cov_2_10_16 with the type shifted to 1 to 6, 15 an integer power, 20 NumberRoot, 21
        ' BgRand, and every other value Big_Sin_Cos_Tan with IsTyp - 15, e.g. 17 becomes 2.
        If IsTyp < 9 Then
            comment1 = BigNumberRun(comment1, comment2, i, IsTyp)
        ElseIf IsTyp < 15 Then
            IsTyp -= 8
            comment1 = Cov_2_10_16(comment1, i, IsTyp)
        ElseIf IsTyp = 15 Then
            '区别:改进符数学运算中的乘方算法.
            Try
                j = CInt(comment2)
            Catch ex As Exception
                Me.RichTextBox_math1.Text &= vbCrLf & "错误的数据:" & comment2
                Exit Sub
            End Try
            comment1 = BigNumberPow(comment1, j, i)
        ElseIf IsTyp = 20 Then
            '单目运算中的根符号.数学运算中f...fL[开三次根，程序将机械计算.
            comment1 = NumberRoot(comment1)
        ElseIf IsTyp = 21 Then
            comment1 = BgRand(i)
        Else
            IsTyp -= 15
            comment1 = Big_Sin_Cos_Tan(comment1, IsTyp)
        End If
        ' An empty string from the operation is taken as failure and nothing is stored.
        If comment1 = "" Then
            Me.RichTextBox_math1.Text &= vbCrLf & "数据有误."
            Exit Sub
        End If
        ' The result is stored as a string in SymsMath row 1 under name_ and shown in quotes.
        i = SymIndex(name_)
        Me.SymsMath(1, i) = comment1
        Me.RichTextBox_math1.Text &= vbCrLf & name_ & " =" & vbCrLf & """" & comment1 & """"
    End Sub


    '读入矩阵数据
    '矩阵数据的读入,格式:name=m(i,j)获取矩阵数据元素
    '数据格式遵循: [数据],[数据]格式.
    Private Function GetArryData(ByVal comment As String, ByVal data As String, _
                                 ByVal name_ As String) As Boolean
        Dim i, j As Integer
        Dim x, y, n As Integer
        Dim M(,), Mx(,) As Double
        '设定时候存在矩阵名称为comment
        i = GetMathIndex(comment)
        ' False is returned only when comment is not a stored matrix; every other path, including
        ' the reported errors, returns True.
        If i = -1 Then Return False '退出函数,失败.
        Dim str As String() = data.Split(CChar(","))
        If str.Length > 2 Then
            Me.RichTextBox_math1.Text &= vbCrLf & "矩阵变量:" & comment & "是二维变量."
            Me.RichTextBox_math1.SelectionStart = Me.RichTextBox_math1.TextLength
            Return True '设定名称在规则之内然后退出函数.
        End If
        ReDim Mx(0, 0)
        Math1(i).GetK(Mx)
        j = Math1(i).m
        Try
            y = CInt(str(0))
        Catch ex As Exception
            Me.RichTextBox_math1.Text &= vbCrLf & "错误的数字索引:" & str(0)
            Me.RichTextBox_math1.SelectionStart = Me.RichTextBox_math1.TextLength
            Return True '设定名称在规则之内然后退出函数.
        End Try
        ' One index is a 1-based position counted row by row, and n is the column count; e.g. in a
        ' 2x3 matrix, 3 is an exact multiple of n and gives row 0 column 2, while 4 gives row 1
        ' column 0, both zero-based.
        If str.Length = 1 Then
            If y > Mx.Length Or y < 1 Then
                Me.RichTextBox_math1.Text &= vbCrLf & "" & str(0) & "索引超出矩阵" & comment & "的数组范围"
                Me.RichTextBox_math1.SelectionStart = Me.RichTextBox_math1.TextLength
                Return True '设定名称在规则之内然后退出函数.
            End If
            n = Mx.Length \ j
            j = y \ n
            If j * n = y Then
                y = j - 1
                x = n - 1
            Else
                x = y Mod n - 1
                y = j
            End If
        Else
            Try
                x = CInt(str(1))
            Catch ex As Exception
                Me.RichTextBox_math1.Text &= vbCrLf & "错误的数字索引:" & str(1)
                Me.RichTextBox_math1.SelectionStart = Me.RichTextBox_math1.TextLength
                Return True '设定名称在规则之内然后退出函数.
            End Try
            ' Two indexes are (row, column), with the row between 1 and m and the column between 1
            ' and the column count.
            If y * x > Mx.Length Or y > j Or y < 1 Or x < 1 Or x > Mx.Length \ j Then
                Me.RichTextBox_math1.Text &= vbCrLf & "(" & str(0) & "," & str(1) & ")索引超出矩阵" & comment & "的数组范围"
                Me.RichTextBox_math1.SelectionStart = Me.RichTextBox_math1.TextLength
                Return True '设定名称在规则之内然后退出函数.
            End If
            y -= 1
            x -= 1
        End If
        ' The element is stored under name_ as a 1x1 matrix.
        ReDim M(0, 0)
        M(0, 0) = Mx(y, x)
        i = MathIndex(name_)
        Math1(i).m = 1
        Math1(i).SetK(M)
        显示矩阵(M, 1, i)
        Return True
    End Function


    'Plot(x,y)画多种类型的图
    '画不同类型的图:比如直线图,散点图,三维图,概率图.
    Private Function plotNumber(ByVal fs As String, ByVal typ_ As String) As Boolean
        Dim str As String()
        ' fs lists matrix names in x,y pairs, so an odd count, including the single empty item
        ' from an empty fs, returns False.
        str = fs.Split(CChar(","))
        Dim i, x As Integer
        Dim p As Object
        Dim mat() As Integer
        i = str.Length
        If i Mod 2 <> 0 Then
            Return False
        End If
        i -= 1
        ReDim mat(i)
        ' Each name is looked up by exact Name match, scanning Math1 from the end; any unknown
        ' name returns False.
        While i >= 0
            x = Math1.Length - 1
            While x >= 0
                If Math1(x).Name = str(i) Then
                    mat(i) = x
                    Exit While
                End If
                x -= 1
            End While
            If x = -1 Then Return False
            i -= 1
        End While
        Dim M(0, 0) As Double

        i = str.Length - 1
        Dim Mx(0 To (str.Length \ 2 - 1)) As Matrix
        Dim My(0 To (Mx.Length - 1)) As Matrix
        Dim r As Integer
        x = 0
        ' Pairs are taken from the end of the list, so Mx and My hold them in reverse order: for
        ' a,b,c,d, Mx gets c then a and My gets d then b.
        While (i > 0)
            My(x) = Math1(mat(i))
            My(x).GetK(M)
            r = M.Length
            i -= 1
            Mx(x) = Math1(mat(i))
            ' Both matrices of a pair must have the same row count and the same element count.
            If Mx(x).m <> My(x).m Then
                Return False
            End If
            Mx(x).GetK(M)
            If r <> M.Length Then
                Return False
            End If
            i -= 1
            x += 1
        End While
        ' fplot and subplot open FormFPlot with Number True or False; any other type opens
        ' DrawShow.
        If typ_ = "fplot" Then
            p = New FormFPlot
            p.Number = True
        ElseIf typ_ = "subplot" Then
            p = New FormFPlot
            p.Number = False
        Else
            p = New DrawShow
        End If
        ' p is declared Object, so x, y and Show are resolved at run time.
        p.x = Mx
        p.y = My
        p.Show()
        Return True
    End Function

End Class
