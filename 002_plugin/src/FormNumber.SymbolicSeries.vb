' Command handlers for symbolic calculus, series and big-number results on the form, plus menus
' that list or delete numeric variables. Most calculation handlers first swap an argument that
' names a stored symbolic variable for its expression using GetSymIndex and SymsMath. They then
' validate numeric arguments and compute through Module_Math_CopyCode or Module_API. The result
' string goes into SymsMath(1, SymIndex(name_)) and is echoed as "name = value" in
' RichTextBox_math1. Input problems are reported as appended text, not thrown. The numeric
' variables live in the parallel Data and DataName arrays, which are kept the same length.
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    Friend WithEvents RichTextBox_express As System.Windows.Forms.RichTextBox
    Friend WithEvents RichTextBox_math1 As System.Windows.Forms.RichTextBox
    Friend WithEvents 自动换行ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem

#Region "轻代码"

    '显示变量按钮
    Private Sub 查看变量ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 查看变量ToolStripMenuItem.Click
        ' Walks the variables from last to first, so the newest appear first; DataName is indexed
        ' with Data's bound, so both arrays must be equally long.
        Dim L As Integer = Data.Length - 1
        Dim str As String = DataName(L) & " =" & vbNewLine
        While L >= 0
            ' Complex values are printed compactly: real 2, imag -3 gives " 2 - 3i"; real 0, imag
            ' 4 gives " 4i"; both zero gives " 0".
            If Data(L).real = 0 Then
                If Data(L).Imag = 0 Then
                    str &= " 0"
                Else
                    str &= " " & Data(L).Imag.ToString & "i"
                End If
            Else
                str &= " " & Data(L).real.ToString
                If Data(L).Imag > 0 Then
                    str &= " + " & Data(L).Imag.ToString & "i"
                ElseIf Data(L).Imag < 0 Then
                    str &= " - " & (-Data(L).Imag).ToString & "i"
                End If
            End If
            L -= 1
            ' The next header is written only while a variable remains, so no empty header trails
            ' the list.
            If L >= 0 Then str &= vbNewLine & DataName(L) & " =" & vbNewLine
        End While
        ' pi and e are appended as fixed text; they are not entries in Data.
        str &= vbNewLine & "pi =" & vbNewLine & " 3.14159265358979"
        str &= vbNewLine & "e =" & vbNewLine & " 2.71828182845905"
        RichTextBox_express.Text = str & vbNewLine
        RichTextBox_express.SelectionStart = RichTextBox_express.TextLength
    End Sub
    '设置是否自动换行
    Private Sub 自动换行ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 自动换行ToolStripMenuItem.Click
        ' The caption itself is the toggle state, so changing either caption string breaks the
        ' switch.
        If 自动换行ToolStripMenuItem.Text = "自动换行" Then
            自动换行ToolStripMenuItem.Text = "取消自动换行"
            RichTextBox_express.WordWrap = False
        Else
            自动换行ToolStripMenuItem.Text = "自动换行"
            RichTextBox_express.WordWrap = True
        End If
    End Sub

#End Region

#Region "中代码"


    '求高阶导数的自减函数
    Private Sub Diffs(f As String, x As String, value As String, name_ As String)
        ' If f names a stored symbolic variable, its expression is used instead.
        Dim L As Integer = GetSymIndex(f)
        If L > -1 Then f = SymsMath(1, L)
        If NameIsApply(x) = False Then Exit Sub
        Dim x1 As String = x
        ' x now holds the derivative; x1 keeps the variable name for substitution below.
        x = Module_Math_CopyCode.Diff(f, x)
        If x = "" Then
            RichTextBox_math1.Text &= vbNewLine & "请仔细检查你的表达式是否有误:" & f
            Exit Sub
        ElseIf value = "" Then '求导操作
' Also reached by GoTo when the substituted expression cannot be evaluated, so the symbolic
' derivative is stored instead of a number.
Top:        L = SymIndex(name_)
            SymsMath(1, L) = x
            RichTextBox_math1.Text &= vbNewLine & name_ & " =" & vbNewLine & """" & x & """"
        Else
            ' The word-boundary pattern replaces only whole occurrences, so substituting 3 for x
            ' turns "2*x" into "2*3" but leaves "exp" intact.
            x = RegReplace(x, "\b" & x1 & "\b", value)
            Dim x3 As Double
            Dim y3 As Double
            If Not PluralRunMain(x, x3, y3) Then GoTo Top
            L = MathIndex(name_)

            ' The number is stored as a 1x1 matrix; only the real part x3 is kept and y3 is
            ' dropped.
            Dim k(0, 0) As Double
            k(0, 0) = x3
            Math1(L).m = 1
            Math1(L).SetK(k)
            RichTextBox_math1.Text &= vbNewLine & name_ & " =" & vbNewLine & "[ " & x3.ToString & "   ]"
        End If
    End Sub
    '函数在某个点进行泰勒展开
    Public Sub Taylor(f As String, x As String, x0 As String, n_ As String, name_ As String)
        If Not NameIsApply(x) Then Exit Sub
        Dim N As Integer
        Dim Fx0, a As Double
        Try
            ' Converting to Double and back normalises x0, e.g. "0.50" becomes "0.5" and "0.0"
            ' becomes "0", which the x0 <> "0" test below relies on.
            Fx0 = CType(x0, Double)
            x0 = Fx0.ToString
        Catch ex As Exception
            RichTextBox_math1.Text &= vbNewLine & "在某个值处展开中的值必须是数字,而这个变量非数字:" & x0
            Exit Sub
        End Try
        Try
            N = CType(n_, Integer)
            If N < 1 Then
                RichTextBox_math1.Text &= vbNewLine & "展开次数必须大于0:" & n_
                Exit Sub
            End If
        Catch ex As Exception
            RichTextBox_math1.Text &= vbNewLine & "错误的数字变量:" & n_
            Exit Sub
        End Try
        Dim L As Integer = GetSymIndex(f)
        If L > -1 Then f = SymsMath(1, L)
        ' The constant term is f evaluated at x0; if evaluation fails, for example because another
        ' variable remains, the error branch runs.
        Dim str As String = RegReplace(f, "\b" & x & "\b", x0)
        If PluralRunMain(str, Fx0, a) Then
            Dim str1 As String = Fx0.ToString
            Dim str2 As String = f
            Dim N1 As Integer = 0
            Dim factorial As Double = 1
            ' Each pass differentiates once more, evaluates at x0 and appends f^(n)(x0)/n! times
            ' (x-x0)^n, skipping zero coefficients. For exp(x), x0 0, N 2 this builds
            ' "1+1*x+0.5*x^2", which the cleanup turns into "1+x+0.5*x^2".
            While N1 < N
                N1 += 1
                factorial *= N1
                str2 = Module_Math_CopyCode.Diff(str2, x)

                f = RegReplace(str2, "\b" & x & "\b", x0)
                PluralRunMain(f, a, 0)
                If a <> 0 Then
                    ' The coefficient is evaluated as the string "a/n!" by PluralRunMain, not by
                    ' Double division.
                    f = a.ToString & "/" & factorial.ToString
                    PluralRunMain(f, a, 0)
                    f = a.ToString
                    If x0 <> "0" Then
                        str1 &= "+" & f & "*(" & x & "-" & x0 & ")"
                    Else
                        str1 &= "+" & f & "*" & x
                    End If
                    If N1 > 1 Then str1 &= "^" & N1.ToString
                End If
            End While
            ' Sign cleanup: "+-2*x" becomes "-2*x" and "--" becomes "+".
            str1 = str1.Replace("--", "+").Replace("+-", "-")
            ' A zero constant term is dropped: "0+x" becomes "x" and "0-x" becomes "-x".
            If str1.StartsWith("0+") Then
                str1 = Mid(str1, 3, str1.Length - 2)
            ElseIf str1.StartsWith("0-") Then
                str1 = Mid(str1, 2, str1.Length - 1)
            End If
            If str1.StartsWith("1*") Then str1 = Mid(str1, 3, str1.Length - 2)
            ' Removes a unit coefficient after a sign, e.g. "+1*x" to "+x"; "+21*x" is untouched
            ' because its 1 follows a digit.
            str1 = RegReplace(str1, "(?<=[\+\-])1\*", "")
            L = SymIndex(name_)
            SymsMath(1, L) = str1
            RichTextBox_math1.Text &= vbNewLine & name_ & " =" & vbNewLine & """" & str1 & """"
        Else
            RichTextBox_math1.Text &= vbNewLine & "注意函数表达式含有多个变量或者表达式本身有误,请仔细检查:" & f
            Exit Sub
        End If
    End Sub
    'f为需要化简的表达式  name_为存储的变量名
    Private Sub Simple(f As String, name_ As String)
        Dim L As Integer = GetSymIndex(f)
        If L > -1 Then f = SymsMath(1, L)
        ' Simplef returns an empty string when the expression cannot be handled.
        f = Simplef(f)
        If f = "" Then
            RichTextBox_math1.Text &= vbNewLine & "请仔细检查你的表达式是否有误!"
        Else
            L = SymIndex(name_)
            SymsMath(1, L) = f
            RichTextBox_math1.Text &= vbNewLine & name_ & " =" & vbNewLine & """" & f & """"
        End If
    End Sub
    'f为希望求导的表达式  x为想要求导的变量 n为求导的次数 name_为存储的变量名
    Private Sub Diffn(f As String, n_ As String, x As String, name_ As String)
        If Not NameIsApply(x) Then Exit Sub
        Dim L As Integer = GetSymIndex(f)
        If L > -1 Then f = SymsMath(1, L)
        Dim N, y As Integer
        Try
            N = CType(n_, Integer)
            If N < 1 Then
                RichTextBox_math1.Text &= vbNewLine & "求导的次数必须大于0"
                Exit Sub
            End If
        Catch ex As Exception
            RichTextBox_math1.Text &= vbNewLine & "错误的求导次数变量:" & n_
            Exit Sub
        End Try
        ' The first derivative is taken here, so the loop needs only N-1 more passes; it stops
        ' early at "0" because later derivatives stay zero.
        Dim str As String = Module_Math_CopyCode.Diff(f, x)
        If str = "" Then
            RichTextBox_math1.Text &= vbNewLine & "错误的函数表达式:" & f
            Exit Sub
        End If
        For y = 1 To N - 1
            If str = "0" Then Exit For
            f = Module_Math_CopyCode.Diff(str, x)
            If f = "" Then
                ' On failure the last good derivative is copied to the clipboard and nothing is
                ' stored under name_.
                MessageBox.Show("很抱歉,当你看到这个对话框时表示程序执行出错,请右键粘贴把数据发给我,让我对函数进行修正.", "出错了")
                f = "f=""" & str & """" & vbNewLine & "执行命令diffs(f)时运行出错"
                My.Computer.Clipboard.SetText(f)
                Exit Sub
            Else
                str = f
            End If
        Next
        L = SymIndex(name_)
        SymsMath(1, L) = str
        RichTextBox_math1.Text &= vbNewLine & name_ & " =" & vbNewLine & """" & str & """"
    End Sub
    Private Sub BgFibonacci(n_ As String, name_ As String)
        ' n_ may name a stored variable; its string must parse as a non-negative Integer.
        Dim L As Integer = GetSymIndex(n_)
        If L > -1 Then n_ = SymsMath(1, L)
        Try
            L = CType(n_, Integer)
            If L < 0 Then
                RichTextBox_math1.Text &= vbNewLine & "数据不能小于0:" & n_
                Exit Sub
            End If
        Catch ex As Exception
            RichTextBox_math1.Text &= vbNewLine & "数据有误:" & n_
            Exit Sub
        End Try
        n_ = Module_API.BigNumberFibonacci(L)
        L = SymIndex(name_)
        SymsMath(1, L) = n_
        RichTextBox_math1.Text &= vbNewLine & name_ & " =" & vbNewLine & """" & n_ & """"
    End Sub
    Private Sub Combination(n_ As String, m_ As String, name_ As String)
        Dim n, m As Integer
        Try
            n = CType(n_, Integer)
            If n < 1 Then
                RichTextBox_math1.Text &= vbNewLine & "第一个参数必须为大于0的自然数:" & n_
                Exit Sub
            End If
        Catch ex As Exception
            RichTextBox_math1.Text &= vbNewLine & "错误的参数:" & n_
            Exit Sub
        End Try
        Try
            m = CType(m_, Integer)
            If m < 0 Then
                RichTextBox_math1.Text &= vbNewLine & "第二个参数必须为不小于0的自然数:" & m_
                Exit Sub
            End If
        Catch ex As Exception
            RichTextBox_math1.Text &= vbNewLine & "错误的参数:" & m_
            Exit Sub
        End Try
        ' Nothing from BigNumberCombination signals failure and is reported instead of building a
        ' string.
        Dim S1() As Int64 = Module_API.BigNumberCombination(n, m)
        If S1 Is Nothing Then
            RichTextBox_math1.Text &= vbNewLine & "参数有误"
            Exit Sub
        End If
        ' The array holds nine-digit groups, least significant first. The top group prints as is
        ' and lower groups are zero-padded, so {5, 12} gives "12000000005".
        Dim L As Integer = S1.Length - 1
        n_ = S1(L).ToString
        While L > 0
            L -= 1
            m_ = S1(L).ToString
            If m_.Length < 9 Then m_ = StrDup(9 - m_.Length, "0") & m_
            n_ &= m_
        End While
        L = SymIndex(name_)
        SymsMath(1, L) = n_
        RichTextBox_math1.Text &= vbNewLine & name_ & " =" & vbNewLine & """" & n_ & """"
    End Sub
    '清除所有变量
    Private Sub ToolStripMenuItem11_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem11.Click
        ' Index 0 is the built-in variable, so both arrays are cut back to one element and the
        ' removal menu is emptied.
        If DataName.Length <> 1 Then
            ReDim Preserve DataName(0)
            ReDim Preserve Data(0)
            ToolStripMenuItem12.DropDownItems.Clear()
        End If
        RichTextBox_express.Text &= vbNewLine & "变量清空完毕(程序默认的变量不能清除)" & vbNewLine
        RichTextBox_express.SelectionStart = RichTextBox_express.TextLength
    End Sub
    '清除特定变量
    Private Sub ToolStripMenuItemClick(sender As Object, e As EventArgs)
        ' sender is used late-bound for Text and ToolTipText; the search runs down to index 1, so
        ' the built-in variable at 0 can never match.
        Dim L As Integer = DataName.Length
        While L > 1
            L -= 1
            If DataName(L) = sender.text Then
                Dim str As String = sender.ToolTipText
                ' The last variable is moved into the freed slot before shrinking, so order
                ' changes: removing "a" from {d, a, b, c} leaves {d, c, b}.
                If L < Data.Length - 1 Then
                    Data(L) = Data(Data.Length - 1)
                    DataName(L) = DataName(Data.Length - 1)
                End If
                L = Data.Length - 2
                ReDim Preserve Data(L), DataName(L)

                ToolStripMenuItem12.DropDownItems.Remove(sender)

                RichTextBox_express.Text &= vbNewLine & "变量已经清除:" & str & vbNewLine
                RichTextBox_express.SelectionStart = RichTextBox_express.TextLength
                Exit Sub
            End If
        End While
    End Sub
    '计算欧拉数
    Private Sub Euler(n_ As String, name_ As String)
        Dim n As Integer
        Try
            n = CType(n_, Integer)
        Catch ex As Exception
            RichTextBox_math1.Text &= vbNewLine & "无法识别的数字:" & n_
            Exit Sub
        End Try
        ' Euler numbers with odd index are zero, so no calculation is needed.
        If n < 0 Then '不能为负数
            RichTextBox_math1.Text &= vbNewLine & "欧拉数必须不小于0:" & n_
            Exit Sub
        ElseIf n Mod 2 = 1 Then '奇数=0
            n_ = "0"
        Else
            ' Module_Math_CopyCode.Euler takes the half index. The sign alternates with it, giving
            ' E2 = -1 and E4 = 5.
            n /= 2
            Dim L() As Long = Module_Math_CopyCode.Euler(n)
            Dim str As String
            If n Mod 2 = 0 Then
                n_ = ""
            Else
                n_ = "-"
            End If
            ' Digits come back in nine-digit groups, least significant first, padded the same way
            ' as in Combination.
            n = L.Length - 1
            n_ &= L(n).ToString
            While n > 0
                n -= 1
                str = L(n).ToString
                If str.Length < 9 Then str = StrDup(9 - str.Length, "0") & str
                n_ &= str
            End While
        End If
        n = SymIndex(name_)
        SymsMath(1, n) = n_
        RichTextBox_math1.Text &= vbNewLine & name_ & " =" & vbNewLine & """" & n_ & """"
    End Sub

#End Region

End Class
