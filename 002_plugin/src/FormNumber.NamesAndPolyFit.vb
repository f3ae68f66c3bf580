' Checks user variable names, runs Simpson integration on a named or literal expression, and fits
' polynomials to two matrix variables, reporting every error in RichTextBox_math1. A name is
' refused if a matching .sk file exists under Calculator_Data\矩阵运算 beside the executable, or if it
' is e or pi. PolyFit_Call finds both matrices by name and fits them with Math_Matrix_PolyFit. It
' then turns the coefficients into polynomial text and stores that text in SymsMath under the
' target name.
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form


    Private Function NameIsApply(ByVal name_ As String) As Boolean ' 检查名称是否可以使用
        ' An empty name is accepted without any further check.
        If name_ = "" Then Return True
        Dim i As Integer
        Dim j As Integer
        Dim path As String = Application.ExecutablePath
        path = My.Computer.FileSystem.GetFileInfo(path).DirectoryName & "\Calculator_Data\矩阵运算\" & name_ & ".sk"
        If My.Computer.FileSystem.FileExists(path) = True Then
            RichTextBox_math1.Text &= vbNewLine & "禁用的变量名称:" & name_ & ".因为本名称已经被作为函数使用."
            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
            Return False
        End If
        If name_ = "e" Or name_ = "pi" Then
            RichTextBox_math1.Text &= vbNewLine & "禁用的变量名称:" & name_ & ".因为本名称已经被作为特殊的常量使用."
            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
            Return False
        End If
        i = name_.Length
        path = Mid(name_, 1, 1)
        j = Asc(path)
        ' The first character must be a lowercase ASCII letter (codes 97 to 122), so an uppercase
        ' first letter is rejected.
        If j < 97 Or j > 122 Then
            RichTextBox_math1.Text &= vbNewLine & "变量名称必须以字母开头:" & name_
            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
            Return False
        End If
        ' Walks from the last character down to the second, and each must be a digit, '_' or
        ' lowercase letter; e.g. "x1_a" passes, while "xA" fails at 'A' (65).
        While i > 1
            path = Mid(name_, i, 1)
            j = Asc(path)
            If j < 48 Or j > 122 Then
                RichTextBox_math1.Text &= vbNewLine & "不规则的命名:" & name_
                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                Return False
            End If
            If j > 57 And j <> 95 And j < 97 Then
                RichTextBox_math1.Text &= vbNewLine & "不规则的命名:" & name_
                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                Return False
            End If
            i = i - 1
        End While
        Return True
    End Function

    Private Sub Simpson(ByVal f As String, ByVal x As String, ByVal a As String, ByVal b As String, ByVal n As String, ByVal name_ As String)
        Dim i As Integer
        ' If f names a stored symbol, its expression text from SymsMath(1, i) replaces the name
        ' before integration.
        i = GetSymIndex(f)
        If i > -1 Then
            f = SymsMath(1, i)
        End If
        If SimpsonInt(f, x, a, b, n, name_) = False Then
            RichTextBox_math1.Text &= vbNewLine & "积分失败,请换用其它函数进行积分"
        End If
    End Sub
    Private Sub PolyFit_Call(ByVal x As String, ByVal y As String, ByVal n As String, ByVal erro As String, ByVal name_ As String)
        Dim a, b, c, e As Integer
        Dim rx(,) As Double
        Dim ry(,) As Double
        Dim rn(,) As Double
        b = GetMathIndex(x)
        If b = -1 Then
            RichTextBox_math1.Text &= vbNewLine & "无法识别的矩阵变量:" & x
            Exit Sub
        End If
        c = GetMathIndex(y)
        If c = -1 Then
            RichTextBox_math1.Text &= vbNewLine & "无法识别的矩阵变量:" & y
            Exit Sub
        End If
        Try
            ' n is the polynomial degree; erro, when given, is a count of decimal places that sets
            ' the zeroing threshold below.
            e = CInt(n)
            If erro <> "" Then a = CInt(erro)
        Catch ex As Exception
            RichTextBox_math1.Text &= vbNewLine & "参数填写有误"
            Exit Sub
        End Try
        ReDim rx(0, 0)
        ReDim ry(0, 0)
        Math1(b).GetK(rx)
        Math1(c).GetK(ry)
        ' Both matrices must have the same element count and the same m, or no fit is attempted.
        If Not rx.Length = ry.Length Or Not Math1(b).m = Math1(c).m Then
            RichTextBox_math1.Text &= vbNewLine & "2矩阵维数不一致"
            Exit Sub
        End If
        ReDim rn(0, 0)
        If Math_Matrix_PolyFit(rx, ry, Math1(b).m, e, rn) = True Then
            '运算成功
            If a <> 0 Then
                '精度判断
                Dim aa As Double
                ' E.g. a = 3 gives aa = 0.001, so every coefficient with magnitude at most 0.001
                ' becomes exactly 0 and is dropped from the text.
                aa = 0.1 ^ a
                b = rn.Length
                While b > 0
                    b = b - 1
                    If Math.Abs(rn(b, 0)) <= aa Then rn(b, 0) = 0
                End While
            End If
            b = rn.Length
            x = ""
            ' rn(b, 0) is the coefficient of x^b, and terms are emitted from the highest power
            ' down; e.g. coefficients 1, -2, 3 give "+3*x^2+-2*x^1+1*x^0".
            While b > 0
                b = b - 1
                If Not rn(b, 0) = 0 Then
                    x &= "+" & rn(b, 0).ToString & "*x" & "^" & b.ToString
                End If
            End While
            If x = "" Then
                x = "0"
            Else
                ' Tracing that example: the replacements give "+3*x^2-2*x+1", and removing the
                ' leading '+' yields "3*x^2-2*x+1".
                x = x.Replace("x^1+", "x+")
                x = x.Replace("+-", "-")
                x = x.Replace("*x^0", "")
                x = x.Replace("+1*", "+")
                x = x.Replace("-1*", "-")
                ' A final linear term ending in "x^1" loses its "^1" by cutting the last two
                ' characters.
                If x.EndsWith("x^1") Then x = Mid(x, 1, x.Length - 2)
                x = Mid(x, 2, x.Length - 1)
            End If
        Else
            RichTextBox_math1.Text &= vbNewLine & "运算出错"
            Exit Sub
        End If
        ' The slot returned by SymIndex receives the formatted polynomial, which is also echoed in
        ' quotes.
        b = SymIndex(name_)
        SymsMath(1, b) = x
        RichTextBox_math1.Text &= vbNewLine & name_ & "=" & vbNewLine & """" & x & """"
        Exit Sub
    End Sub

End Class
