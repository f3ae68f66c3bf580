' Parses one typed command of the form name(args) or target=name(args) and runs the matching
' matrix, numeric or equation routine. 执行命令2 keeps only the text after the last line feed, takes
' the part inside the parentheses, splits it on commas and branches first on the number of
' arguments, then on the command name. Matrices are read from and written back to the shared Math1
' table, and messages are appended to RichTextBox_math1. A computed result is left in T1 together
' with H1index and stored at the end under the target name, which defaults to "ans". Any unmatched
' case sets m to -10, which passes the raw argument text to the equation solvers, the plotting
' code or 命令2补充.
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Takes the whole input text and handles one command per call. Every failure path appends a
    ''' message, or says nothing, and returns early. Only branches that leave a result in T1 with a
    ''' matching H1index fall through to the storing block at the end. Branches that store their own
    ''' outputs, such as lu, qr, gs and spd, return before that block.
    ''' </summary>
    Private Sub 执行命令2(ByVal st As String)
        ' Narrow-width conversion turns full-width parentheses, commas and letters typed through
        ' an input method into their ASCII forms. Lower-casing then lets every comparison below
        ' use lower-case command names. As a result, "DET(A)" and "det(a)" are the same command,
        ' and stored names are looked up in lower case.
        st = StrConv(st, VbStrConv.Narrow).ToLower
        Dim count As Integer = 0 '记录当前光标位置
        ' Despite the names, H1index mostly carries the dimension that goes with T1 to the final
        ' store. G1index and S1index hold Math1 slots, or the parsed numbers in the numeric
        ' branches.
        Dim G1index, H1index, S1index As Integer 'G1 H1 S1对应的index
        ' Msize is first the argument count and is later reused as the Math1 length in the
        ' three-argument search. Mi is a matrix slot. m is reused as an integer argument, as a
        ' loop counter and as the -10 flag that sends the command to the fallback dispatch.
        Dim Msize, Mi, m As Integer
        Dim ansname As String = "" '新的矩阵名称
        ' All three arrays start as 1-by-1, so scalar results can be written to T1(0,0) without a
        ' ReDim. Other branches either ReDim them or pass them to routines that fill them.
        Dim M1(0, 0), K1(0, 0), T1(0, 0) As Double  '矩阵
        Dim tempchar As String = ""
        Dim splitcanshu() As String
        ' InStrRev returns 0 when there is no line feed, so Mid then starts at position 1 and
        ' keeps the whole string. Otherwise only the text after the last line feed, the newest
        ' line, is kept.
        count = InStrRev(st, vbLf)
        st = Mid(st, count + 1, st.Length - count)
        ' InStr is one-based. For "x=det(a)" count is 6, so the name part is the first 5
        ' characters, "x=det". The argument text is the 1 character after the parenthesis, "a".
        ' The final character, expected to be the closing ")", is dropped.
        count = InStr(st, "(")
        ' Text without an opening parenthesis is not a call, so the method returns without any
        ' message.
        If count = 0 Then Exit Sub
        '获取名称
        ansname = Mid(st, 1, count - 1).Trim
        '---------------------------------转为不带空格属性的命令去计算了-------------------------
        st = Mid(st, count + 1, st.Length - count - 1).Trim
        '----------------------------------------------------------------------------------------
        count = InStrRev(ansname, vbLf)
        '计算数据
        ansname = Mid(ansname, count + 1, ansname.Length - count).Trim
        ' IndexOf is zero-based while Mid is one-based. For "x=det", count is 1, so
        ' Mid(ansname,1,1) gives the target "x" and Mid from position count+2 = 3 gives "det". A
        ' leading "=" gives count 0 and is not treated as an assignment.
        count = ansname.IndexOf("=")
        If count > 0 Then
            tempchar = Mid(ansname, 1, count).Trim '获取要存储的名称
            ' When "=" is the last character there is no command name after it, so the input is
            ' ignored.
            If count = ansname.Length - 1 Then
                Exit Sub '必须有要赋值的命令
            End If
            ansname = Mid(ansname, count + 2, ansname.Length - count - 1).Trim
            ' The target name has to pass NameIsApply before anything is computed; otherwise the
            ' command stops here.
            If NameIsApply(tempchar) = False Then
                Exit Sub
            End If
        End If
        ' All spaces are removed from the arguments, so "a, b" and "a,b" split the same way. The
        ' number of comma-separated parts chooses the branch. An empty argument list still splits
        ' into one empty string and goes down the one-argument path.
        st = st.Replace(" ", "")
        splitcanshu = st.Split(",")
        Msize = splitcanshu.Length
        If Msize = 1 Then    '只有一个参数
            ' GetMathIndex returns -1 when the argument is not a stored matrix name. In that case
            ' the argument is tried as a number in the Else part further below.
            Mi = GetMathIndex(splitcanshu(0))
            If Mi > -1 Then
                ' M1 receives the stored data. H1index becomes the element count integer-divided
                ' by the entry's m value, so 12 elements with m = 3 give 4. Many commands then
                ' replace H1index with the dimension their result should be stored with.
                Math1(Mi).GetK(M1)
                H1index = M1.Length \ Math1(Mi).m
                ' Commands that need a square input compare H1index with m. Nine elements with m =
                ' 3 give 3, which equals m, so the check passes. Six elements with m = 3 give 2,
                ' which is rejected.
                If ansname = "det" Then
                    '行列式求值
                    If H1index <> Math1(Mi).m Then
                        RichTextBox_math1.Text &= vbNewLine & "只有方阵才能求行列式。"
                        ' Moving SelectionStart to the end after each append keeps the caret after
                        ' the newest text. The same two-line pattern comes before almost every
                        ' early return below.
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    ' The determinant is a scalar, so it goes into T1(0,0) of the initial 1-by-1
                    ' T1 and H1index becomes 1 for the final store.
                    T1(0, 0) = Math_Matrix_Det(M1, H1index)
                    H1index = 1
                ElseIf ansname = "adj" Then
                    '求伴随阵
                    If (H1index = 1) Or (Math1(Mi).m = 1) Or H1index <> Math1(Mi).m Then
                        RichTextBox_math1.Text &= vbNewLine & "只有阶数不小于2的方阵才有伴随矩阵。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    ' Math_Matrix_Adj fills T1 and returns False on failure. H1index still holds
                    ' the side length from the quotient, which is used when storing.
                    If Math_Matrix_Adj(M1, H1index, T1) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "运算出错,请检查矩阵是否有误。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                ElseIf ansname = "ai" Then
                    'ai求存储
                    H1index = Math1(Mi).m
                    ' For ai and bi the result dimension comes from m rather than from the
                    ' quotient. The Boolean argument picks between the two variants of Ai_Or_Bi.
                    Ai_Or_Bi(M1, H1index, True, T1)
                ElseIf ansname = "bi" Then
                    'bi求存储
                    H1index = Math1(Mi).m
                    Ai_Or_Bi(M1, H1index, False, T1)
                ElseIf ansname = "cond" Then
                    '求条件数
                    T1(0, 0) = Math_Matrix_Cond(M1, Math1(Mi).m)
                    ' A return of exactly 0 from the condition-number routine is taken as failure.
                    ' Any other value is stored as a 1-by-1 result.
                    If T1(0, 0) = 0 Then
                        RichTextBox_math1.Text &= vbNewLine & "函数执行出错."
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    H1index = 1
                ElseIf ansname = "cond2" Then
                    '求谱范数下的条件数
                    T1(0, 0) = Math_Matrix_Spectral_norm_Cond(M1, Math1(Mi).m)
                    ' cond2 uses the same rule: a 0 return means failure, and anything else is
                    ' stored as a single value.
                    If T1(0, 0) = 0 Then
                        RichTextBox_math1.Text &= vbNewLine & "函数执行出错."
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    H1index = 1
                ElseIf ansname = "colsum" Then
                    '列和标准化
                    H1index = Math1(Mi).m
                    ' colsum keeps the source dimension m for the result that ColSum writes into
                    ' T1.
                    ColSum(M1, H1index, T1)
                ElseIf ansname = "det2" Then
                    '行列式求值
                    If H1index <> Math1(Mi).m Then
                        RichTextBox_math1.Text &= vbNewLine & "只有方阵才能求行列式。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    ' det2 and det4 use the same square check as det and differ only in the
                    ' routine called. Each stores its scalar with H1index 1.
                    T1(0, 0) = Math_Matrix_Det2(M1, H1index)
                    H1index = 1
                ElseIf ansname = "det4" Then
                    '行列式求值
                    If H1index <> Math1(Mi).m Then
                        RichTextBox_math1.Text &= vbNewLine & "只有方阵才能求行列式。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    T1(0, 0) = Math_Matrix_Det4(M1, H1index)
                    H1index = 1
                ElseIf ansname = "diag" Then
                    ' Diag returns the dimension for the result. This one-argument form passes 1
                    ' and 1 for the two extra parameters, which the three-argument form takes from
                    ' the user instead.
                    H1index = Diag(M1, Math1(Mi).m, 1, 1, T1)
                ElseIf ansname = "expm" Then
                    '指数函数
                    H1index = Math1(Mi).m
                    ' expm requires the element count to be exactly m squared. With m = 3 the
                    ' input must hold 9 elements, and 12 would be rejected.
                    If H1index * H1index <> M1.Length Then
                        RichTextBox_math1.Text &= vbNewLine & "只有方阵才能求其指数."
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    Expm(M1, H1index, T1)
                ElseIf ansname = "hamilton" Then
                    '产生汉密尔顿矩阵
                    If Hamiltonian(M1, H1index, T1) <> 0 Then
                        RichTextBox_math1.Text &= vbNewLine & "执行Hamilton变换的矩阵必须是2n*2n的对称阵"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    ' H1index is set from m only after Hamiltonian has returned 0. Before that,
                    ' Hamiltonian was called with the quotient, and any nonzero return was
                    ' reported as the wrong shape.
                    H1index = Math1(Mi).m
                ElseIf ansname = "hess" Then
                    '产生海神伯格变换
                    If H1index * H1index <> M1.Length Then
                        RichTextBox_math1.Text &= vbNewLine & "本函数只支持方阵的Hessenberg变换。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    ' hess keeps H1index from the quotient, which the check above has just proved
                    ' equals the square side.
                    Math_Matrix_Hessenberg(M1, H1index, T1)
                ElseIf ansname = "get" Then
                    '获取矩阵某些值
                    H1index = GetMatrix(M1, Math1(Mi).m, 0, 0, T1)
                ElseIf ansname = "hankel" Then
                    '产生汉克尔矩阵
                    H1index = M1.Length
                    ' hankel sets H1index to the total element count before Hankel runs, so the
                    ' result is stored with that dimension rather than with m.
                    Hankel(M1, Math1(Mi).m, T1)
                ElseIf ansname = "rank" Then
                    ' Rank receives -1 here, while the two-argument form rank(a,n) passes the
                    ' user's number in its place. The rank is stored as a single value.
                    T1(0, 0) = Math_Matrix_Rank(M1, -1)
                    H1index = 1
                ElseIf ansname = "int" Then
                    Int1(M1, Math1(Mi).m, T1)
                    ' int and int2 both keep the source m as the result dimension; the two call
                    ' different routines.
                    H1index = Math1(Mi).m
                ElseIf ansname = "int2" Then
                    Int2(M1, Math1(Mi).m, T1)
                    H1index = Math1(Mi).m
                ElseIf ansname = "llt" Then
                    '乔累斯基分解
                    H1index = Math1(Mi).m
                    ' Cholesky (llt) needs exactly m squared elements, checked with the same rule
                    ' as expm.
                    If M1.Length <> H1index * H1index Then
                        RichTextBox_math1.Text &= vbNewLine & "只有方阵才能进行乔累斯基分解."
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    ' Math_Matrix_LLt returns False when the decomposition fails. The message
                    ' attributes that failure to the matrix not being positive definite.
                    If Math_Matrix_LLt(M1, T1, False) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "乔累斯基分解失败,因为本矩阵不正定."
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If

                ElseIf ansname = "max" Then
                    '求最大值
                    T1(0, 0) = Max_Min(M1, Math1(Mi).m, 1, True)
                    ' One-argument max and min pass 1 as the range argument to Max_Min. The
                    ' two-argument forms let the user choose a value between 1 and the element
                    ' count.
                    H1index = 1
                ElseIf ansname = "mulsum" Then
                    '行列和、列和
                    T1(0, 0) = Math_Matrix_Sum(M1, Math1(Mi).m, M1.Length)
                    ' mulsum passes the element count here, while mulsum(a,n) passes n. The sum is
                    ' stored as one value.
                    H1index = 1
                ElseIf ansname = "min" Then
                    '求最小值
                    T1(0, 0) = Max_Min(M1, Math1(Mi).m, 1, False)
                    H1index = 1
                ElseIf ansname = "null" Then
                    '求零空间
                    H1index = Math1(Mi).m
                    ' K1 is resized to an m-by-1 array and Math_Matrix_Sove2 gets m for both size
                    ' parameters. Its False return means the null space could not be found.
                    ReDim K1(H1index - 1, 0)
                    If Math_Matrix_Sove2(M1, K1, H1index, H1index, T1) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "求解零空间失败"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    ' The "/" division gives a Double that is rounded on assignment to the
                    ' Integer, with halves going to the even neighbour. Six elements with m = 2
                    ' give 3, and 5 elements with m = 2 give 2.5, which rounds to 2.
                    H1index = M1.Length / H1index
                    '求正交基
                ElseIf ansname = "orth" Then
                    ' Math_Matrix_Orth returns the result dimension, and any value below 1 is
                    ' treated as failure.
                    H1index = Math_Matrix_Orth(M1, Math1(Mi).m, T1)
                    If H1index < 1 Then
                        RichTextBox_math1.Text &= vbNewLine & "求正交基失败."
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                ElseIf ansname = "sort" Then
                    '增序排列
                    H1index = Math1(Mi).m
                    ' Single-argument sort always passes True. sort(a,n) chooses True only when n
                    ' is 0.
                    Sort(M1, H1index, True, T1)
                    '9宫格数独求解
                ElseIf ansname = "sudoku" Then
                    ' Sudoku9 returns codes 0 to 3 for the errors listed below. Any other value
                    ' counts as success.
                    H1index = Sudoku9(M1, Math1(Mi).m, T1)
                    If H1index = 0 Then
                        RichTextBox_math1.Text &= vbNewLine & "9宫格数独求解必须是9*9的方阵."
                    ElseIf H1index = 1 Then
                        RichTextBox_math1.Text &= vbNewLine & "数据里有非0-9范围内的数据."
                    ElseIf H1index = 2 Then
                        RichTextBox_math1.Text &= vbNewLine & "不合格的9宫格数独格式."
                    ElseIf H1index = 3 Then
                        RichTextBox_math1.Text &= vbNewLine & "程序执行出错."
                    End If
                    ' Codes below 4 have printed their message, so the method returns. A higher
                    ' code means a solved grid, stored with the fixed dimension 9.
                    If H1index < 4 Then
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    Else
                        H1index = 9
                    End If
                ElseIf ansname = "sum" Then
                    '开n偶数次方根拉
                    Dim bj As Boolean
                    ' Sum receives 1 as its third argument and reports through bj. sum(a,n) passes
                    ' n instead. bj False means a negative element met an even root, as the
                    ' message says.
                    T1(0, 0) = Sum(M1, Math1(Mi).m, 1, bj)
                    If bj = False Then
                        RichTextBox_math1.Text &= vbNewLine & "矩阵元素有负数，不能进行开偶数次方。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    H1index = 1
                ElseIf ansname = "svd" Then
                    ' svd calls SVD and returns at once, so nothing is stored under the target
                    ' name.
                    SVD(M1, Math1(Mi).m)
                    Exit Sub
                    'SVD分解
                ElseIf ansname = "svd2" Then
                    ' Math_Matrix_Svd returns -1 for a failed computation and 0 when there are no
                    ' singular values. Any other value is the dimension used to store T1.
                    H1index = Math_Matrix_Svd(M1, Math1(Mi).m, T1)
                    If H1index = -1 Then
                        RichTextBox_math1.Text &= vbNewLine & "求奇异值失败。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    ElseIf H1index = 0 Then
                        RichTextBox_math1.Text &= vbNewLine & "此矩阵不存在奇异值。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    '求方阵特征值
                ElseIf ansname = "eig" Then
                    ' eig passes the quotient in H1index, plus the fixed values 400 and 7. The
                    ' three-argument form eig(a,x,y) takes both of those values from the user.
                    If Math_Matrix_EigenValue(M1, H1index, 400, 7, T1, False) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "目前此函数只支持求方阵的特征值。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    '实对称阵的特征值
                ElseIf ansname = "eigs" Then
                    Dim eigtor(,) As Double = Nothing '不需要特征向量
                    ' eigs needs no eigenvectors, so it passes an empty eigtor and stores the
                    ' values in T1. eigs2 below passes K1 and T1 in the two output positions
                    ' instead.
                    If Math_Matrix_EigSym(M1, H1index, 7, T1, eigtor) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "此函数只支持求对称矩阵的特征值。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                ElseIf ansname = "eigs2" Then
                    '实对称阵的特征值
                    If Math_Matrix_EigSym(M1, H1index, 7, K1, T1) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "此函数只支持求对称矩阵的特征值。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    ' MathIndex gives the table slot for the fixed name "eigvalue". K1 is stored
                    ' and shown there with m = H1index. The method then still falls through, so T1
                    ' is also stored under the target name.
                    count = MathIndex("eigvalue")
                    Math1(count).m = H1index
                    Math1(count).SetK(K1)
                    显示矩阵(K1, H1index, count)
                ElseIf ansname = "eye" Then
                    '构建单位矩阵
                    H1index = Math1(Mi).m
                    ' eye(a) keeps the source dimension m and lets Eye2 build T1 from M1.
                    Eye2(M1, T1, H1index)
                ElseIf ansname = "jordan" Then
                    '约当标准化
                    H1index = Jordan(M1, Math1(Mi).m, T1)
                    ' Jordan returning 0 prints an error. Negative returns end the command
                    ' silently. Positive returns mean success, and the result is stored with
                    ' dimension m.
                    If H1index < 1 Then
                        If H1index = 0 Then
                            RichTextBox_math1.Text &= vbNewLine & "矩阵约当标准化出错,请仔细检查矩阵是否有误!"
                            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        End If
                        Exit Sub
                    Else
                        H1index = Math1(Mi).m
                    End If
                ElseIf ansname = "pinv" Then
                    '伪逆
                    H1index = Math_Matrix_Pinv(M1, T1)
                ElseIf ansname = "pinv2" Then
                    '伪逆2
                    H1index = Math_Matrix_Pinv2(M1, 0, Math1(Mi).m, T1)
                ElseIf ansname = "getsize" Then
                    ' T1 is resized to 1-by-2 and holds m and the quotient, so 12 elements with m
                    ' = 3 give the pair 3 and 4. H1index 1 goes with it to the final store.
                    ReDim T1(0, 1)
                    T1(0, 0) = Math1(Mi).m
                    T1(0, 1) = H1index
                    H1index = 1
                ElseIf ansname = "gs" Then
                    '求G矩阵S矩阵
                    H1index = Math_Matrix_SG(M1, K1, T1)
                    ' The two outputs of Math_Matrix_SG go to the fixed names "g" and "s". The
                    ' method returns after showing both, so the target name receives nothing.
                    G1index = MathIndex("g")
                    S1index = MathIndex("s")
                    ' The g entry's m is K1's element count divided by the returned value. For
                    ' example, 12 elements and a return of 3 give 4, rounded on assignment if the
                    ' division is not exact.
                    Math1(G1index).m = K1.Length / H1index
                    Math1(G1index).SetK(K1)
                    Math1(S1index).m = H1index
                    Math1(S1index).SetK(T1)
                    显示矩阵(K1, Math1(G1index).m, G1index)
                    显示矩阵(T1, H1index, S1index)
                    Exit Sub
                ElseIf ansname = "inv2" Then
                    '求逆2
                    If H1index <> Math1(Mi).m Then
                        RichTextBox_math1.Text &= vbNewLine & "只有方阵才能求逆。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    ' T1 is sized n by n before the inverse routine writes into it. inv2 calls
                    ' Math_Matrix_Inv, and inv below calls Math_Matrix_Inv2, which also takes the
                    ' side length.
                    ReDim T1(H1index - 1, H1index - 1)
                    If Math_Matrix_Inv(M1, T1) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "求逆失败。注意：奇异矩阵不能求逆。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                ElseIf ansname = "inv" Then
                    '求逆
                    If H1index <> Math1(Mi).m Then
                        RichTextBox_math1.Text &= vbNewLine & "只有方阵才能求逆。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    ReDim T1(H1index - 1, H1index - 1)
                    If Math_Matrix_Inv2(M1, T1, H1index) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "求逆失败。注意：奇异矩阵不能求逆。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                ElseIf ansname = "polyfactors" Then
                    '多项式因式展开
                    H1index = Math_Matrix_PolyFactor2(M1, M1.Length, T1)
                    ' A 0 return from Math_Matrix_PolyFactor2 ends the command without a message.
                    ' Otherwise its return is the dimension used to store T1.
                    If H1index = 0 Then Exit Sub
                ElseIf ansname = "vander" Then
                    '范德蒙矩阵
                    If M1.Length < 2 Then
                        RichTextBox_math1.Text &= vbNewLine & "构建范德蒙(Vandermonde)矩阵时,其矩阵里的元素不能少于2个"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    ' vander needs at least two elements, and the result is stored with the
                    ' element count as its dimension.
                    H1index = M1.Length
                    Vandermonde(M1, Math1(Mi).m, T1)
                ElseIf ansname = "t" Then
                    '转置
                    Math_Matrix_T(M1, H1index, T1)
                ElseIf ansname = "spd" Then
                    '判断是否是正定
                    splitcanshu(0) = "【"
                    ' The report is built in the spare slot splitcanshu(0). The Spd test supplies
                    ' the first word, and Math_Matrix_SPD's return of 1, 0 or anything else
                    ' supplies the symmetry and definiteness words. A result reads, for example,
                    ' 【正规、对称、正定】矩阵. The report is printed only and nothing is stored.
                    If Spd(M1, Math1(Mi).m) = True Then
                        splitcanshu(0) &= "正规、"
                    Else
                        splitcanshu(0) &= "非正规、"
                    End If
                    H1index = Math_Matrix_SPD(M1)
                    If H1index = 1 Then
                        splitcanshu(0) &= "对称、正定"
                    ElseIf H1index = 0 Then
                        splitcanshu(0) &= "对称、非正定"
                    Else
                        splitcanshu(0) &= "非对称"
                    End If
                    splitcanshu(0) &= "】矩阵"
                    RichTextBox_math1.Text &= vbNewLine & splitcanshu(0)
                    RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                    Exit Sub
                ElseIf ansname = "scatter" Then
                    '求离差方阵
                    H1index = Math_Matrix_Scatter(M1, Math1(Mi).m, T1)
                ElseIf ansname = "stm" Then
                    '转化为对称三对角阵
                    If Math_Matrix_SymTridMatrix(M1, H1index, False, T1) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "本函数只针对称矩阵"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                ElseIf ansname = "norm" Then
                    '求范数
                    T1(0, 0) = norm(M1, Math1(Mi).m, 2)
                    ' One-argument norm passes 2 as the order to norm. norm(a,n) lets the user
                    ' choose any order of 1 or more.
                    H1index = 1
                ElseIf ansname = "schmidt" Then
                    '施密特正交变换
                    If Math_Matrix_Schmidt(M1, T1) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "运算出错。。请检查是否是方阵。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    ' schmidt stores its result with the source m after Math_Matrix_Schmidt
                    ' succeeds.
                    H1index = Math1(Mi).m
                ElseIf ansname = "disp" Then
                    '显示(根本不必要)
                    Math1(Mi).GetK(T1)
                    ' disp reads the stored data back into T1, so the final block shows it and
                    ' also stores it under the target name, "ans" by default.
                    H1index = Math1(Mi).m
                ElseIf ansname = "lu" Then
                    ' LU needs a square input, using the same quotient test as det.
                    If H1index <> Math1(Mi).m Then
                        RichTextBox_math1.Text &= vbNewLine & "只有方阵才能LU分解。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    ' Math_Matrix_LU fills K1 and T1. These are stored under the fixed names "l"
                    ' and "u", each with m set to the side length, and both are shown. The method
                    ' returns before the final store.
                    If Math_Matrix_LU(M1, H1index, K1, T1) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "LU分解失败。请检查其行列式是否为0。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    H1index = Math1(Mi).m
                    G1index = MathIndex("l")
                    S1index = MathIndex("u")
                    Math1(G1index).m = H1index
                    Math1(G1index).SetK(K1)
                    Math1(S1index).m = H1index
                    Math1(S1index).SetK(T1)
                    显示矩阵(K1, H1index, G1index)
                    显示矩阵(T1, H1index, S1index)
                    Exit Sub
                ElseIf ansname = "lu2" Then
                    If H1index <> Math1(Mi).m Then
                        RichTextBox_math1.Text &= vbNewLine & "只有方阵才能LU分解。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    ' lu2 differs from lu only in calling Math_Matrix_LU2. Its outputs overwrite
                    ' the same "l" and "u" entries.
                    If Math_Matrix_LU2(M1, H1index, K1, T1) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "LU分解失败。请检查其行列式是否为0。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    H1index = Math1(Mi).m
                    G1index = MathIndex("l")
                    S1index = MathIndex("u")
                    Math1(G1index).m = H1index
                    Math1(G1index).SetK(K1)
                    Math1(S1index).m = H1index
                    Math1(S1index).SetK(T1)
                    显示矩阵(K1, H1index, G1index)
                    显示矩阵(T1, H1index, S1index)
                    Exit Sub
                ElseIf ansname = "qr" Then
                    ' qr has no square check of its own and relies on Math_Matrix_QR's result. Q
                    ' and R are stored as "q" and "r", both with the source m.
                    If Math_Matrix_QR(M1, K1, T1) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "QR分解失败。注意本函数只有正定矩阵才能QR分解。请尝试函数 qr2"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    H1index = Math1(Mi).m
                    G1index = MathIndex("q")
                    S1index = MathIndex("r")
                    Math1(G1index).m = H1index
                    Math1(G1index).SetK(K1)
                    Math1(S1index).m = H1index
                    Math1(S1index).SetK(T1)
                    显示矩阵(K1, H1index, G1index)
                    显示矩阵(T1, H1index, S1index)
                    Exit Sub
                ElseIf ansname = "qr2" Then
                    Dim Rsize As Short
                    ' qr2 gets H1index and Rsize back from Math_Matrix_QR22. H1index becomes q's
                    ' m.
                    If Math_Matrix_QR22(M1, K1, T1, H1index, Rsize) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "QR分解失败。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    ' Rsize is replaced by T1's element count divided by the returned value. For
                    ' example, 12 elements with Rsize 4 give 3, which becomes r's m. Rsize is a
                    ' Short, so the quotient must stay in that range.
                    Rsize = T1.Length / Rsize
                    G1index = MathIndex("q")
                    S1index = MathIndex("r")
                    Math1(G1index).m = H1index
                    Math1(G1index).SetK(K1)
                    Math1(S1index).m = Rsize
                    Math1(S1index).SetK(T1)
                    显示矩阵(K1, H1index, G1index)
                    显示矩阵(T1, Rsize, S1index)
                    Exit Sub
                ElseIf ansname = "trace" Then
                    '求迹
                    If H1index * H1index <> M1.Length Then
                        RichTextBox_math1.Text &= vbNewLine & "只有方阵才能求迹."
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    ' Trace uses the same m-squared test as expm and stores a single value.
                    T1(0, 0) = Math_Matrix_Trace(M1, H1index)
                    H1index = 1
                ElseIf ansname = "var" Then
                    '取得方差
                    T1(0, 0) = Variance(M1, Math1(Mi).m, Nothing, 0)
                    ' Variance receives Nothing and 0 here. The two-matrix form var(a,b) passes K1
                    ' and 1.
                    H1index = 1
                Else
                    '请注意，这里已经没有task的运算了。所有命令均不含task
                    m = -10
                End If
            Else
                ' When the single argument is not a stored matrix it must be a number. The names e
                ' and pi are first replaced by the text of Math.E and Math.PI so that CDbl can
                ' read them.
                If splitcanshu(0) = "e" Then
                    splitcanshu(0) = Math.E.ToString
                ElseIf splitcanshu(0) = "pi" Then
                    splitcanshu(0) = Math.PI.ToString
                End If
                ' If CDbl fails on non-numeric text, control jumps to the Catch below. That Catch
                ' handles disp(all) and sends everything else to the fallback with m = -10.
                Try
                    Dim maosp As Double
                    maosp = CDbl(splitcanshu(0))
                    If ansname = "isprime" Then
                        ' CLng rounds the number before the prime test. IsPrimeNumber returning 0
                        ' means prime, and any other return is printed as a factor. The answer is
                        ' only printed and never stored.
                        H1index = IsPrimeNumber(CLng(splitcanshu(0)))
                        If H1index = 0 Then
                            RichTextBox_math1.Text &= vbNewLine & "是素数."
                        Else
                            RichTextBox_math1.Text &= vbNewLine & "非素数.因为其有一个质数:" & H1index.ToString
                        End If
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    ' CInt rounds to the nearest integer, with halves going to the even one, so
                    ' 2.5 gives 2 and 3.5 gives 4. The constructors below use this m.
                    m = CInt(maosp)
                    If ansname = "zeros" Then
                        ' Zeros receives m for both sizes and the target name, and returns a table
                        ' slot or -1. T1 and H1index are then read back from that slot for the
                        ' final store.
                        G1index = Zeros(m, m, tempchar, -1)
                        If G1index = -1 Then
                            RichTextBox_math1.Text &= vbNewLine & "构建0矩阵时维数不正确。"
                            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                            Exit Sub
                        End If
                        Math1(G1index).GetK(T1)
                        H1index = Math1(G1index).m
                    ElseIf ansname = "ai" Then
                        '求Ai
                        H1index = 1
                        ' The number is wrapped in a fresh 1-by-1 M1, so Ai_Or_Bi follows the same
                        ' matrix path as in the stored-matrix form.
                        ReDim M1(0, 0)
                        M1(0, 0) = maosp
                        Ai_Or_Bi(M1, 1, True, T1)
                    ElseIf ansname = "bi" Then
                        '求bi
                        H1index = 1
                        ReDim K1(0, 0)
                        K1(0, 0) = maosp
                        ' bi wraps the number in K1 instead of M1 but otherwise mirrors ai, with
                        ' the flag set to False.
                        Ai_Or_Bi(K1, 1, False, T1)
                    ElseIf ansname = "eye" Then
                        '单位矩阵
                        G1index = eye(m, m, tempchar, -1)
                        ' eye(n) follows the same slot-then-read-back pattern as zeros(n).
                        If G1index = -1 Then
                            RichTextBox_math1.Text &= vbNewLine & "构建单位矩阵时维数不正确。"
                            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                            Exit Sub
                        End If
                        Math1(G1index).GetK(T1)
                        H1index = Math1(G1index).m
                    ElseIf ansname = "hadamard" Then
                        If m < 1 Then
                            RichTextBox_math1.Text &= vbNewLine & "构建Hadamard矩阵时阶数不能小于1"
                            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                            Exit Sub
                        End If
                        ' Hadamard returns 0 for orders it cannot build, and the message lists the
                        ' orders it supports.
                        If Hadamard(m, T1) = 0 Then
                            RichTextBox_math1.Text &= vbNewLine & "本函数只支持构建的阶数n满足n或n/12或n/20是2的幂级数时的矩阵."
                            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                            Exit Sub
                        End If
                        H1index = m
                    ElseIf ansname = "lehmer" Then
                        If m < 1 Then
                            RichTextBox_math1.Text &= vbNewLine & "构建矩阵的阶数不能小于1"
                            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                            Exit Sub
                        End If
                        ' lehmer(n) accepts any n of 1 or more, and the result is stored with
                        ' dimension n.
                        Lehmer(m, T1)
                        H1index = m
                    ElseIf ansname = "ones" Then
                        ' ones(n) calls eyes and reads the result back from the returned slot, in
                        ' the same way as zeros and eye.
                        G1index = eyes(m, m, tempchar, -1)
                        If G1index = -1 Then
                            RichTextBox_math1.Text &= vbNewLine & "构建单位矩阵时维数不正确。"
                            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                            Exit Sub
                        End If
                        Math1(G1index).GetK(T1)
                        H1index = Math1(G1index).m
                    ElseIf ansname = "rand" Then
                        ' A first argument of 0 is refused. Otherwise RandMatrix gets that number
                        ' and the fixed size 4 by 4, and its return becomes H1index.
                        If CDbl(splitcanshu(0)) = 0 Then
                            RichTextBox_math1.Text &= vbNewLine & "第一个参数不能设置为0。"
                            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                            Exit Sub
                        End If
                        H1index = RandMatrix(maosp, 4, 4, T1)
                    ElseIf ansname = "hilbert" Then
                        '希尔伯特
                        If m < 1 Then
                            RichTextBox_math1.Text &= vbNewLine & "n次Hilbert方阵的n不能小于1"
                            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                            Exit Sub
                        End If
                        ' hilbert(n) and pascal(n) each require n of 1 or more and store an
                        ' n-dimension result.
                        Hilbert(m, T1)
                        H1index = m
                    ElseIf ansname = "pascal" Then
                        '帕斯卡方阵
                        If m < 1 Then
                            RichTextBox_math1.Text &= vbNewLine & "n阶Pascal方阵的n不能小于1"
                            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                            Exit Sub
                        End If
                        H1index = m
                        Pascal(m, T1)
                    ElseIf ansname = "magic" Then
                        '幻方
                        If m < 3 Then
                            RichTextBox_math1.Text &= vbNewLine & "n阶magic方阵的n不能小于3"
                            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                            Exit Sub
                        End If
                        H1index = m
                        ' magic(n) requires n of 3 or more and passes 1 as the second value. The
                        ' two-number form magic(n,k) supplies k, which must be 1 or more.
                        Magic(m, 1, T1)
                    Else
                        '请注意，这里已经没有task的运算了。所有命令均不含task
                        m = -10
                    End If
                Catch ex As Exception
                    ' This Catch is reached when the argument is neither a stored matrix nor a
                    ' number, or when a conversion inside the Try throws. disp(all) calls the
                    ' 求行列式ToolStripMenuItem_Click handler directly, with Nothing for both
                    ' arguments.
                    If ansname = "disp" Then
                        If splitcanshu(0) = "all" Then
                            求行列式ToolStripMenuItem_Click(Nothing, Nothing)
                        Else
                            RichTextBox_math1.Text &= vbNewLine & "错误的参数"
                            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        End If
                        Exit Sub
                    Else
                        ' Every other name with a non-numeric argument goes to the fallback
                        ' dispatch. That is how searchx(f) or root(f), with a function name as the
                        ' argument, reach the equation solvers.
                        m = -10
                    End If
                End Try
            End If
        ElseIf Msize = 2 Then '有2个参数  第一个是矩阵的名称
            ' Both arguments are looked up as matrices. The sub-branches cover three cases: both
            ' are matrices; only the first is a matrix and the second a number; or the first is
            ' not a matrix. A number followed by a matrix name lands in the last case.
            Mi = GetMathIndex(splitcanshu(0))
            Dim Axindex As Integer
            Axindex = GetMathIndex(splitcanshu(1))
            If Mi <> -1 And Axindex <> -1 Then
                Math1(Mi).GetK(M1)
                Math1(Axindex).GetK(K1)
                If ansname = "mul" Then
                    '相乘
                    If Math_Matrix_Mul(M1, K1, Math1(Axindex).m, T1) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "矩阵相乘时左矩阵的列数必须与右矩阵的行数相同"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    ' mul passes the right entry's m to Math_Matrix_Mul. After success, the result
                    ' is stored with the left entry's m.
                    H1index = Math1(Mi).m
                ElseIf ansname = "add" Then
                    '相加
                    If Math_Matrix_Add(M1, K1, H1index, T1) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "计算出错。请仔细检查矩阵。是否维数相同"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                ElseIf ansname = "bandwidth" Then
                    '三对角阵
                    H1index = Math1(Mi).m
                    ' bandwidth uses the left m as the dimension and passes the fixed value 10 to
                    ' Math_Matrix_BandWidthSolve. A False return produces the message below.
                    If Math_Matrix_BandWidthSolve(M1, K1, H1index, 10, T1) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "计算出错。请仔细检查矩阵。是否维数一致或者第一个参数的矩阵是否非奇异"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                ElseIf ansname = "cauchy" Then
                    '柯西矩阵
                    H1index = Cauchy(M1, K1, Math1(Mi).m, Math1(Axindex).m, T1)
                    ' Cauchy returns 0 when an element difference would be a division by zero.
                    ' Otherwise its return is the result dimension.
                    If H1index = 0 Then
                        RichTextBox_math1.Text &= vbNewLine & "数据出现除0的情况"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                ElseIf ansname = "cov" Then
                    ' cov needs both the same element count and the same m. The covariance is
                    ' stored as one value.
                    If M1.Length <> K1.Length Or Math1(Mi).m <> Math1(Axindex).m Then
                        RichTextBox_math1.Text &= vbNewLine & "矩阵维数不对应."
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    H1index = 1
                    T1(0, 0) = Cov(M1, K1, Math1(Mi).m)
                ElseIf ansname = "cra" Then
                    ' cra and cra2 share the same check and message and differ only in the Cramer
                    ' routine used. Both store the result with the left m.
                    If Math_Matrix_Cramer(M1, K1, Math1(Mi).m, T1) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "计算出错。请仔细检查矩阵。是否是行列式非0的方阵。可以尝试solve函数"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    H1index = Math1(Mi).m
                ElseIf ansname = "cra2" Then
                    If Math_Matrix_Cramer2(M1, K1, Math1(Mi).m, T1) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "计算出错。请仔细检查矩阵。是否是行列式非0的方阵。可以尝试solve函数"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    H1index = Math1(Mi).m
                ElseIf ansname = "chol" Then
                    ' Math_Matrix_Cholesky reports errors through codes: -1 for a non-symmetric
                    ' matrix, 0 for mismatched sizes, -3 for not positive definite and -2 for
                    ' other failures. Any other return counts as success.
                    H1index = Math_Matrix_Cholesky(M1, K1, T1)
                    If H1index = -1 Then
                        RichTextBox_math1.Text &= vbNewLine & "非对称矩阵不能用乔累斯基方法进行运算。可以尝试solve函数"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    ElseIf H1index = 0 Then
                        RichTextBox_math1.Text &= vbNewLine & "矩阵维数不相符"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    ElseIf H1index = -3 Then
                        RichTextBox_math1.Text &= vbNewLine & "对称矩阵不正定。不能使用乔累斯基方法进行运算。可以尝试solve函数"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    ElseIf H1index = -2 Then
                        RichTextBox_math1.Text &= vbNewLine & "运算出错。可以尝试solve函数"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    H1index = Math1(Mi).m
                ElseIf ansname = "chol2" Then
                    ' chol2 uses the same return codes and messages as chol, but calls
                    ' Math_Matrix_Cholesky2.
                    H1index = Math_Matrix_Cholesky2(M1, K1, T1)
                    If H1index = -1 Then
                        RichTextBox_math1.Text &= vbNewLine & "非对称矩阵不能用乔累斯基方法进行运算.可以尝试solve函数"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    ElseIf H1index = 0 Then
                        RichTextBox_math1.Text &= vbNewLine & "矩阵维数不相符"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    ElseIf H1index = -3 Then
                        RichTextBox_math1.Text &= vbNewLine & "对称矩阵不正定。不能使用乔累斯基方法进行运算。可以尝试solve函数"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    ElseIf H1index = -2 Then
                        RichTextBox_math1.Text &= vbNewLine & "运算出错。可以尝试solve函数"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    H1index = Math1(Mi).m
                ElseIf ansname = "div" Then
                    '对应点相除
                    H1index = Math_Matrix_Div(M1, K1, Math1(Mi).m, Math1(Axindex).m, T1, True)
                    ' Math_Matrix_Div returns 0 when the sizes differ. The final Boolean is True
                    ' for div and False for div2, the variant that skips zero divisors as its
                    ' comment notes.
                    If H1index = 0 Then
                        RichTextBox_math1.Text &= vbNewLine & "2矩阵维数不一致。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                ElseIf ansname = "div2" Then
                    '若右边元素为0,则不除
                    H1index = Math_Matrix_Div(M1, K1, Math1(Mi).m, Math1(Axindex).m, T1, False)
                    If H1index = 0 Then
                        RichTextBox_math1.Text &= vbNewLine & "2矩阵维数不一致。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                ElseIf ansname = "solve2" Then
                    '求解
                    If Math_Matrix_Sove2(M1, K1, Math1(Mi).m, Math1(Axindex).m, T1) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "求解失败.请检查矩阵维数是否对应."
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    ' solve2 stores the result with the element count divided by the left m. Six
                    ' elements with m = 3 give 2.
                    H1index = M1.Length / Math1(Mi).m
                ElseIf ansname = "gauss" Then
                    '高斯消元法
                    H1index = Math1(Mi).m
                    ' gauss passes both m values so Math_Matrix_Gauss can check the shapes. A
                    ' False return covers both a size mismatch and a singular matrix.
                    If Math_Matrix_Gauss(M1, H1index, K1, Math1(Axindex).m, T1) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "求解失败.请检查矩阵维数是否对应，或者矩阵是否非奇异。奇异矩阵建议使用solve命令求解."
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                ElseIf ansname = "isequ" Then
                    '判断2矩阵是否相等
                    If Isequ(M1, Math1(Mi).m, K1, Math1(Axindex).m, 0) Then
                        ' isequ passes 0 as its last argument, where isequ(a,b,n) passes n. The
                        ' answer is only printed.
                        RichTextBox_math1.Text &= vbNewLine & "2矩阵相等。"
                    Else
                        RichTextBox_math1.Text &= vbNewLine & "2矩阵不相等。"
                    End If
                    RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                    Exit Sub
                ElseIf ansname = "kron" Then
                    ' Kronecker returns the result dimension directly, with no failure check here.
                    H1index = Math_Matrix_Kronecker(M1, K1, Math1(Mi).m, Math1(Axindex).m, T1)
                ElseIf ansname = "linefit" Then
                    '线性拟合曲线
                    Dim a_index, b_index As Double
                    ' On success the fitted line is built as text a+b*x. For a = 2 and b = -3 the
                    ' text is 2-3*x, and for b = 3 it is 2+3*x. The text is saved in row 1 of
                    ' SymsMath and printed in quotes; no matrix is stored.
                    If Math_Matrix_LineFit(M1, K1, Math1(Mi).m, a_index, b_index) Then
                        ansname = b_index.ToString & "*x"
                        If b_index >= 0 Then ansname = "+" & ansname
                        If tempchar = "" Then tempchar = "ans"
                        ' SymIndex gives the SymsMath column for the target name, which defaults
                        ' to "ans".
                        count = SymIndex(tempchar)
                        SymsMath(1, count) = a_index.ToString & ansname
                        RichTextBox_math1.Text &= vbNewLine & tempchar & "=" & vbNewLine & """" & SymsMath(1, count) & """"
                    Else
                        RichTextBox_math1.Text &= vbNewLine & "数据有误。"
                    End If
                    RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                    Exit Sub
                ElseIf ansname = "norm" Then
                    ' norm2 writes the two-matrix error straight into T1(0,0) and returns False on
                    ' a size mismatch.
                    If norm2(M1, K1, T1(0, 0)) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "求2矩阵误差时，维数不一致。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    H1index = 1
                ElseIf ansname = "peaks" Then
                    If M1.Length <> K1.Length Or Math1(Mi).m <> Math1(Axindex).m Then
                        RichTextBox_math1.Text &= vbNewLine & "2矩阵维数不一致。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    H1index = Math1(Mi).m
                    ' Peaks returns a new array that replaces the initial 1-by-1 T1, and it is
                    ' stored with the left m.
                    T1 = Peaks(M1, K1, H1index)
                ElseIf ansname = "polyadd" Then
                    ' PolyType2 gets both matrices, their m values and names, and an operation
                    ' code. The codes are 1 polymod, 2 polydiv, 3 polymul, 4 polyfactors, 5
                    ' polysub and 6 polyadd. For polyadd and polysub any return other than 1 ends
                    ' the command; for the rest only a return of 0 does.
                    H1index = PolyType2(M1, K1, Math1(Mi).m, Math1(Axindex).m, Math1(Mi).Name, Math1(Axindex).Name, 6, T1)
                    If H1index <> 1 Then Exit Sub
                ElseIf ansname = "polydiv" Then
                    H1index = PolyType2(M1, K1, Math1(Mi).m, Math1(Axindex).m, Math1(Mi).Name, Math1(Axindex).Name, 2, T1)
                    If H1index = 0 Then Exit Sub
                ElseIf ansname = "polyfactors" Then
                    H1index = PolyType2(M1, K1, Math1(Mi).m, Math1(Axindex).m, Math1(Mi).Name, Math1(Axindex).Name, 4, T1)
                    If H1index = 0 Then Exit Sub
                ElseIf ansname = "polymul" Then
                    H1index = PolyType2(M1, K1, Math1(Mi).m, Math1(Axindex).m, Math1(Mi).Name, Math1(Axindex).Name, 3, T1)
                    If H1index = 0 Then Exit Sub
                ElseIf ansname = "polymod" Then
                    '求余式
                    H1index = PolyType2(M1, K1, Math1(Mi).m, Math1(Axindex).m, Math1(Mi).Name, Math1(Axindex).Name, 1, T1)
                    If H1index = 0 Then Exit Sub
                ElseIf ansname = "polysub" Then
                    H1index = PolyType2(M1, K1, Math1(Mi).m, Math1(Axindex).m, Math1(Mi).Name, Math1(Axindex).Name, 5, T1)
                    If H1index <> 1 Then Exit Sub
                ElseIf ansname = "solve" Then
                    ' Math_Matrix_Cramer22 is given the left m. H1index then becomes the element
                    ' count divided by m, rounded on assignment, for storing.
                    H1index = Math1(Mi).m
                    If Math_Matrix_Cramer22(M1, K1, H1index, T1) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "求解失败，请仔细检查矩阵是否有误"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    H1index = M1.Length / H1index
                ElseIf ansname = "sub" Then
                    '减法
                    H1index = Math1(Mi).m
                    ' sub with two matrices uses SubMatrix, which returns False when the sizes
                    ' differ. The result keeps the left m.
                    If SubMatrix(M1, K1, T1, H1index) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "维数不一致"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                ElseIf ansname = "sptri3" Then
                    '求解三对角阵稀疏方阵
                    If K1.Length <> Math1(Axindex).m Then
                        RichTextBox_math1.Text &= vbNewLine & "第二个矩阵参数必须是m*1的矩阵"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    ' The failure message lists the conditions Math_Matrix_Sparse_3DiagSolve
                    ' needs; on success the result takes the left m.
                    If Math_Matrix_Sparse_3DiagSolve(M1, K1, Math1(Mi).m, T1) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "求解失败.请仔细检查第一个参数矩阵是否是m*3且第一行第一个参数与最后一行最后一个个参数必须为0,且m必须≥3且2个矩阵的行数必须一致.如果均没有问题,则运算过程遇到除0的问题,请仔细检查此稀疏矩阵的奇异性."
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    Else
                        H1index = Math1(Mi).m
                    End If
                ElseIf ansname = "var" Then
                    '取得方差
                    If M1.Length <> K1.Length Or Math1(Mi).m <> Math1(Axindex).m Then
                        RichTextBox_math1.Text &= vbNewLine & "维数不一致"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    ' var(a,b) passes K1 and 1 to Variance, after the same size check that cov
                    ' uses.
                    T1(0, 0) = Variance(M1, Math1(Mi).m, K1, 1)
                    H1index = 1
                Else
                    '请注意，这里已经没有task的运算了。所有命令均不含task
                    m = -10
                End If
            ElseIf Mi <> -1 Then
                '只有Mi存在
                Math1(Mi).GetK(M1)
                ' The second argument must convert to a number. If CDbl fails, the command ends
                ' silently, so mul(a,x) with x neither stored nor numeric does nothing.
                Dim maosp As Double
                Try
                    maosp = CDbl(splitcanshu(1))
                Catch ex As Exception
                    Exit Sub
                End Try
                If ansname = "mul" Then
                    '乘以某数
                    H1index = Math1(Mi).m
                    ' T1 is read from the same entry. The loop reuses m to walk the second index
                    ' from its last value down to 0 and multiplies every element by the number.
                    ' With 6 elements and m = 2, the second index takes 2, 1 and 0.
                    Math1(Mi).GetK(T1)
                    m = T1.Length \ H1index
                    Do Until m <= 0
                        m -= 1
                        For j As Integer = 0 To H1index - 1
                            T1(j, m) *= maosp
                        Next
                    Loop
                ElseIf ansname = "sortcol" Then
                    ' sortcol, sortcol2, sortrow and sortrow2 pass the number rounded by CInt plus
                    ' a True/False flag. A False return from SortCol or SortRow means the number
                    ' was not acceptable.
                    H1index = Math1(Mi).m
                    '上下排序
                    If SortCol(M1, H1index, CInt(maosp), True, T1) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "第二个参数设置有误"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                ElseIf ansname = "sortcol2" Then
                    H1index = Math1(Mi).m
                    '上下排序
                    If SortCol(M1, H1index, CInt(maosp), False, T1) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "第二个参数设置有误"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                ElseIf ansname = "sortrow" Then
                    '左右排序
                    H1index = Math1(Mi).m
                    If SortRow(M1, H1index, CInt(maosp), True, T1) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "第二个参数设置有误"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                ElseIf ansname = "sortrow2" Then
                    '左右排序
                    H1index = Math1(Mi).m
                    If SortRow(M1, H1index, CInt(maosp), False, T1) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "第二个参数设置有误"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                ElseIf ansname = "mulsum" Then
                    '行列和、列和
                    T1(0, 0) = Math_Matrix_Sum(M1, Math1(Mi).m, CInt(maosp))
                    ' mulsum(a,n) treats a sum of exactly 0 as a bad second argument.
                    If T1(0, 0) = 0 Then
                        RichTextBox_math1.Text &= vbNewLine & "第二个参数设置有误"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    H1index = 1
                ElseIf ansname = "add" Then
                    '数加法
                    If Math_Matrix_AddNumber(M1, maosp, Math1(Mi).m, T1) = False Then Exit Sub
                    ' This line is reached only when Math_Matrix_AddNumber succeeded; a False
                    ' return has already ended the command silently.
                    H1index = Math1(Mi).m
                ElseIf ansname = "bulid" Then
                    '蓝皮书上的构建矩阵
                    H1index = Bulid(M1, Math1(Mi).m, CInt(maosp), CInt(maosp), T1)
                    ' bulid(a,n) passes n for both size arguments, while bulid(a,r,c) in the
                    ' three-argument branch passes them separately. A 0 return means the size was
                    ' not accepted.
                    If H1index = 0 Then
                        RichTextBox_math1.Text &= vbNewLine & "使用bulid构建矩阵时,矩阵维数必须大于0"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                ElseIf ansname = "eigs" Then
                    H1index = Math1(Mi).m
                    Dim eigtor(,) As Double = Nothing '不需要特征向量
                    ' eigs(a,n) replaces the fixed 7 of eigs(a) with the user's number, converted
                    ' to Short.
                    If Math_Matrix_EigSym(M1, H1index, CShort(maosp), T1, eigtor) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "本函数只支持方阵求特征值"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                ElseIf ansname = "eigs2" Then
                    '实对称阵的特征值
                    H1index = Math1(Mi).m
                    ' eigs2(a,n) stores K1 as "eigvalue" in the same way as eigs2(a), and also
                    ' falls through to store T1.
                    If Math_Matrix_EigSym(M1, H1index, CShort(maosp), K1, T1) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "此函数只支持求对称矩阵的特征值。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    count = MathIndex("eigvalue")
                    Math1(count).m = H1index
                    Math1(count).SetK(K1)
                    显示矩阵(K1, H1index, count)
                ElseIf ansname = "eigtor" Then
                    H1index = Math1(Mi).m
                    ' maosp goes in as the user's value and comes back as Math_Matrix_GetEigTor's
                    ' result. A negative result means failure. eigtors also prints that returned
                    ' value as the error figure.
                    maosp = Math_Matrix_GetEigTor(M1, H1index, maosp, 12, False, T1)
                    If maosp < 0 Then
                        RichTextBox_math1.Text &= vbNewLine & "非方阵不能进行奇异值带入"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                ElseIf ansname = "eigtors" Then
                    H1index = Math1(Mi).m
                    maosp = Math_Matrix_GetEigTor(M1, H1index, maosp, 12, True, T1)
                    If maosp < 0 Then
                        RichTextBox_math1.Text &= vbNewLine & "非方阵不能进行奇异值带入"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    RichTextBox_math1.Text &= vbNewLine & vbNewLine & "其误差为:" & maosp.ToString
                ElseIf ansname = "rank" Then
                    ' rank(a,n) passes n, converted to Short, where rank(a) passes -1.
                    T1(0, 0) = Math_Matrix_Rank(M1, CShort(maosp))
                    H1index = 1
                ElseIf ansname = "disp" Then
                    ' disp(a,n) uses n for both size arguments of disp2, and n must be at least 1.
                    ' The True flag here and False in disp2 select the two variants.
                    H1index = CInt(maosp)
                    If H1index < 1 Then
                        RichTextBox_math1.Text &= vbNewLine & "矩阵维数设置错误"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    disp2(M1, Math1(Mi).m, CShort(H1index), CShort(H1index), True, T1)
                ElseIf ansname = "disp2" Then
                    H1index = CInt(maosp)
                    If H1index < 1 Then
                        RichTextBox_math1.Text &= vbNewLine & "矩阵维数设置错误"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    disp2(M1, Math1(Mi).m, CShort(H1index), CShort(H1index), False, T1)
                ElseIf ansname = "sort" Then
                    ' sort(a,0) sorts with True, like sort(a); any nonzero number sorts with
                    ' False.
                    Dim isbig As Boolean = True
                    If maosp <> 0 Then
                        isbig = False
                    End If
                    H1index = Math1(Mi).m
                    Sort(M1, H1index, isbig, T1)
                ElseIf ansname = "sum" Then
                    Dim IsSuccess As Boolean
                    ' sum(a,n) passes n to Sum, and IsSuccess False gives the negative-element
                    ' message.
                    T1(0, 0) = Sum(M1, Math1(Mi).m, maosp, IsSuccess)
                    If IsSuccess = False Then
                        RichTextBox_math1.Text &= vbNewLine & "矩阵元素有负数，不能进行开偶数次方。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    H1index = 1
                ElseIf ansname = "pinv2" Then
                    '伪逆
                    H1index = Math_Matrix_Pinv2(M1, CInt(maosp), Math1(Mi).m, T1)
                ElseIf ansname = "pow" Then
                    ' pow passes the number rounded by CInt, and the result keeps the source m.
                    If Pow1(M1, Math1(Mi).m, CInt(maosp), T1) = False Then
                        RichTextBox_math1.Text &= vbNewLine & "运算出错。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    H1index = Math1(Mi).m
                ElseIf ansname = "max" Then
                    '求最大值
                    H1index = CInt(maosp)
                    ' The range must lie between 1 and the element count. With 6 elements,
                    ' max(a,6) is accepted and max(a,7) is rejected; min follows the same rule.
                    If H1index < 1 Or H1index > M1.Length Then
                        RichTextBox_math1.Text &= vbNewLine & "求最大值设置的数据指定的范围不对。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    T1(0, 0) = Max_Min(M1, Math1(Mi).m, H1index, True)
                    H1index = 1
                ElseIf ansname = "min" Then
                    '求最小值
                    H1index = CInt(maosp)
                    If H1index < 1 Or H1index > M1.Length Then
                        RichTextBox_math1.Text &= vbNewLine & "求最小值设置的数据指定的范围不对。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    T1(0, 0) = Max_Min(M1, Math1(Mi).m, H1index, False)
                    H1index = 1
                ElseIf ansname = "norm" Then
                    '求范数
                    H1index = CInt(maosp)
                    If H1index < 1 Then
                        RichTextBox_math1.Text &= vbNewLine & "矩阵n范数,其n不得小数1。"
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    ' norm(a,n) requires n of at least 1 and stores a single value.
                    T1(0, 0) = norm(M1, Math1(Mi).m, H1index)
                    H1index = 1
                ElseIf ansname = "sub" Then
                    ' Subtracting a number reuses Math_Matrix_AddNumber with the number negated,
                    ' so sub(a,2) adds -2.
                    maosp *= -1
                    H1index = Math1(Mi).m
                    Math_Matrix_AddNumber(M1, maosp, H1index, T1)
                ElseIf ansname = "zeros" Then '创建矩阵
                    H1index = Math1(Mi).m
                    ' zeros(a,x) passes the source dimension and the number to Zeros1, which fills
                    ' T1.
                    Zeros1(M1, H1index, maosp, T1)
                Else
                    '请注意，这里已经没有task的运算了。所有命令均不含task
                    m = -10
                End If
            Else
                ' The first argument is not a stored matrix, so it is tried as an integer. m
                ' becomes the success flag, 1 for a number and 0 otherwise.
                Try
                    G1index = CInt(splitcanshu(0))
                    m = 1
                Catch ex As Exception
                    m = 0
                End Try
                '第一个是数字
                If m = 1 Then
                    ' With both arguments numeric, G1index holds the first and m the second. Any
                    ' conversion error in the branches below sends the command to the fallback.
                    Try
                        '第二个是数字
                        m = CInt(splitcanshu(1))
                        If ansname = "zeros" Then
                            ' zeros(r,c) passes both sizes and the target name and gets a slot or
                            ' -1 back. T1 is read from that slot, and H1index is set to the first
                            ' number.
                            H1index = Zeros(G1index, m, tempchar, -1)
                            If H1index = -1 Then
                                RichTextBox_math1.Text &= vbNewLine & "创建0矩阵的数据必须大于0"
                                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                                Exit Sub
                            End If
                            Math1(H1index).GetK(T1)
                            H1index = G1index
                        ElseIf ansname = "eye" Then
                            H1index = eye(G1index, m, tempchar, -1)
                            If H1index = -1 Then
                                RichTextBox_math1.Text &= vbNewLine & "创建单位矩阵的数据必须大于0"
                                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                                Exit Sub
                            End If
                            Math1(H1index).GetK(T1)
                            H1index = G1index
                        ElseIf ansname = "magic" Then
                            If G1index < 3 Then
                                RichTextBox_math1.Text &= vbNewLine & "n阶幻方的阶数不能小于3"
                                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                                Exit Sub
                            End If
                            If m < 1 Then
                                RichTextBox_math1.Text &= vbNewLine & "n阶幻方的最小数字不能小于1"
                                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                                Exit Sub
                            End If
                            Magic(G1index, m, T1)
                            H1index = G1index
                        ElseIf ansname = "ones" Then
                            H1index = eyes(G1index, m, tempchar, -1)
                            If H1index = -1 Then
                                RichTextBox_math1.Text &= vbNewLine & "创建单位矩阵的数据必须大于0"
                                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                                Exit Sub
                            End If
                            Math1(H1index).GetK(T1)
                            H1index = G1index
                        ElseIf ansname = "peaks" Then
                            ' M1 and K1 are still their initial 1-by-1 arrays on this path, so the
                            ' two numbers can be written straight into them.
                            M1(0, 0) = CDbl(splitcanshu(0))
                            K1(0, 0) = CDbl(splitcanshu(1))
                            T1 = Peaks(M1, K1, 1)
                            H1index = 1
                        ElseIf ansname = "rand" Then
                            ' rand(x,n) uses the second number for both sizes. CDbl followed by
                            ' CShort rounds it, and a 0 return means the arguments were refused.
                            H1index = RandMatrix(CDbl(splitcanshu(0)), CShort(CDbl(splitcanshu(1))), CShort(CDbl(splitcanshu(1))), T1)
                            If H1index = 0 Then
                                RichTextBox_math1.Text &= vbNewLine & "参数设置有误"
                                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                                Exit Sub
                            End If

                        ElseIf ansname = "tri" Then
                            ' The square size comes from the second argument and must be at least
                            ' 2. The first argument goes to RandTriangular as a Double, and True
                            ' or False picks tri or tri2.
                            H1index = CInt(splitcanshu(1))
                            If H1index < 2 Then
                                RichTextBox_math1.Text &= vbNewLine & "第二个参数(方阵维数)不能小于2"
                                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                                Exit Sub
                            End If
                            RandTriangular(H1index, CDbl(splitcanshu(0)), True, T1)
                        ElseIf ansname = "tri2" Then
                            H1index = CInt(splitcanshu(1))
                            If H1index < 2 Then
                                RichTextBox_math1.Text &= vbNewLine & "第二个参数(方阵维数)不能小于2"
                                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                                Exit Sub
                            End If
                            RandTriangular(H1index, CDbl(splitcanshu(0)), False, T1)
                        Else
                            '请注意，这里已经没有task的运算了。所有命令均不含task
                            m = -10
                        End If
                    Catch ex As Exception
                        '运算失败
                        m = -10
                    End Try
                Else
                    ' The first argument is text that is not a stored matrix. Only disp(all,n) is
                    ' handled, by passing n to disp1; everything else falls back with m = -10.
                    Try
                        G1index = CInt(splitcanshu(1))
                        m = 1
                    Catch ex As Exception
                        m = 0
                    End Try
                    '第一个不是数字(符号)
                    If m = 1 Then
                        If ansname = "disp" And splitcanshu(0) = "all" Then
                            disp1(G1index)
                            Exit Sub
                        Else
                            '请注意，这里已经没有task的运算了。所有命令均不含task
                            m = -10
                        End If
                    Else
                        '请注意，这里已经没有task的运算了。所有命令均不含task
                        m = -10
                    End If
                End If
            End If
        ElseIf Msize = 3 Then  '3个参数
            ' Each name is searched linearly in Math1 by exact Name match. A found slot is kept in
            ' ABCindex and a miss is marked -1. Only the first search also loads M1.
            Dim ABCindex(2) As Short
            ' Msize is reused here as the table length, since the argument count is no longer
            ' needed.
            Msize = Math1.Length
            Mi = 0
            Do While Mi < Msize
                If Math1(Mi).Name = splitcanshu(0) Then
                    Math1(Mi).GetK(M1)
                    ABCindex(0) = Mi
                    Exit Do
                End If
                Mi += 1
            Loop
            ' Mi equals Msize only when the loop ran to the end without a match.
            If Mi = Msize Then
                ABCindex(0) = -1
            End If
            Mi = 0
            Do While Mi < Msize
                If Math1(Mi).Name = splitcanshu(1) Then
                    ABCindex(1) = Mi
                    Exit Do
                End If
                Mi += 1
            Loop
            If Mi = Msize Then
                ABCindex(1) = -1
            End If
            Mi = 0
            Do While Mi < Msize
                If Math1(Mi).Name = splitcanshu(2) Then
                    ABCindex(2) = Mi
                    Exit Do
                End If
                Mi += 1
            Loop
            If Mi = Msize Then
                ABCindex(2) = -1
            End If
            ' B holds the numeric arguments. B(0) first serves as a success flag and is later
            ' reused by eigtor and by the all-numeric branch.
            Dim B(2) As Double
            ' This case is a matrix followed by two numbers. It serves disp, disp2, diag, eig,
            ' eigtor, eigtors, bulid and get.
            If ABCindex(0) <> -1 And ABCindex(1) = -1 And ABCindex(2) = -1 Then
                Try
                    B(1) = CDbl(splitcanshu(1))
                    B(0) = 1
                Catch ex As Exception
                    B(0) = 0
                End Try
                If B(0) = 1 Then
                    Try
                        B(2) = CDbl(splitcanshu(2))
                    Catch ex As Exception
                        B(0) = 0
                    End Try
                    If B(0) = 1 Then
                        If ansname = "disp" Then
                            ' Negative sizes are refused, but 0 passes this check, unlike
                            ' disp(a,n), which requires at least 1.
                            If B(1) < 0 Or B(2) < 0 Then
                                RichTextBox_math1.Text &= vbNewLine & "矩阵维数设置出错"
                                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                                Exit Sub
                            End If
                            disp2(M1, Math1(ABCindex(0)).m, CShort(B(1)), CShort(B(2)), True, T1)
                            ' H1index takes the first size, rounded by CInt, as the result
                            ' dimension.
                            H1index = CInt(B(1))
                        ElseIf ansname = "disp2" Then
                            If B(1) < 0 Or B(2) < 0 Then
                                RichTextBox_math1.Text &= vbNewLine & "矩阵维数设置出错"
                                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                                Exit Sub
                            End If
                            disp2(M1, Math1(ABCindex(0)).m, CShort(B(1)), CShort(B(2)), False, T1)
                            H1index = CInt(B(1))
                        ElseIf ansname = "diag" Then
                            ' Diag receives both sizes converted to Short, and a 0 return means
                            ' they do not fit the matrix.
                            H1index = Diag(M1, Math1(ABCindex(0)).m, CShort(B(1)), CShort(B(2)), T1)
                            If H1index = 0 Then
                                RichTextBox_math1.Text &= vbNewLine & "设置的维数不正确"
                                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                                Exit Sub
                            End If
                        ElseIf ansname = "eig" Then
                            H1index = Math1(ABCindex(0)).m
                            ' eig(a,x,y) supplies the two values that eig(a) fixes at 400 and 7.
                            ' The result dimension is the source m.
                            If Math_Matrix_EigenValue(M1, Math1(ABCindex(0)).m, CShort(B(1)), CShort(B(2)), T1, False) = False Then
                                RichTextBox_math1.Text &= vbNewLine & "计算失败"
                                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                                Exit Sub
                            End If
                        ElseIf ansname = "eigtor" Then
                            H1index = Math1(ABCindex(0)).m
                            ' B(0) is reused for the returned value, and a negative result means
                            ' failure. eigtors also prints that value.
                            B(0) = Math_Matrix_GetEigTor(M1, H1index, B(1), CShort(B(2)), False, T1)
                            If B(0) < 0 Then
                                RichTextBox_math1.Text &= vbNewLine & "计算出错，请检查矩阵是否为方阵"
                                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                                Exit Sub
                            End If
                        ElseIf ansname = "eigtors" Then
                            H1index = Math1(ABCindex(0)).m
                            B(0) = Math_Matrix_GetEigTor(M1, H1index, B(1), CShort(B(2)), True, T1)
                            If B(0) < 0 Then
                                RichTextBox_math1.Text &= vbNewLine & "计算出错，请检查矩阵是否为方阵"
                                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                                Exit Sub
                            End If
                            RichTextBox_math1.Text &= vbNewLine & vbNewLine & "其误差为:" & B(0).ToString
                        ElseIf ansname = "bulid" Then
                            '蓝皮书上的构建矩阵
                            H1index = Bulid(M1, Math1(ABCindex(0)).m, CInt(B(1)), CInt(B(2)), T1)
                            If H1index = 0 Then
                                RichTextBox_math1.Text &= vbNewLine & "使用bulid构建矩阵时,其维数不能小于1."
                                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                                Exit Sub
                            End If
                        ElseIf ansname = "get" Then
                            ' get passes both numbers as Short, where get(a) passes 0 and 0. A 0
                            ' return means the sizes are not valid.
                            H1index = GetMatrix(M1, Math1(ABCindex(0)).m, CShort(B(1)), CShort(B(2)), T1)
                            If H1index = 0 Then
                                RichTextBox_math1.Text &= vbNewLine & "矩阵设置的维数不正确"
                                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                                Exit Sub
                            End If
                        Else
                            '请注意，这里已经没有task的运算了。所有命令均不含task
                            m = -10
                        End If
                    Else
                        '请注意，这里已经没有task的运算了。所有命令均不含task
                        m = -10
                    End If
                Else
                    '计算失败
                    m = -10
                End If
            ElseIf ABCindex(0) = -1 And ABCindex(1) = -1 And ABCindex(2) = -1 Then
                '全部不是矩阵
                Try
                    ' With three plain numbers the commands are rand, bandsym and linspace. A
                    ' conversion error sends the command to the fallback.
                    B(0) = CDbl(splitcanshu(0))
                    B(1) = CDbl(splitcanshu(1))
                    B(2) = CDbl(splitcanshu(2))
                    If ansname = "rand" Then
                        H1index = RandMatrix(B(0), CShort(B(1)), CShort(B(2)), T1)
                        If H1index = 0 Then
                            ' A 0 return from RandMatrix is explained as a zero first argument if
                            ' B(0) is 0, and otherwise as bad sizes.
                            If B(0) = 0 Then
                                RichTextBox_math1.Text &= vbNewLine & "本函数的第一个参数不能为0"
                            Else
                                RichTextBox_math1.Text &= vbNewLine & "矩阵设置的维数不正确"
                            End If
                            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                            Exit Sub
                        End If
                    ElseIf ansname = "bandsym" Then
                        H1index = CInt(B(0))
                        ' bandsym takes the first number, rounded, as the dimension. The second is
                        ' rounded and the third is passed as it is; a False return means the
                        ' combination was refused.
                        If BandSymMatrix(H1index, CInt(B(1)), B(2), T1) = False Then
                            RichTextBox_math1.Text &= vbNewLine & "参数设置有误,请查看帮助help。"
                            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                            Exit Sub
                        End If
                    ElseIf ansname = "linspace" Then
                        ' n is rounded with CInt and must be positive. The step is (end -
                        ' start)/(n - 1), and T1 becomes 1 by n. For linspace(0,1,5) the step is
                        ' 0.25 and the values are 0, 0.25, 0.5, 0.75 and 1. With n = 1 the loop
                        ' does not run and T1 holds only the start value.
                        Dim n As Integer = CInt(B(2))
                        If n <= 0 Then
                            RichTextBox_math1.Text &= vbNewLine & "第三个参数将自动转化为整数型，但是转换的结果不能小于0。因为不能进行非正整数等分，请重新设置参数。"
                            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                            Exit Sub
                        End If
                        n -= 1
                        B(1) -= B(0)
                        B(1) /= n
                        ReDim T1(0, n)
                        T1(0, 0) = B(0) '起始值
                        ' Each value is the previous one plus the step, so the last value can
                        ' differ slightly from the end argument through accumulated rounding.
                        For j As Integer = 1 To n
                            T1(0, j) = T1(0, j - 1) + B(1)
                        Next
                        H1index = 1
                    Else
                        '请注意，这里已经没有task的运算了。所有命令均不含task
                        m = -10
                    End If

                Catch ex As Exception
                    m = -10
                End Try
            ElseIf ABCindex(0) <> -1 And ABCindex(1) <> -1 And ABCindex(2) = -1 Then
                ' Two matrices followed by a number serve only isequ, whose last argument is that
                ' number converted to Short.
                Try
                    B(2) = CDbl(splitcanshu(2))
                    B(0) = 1
                Catch ex As Exception
                    B(0) = 0
                End Try
                If B(0) = 1 Then
                    Math1(ABCindex(0)).GetK(M1)
                    Math1(ABCindex(1)).GetK(K1)
                    If ansname = "isequ" Then
                        If Isequ(M1, Math1(ABCindex(0)).m, K1, Math1(ABCindex(1)).m, CShort(B(2))) Then
                            RichTextBox_math1.Text &= vbNewLine & "2矩阵相等"
                        Else
                            RichTextBox_math1.Text &= vbNewLine & "2矩阵不相等"
                        End If
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    Else
                        '请注意，这里已经没有task的运算了。所有命令均不含task
                        m = -10
                    End If
                Else
                    '请注意，这里已经没有task的运算了。所有命令均不含task
                    m = -10
                End If
            ElseIf ABCindex(0) <> -1 And ABCindex(1) <> -1 And ABCindex(2) <> -1 Then
                ' Three matrices serve only polyeigs. C1 is loaded from the third slot alongside
                ' M1 and K1.
                Dim C1(0, 0) As Double
                Math1(ABCindex(0)).GetK(M1)
                Math1(ABCindex(1)).GetK(K1)
                Math1(ABCindex(2)).GetK(C1)
                If ansname = "polyeigs" Then
                    ' Polyeigs2 gets all three arrays and their m values. A 0 return means the
                    ' shapes do not match, as the message describes.
                    H1index = Polyeigs2(M1, K1, C1, Math1(ABCindex(0)).m, Math1(ABCindex(1)).m, Math1(ABCindex(2)).m, T1)
                    If H1index = 0 Then
                        RichTextBox_math1.Text &= vbNewLine & "矩阵维数不对.f=polyeigs(A,B,x),其表示f=Ax-B,其中一般用于Ax=B求解得到x时进行验证.x必须是m*1或m*2的矩阵,每一行代表一个x值,第1列为实根部分,第2列为虚根部分."
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                Else
                    '请注意，这里已经没有task的运算了。所有命令均不含task
                    m = -10
                End If
            Else
                '请注意，这里已经没有task的运算了。所有命令均不含task
                m = -10
            End If
        Else
            '请注意，这里已经没有task的运算了。所有命令均不含task
            m = -10
        End If
        ' m = -10 marks a command not handled above. The space-stripped argument text st is split
        ' again here for the equation tools, and the target defaults to "ans".
        If m = -10 Then
            If tempchar = "" Then tempchar = "ans"
            If ansname = "searchx" Then
                '获取方程求根
                Dim cansua() As String = st.Split(",")
                ' SymsMath is searched from the last column down to 1 by the key in row 0. A match
                ' replaces the function name with the expression stored in row 1. Column 0 is
                ' never checked, so m = 0 after the loop means not found. With 10 elements, m
                ' starts at 4.
                m = SymsMath.Length \ 2 - 1
                Do While m >= 1
                    If SymsMath(0, m) = cansua(0) Then '键表达式正确
                        cansua(0) = SymsMath(1, m)
                        Exit Do
                    End If
                    m -= 1
                Loop
                If m = 0 Then
                    RichTextBox_math1.Text &= vbNewLine & "无法识别的函数句柄" & cansua(0) & vbNewLine
                Else
                    ' Five parts are passed in a reordered position. With four parts the missing
                    ' argument becomes the text (end-start)/100, so searchx(f,x,0,2) passes
                    ' (2-0)/100. With three parts "x" is also supplied, as in searchx(f,0,2).
                    If cansua.Length = 5 Then
                        ' A True return from Searchx ends the command; False falls through to the
                        ' hint about the expression.
                        If Searchx(cansua(0), cansua(1), cansua(4), cansua(2), cansua(3), tempchar) Then
                            Exit Sub
                        End If
                    ElseIf cansua.Length = 4 Then
                        If Searchx(cansua(0), cansua(1), "(" & cansua(3) & "-" & cansua(2) & ")/100", cansua(2), cansua(3), tempchar) Then
                            Exit Sub
                        End If
                    ElseIf cansua.Length = 3 Then
                        If Searchx(cansua(0), "x", "(" & cansua(2) & "-" & cansua(1) & ")/100", cansua(1), cansua(2), tempchar) Then
                            Exit Sub
                        End If
                    Else
                        RichTextBox_math1.Text &= vbNewLine & "searchx的参数个数有误" & cansua(0) & vbNewLine
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        Exit Sub
                    End If
                    RichTextBox_math1.Text &= vbNewLine & "请检查方程表达式是否有误" & vbNewLine
                End If
                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
            ElseIf ansname = "dichotomy" Then
                Dim cansua() As String = st.Split(",")
                ' dichotomy accepts exactly five parts and looks up the function name in the same
                ' way as searchx.
                If cansua.Length <> 5 Then
                    RichTextBox_math1.Text &= vbNewLine & "dichotomy函数必须接受5个参数" & vbNewLine
                Else
                    m = SymsMath.Length \ 2 - 1
                    Do While m >= 1
                        If SymsMath(0, m) = cansua(0) Then '键表达式正确
                            cansua(0) = SymsMath(1, m)
                            Exit Do
                        End If
                        m -= 1
                    Loop
                    If m = 0 Then
                        RichTextBox_math1.Text &= vbNewLine & "无法识别的函数句柄" & cansua(0) & vbNewLine
                    Else
                        ' A True return from Dichotomy ends the command; False prints a hint to
                        ' check the arguments.
                        If Dichotomy(cansua(0), cansua(1), cansua(2), cansua(3), cansua(4), tempchar) Then Exit Sub
                        RichTextBox_math1.Text &= vbNewLine & "函数执行出错。请查看参数是否设置错误" & vbNewLine
                    End If
                End If
                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
            ElseIf ansname = "aitken" Then
                Dim cansua() As String = st.Split(",")
                ' GetSymIndex returns -1 for an unknown name, and then the text is passed as it
                ' is. Missing trailing parts are filled with the fixed text "x", "1.721", "0.0001"
                ' and "1000", by position.
                m = GetSymIndex(cansua(0))
                If m > -1 Then
                    cansua(0) = SymsMath(1, m)
                End If
                If cansua.Length = 2 Then
                    If Aitken(cansua(0), cansua(1), "1.721", "0.0001", "1000", tempchar) Then Exit Sub
                    RichTextBox_math1.Text &= vbNewLine & "函数执行出错。请查看参数是否设置错误" & vbNewLine
                ElseIf cansua.Length = 3 Then
                    If Aitken(cansua(0), cansua(1), cansua(2), "0.0001", "1000", tempchar) Then Exit Sub
                    RichTextBox_math1.Text &= vbNewLine & "函数执行出错。请查看参数是否设置错误" & vbNewLine
                ElseIf cansua.Length = 4 Then
                    If Aitken(cansua(0), cansua(1), cansua(2), cansua(3), "1000", tempchar) Then Exit Sub
                    RichTextBox_math1.Text &= vbNewLine & "函数执行出错。请查看参数是否设置错误" & vbNewLine
                ElseIf cansua.Length = 5 Then
                    If Aitken(cansua(0), cansua(1), cansua(2), cansua(3), cansua(4), tempchar) Then Exit Sub
                    RichTextBox_math1.Text &= vbNewLine & "函数执行出错。请查看参数是否设置错误" & vbNewLine
                ElseIf cansua.Length = 1 Then
                    If Aitken(cansua(0), "x", "1.721", "0.0001", "1000", tempchar) Then Exit Sub
                    RichTextBox_math1.Text &= vbNewLine & "函数执行出错。请查看参数是否设置错误" & vbNewLine
                Else
                    RichTextBox_math1.Text &= vbNewLine & "参数个数设置错误是否设置错误" & vbNewLine
                End If
                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
            ElseIf ansname = "cortez" Then
                Dim cansua() As String = st.Split(",")
                ' Fewer than four parts are refused. Four parts use "2000" as the fifth, and five
                ' or more pass the fifth part while ignoring any further ones.
                If cansua.Length <> 4 And cansua.Length < 5 Then
                    RichTextBox_math1.Text &= vbNewLine & "cortez函数必须接受4或5个参数" & vbNewLine
                Else
                    m = GetSymIndex(cansua(0))
                    If m > -1 Then
                        cansua(0) = SymsMath(1, m)
                    End If
                    If cansua.Length = 4 Then
                        If Cortez(cansua(0), cansua(1), cansua(2), cansua(3), "2000", tempchar) Then Exit Sub
                        RichTextBox_math1.Text &= vbNewLine & "函数执行出错。请查看参数是否设置错误" & vbNewLine
                    Else
                        If Cortez(cansua(0), cansua(1), cansua(2), cansua(3), cansua(4), tempchar) Then Exit Sub
                        RichTextBox_math1.Text &= vbNewLine & "函数执行出错。请查看参数是否设置错误" & vbNewLine
                    End If
                End If
                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
            ElseIf ansname = "root" Then
                Dim cansua() As String = st.Split(",")
                ' root fills missing arguments with the same defaults as aitken and reports a
                ' False return the same way.
                m = GetSymIndex(cansua(0))
                If m > -1 Then
                    cansua(0) = SymsMath(1, m)
                End If
                If cansua.Length = 2 Then
                    If Root(cansua(0), cansua(1), "1.721", "0.0001", "1000", tempchar) Then Exit Sub
                    RichTextBox_math1.Text &= vbNewLine & "函数执行出错。请查看参数是否设置错误" & vbNewLine
                ElseIf cansua.Length = 3 Then
                    If Root(cansua(0), cansua(1), cansua(2), "0.0001", "1000", tempchar) Then Exit Sub
                    RichTextBox_math1.Text &= vbNewLine & "函数执行出错。请查看参数是否设置错误" & vbNewLine
                ElseIf cansua.Length = 4 Then
                    If Root(cansua(0), cansua(1), cansua(2), cansua(3), "1000", tempchar) Then Exit Sub
                    RichTextBox_math1.Text &= vbNewLine & "函数执行出错。请查看参数是否设置错误" & vbNewLine
                ElseIf cansua.Length = 5 Then
                    If Root(cansua(0), cansua(1), cansua(2), cansua(3), cansua(4), tempchar) Then Exit Sub
                    RichTextBox_math1.Text &= vbNewLine & "函数执行出错。请查看参数是否设置错误" & vbNewLine
                ElseIf cansua.Length = 1 Then
                    If Root(cansua(0), "x", "1.721", "0.0001", "1000", tempchar) Then Exit Sub
                    RichTextBox_math1.Text &= vbNewLine & "函数执行出错。请查看参数是否设置错误" & vbNewLine
                Else
                    RichTextBox_math1.Text &= vbNewLine & "参数个数设置错误是否设置错误" & vbNewLine
                End If
                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
            ElseIf ansname = "fplot" Or ansname = "subplot" Or ansname = "plot" Then
                If plotNumber(st, ansname) = False Then
                    PlotSym(st, ansname)
                End If
            Else
                命令2补充(ansname, st, tempchar)
            End If
        Else
            ' A handled command stores T1 in the slot MathIndex gives for the target name, "ans"
            ' by default. 显示矩阵 then shows it with H1index.
            If tempchar = "" Then tempchar = "ans"
            count = MathIndex(tempchar)
            显示矩阵(T1, H1index, count)
        End If
        Exit Sub
    End Sub

End Class
