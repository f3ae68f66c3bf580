' Runs a command console inside RichTextBox_math1: pressing Enter reads the typed text, picks its
' last line and sends it by its shape to matrix, symbolic-string, range, polynomial or expression
' handlers, or to the Matlab object when one is set. Results live in two shared stores: SymsMath,
' whose row 0 holds names and row 1 polynomial strings, and Math1, an array of Matrix objects with
' a row count m and values read and written through GetK and SetK. Handlers look names up with
' GetSymIndex or GetMathIndex (-1 when absent), write through SymIndex or MathIndex, then echo the
' result into the console and move the caret to the end.
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When this is not Nothing, every Enter sends the whole console text to MatlabRun ahead of all
    ''' local parsing, and its Execute member is resolved at run time because the field is typed
    ''' Object.
    ''' </summary>
    Dim Matlab As Object

    ''' <summary>
    ''' Builds a polynomial string from coefficients laid out row by row, highest power first: the
    ''' exponent j starts at k.Length-1 and drops by one per entry, and zero coefficients are
    ''' skipped. Example, one row {1,-3,0,2}: the raw text +1*x^3-3*x^2+2*x^0 is tidied below to
    ''' x^3-3*x^2+2, then stored under name_ and echoed.
    ''' </summary>
    Private Sub PolyCreate2(ByVal k(,) As Double, ByVal m As Integer, ByVal name_ As String)
        Dim i, s, j As Integer
        Dim n As Integer = k.Length \ m
        Dim ks As String
        j = k.Length - 1
        ' m and n become last row and column indices here, so the loops visit every entry in
        ' row-major order.
        ks = "" : m -= 1 : n -= 1
        For i = 0 To m
            For s = 0 To n
                If k(i, s) > 0 Then
                    ks += "+" + k(i, s).ToString & "*x^" + j.ToString
                ElseIf k(i, s) < 0 Then
                    ks += k(i, s).ToString & "*x^" + j.ToString
                End If
                j -= 1
            Next
        Next
        ' All-zero input produces no terms, so the string becomes 0 instead of staying empty.
        If ks = "" Then ks = "0"
        ' Constant terms lose *x^0, degree-one terms lose ^1 when a sign follows, unit
        ' coefficients lose 1*, and a leading + is cut off.
        ks = ks.Replace("*x^0", "")
        ks = ks.Replace("x^1+", "x+") : ks = ks.Replace("x^1-", "x-")
        ks = ks.Replace("+1*x", "+x") : ks = ks.Replace("-1*x", "-x")
        If ks.StartsWith("+") Then ks = Mid(ks, 2, ks.Length - 1)

        j = SymIndex(name_)
        SymsMath(1, j) = ks : RichTextBox_math1.Text += (vbCrLf + name_ + "=" + vbCrLf + ControlChars.Quote + ks + ControlChars.Quote)
        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
    End Sub
    ''' <summary>
    ''' Adds or subtracts two single-row coefficient vectors stored highest power first, aligned at
    ''' the right so constant terms meet. Example: k1={1,2,3}, k2={4,5}, subtract: ret is sized 3,
    ''' becomes {1,2,3}, then {1,-2,-2}, i.e. x^2-2x-2. Returns the number of coefficients in ret.
    ''' </summary>
    Private Function PolyAddandSub(ByVal k1(,) As Double, ByVal k2(,) As Double, ByRef ret(,) As Double, ByVal IsAdd As Boolean) As Integer
        Dim i As Integer
        i = k1.Length
        If i < k2.Length Then i = k2.Length
        ' ReDim gives ret a fresh zero-filled row as long as the longer operand, so the += and -=
        ' below start from zero whatever the caller passed in.
        i -= 1 : ReDim ret(0, i)

        ' Both indices count down from the last column, walking each operand from its constant
        ' term upward.
        i = k1.Length : Dim j As Integer = ret.Length
        While i > 0
            i -= 1 : j -= 1 : ret(0, j) += k1(0, i)
        End While

        i = k2.Length : j = ret.Length
        If IsAdd Then
            While i > 0
                i -= 1 : j -= 1 : ret(0, j) += k2(0, i)
            End While
        Else
            While i > 0
                i -= 1 : j -= 1 : ret(0, j) -= k2(0, i)
            End While
        End If

        Return ret.Length
    End Function
    ''' <summary>
    ''' Evaluates a polynomial at each element of a matrix, or at one number, and stores the results
    ''' as matrix name_. The coefficients come from a one-row matrix named ks or, failing that, a
    ''' symbolic variable parsed in the variable x; values may be a matrix name, pi, e or a number.
    ''' </summary>
    Private Sub PolyValue(ByVal ks As String, ByVal values As String, ByVal x As String, ByVal name_ As String)
        Dim j, m, s As Integer
        Dim k(,) As Double = New Double(0, 0) {}
        j = GetMathIndex(ks)
        If j = -1 Then
            j = GetSymIndex(ks)
            If j = -1 Then
                RichTextBox_math1.Text += (vbCrLf + "无法识别的句柄:" + ks) : Return
            ElseIf PolyGetMatrixFromSym(SymsMath(1, j), x, k) = False Then
                RichTextBox_math1.Text += (vbCrLf + "错误的符号多项式:" + ks) : Return
            End If
        Else
            ' A matrix used as coefficients must be a single row, because the evaluation below
            ' reads only row 0.
            If Math1(j).m > 1 Then RichTextBox_math1.Text += (vbCrLf + "多项式系数矩阵必须是行数为1的矩阵") : Return
            Math1(j).GetK(k)
        End If

        Dim r As Double
        Dim values_(,) As Double = New Double(0, 0) {}
        Dim hang, lie As Integer
        j = GetMathIndex(values)
        If j = -1 Then
            If values = "pi" Then
                values_(0, 0) = Math.PI
            ElseIf values = "e" Then
                values_(0, 0) = Math.E
            Else
                Try
                    values_(0, 0) = CDbl(values)
                Catch ex As Exception
                    RichTextBox_math1.Text += (vbCrLf + "无法识别的矩阵或数字变量:" + values) : Return
                End Try
            End If
            ' A scalar is treated as a 1x1 matrix; hang keeps its default of 0.
            lie = 0
        Else
            ' hang and lie become last row and column indices; the column count is the element
            ' count divided by the rows.
            hang = Math1(j).m : Math1(j).GetK(values_) : lie = values_.Length \ hang - 1 : hang -= 1
        End If

        ' Horner's method per element: start with the leading coefficient, then repeatedly
        ' multiply by the value and add the next one. Example, {1,-3,2} at 4: 1, then 1*4-3=1,
        ' then 1*4+2=6. Each result overwrites its input element.
        For j = 0 To hang
            For s = 0 To lie
                r = k(0, 0)
                For m = 1 To k.Length - 1
                    r = r * values_(j, s) + k(0, m)
                Next
                values_(j, s) = r
            Next
        Next

        ' hang turns back into a row count before the result is stored and shown.
        hang += 1
        j = MathIndex(name_) : Math1(j).m = hang : Math1(j).SetK(values_)
        显示矩阵(values_, hang, j)
    End Sub
    ''' <summary>
    ''' Combines two symbolic polynomials by parsing both in x into coefficient rows and applying
    ''' the operation picked by Type_: 1 add, 2 subtract, 3 multiply, 4 divide, 5 remainder, any
    ''' other value GCF. The length returned by the chosen routine goes to PolyShow, and the
    ''' resulting string is stored and echoed under Name_.
    ''' </summary>
    Private Sub PolyRun(ByVal f1 As String, ByVal f2 As String, ByVal Type_ As UShort, ByVal Name_ As String)
        Dim i As Integer
        Dim k1(,) As Double = New Double(0, 0) {}
        Dim k2(,) As Double = New Double(0, 0) {}
        i = GetSymIndex(f1)
        ' An unknown name or an unparsable polynomial ends the command with no message in the
        ' console.
        If i = -1 Then Exit Sub
        f1 = SymsMath(1, i)
        i = GetSymIndex(f2)
        If i = -1 Then Exit Sub
        f2 = SymsMath(1, i)

        If PolyGetMatrixFromSym(f1, "x", k1) = False Then Exit Sub
        If PolyGetMatrixFromSym(f2, "x", k2) = False Then Exit Sub
        Dim ret(,) As Double = New Double(0, 0) {}
        If Type_ = 1 Then
            i = PolyAddandSub(k1, k2, ret, True)
        ElseIf Type_ = 2 Then
            i = PolyAddandSub(k1, k2, ret, False)
        ElseIf Type_ = 3 Then
            i = Math_Matrix_PolyMul(k1, k2, ret)
        ElseIf Type_ = 4 Then
            i = Math_Matrix_PolyDiv(k1, k2, Nothing, ret, 10)
        ElseIf Type_ = 5 Then
            i = Math_Matrix_PolyMod(k1, k2, ret, 10)
        Else
            i = Math_Matrix_PolyGCF(k1, k1.Length, k2, k2.Length, ret, 10)
        End If

        f2 = PolyShow(ret, i) : i = SymIndex(Name_) : SymsMath(1, i) = f2
        RichTextBox_math1.Text += (vbCrLf + Name_ + "=" + vbCrLf + ControlChars.Quote + f2 + ControlChars.Quote)
    End Sub
    ''' <summary>
    ''' Deletes variables: all resets both stores; otherwise the name is looked up first among
    ''' symbolic variables, then among matrices. Removal copies the last entry into the freed slot
    ''' and shrinks the array by one, so entry order is not kept.
    ''' </summary>
    Private Sub die(ByVal name_ As String)
        Dim i, k As Integer
        If name_ = "all" Then
            ' SymsMath becomes a single empty column, and Math1 keeps only ans as a 1x1 zero
            ' matrix.
            SymsMath = New String(1, 0) {}
            ReDim Math1(0) : Math1(0) = New Matrix : Math1(0).Name = "ans" : Math1(0).m = 1
            Dim m_(0, 0) As Double : Math1(0).SetK(m_)
            RichTextBox_math1.Text += (vbCrLf + "变量清除完毕")
        Else
            i = GetSymIndex(name_)
            If i = -1 Then
                i = GetMathIndex(name_)
                If i = -1 Then
                    RichTextBox_math1.Text += (vbCrLf + "无法识别的变量名称:" + name_) : RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength : Exit Sub
                End If
                Dim m_(0, 0) As Double
                ' Slot 0 is never removed; deleting it only resets it to a 1x1 zero matrix.
                If i = 0 Then
                    Math1(0).m = 1 : Math1(0).SetK(m_)
                Else
                    k = Math1.Length - 1
                    ' Example: matrices [ans, a, b, c], delete a: c's rows, name and values move
                    ' into slot 1 and the array shrinks to [ans, c, b].
                    If i < k Then Math1(i).m = Math1(k).m : Math1(i).Name = Math1(k).Name : Math1(k).GetK(m_) : Math1(i).SetK(m_)
                    k -= 1 : ReDim Preserve Math1(k)
                End If
            Else
                ' With two rows, Length \ 2 is the column count, so k is the last column; ReDim
                ' Preserve may resize only that last dimension.
                k = SymsMath.Length \ 2 - 1
                If i < k Then SymsMath(0, i) = SymsMath(0, k) : SymsMath(1, i) = SymsMath(1, k)
                k -= 1 : ReDim Preserve SymsMath(1, k)
            End If
            RichTextBox_math1.Text += (vbCrLf + name_ + ":变量已经清除")
        End If
        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
    End Sub
    Private Sub 粘贴ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 粘贴ToolStripMenuItem10.Click
        ' After pasting, every tab anywhere in the console text is turned into a space.
        RichTextBox_math1.Paste() : RichTextBox_math1.Text = RichTextBox_math1.Text.Replace(vbTab, " ")
    End Sub
    Private Sub 复制ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 复制ToolStripMenuItem10.Click
        RichTextBox_math1.Copy()
    End Sub
    Private Sub 剪切ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 剪切ToolStripMenuItem10.Click
        RichTextBox_math1.Cut()
    End Sub
    Private Sub 清空ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 清空ToolStripMenuItem10.Click
        RichTextBox_math1.Clear()
    End Sub
    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        RichTextBox_math1.Undo()
    End Sub
    Private Sub 全选ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 全选ToolStripMenuItem10.Click
        RichTextBox_math1.SelectAll()
    End Sub
    ''' <summary>
    ''' Enter runs the command at the end of the console; Ctrl+V rewrites tabs in the clipboard
    ''' before the normal paste goes ahead.
    ''' </summary>
    Private Sub RichTextBox_math1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RichTextBox_math1.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter on an empty console or after an empty last line does nothing.
            If RichTextBox_math1.Lines.Length = 0 Then Exit Sub
            Dim cmd__, lastLine As String
            cmd__ = RichTextBox_math1.Lines(RichTextBox_math1.Lines.Length - 1)
            If cmd__ = "" Then Exit Sub
            Dim i As Integer
            ' Dispatchers receive the whole trimmed text and pick out the last line themselves;
            ' the lower-cased lastLine computed next serves only the sym test.
            cmd__ = RichTextBox_math1.Text.Trim
            i = InStrRev(cmd__, vbLf) : lastLine = Mid(cmd__, i + 1, cmd__.Length - i).TrimStart.ToLower
            ' With Matlab connected, every command goes there and none of the local forms below
            ' are tried.
            If Matlab IsNot Nothing Then
                MatlabRun(cmd__) : Exit Sub
            End If
            ' Forms are tried in order: a sym definition on the last line, then by the text's
            ' final character: ] a matrix literal, a quote a symbolic string, ) a call or
            ' bracketed expression, clc a clear, anything else an expression.
            If lastLine.StartsWith("sym ") Then
                ' At least three characters must follow the prefix, as in sym f=x^2; Mid from
                ' position 5 drops sym and its space.
                If lastLine.Length > 6 Then
                    lastLine = Mid(lastLine, 5, lastLine.Length - 4) : GetSym(lastLine)
                End If
            ElseIf cmd__.EndsWith("]") Then
                获得矩阵(cmd__)
            ElseIf cmd__.EndsWith(ControlChars.Quote) Then
                创建符号变量(cmd__)
            ElseIf cmd__.EndsWith(")") Then
                i = InStrRev(cmd__, vbLf)
                If i > 0 Then lastLine = Mid(cmd__, i + 1, cmd__.Length - i) Else lastLine = cmd__
                lastLine = lastLine.Replace(" ", "").ToLower

                ' An operator other than minus with no comma means an expression for 执行命令3; a
                ' comma, or no minus at all, means a call for 执行命令2; with only minus, -( or )-
                ' marks an expression. Examples: y=(a+b) and y=a-(b) go to 执行命令3, y=max(a,b) and
                ' y=abs(-a) to 执行命令2.
                Dim texpress As New System.Text.RegularExpressions.Regex("[\+\*\/\\\^]")
                If texpress.IsMatch(lastLine) And lastLine.IndexOf(",") = -1 Then
                    执行命令3(cmd__)
                ElseIf lastLine.IndexOf(",") <> -1 Or lastLine.IndexOf("-") = -1 Then
                    执行命令2(cmd__)
                ElseIf lastLine.IndexOf("-(") <> -1 Or lastLine.IndexOf(")-") <> -1 Then
                    执行命令3(cmd__)
                Else
                    执行命令2(cmd__)
                End If
            ElseIf cmd__.EndsWith("clc") Then '清空类函数执行，完毕
                ' Clears only when clc stands alone or right after a line break (the character
                ' before it has code 10), so a longer word ending in clc is not taken as the
                ' command; SuppressKeyPress stops Enter adding a newline to the emptied box.
                If cmd__ = "clc" Then

                ElseIf Asc(Mid(cmd__, cmd__.Length - 3, 1)) <> 10 Then
                    Exit Sub
                End If : RichTextBox_math1.Clear() : e.SuppressKeyPress = True
            Else
                ' A [ after the last ] means a matrix literal is still open, so Enter just starts
                ' a new line.
                i = InStrRev(RichTextBox_math1.Text, "]")
                If i < InStrRev(RichTextBox_math1.Text, "[") Then Exit Sub
                cmd__ = cmd__.Replace(" ", "")
                i = InStrRev(cmd__, vbLf)
                If i > 0 Then
                    If i = cmd__.Length Then Exit Sub
                    cmd__ = Mid(cmd__, i + 1, cmd__.Length - i).TrimStart
                ElseIf cmd__ = "" Then
                    Exit Sub
                End If
                ' VbStrConv.Narrow turns full-width characters into their half-width forms before
                ' the lower-cased line is evaluated.
                cmd__ = StrConv(cmd__, VbStrConv.Narrow).ToLower : 执行命令3(cmd__)
            End If
        ElseIf e.KeyCode = Keys.V And e.Modifiers = Keys.Control Then
            ' The key press is let through so the normal paste runs with tab-free text; the
            ' clipboard itself keeps the rewritten text afterwards.
            e.SuppressKeyPress = False
            Dim mm As String = Clipboard.GetText
            If mm <> "" Then mm = mm.Replace(vbTab, " ") : Clipboard.SetText(mm)
        End If
    End Sub
    ''' <summary>
    ''' Stores a sym definition name=expression: runs of spaces collapse to one, the name is the
    ''' trimmed text before the first =, and the expression is stored with all spaces removed but
    ''' echoed as typed. Example: f = x^2 + 1 stores x^2+1 under f.
    ''' </summary>
    Private Sub GetSym(ByVal temp As String)
        While temp.IndexOf("  ") <> -1
            temp = temp.Replace("  ", " ")
        End While
        If temp.EndsWith(" ") Then temp = Mid(temp, 1, temp.Length - 1)
        Dim j As Integer = temp.IndexOf("=")
        ' No name before the = or nothing after it leaves the command unrun.
        If j < 1 Or j = temp.Length - 1 Then Exit Sub
        Dim name As String = Mid(temp, 1, j).Trim : temp = Mid(temp, j + 2, temp.Length - j - 1)
        j = SymIndex(name) : SymsMath(1, j) = temp.Replace(" ", "") : RichTextBox_math1.Text += (vbCrLf + name + "=" + vbCrLf + ControlChars.Quote + temp + ControlChars.Quote + vbCrLf)
        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
    End Sub
    ''' <summary>
    ''' Applies Module_Math_CopyCode.GammaP with the numbers a and b to each element of a matrix, or
    ''' to one number, and stores the result as matrix name_; a non-numeric a, b or value reports an
    ''' error and stops.
    ''' </summary>
    Private Sub GammaP(ByVal a As String, ByVal b As String, ByVal value As String, ByVal name_ As String)
        Dim aa, bb As Double
        Dim i, j, k As Integer

        Dim values_(,) As Double = New Double(0, 0) {}
        Dim hang, lie As Integer
        Try
            aa = CDbl(a)
        Catch ex As Exception
            RichTextBox_math1.Text += (vbCrLf + "错误的数字变量:" + a) : Exit Sub
        End Try
        Try
            bb = CDbl(b)
        Catch ex As Exception
            RichTextBox_math1.Text += (vbCrLf + "错误的数字变量:" + b) : Exit Sub
        End Try
        j = GetMathIndex(value)
        If j = -1 Then
            Try
                values_(0, 0) = CDbl(value)
            Catch ex As Exception
                RichTextBox_math1.Text += (vbCrLf + "错误的数字或矩阵变量:" + value) : Exit Sub
            End Try
            hang = 0 : lie = 0
        Else
            ' hang and lie become last row and column indices, as in PolyValue.
            Math1(j).GetK(values_) : hang = Math1(j).m : lie = values_.Length \ hang - 1 : hang -= 1
        End If

        For i = 0 To hang
            For k = 0 To lie
                values_(i, k) = Module_Math_CopyCode.GammaP(aa, bb, values_(i, k))
            Next
        Next

        j = MathIndex(name_) : Math1(j).m = hang + 1 : Math1(j).SetK(values_)
        显示矩阵(values_, hang + 1, j)
    End Sub
    ''' <summary>
    ''' Chooses what to send to the Matlab object: for text ending in ], everything from the start
    ''' of the line holding the last [, so a matrix typed over several lines goes as one command;
    ''' otherwise only the last line. clc and matlab(on)/matlab(off) are handled locally, and
    ''' anything else goes to Execute with its trimmed reply appended.
    ''' </summary>
    Private Sub MatlabRun(ByVal comment As String)
        comment = Trim_(comment)
        Dim i As Integer
        Dim strs As String
        If comment.EndsWith("]") Then
            i = InStrRev(comment, "[")
            ' A closing ] with no [ anywhere is rejected as bad input.
            If i = 0 Then
                RichTextBox_math1.Text += (vbCrLf + "输入数据有误") : RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength : Exit Sub
            Else
                i = InStrRev(Mid(comment, 1, i), vbLf) : strs = Mid(comment, i + 1, comment.Length - i)
            End If
        Else
            i = InStrRev(comment, vbLf) : strs = Mid(comment, i + 1, comment.Length - i)
            Dim dexpress As New System.Text.RegularExpressions.Regex("[\+\-\*\/\\\'\(\)]")
            ' A last line without operators, quotes or parentheses is held back while a [ is still
            ' open, letting the literal continue on the next line.
            If dexpress.IsMatch(strs) = False Then
                i = InStrRev(comment, "[")
                Dim j As Integer = InStrRev(comment, "]")
                If j < i Then Exit Sub
            End If
        End If
        If strs = "clc" Then
            RichTextBox_math1.Clear() : Exit Sub
        End If
        If strs = "matlab(off)" Then
            MatlabONorOFF("off") : Exit Sub
        ElseIf strs = "matlab(on)" Then
            MatlabONorOFF("on") : Exit Sub
        End If
        comment = Matlab.Execute(strs) : comment = Trim_(comment)
        RichTextBox_math1.Text += (vbCrLf + comment)
        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
    End Sub
    ''' <summary>
    ''' Parses rows separated by line feeds and columns separated by single spaces into a matrix
    ''' stored as Name. The first row fixes the column count: extra fields in later rows are
    ''' ignored, and a missing field or non-number abandons the command without storing or reporting
    ''' anything. Example: 1 2 and 3 4 on two lines give a 2x2 matrix.
    ''' </summary>
    Private Sub RunComment3(ByVal Comment As String, ByVal Name As String)
        Dim strs() As String = Comment.Split(vbLf)
        strs(0) = Trim_(strs(0))
        Dim strs_() As String = strs(0).Split(" ")
        Dim i, j As Integer
        Dim n As Integer = strs.Length - 1
        Dim m As Integer = strs_.Length - 1
        Dim k2(n, m) As Double
        Try
            For i = 0 To n
                strs(i) = Trim_(strs(i))
                strs_ = strs(i).Split(" ")
                For j = 0 To m
                    k2(i, j) = CDbl(strs_(j))
                Next
            Next
        Catch ex As Exception
            Exit Sub
        End Try
        i = MathIndex(Name) : Math1(i).m = n + 1 : Math1(i).SetK(k2)
        显示矩阵(k2, n + 1, i)
    End Sub
    ''' <summary>
    ''' Runs the last line as target=expression, or as a bare expression stored in ans. Expressions
    ''' with operators or parentheses go to RunLineCode, whose text result comes back through
    ''' RunComment3; a lone token copies a symbolic variable or matrix, transposes with a trailing
    ''' ', or reads pi, e or a number; an expression with : builds a range row.
    ''' </summary>
    Private Sub 执行命令3(ByVal Strtemp As String)
        Dim i As Integer
        i = InStrRev(Strtemp, vbLf)
        Strtemp = Mid(Strtemp, i + 1, Strtemp.Length - i)
        i = Strtemp.IndexOf("=")
        Dim name As String, name1 As String
        If i > 0 Then
            If i = Strtemp.Length Then Exit Sub
            ' i is the 0-based position of the first =, so Mid takes the i characters before it as
            ' the target and everything after it as the expression.
            name1 = Mid(Strtemp, 1, i) : name = Mid(Strtemp, i + 2, Strtemp.Length - i - 1)
        Else
            name = Strtemp : name1 = "ans"
        End If

        ' A target rejected by NameIsApply stops the command.
        If NameIsApply(name1) = False Then Exit Sub
        i = name.IndexOf(":") : Dim k2(,) As Double
        If i = -1 Then
            ' Full-width operators become ASCII first, so the copy kept in Strtemp can be
            ' evaluated.
            name = name.Replace("＋", "+") : name = name.Replace("－", "-") : name = name.Replace("×", "*") : name = name.Replace("÷", "/")
            Strtemp = name
            ' Operators and parentheses are masked with | only to test for their presence; a
            ' leading minus counts too, so -3 is evaluated by RunLineCode rather than read by
            ' CDbl.
            name = name.Replace("+", "|") : name = name.Replace("-", "|") : name = name.Replace("*", "|") : name = name.Replace("\", "|")
            name = name.Replace("/", "|") : name = name.Replace("^", "|") : name = name.Replace("(", "|") : name = name.Replace(")", "|")
            If name.IndexOf("|") > -1 Then
                name = RunLineCode(Strtemp)
                ' An empty result from RunLineCode marks a failed evaluation.
                If name = "" Then RichTextBox_math1.Text += (vbCrLf + "运算出错") : RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength : Exit Sub
                ' Trailing spaces and line breaks are cut so RunComment3 does not meet an empty
                ' last row, which would fail to parse.
                While name.EndsWith(" ") Or name.EndsWith(vbLf) Or name.EndsWith(vbCr)
                    name = Mid(name, 1, name.Length - 1)
                End While
                RunComment3(name, name1)
            Else
                Dim hh As Integer = GetSymIndex(name)
                ReDim k2(0, 0)
                ' Symbolic variables are checked before matrices, so a name present in both copies
                ' the string.
                If hh > -1 Then
                    name = SymsMath(1, hh) : i = SymIndex(name1) : SymsMath(1, i) = name
                    RichTextBox_math1.Text += (vbCrLf + name1 + "=" + vbCrLf + ControlChars.Quote + name + ControlChars.Quote)
                    RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength : Exit Sub
                End If
                hh = GetMathIndex(name)
                If hh > -1 Then
                    Math1(hh).GetK(k2)
                    i = Math1(hh).m
                    hh = MathIndex(name1)
                    Math1(hh).m = i : Math1(hh).SetK(k2) : 显示矩阵(k2, i, hh)
                ElseIf name.EndsWith("'") Then
                    name = Mid(name, 1, name.Length - 1)
                    i = GetMathIndex(name)
                    If i > -1 Then
                        hh = Math1(i).m
                        Math1(i).GetK(k2)

                        Dim k4(,) As Double = New Double(0, 0) {}
                        ' Math_Matrix_T gets the column count; the transposed row count is then
                        ' the element count divided by the old row count. Example: a 2x3 input
                        ' gives k4 of 6 elements and 6\2=3 rows.
                        Math_Matrix_T(k2, k2.Length \ hh, k4)
                        hh = k4.Length \ hh
                        i = MathIndex(name1)
                        Math1(i).m = hh : Math1(i).SetK(k4) : 显示矩阵(k4, hh, i)
                    End If
                Else
                    ' A failed CDbl falls into the catch, which treats the token as the word
                    ' function or as the name of a help file.
                    Try
                        If name = "pi" Then
                            k2(0, 0) = Math.PI
                        ElseIf name = "e" Then
                            k2(0, 0) = Math.E
                        Else
                            k2(0, 0) = CDbl(name)
                        End If
                        i = MathIndex(name1) : Math1(i).m = 1
                        Math1(i).SetK(k2) : 显示矩阵(k2, 1, i)
                    Catch ex As Exception
                        name1 = Application.ExecutablePath
                        ' name1 is reused for the path of a file named after the token with
                        ' extension .sk in Calculator_Data\矩阵运算 beside the executable; when it
                        ' exists, its text framed by banner lines replaces the whole console.
                        name1 = My.Computer.FileSystem.GetFileInfo(name1).DirectoryName + "\Calculator_Data\矩阵运算\" + name + ".sk"
                        If name = "function" Then
                            AllFunction()
                        ElseIf My.Computer.FileSystem.FileExists(name1) Then
                            name = "//**********************" + name + "***********************//" + vbCrLf
                            name += My.Computer.FileSystem.ReadAllText(name1)
                            name += vbCrLf + "//*********************************************//"
                            RichTextBox_math1.Text = name
                        Else
                            RichTextBox_math1.Text += (vbCrLf + "数据有误" + vbCrLf)
                        End If
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                    End Try
                End If
            End If
        Else
            ' The \b patterns target pi and e only as whole words, so a range such as 0:pi can
            ' reach CDbl as plain numbers.
            name = RegReplace(name, "\bpi\b", Math.PI.ToString) : name = RegReplace(name, "\be\b", Math.E.ToString)
            Dim strs() As String = name.Split(":")
            ' daoshuu holds start, step and end at indices 0, 1 and 2; start:end and
            ' start:step:end are the accepted forms.
            Dim daoshuu(2) As Double : i = strs.Length
            Try
                daoshuu(0) = CDbl(strs(0))
                If i = 2 Then
                    daoshuu(2) = CDbl(strs(1)) : daoshuu(1) = daoshuu(2) - daoshuu(0)
                    ' Without an explicit step the step is +1 upward and -1 otherwise. Example:
                    ' 5:1 gives 5, 4, 3, 2, 1, and 3:3 gives the single element 3.
                    If daoshuu(1) > 0 Then daoshuu(1) = 1 Else daoshuu(1) = -1
                ElseIf i = 3 Then
                    daoshuu(1) = CDbl(strs(1)) : daoshuu(2) = CDbl(strs(2))
                Else
                    RichTextBox_math1.Text += (vbCrLf + "数据有误" + vbCrLf) : RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength : Exit Sub
                End If

                ' The last index is (end-start)/step rounded down, with a small allowance for
                ' rounding error, so no element passes the end. Example: "1:5" gives 5 elements,
                ' "0:0.25:1" gives 0, 0.25, 0.5, 0.75, 1, and "1:2:4" gives 1, 3. A zero step makes
                ' CInt throw, and the catch reports it.
                Dim temp As Integer = CInt(Int((daoshuu(2) - daoshuu(0)) / daoshuu(1) + 0.0000000001))
                Dim aa(0, temp) As Double
                For i = 0 To temp
                    aa(0, i) = daoshuu(0) + (i * daoshuu(1))
                Next
                ' The range is always stored as a one-row matrix.
                i = MathIndex(name1) : Math1(i).m = 1
                Math1(i).SetK(aa) : 显示矩阵(aa, 1, i)
            Catch ex As Exception
                RichTextBox_math1.Text += (vbCrLf + "数据有误" + vbCrLf) : RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength : Exit Sub
            End Try
        End If
    End Sub
End Class
