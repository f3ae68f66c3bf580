' Runs two consoles on one form: a matrix console (RichTextBox_math1) and a complex-scalar console
' (RichTextBox_express). Matrices live in the shared Math1 array of Matrix objects, where slot 0
' is always "ans". Complex values live in the parallel Data/DataName arrays, where slot 0 holds
' the imaginary unit "i". FormNumber_Load must seed both slot 0 entries before any lookup runs,
' because every search relies on them. Matrix text flows from 获得矩阵 to GetMatrix, which parses it,
' and then to 显示矩阵, which stores and prints it; scalar lines are rewritten with regexes, evaluated
' by PluralRunMain, stored, and listed in a menu.
Imports System
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    'matlab

    Private Sub 显示矩阵(K(,) As Double, m As Integer, number As Integer)
        ' Prints K as a bracketed block with every element padded or cut to 16 characters, after
        ' storing K and its row count m into Math1(number).
        Dim i, j, index As Integer
        ' Column count comes from total elements divided by rows: a 2×3 matrix has Length 6, so n
        ' = 6 \ 2 = 3.
        Dim n As Integer = K.Length \ m
        ' A slot index of -1 falls back to slot 0, the "ans" matrix.
        If number = -1 Then number = 0
        Math1(number).m = CShort(m)
        Math1(number).SetK(K)
        Dim str As String
        Dim power As String = ""
        ' From here on, m and n serve as the upper bounds of the loops.
        m -= 1
        n -= 1
        str = Math1(number).Name + " =" + vbCrLf + "[ "
        Dim s As String
        For i = 0 To m
            For j = 0 To n
                s = K(i, j).ToString
                ' Short values are padded with zeros. For "1.5", index = 16 - 3 = 13, so 13 zeros
                ' are appended, giving 16 characters. For "2", a "." is added first and index
                ' drops to 13.
                If s.Length < 16 Then
                    index = s.IndexOf("E")
                    If index = -1 Then
                        index = 16 - s.Length
                        If s.IndexOf(".") = -1 Then
                            s += "."
                            index -= 1
                        End If
                        s += StrDup(index, "0")
                    Else
                        ' The exponent part is split off and padded before it. For "1.5E-05",
                        ' power = "E-05" and s = "1.5", so index = 16 - 4 - 3 = 9, giving "1.5" +
                        ' 9 zeros + "E-05", which is 16 characters.
                        power = Mid(s, index + 1, s.Length - index)
                        s = Mid(s, 1, index)
                        index = 16 - power.Length - s.Length
                        If s.IndexOf(".") = -1 Then
                            s += "."
                            index -= 1
                        End If
                        s = s + StrDup(index, "0") + power
                    End If
                Else
                    index = s.IndexOf("E")
                    If index = -1 Then
                        ' Values longer than 16 characters are truncated without rounding.
                        s = Mid(s, 1, 16)
                    Else
                        power = Mid(s, index + 1, s.Length - index)
                        ' The mantissa is cut so that mantissa plus exponent still total 16
                        ' characters.
                        s = Mid(s, 1, 16 - power.Length) + power
                    End If
                End If
                ' Columns are separated by five spaces; a negative value gets one extra space
                ' after it.
                If j < n Then
                    s += "     "
                    If K(i, j) < 0 Then s += " "
                End If
                str += s
            Next
            If i < m Then
                ' Continuation rows start with two spaces so they line up under the opening "[ ".
                str += vbCrLf + "  "
            Else
                str += " ]"
            End If
        Next
        RichTextBox_math1.Text += vbCrLf + str
        ' Moving the caret to the end keeps the newest output in view.
        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
    End Sub

    ''' <summary>
    ''' Pulls the last bracketed matrix out of console text and the name it is assigned to, then
    ''' hands both to GetMatrix.
    ''' </summary>
    Private Sub 获得矩阵(Str1 As String)
        ' Wide characters are converted to narrow ones and everything is lowercased, so full-width
        ' brackets and digits parse the same way.
        Str1 = StrConv(Str1, VbStrConv.Narrow, 0).ToLower
        Dim index As Integer = InStrRev(Str1, "[")
        If index > 0 Then
            ' Takes the text after the last "[" minus the final character. For "a=[1 2;3 4]",
            ' index is 3 and the length is 11 - 3 - 1 = 7, giving "1 2;3 4".
            Dim value As String = Mid(Str1, index + 1, Str1.Length - index - 1)
            Str1 = Mid(Str1, 1, index - 1)
            ' Whole-word e and pi become the numeric text of the Math constants before parsing.
            value = RegReplace(value, "\be\b", Math.E.ToString)
            value = RegReplace(value, "\bpi\b", Math.PI.ToString)
            Str1 = Trim_(Str1)
            If Str1.EndsWith("=") Then
                ' Only the last line before "=" is the name. With no line feed, index is 0; for
                ' "a=", Mid("a=", 1, 1) gives "a".
                index = InStrRev(Str1, vbLf)
                Str1 = Trim(Mid(Str1, index + 1, Str1.Length - 1 - index))
                ' A name rejected by NameIsApply ends the command without any message.
                If Not NameIsApply(Str1) Then Exit Sub
                If Str1 = "" Then Str1 = "ans"
            Else
                ' Without "=", the result goes to "ans".
                Str1 = "ans"
            End If
            GetMatrix(value, Str1)
        End If
    End Sub

    ''' <summary>
    ''' Rows split on ";" or line breaks, elements on spaces or commas; every row must have as
    ''' many elements as the first. Stores the matrix under name and shows it.
    ''' </summary>
    Private Sub GetMatrix(value As String, name As String)
        ' Carriage returns are dropped and line feeds become row separators; empty rows are
        ' removed, so "1 2;;3 4" yields two rows.
        Dim rows() As String = value.Replace(vbCr, "").Replace(vbLf, ";").Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
        Dim cells() As String
        Dim i, j, n As Integer
        Dim K(0, 0) As Double
        Try
            ' Empty input goes through the same error path as malformed input.
            If rows.Length = 0 Then Throw New FormatException
            For i = 0 To rows.Length - 1
                cells = rows(i).Split(New Char() {" "c, ","c, vbTab}, StringSplitOptions.RemoveEmptyEntries)
                ' The first row fixes the column count and allocates K.
                If i = 0 Then n = cells.Length : ReDim K(rows.Length - 1, n - 1)
                ' A ragged row, or a non-numeric cell failing in CDbl, lands in the Catch block,
                ' which prints the error and leaves the stored matrices unchanged.
                If cells.Length <> n Then Throw New FormatException
                For j = 0 To n - 1
                    K(i, j) = CDbl(cells(j))
                Next
            Next
        Catch ex As Exception
            RichTextBox_math1.Text &= vbCrLf & "输入数据有误"
            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
            Exit Sub
        End Try
        ' 显示矩阵 maps a -1 index to slot 0.
        i = MathIndex(name)
        显示矩阵(K, rows.Length, i)
    End Sub

    ''' <summary>
    ''' Returns A divided by the square root of the sum of its squared elements. For [3 4], the sum
    ''' is 25, the divisor is 5, and the result is [0.6 0.8].
    ''' </summary>
    Private Sub Eye2(A(,) As Double, ByRef Ret(,) As Double, m As Integer)
        Dim i, j As Integer
        Dim n As Integer = CInt(A.Length / m)
        Dim sum As Double = 0
        m -= 1
        n -= 1
        ReDim Ret(m, n)
        For i = 0 To m
            For j = 0 To n
                sum += A(i, j) * A(i, j)
            Next
        Next
        ' An all-zero A leaves Ret as the zero-filled array from ReDim, which avoids dividing by
        ' zero.
        If sum = 0 Then Exit Sub
        sum = Math.Sqrt(sum)
        For i = 0 To m
            For j = 0 To n
                Ret(i, j) = A(i, j) / sum
            Next
        Next
    End Sub

    ''' <summary>
    ''' Copies only the elements whose magnitude is at least 0.1^number. With number = 3 the limit
    ''' is 0.001, so 0.0004 stays 0 and 0.002 is kept.
    ''' </summary>
    Private Sub Zeros1(k1(,) As Double, m1 As Short, number As Double, ByRef ret(,) As Double)
        Dim i, j, n As Short
        Dim limit As Double = 0.1 ^ number
        n = CShort(k1.Length / m1 - 1)
        m1 -= 1
        ReDim ret(m1, n)
        For i = 0 To m1
            For j = 0 To n
                If Math.Abs(k1(i, j)) >= limit Then ret(i, j) = k1(i, j)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Stores an m1×n1 zero matrix in a slot and returns the slot index, or -1 when either
    ''' dimension is below 1.
    ''' </summary>
    Private Function Zeros(m1 As Integer, n1 As Integer, name As String, N As Integer) As Integer
        If m1 < 1 Or n1 < 1 Then Return -1
        Dim i As Integer = 0
        Dim j As Integer
        Dim ret(,) As Double
        Dim item As Matrix
        ' A negative N means the slot is chosen by name: an empty name gives slot 0, and otherwise
        ' the search runs from the end and a new named Matrix is appended if none matches.
        If N < 0 Then
            If name = "" Then
                N = 0
            Else
                i = Math1.Length - 1
                Do While i > -1
                    If Math1(i).Name = name Then Exit Do
                    i -= 1
                Loop
                If i = -1 Then
                    item = New Matrix
                    item.Name = name
                    i = Math1.Length
                    ReDim Preserve Math1(i)
                    Math1(i) = item
                End If
                N = i
            End If
        End If
        Math1(N).m = CShort(m1)
        ReDim ret(m1 - 1, n1 - 1)
        For i = 0 To m1 - 1
            For j = 0 To n1 - 1
                ret(i, j) = 0
            Next
        Next
        Math1(N).SetK(ret)
        Return N
    End Function

    ''' <summary>
    ''' Same slot resolution as Zeros, but puts ones on the leading diagonal.
    ''' </summary>
    Private Function eye(m1 As Integer, n1 As Integer, name As String, N As Integer) As Integer
        If m1 < 1 Or n1 < 1 Then Return -1
        Dim i As Integer = 0
        Dim j As Integer
        Dim ret(,) As Double
        Dim item As Matrix
        If N < 0 Then
            If name = "" Then
                N = 0
            Else
                i = Math1.Length - 1
                Do While i > -1
                    If Math1(i).Name = name Then Exit Do
                    i -= 1
                Loop
                If i = -1 Then
                    item = New Matrix
                    item.Name = name
                    i = Math1.Length
                    ReDim Preserve Math1(i)
                    Math1(i) = item
                End If
                N = i
            End If
        End If
        Math1(N).m = CShort(m1)
        ReDim ret(m1 - 1, n1 - 1)
        For i = 0 To m1 - 1
            For j = 0 To n1 - 1
                ret(i, j) = 0
            Next
        Next
        ' The diagonal length is min(m1, n1). A 2×3 result gets ones at (0,0) and (1,1).
        If m1 > n1 Then m1 = n1
        For i = 0 To m1 - 1
            ret(i, i) = 1
        Next
        Math1(N).SetK(ret)
        Return N
    End Function

    ''' <summary>
    ''' Same slot resolution as Zeros, but fills every element with 1.
    ''' </summary>
    Private Function eyes(m1 As Integer, n1 As Integer, name As String, N As Integer) As Integer
        If m1 < 1 Or n1 < 1 Then Return -1
        Dim i As Integer = 0
        Dim j As Integer
        Dim ret(,) As Double
        Dim item As Matrix
        If N < 0 Then
            If name = "" Then
                N = 0
            Else
                i = Math1.Length - 1
                Do While i > -1
                    If Math1(i).Name = name Then Exit Do
                    i -= 1
                Loop
                If i = -1 Then
                    item = New Matrix
                    item.Name = name
                    i = Math1.Length
                    ReDim Preserve Math1(i)
                    Math1(i) = item
                End If
                N = i
            End If
        End If
        Math1(N).m = CShort(m1)
        ReDim ret(m1 - 1, n1 - 1)
        For i = 0 To m1 - 1
            For j = 0 To n1 - 1
                ret(i, j) = 1
            Next
        Next
        Math1(N).SetK(ret)
        Return N
    End Function

    ''' <summary>
    ''' Seeds the invariants the rest of the form relies on: Math1(0) is a 1×1 zero matrix named
    ''' "ans", and Data(0) is 0 + 1i named "i".
    ''' </summary>
    Private Sub FormNumber_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Math1(0) = New Matrix
        Math1(0).m = 1
        Math1(0).Name = "ans"
        Dim kk(0, 0) As Double
        Math1(0).SetK(kk)
        Data(0) = New Plural
        Data(0).Imag = 1
        DataName(0) = "i"
        RichTextBox_math1.Focus()
        Module_Math_CopyCode.Diff("x", "x")
    End Sub


#Region "数学"
    ''' <summary>
    ''' Clears the matrix console and lists every symbolic entry and every stored matrix again.
    ''' </summary>
    Private Sub 求行列式ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 求行列式ToolStripMenuItem.Click
        RichTextBox_math1.Clear()

        Dim i As Integer
        ' SymsMath has two rows (names in row 0, expressions in row 1), so Length \ 2 is its
        ' column count; columns are listed from last down to 1, and column 0 is skipped.
        i = SymsMath.Length \ 2
        Dim j As Boolean = False
        Do While (i > 1)
            i = i - 1
            If SymsMath(0, i) = "ans" Then j = True
            RichTextBox_math1.Text += vbCrLf + SymsMath(0, i) + "=" + vbCrLf + """" + SymsMath(1, i) + """" + vbCrLf
        Loop
        ' If a symbolic entry is already named "ans", matrix slot 0 is skipped so "ans" is not
        ' listed twice.
        If j Then
            i = 1
        Else
            i = 0
        End If
        Dim ret(0, 0) As Double
        While i < Math1.Length
            Math1(i).GetK(ret)
            显示矩阵(ret, Math1(i).m, i)
            i += 1
        End While
        ' Trim_ strips the blank line that the first entry starts with.
        RichTextBox_math1.Text = Trim_(RichTextBox_math1.Text)
        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
    End Sub

    ''' <summary>
    ''' Compares two matrices element by element within a tolerance of 0.1^erro; different row
    ''' counts or element counts return False at once.
    ''' </summary>
    Private Function Isequ(A(,) As Double, m1 As Short, B(,) As Double, m2 As Short, erro As Short) As Boolean
        If m1 <> m2 Or A.Length <> B.Length Then Return False
        Dim limit As Double = 0.1 ^ erro
        ' With erro = 0 the limit would be 1, so it is replaced by 0, which requires exact
        ' equality. With erro = 2 the tolerance is 0.01.
        If limit = 1 Then limit = 0
        ' m2 is reused here as the column upper bound.
        m2 = CShort(A.Length / m1 - 1)
        m1 -= 1
        Dim i, j As Short
        For i = 0 To m1
            For j = 0 To m2
                If Math.Abs(A(i, j) - B(i, j)) > limit Then Return False
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' A positive Type1 fills an m×n matrix with values in [0, Type1). A negative Type1 builds a
    ''' square symmetric matrix with values in [0, -Type1). The return value is the row count, or 0
    ''' for Type1 = 0, negative sizes, or a non-square symmetric request.
    ''' </summary>
    Private Function RandMatrix(Type1 As Double, m As Short, n As Short, ByRef Ret(,) As Double) As Short
        If m < 0 Or n < 0 Or Type1 = 0 Then Return 0
        Dim i, j As Short
        Dim random1 As New Random
        If Type1 > 0 Then
            m -= 1
            n -= 1
            ReDim Ret(m, n)
            For i = 0 To m
                For j = 0 To n
                    Ret(i, j) = random1.NextDouble * Type1
                Next
            Next
            m += 1
        Else
            If m <> n Then Return 0
            n = m - 1
            Type1 = -Type1
            ReDim Ret(n, n)
            For i = 0 To m
                ' Only the upper triangle is drawn and then mirrored into the lower one; the
                ' diagonal is filled afterwards.
                j = i + 1
                While j < m
                    Ret(i, j) = random1.NextDouble * Type1
                    Ret(j, i) = Ret(i, j)
                    j += 1
                End While
            Next
            For i = 0 To n
                Ret(i, i) = random1.NextDouble * Type1
            Next
        End If
        Return m
    End Function

#End Region


    Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
        Dim Dialog As New SaveFileDialog
        Dialog.Title = "选择保存的路径"
        Dialog.Filter = "*.txt|*.txt"
        If Dialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' Saves only the selected text, then tries to open the file with its associated
            ' program.
            My.Computer.FileSystem.WriteAllText(Dialog.FileName, RichTextBox_math1.SelectedText, False)
            Try : System.Diagnostics.Process.Start(Dialog.FileName) : Catch ex As ComponentModel.Win32Exception : End Try ' Mono opens no text file
        End If
    End Sub


    Private Sub ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem3.Click
        Dim Dialog As New SaveFileDialog
        Dialog.Title = "选择保存的路径"
        Dialog.Filter = "*.txt|*.txt"
        If Dialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' Same as the selection save, but writes the whole console.
            My.Computer.FileSystem.WriteAllText(Dialog.FileName, RichTextBox_math1.Text, False)
            Try : System.Diagnostics.Process.Start(Dialog.FileName) : Catch ex As ComponentModel.Win32Exception : End Try ' Mono opens no text file
        End If
    End Sub


    ''' <summary>
    ''' Evaluates a complex-valued assignment when Enter is pressed, stores it in Data/DataName, and
    ''' adds or updates a menu item showing its value.
    ''' </summary>
    Private Sub RichTextBox_express_KeyDown(sender As Object, e As KeyEventArgs) Handles RichTextBox_express.KeyDown
        If e.KeyValue <> Keys.Enter Then Exit Sub

        If RichTextBox_express.Lines.Count = 0 Then Exit Sub

        Dim str As String
        ' Reads the last line of the box, not the caret line, with spaces removed and text
        ' lowercased.
        str = RichTextBox_express.Lines(RichTextBox_express.Lines.Count - 1).Replace(" ", "").ToLower
        If str = "" Then Exit Sub
        Dim index As Integer = str.IndexOf("=")
        Dim value As String
        Dim name As String

        If index = -1 Then
            name = "ans"
            value = str
        Else
            ' A trailing "=" with nothing after it is ignored.
            If index = str.Length - 1 Then
                Exit Sub
            Else
                name = Mid(str, 1, index)
                ' These names are reserved because i, e and pi are substituted as constants.
                If name = "i" Or name = "e" Or name = "pi" Then
                    RichTextBox_express.Text += vbCrLf + "禁用的变量名称!"
                    GoTo Label_display
                End If
                Dim Regex1 As New Regex("[a-z][a-z0-9_]*")
                If Not Regex1.IsMatch(name) Then
                    RichTextBox_express.Text += vbCrLf + "错误的变量名称!"
                    GoTo Label_display
                End If
                ' The first regex match must cover the whole name, so "2a" fails: its match is
                ' "a".
                If Regex1.Match(name).Value <> name Then
                    RichTextBox_express.Text += vbCrLf + "错误的变量名称!"
                    GoTo Label_display
                End If

                ' Names made of "sk" plus digits alone are reserved.
                Regex1 = New Regex("sk[0-9]+")
                If Regex1.IsMatch(name) Then
                    If Regex1.Match(name).Value = name Then
                        RichTextBox_express.Text += vbCrLf + "禁用的变量名称!"
                        GoTo Label_display
                    End If
                End If

                ' index is 0-based and Mid is 1-based, so index + 2 starts just after "=". For
                ' "x=3", index = 1 and Mid(str, 3, 1) gives "3".
                value = Mid(str, index + 2, str.Length - index - 1)
            End If
        End If

        '替换i
        Dim Regex As New Regex("[\d\.]+i\b")  '数字i
        ' Each match, such as "2i", is replaced by whatever ReplaceI returns for it.
        If Regex.IsMatch(value) Then
            value = Regex.Replace(value, AddressOf ReplaceI)
        End If

        '替换乘号
        Regex = New Regex("\b[\d\.]+(?=\()")   '数字(
        If Regex.IsMatch(value) Then
            value = Regex.Replace(value, AddressOf ReplaceData)
        End If

        ' Matches a number or "(" directly after ")" and hands it to ReplaceData2.
        Regex = New Regex("(?<=\))([\d\.]+|\()")  ')数字 )(
        If Regex.IsMatch(value) Then
            value = Regex.Replace(value, AddressOf ReplaceData2)
        End If

        Regex = New Regex("\be\b")

        If Regex.IsMatch(value) Then
            value = Regex.Replace(value, AddressOf replaceE)
        End If

        Regex = New Regex("\bpi\b")
        If Regex.IsMatch(value) Then
            value = Regex.Replace(value, AddressOf replacePi)
        End If

        Dim num As Double
        Dim num2 As Double
        ' On success, num2 is taken as the real part and num as the imaginary part.
        If Not PluralRunMain(value, num2, num) Then
            RichTextBox_express.Text += vbCrLf + "数据有误!"
            GoTo Label_display
        End If
        Dim i As Integer
        i = Data.Length - 1
        ' The search stops above slot 0, so i = 0 means "not found"; slot 0 ("i") can never be
        ' overwritten, because that name was rejected earlier.
        Do While i > 0
            If DataName(i) = name Then Exit Do
            i = i - 1
        Loop
        Dim item As ToolStripMenuItem

        If i = 0 Then
            i = Data.Length
            ' Data and DataName grow together to keep their indexes aligned.
            ReDim Preserve Data(i), DataName(i)
            Data(i) = New Plural
            DataName(i) = name
            item = New ToolStripMenuItem
            item.Text = name
            ToolStripMenuItem12.DropDownItems.Add(item)
            AddHandler item.Click, AddressOf ToolStripMenuItemClick    '创建变量菜单;
        Else
            ' For an existing variable, its menu item is found by matching its text against the
            ' name.
            Dim j As Integer = ToolStripMenuItem12.DropDownItems.Count
            While (j > 0)
                j -= 1
                If name = ToolStripMenuItem12.DropDownItems(j).Text Then
                    item = ToolStripMenuItem12.DropDownItems(j)
                    Exit While
                End If
            End While
        End If
        item.ToolTipText = name + " = "
        ' Builds the tooltip as a pure real, a pure imaginary, or a sign-aware a ± bi: real 2 with
        ' imag -3 gives "x = 2 - 3i".
        If num2 = 0 Then
            If num = 0 Then
                item.ToolTipText += "0"
            Else
                item.ToolTipText += num.ToString + "i"
            End If
        Else
            item.ToolTipText += num2.ToString
            If num > 0 Then
                item.ToolTipText += " + " + num.ToString + "i"
            ElseIf num < 0 Then
                item.ToolTipText += " - " + Math.Abs(num).ToString + "i"
            End If
        End If

        item.ToolTipText += " "

        Data(i).real = num2
        Data(i).Imag = num

        ' The console echo uses the same formatting as the tooltip.
        name = name + " =" + vbCrLf
        If Data(i).real = 0 Then
            If Data(i).Imag = 0 Then
                name += " 0"
            Else
                name += " " + Data(i).Imag.ToString + "i"
            End If
        Else
            name = name + " " + Data(i).real.ToString
            If num > 0 Then
                name = name + " + " + Data(i).Imag.ToString + "i"
            ElseIf num < 0 Then
                name = name + " - " + (-Data(i).Imag).ToString + "i"
            End If
        End If
        RichTextBox_express.Text += vbCrLf + name
' Every path, errors included, ends here so the caret moves to the end.
Label_display:  RichTextBox_express.SelectionStart = RichTextBox_express.TextLength
    End Sub
    ''' <summary>
    ''' Substitutes a fixed 15-significant-digit literal for each whole-word match.
    ''' </summary>
    Private Function replaceE(temp As Match) As String
        Return "2.71828182845905"
    End Function
    Private Function replacePi(temp As Match) As String
        Return "3.14159265358979"
    End Function


    Private Sub 粘贴ToolStripMenuItem12_Click(sender As Object, e As EventArgs) Handles 粘贴ToolStripMenuItem12.Click
        RichTextBox_express.Paste()
    End Sub


    Private Sub 复制ToolStripMenuItem12_Click(sender As Object, e As EventArgs) Handles 复制ToolStripMenuItem12.Click
        RichTextBox_express.Copy()
    End Sub


    Private Sub 剪切ToolStripMenuItem12_Click(sender As Object, e As EventArgs) Handles 剪切ToolStripMenuItem12.Click
        RichTextBox_express.Cut()
    End Sub


    Private Sub 撤销ToolStripMenuItem11_Click(sender As Object, e As EventArgs) Handles 撤销ToolStripMenuItem11.Click
        RichTextBox_express.Undo()
    End Sub

    Private Sub 全选ToolStripMenuItem12_Click(sender As Object, e As EventArgs) Handles 全选ToolStripMenuItem12.Click
        RichTextBox_express.SelectAll()
    End Sub

    Private Sub 清空ToolStripMenuItem12_Click(sender As Object, e As EventArgs) Handles 清空ToolStripMenuItem12.Click
        RichTextBox_express.Clear()
    End Sub

    Private Sub ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem4.Click
        Dim Dialog As New OpenFileDialog
        Dialog.Filter() = "*.txt|*.txt|*.*|*.*"
        If Dialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            RichTextBox_math1.Text = My.Computer.FileSystem.ReadAllText(Dialog.FileName)
            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
        End If
    End Sub

    ''' <summary>
    ''' Fills RichTextBox1 with line numbers for the visible part of the expression box, followed by
    ''' an arrow.
    ''' </summary>
    Private Sub ShowLineNumber2()
        Dim index1, index2 As Integer
        Dim P1 As Point
        P1.X = 0 : P1.Y = 0
        ' The character at the top-left pixel gives the first visible line (0-based).
        index1 = RichTextBox_express.GetCharIndexFromPosition(P1)
        index1 = RichTextBox_express.GetLineFromCharIndex(index1)
        index2 = RichTextBox_express.GetPositionFromCharIndex(RichTextBox_express.TextLength).Y
        If index2 > RichTextBox_express.Height Then index2 = RichTextBox_express.Height
        index2 \= 16
        Dim str As String = ""
        While index2 > 0
            index1 += 1
            index2 -= 1
            str += index1.ToString + vbCrLf
        End While
        str += "  →"
        RichTextBox1.Text = str
    End Sub

    Private Sub RichTextBox_express_TextChanged(sender As Object, e As EventArgs) Handles RichTextBox_express.TextChanged
        ShowLineNumber2()
    End Sub

    Private Sub RichTextBox_express_VScroll(sender As Object, e As EventArgs) Handles RichTextBox_express.VScroll
        ShowLineNumber2()
    End Sub

    ''' <summary>
    ''' Same gutter logic for the matrix console, writing into RichTextBox2.
    ''' </summary>
    Private Sub ShowLineNumber1()
        Dim index1, index2 As Integer
        Dim P1 As Point
        P1.X = 0 : P1.Y = 0
        index1 = RichTextBox_math1.GetCharIndexFromPosition(P1)
        index1 = RichTextBox_math1.GetLineFromCharIndex(index1)
        index2 = RichTextBox_math1.GetPositionFromCharIndex(RichTextBox_math1.TextLength).Y
        If index2 > RichTextBox_math1.Height Then index2 = RichTextBox_math1.Height
        index2 \= 16
        Dim str As String = ""
        While index2 > 0
            index1 += 1
            index2 -= 1
            str += index1.ToString + vbCrLf
        End While
        str += "  →"
        RichTextBox2.Text = str
    End Sub

    Private Sub RichTextBox_math1_TextChanged(sender As Object, e As EventArgs) Handles RichTextBox_math1.TextChanged
        ShowLineNumber1()
    End Sub

    Private Sub RichTextBox_math1_VScroll(sender As Object, e As EventArgs) Handles RichTextBox_math1.VScroll
        ShowLineNumber1()
    End Sub

    Private Sub ToolStripMenuItem9_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem9.Click
        Dim Dialog As New FormFind
        ' The find dialog is bound to the matrix console, starts with its current selection, and
        ' opens modeless.
        Dialog.rich = RichTextBox_math1
        Dialog.findText = Dialog.rich.SelectedText
        Dialog.Show()
    End Sub

    Private Sub ToolStripMenuItem10_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem10.Click
        ' help.exe is looked up in a Calculator_Data folder beside the executable.
        Dim helpPath As String = My.Computer.FileSystem.GetFileInfo(Application.ExecutablePath).DirectoryName & IO.Path.DirectorySeparatorChar & "Calculator_Data" & IO.Path.DirectorySeparatorChar
        helpPath += "help.exe"
        If My.Computer.FileSystem.FileExists(helpPath) Then
            System.Diagnostics.Process.Start(helpPath)
        Else
            MessageBox.Show("Help文件丢失.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

#Region "函数定义"
    Private Sub 清空全部变量ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 清空全部变量ToolStripMenuItem.Click
        ' Resets to an empty column 0 of SymsMath, which the listing loops skip, and to a lone 1×1
        ' "ans" matrix. Data scalars are left untouched.
        ReDim SymsMath(1, 0)
        ReDim Math1(0)
        Math1(0) = New Matrix
        Dim ret(0, 0) As Double
        Math1(0).m = 1
        Math1(0).SetK(ret)
        Math1(0).Name = "ans"
        RichTextBox_math1.Text += vbCrLf + "变量全部清除" + vbCrLf
        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
    End Sub

    Private Sub 保存全部变量ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 保存全部变量ToolStripMenuItem.Click
        Dim Dialog As New SaveFileDialog
        Dialog.Filter = "*.txt|*.txt"
        If Dialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim i, j, k, m, row, col As Integer, ret(,) As Double
            Dim str As String = ""
            m = 0
            ' Each symbolic entry is prepended while walking backwards, so they come out in column
            ' order.
            i = SymsMath.Length \ 2
            While i > 1
                i -= 1
                str = SymsMath(0, i) + "=""" + SymsMath(1, i) + """" + vbCrLf + vbCrLf + str
                ' As in the listing, slot 0 is left out when a symbolic "ans" exists.
                If SymsMath(0, i) = "ans" Then m = 1
            End While
            i = Math1.Length
            ReDim ret(0, 0)
            ' Matrices are written from the last slot to the first as name=[...], with values
            ' separated by two spaces and rows by line breaks.
            While i > m
                i -= 1
                j = Math1(i).m
                Math1(i).GetK(ret)
                k = ret.Length \ j - 1
                j -= 1
                str += Math1(i).Name + "=["
                For row = 0 To j
                    For col = 0 To k
                        str += ret(row, col).ToString + "  "
                    Next
                    If row < j Then str += vbCrLf
                Next
                str += "]" + vbCrLf + vbCrLf
            End While
            My.Computer.FileSystem.WriteAllText(Dialog.FileName, str, False)
            ' A missing file after the write is reported as a save failure.
            If My.Computer.FileSystem.FileExists(Dialog.FileName) Then
                Try : System.Diagnostics.Process.Start(Dialog.FileName) : Catch ex As ComponentModel.Win32Exception : End Try ' Mono opens no text file
            Else
                MessageBox.Show("保存失败", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
    End Sub

#End Region

    Private Sub FormNumber_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Quits the Matlab object and clears the reference so it is not used again after closing.
        If Matlab IsNot Nothing Then
            Matlab.Quit()
            Matlab = Nothing
        End If
    End Sub

    Private Sub 窗口置前ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 窗口置前ToolStripMenuItem.Click
        ' The state is read from the menu text, so both menu items must keep matching text for the
        ' toggle to stay correct.
        If 窗口置前ToolStripMenuItem.Text = "窗口置前" Then
            窗口置前ToolStripMenuItem.Text = "取消窗口置前"
            ToolStripMenuItem5.Text = "取消窗口置前"
            TopMost = True
        Else
            窗口置前ToolStripMenuItem.Text = "窗口置前"
            ToolStripMenuItem5.Text = "窗口置前"
            TopMost = False
        End If
    End Sub


End Class
