' Form handlers that read their arguments as text, resolve stored symbol names through GetSymIndex
' and SymsMath, compute, and append either the result or a Chinese message to RichTextBox_math1.
' Big-number results (square root, real powers) are stored back as strings in SymsMath under
' SymIndex(name_). The double and triple integrals are stored as 1×1 matrices in Math1 under
' MathIndex(name_) and shown with 显示矩阵. The integrals are computed by building the source of a
' Main function around the integrand text and passing it to RunCode. The tangent/normal plot
' evaluates the curve through a VBScript ScriptControl and hands sampled points to FormFPlot, and
' the computing functions signal most bad input with an empty string.
Imports System.Text.RegularExpressions

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resolves f when it names a stored symbol, then parses the digit count np and the loop count
    ''' Loopn. It stores BigNumberSqrt's result under name_; a parse failure or an empty result only
    ''' prints a message and leaves the symbol table untouched.
    ''' </summary>
    Private Sub BgSqrt(ByVal f As String, ByVal Loopn As String, ByVal np As String, ByVal name_ As String)
        Dim Index As Integer = GetSymIndex(f)
        If Index > -1 Then f = SymsMath(1, Index)

        Dim p As Integer
        Try
            p = CInt(np)
        Catch ex As Exception
            With RichTextBox_math1
                .Text &= vbCrLf & "错误的数据:" & np
            End With
            Exit Sub
        End Try

        Dim n As Short
        Try
            ' CInt followed by narrowing to Short means a Loopn beyond the Short range throws here
            ' and is reported like unparsable text; a negative count falls back to 40.
            n = CInt(Loopn)
            If n < 0 Then n = 40
        Catch ex As Exception
            With RichTextBox_math1
                .Text &= vbCrLf & "错误的数据:" & Loopn
            End With
            Exit Sub
        End Try

        f = BigNumberSqrt(f, n, p)
        If f = "" Then
            With RichTextBox_math1
                .Text &= vbCrLf & "运算出错,请仔细检查表达式是否有误"
            End With
            Exit Sub
        End If

        ' The GetSymIndex lookups above may give -1, but the slot from SymIndex is written to
        ' directly, overwriting what name_ held.
        Index = SymIndex(name_)
        SymsMath(1, Index) = f
        With RichTextBox_math1
            .Text &= vbCrLf & name_ & " =" & vbCrLf & """" & f & """"
        End With
    End Sub

    ''' <summary>
    ''' 计算乘方
    ''' </summary>
    ''' <param name="str">大数表达式</param>
    ''' <param name="n">乘方次数(可以是小数)</param>
    ''' <param name="Npiont">小数点保留的位数</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function BigNumberPow2(ByVal str As String, ByVal n As Double, ByVal Npiont As Integer) As String
        Dim Numstr0(), Numstr() As Long
        ReDim Numstr0(0), Numstr(0)

        Dim tmp As Integer, mn As Double
        Dim re As New Regex("\d+")
        Dim n1 As Double, n2 As Integer
        Dim Numstr1, Numstr2 As String

        Dim flag2 As Boolean
        Dim n3 As Integer
        mn = Math.Abs(n)
        ' Splits |n| into a whole part n1 and a fraction mn. CInt rounds to nearest, so a
        ' rounded-up value is stepped back to get the floor: |n| = 2.7 gives CInt 3, so n1 = 2 and
        ' mn = 0.7, while |n| = 2.5 rounds to even 2, which is kept, so mn = 0.5.
        n1 = CInt(mn)
        If n1 > mn Then n1 = n1 - 1
        mn = mn - n1

        Dim flag As Boolean
        ' A negative base loses its sign here. Any fractional exponent makes Math.Pow(-1, mn) NaN
        ' and returns an empty string; otherwise flag records whether (-1)^n is negative, that is,
        ' whether the integer n is odd.
        If str.StartsWith("-") Then
            If str.Length = 1 Then Return ""
            str = Mid(str, 2, str.Length - 1)
            If Double.IsNaN(Math.Pow(-1, mn)) Then Return ""
            If Math.Sign(Math.Pow(-1, n)) = 1 Then flag = False Else flag = True
        Else
            flag = False
        End If

        tmp = str.IndexOf(".")

        ' A point at the very start or end, as in ".5" or "5.", is rejected. The integer digits
        ' (Numstr1) and fraction digits (Numstr2) must each be a plain digit run, so signs,
        ' exponents or a second point also return an empty string.
        If tmp = 0 Or tmp = str.Length - 1 Then
            Return ""
        End If
        If tmp > 0 Then
            Numstr1 = Mid(str, 1, tmp)
            Numstr2 = Mid(str, tmp + 2, str.Length - tmp - 1)
        Else
            Numstr1 = str
            Numstr2 = "0"
        End If
        If re.IsMatch(Numstr1) = False Or re.IsMatch(Numstr2) = False Then Return ""
        If re.Match(Numstr1).Value <> Numstr1 Or re.Match(Numstr2).Value <> Numstr2 Then Return ""
        ' Leading zeros of the integer part and trailing zeros of the fraction are dropped, each
        ' loop keeping at least one digit, so "007.500" becomes "7" and "5".
        tmp = Numstr1.Length
        Do While tmp > 1
            If Numstr1.StartsWith("0") = False Then
                Exit Do
            Else
                tmp = tmp - 1
                Numstr1 = Mid(Numstr1, 2, tmp)
            End If
        Loop
        tmp = Numstr2.Length
        Do While tmp > 1
            If Numstr2.EndsWith("0") = False Then
                Exit Do
            Else
                tmp = tmp - 1
                Numstr2 = Mid(Numstr2, 1, tmp)
            End If
        Loop
        ' A nonzero fraction is folded into one integer mantissa with n2 as its decimal scale, so
        ' the base equals Numstr1 × 10^-n2. For example, "0.0250" gives fraction "025", mantissa
        ' "25" after leading zeros are stripped, and n2 = 3.
        If Numstr2 <> "0" Then
            Numstr1 = Numstr1 & Numstr2
            tmp = Numstr1.Length
            Do While tmp > 1
                If Numstr1.StartsWith("0") = False Then
                    Exit Do
                Else
                    tmp = tmp - 1
                    Numstr1 = Mid(Numstr1, 2, tmp)
                End If
            Loop
            n2 = Numstr2.Length
        Else
            n2 = 0
        End If

        ' A zero base gives "0" for a positive exponent and a message string, not an empty one,
        ' otherwise; because this check comes before the n = 0 shortcut, 0 to the power 0 also
        ' gets the message.
        If Numstr1 = "0" Then
            If n > 0 Then
                Return "0"
            Else
                Return "0的次方数必须为正数"
            End If
        End If

        If n = 0 Then Return "1"

        ' The whole part of the power is taken on the integer mantissa, so its decimal scale
        ' becomes n2 × n1, applied once the fractional factor has been joined in.
        str = BigNumberPow(Numstr1, n1, 0)

        ' The fractional factor goes through BigNumberLog of the mantissa, combined with mn by
        ' BigNumberRun mode 3; mn × n2, the mantissa's scale times the fraction, is subtracted
        ' before 10 is raised to the result.
        If mn > 0 Then
            Numstr2 = BigNumberLog(Numstr1, False)
            Numstr2 = BigNumberRun(CStr(mn), Numstr2, Npiont, 3)
            If n2 > 0 Then
                mn = CDbl(Numstr2) - mn * n2
            Else
                mn = CDbl(Numstr2)
            End If
            Numstr2 = CStr(10 ^ mn)
            ' CStr of a Double can come out in E notation, such as "1.5E+20" or "1.2345E-05". This
            ' block rewrites such text as plain decimal digits before it is combined with the
            ' whole power.
            tmp = Numstr2.IndexOf("E")
            If tmp > 0 Then
                ' Numstr1 takes the signed exponent after "E" (CInt accepts "+20" or "-05"), and
                ' Numstr2 takes the mantissa before it.
                Numstr1 = Mid(Numstr2, tmp + 2, Numstr2.Length - tmp - 1)
                Numstr2 = Mid(Numstr2, 1, tmp)
                If Numstr2.StartsWith("-") Then
                    flag2 = True
                    Numstr2 = Mid(Numstr2, 2, Numstr2.Length - 1)
                Else
                    flag2 = False
                End If
                n3 = CInt(Numstr1)
                tmp = Numstr2.IndexOf(".")
                If tmp > 0 Then
                    Numstr1 = Mid(Numstr2, tmp + 2, Numstr2.Length - tmp - 1)
                    Numstr2 = Mid(Numstr2, 1, tmp)
                Else
                    Numstr1 = ""
                End If

                ' A positive exponent moves the point right n3 places, padding with zeros when the
                ' fraction is short. "1.5E+20" gives n3 = 20 and fraction "5" padded with 19
                ' zeros, so the result is 15 followed by 19 zeros.
                If n3 > 0 Then
                    tmp = n3 - Numstr1.Length
                    If tmp >= 0 Then
                        Numstr1 = Numstr1 & StrDup(tmp, "0")
                        Numstr2 = Numstr2 & Numstr1
                    Else
                        Numstr2 = Numstr2 & Mid(Numstr1, 1, n3) & "." & Mid(Numstr1, n3 + 1, Numstr1.Length - n3)
                    End If
                Else
                    ' A negative exponent moves the point left n3 places, adding leading zeros
                    ' when the integer digits run out. "1.2345E-05" gives tmp = 1 - 5 = -4, and
                    ' "0." & "0000" & "1" & "2345" = 0.000012345.
                    n3 = -n3
                    tmp = Numstr2.Length - n3
                    If tmp > 0 Then
                        Numstr1 = Mid(Numstr2, Numstr2.Length - n3 + 1, n3) & Numstr1
                        Numstr2 = Mid(Numstr2, 1, tmp) & "." & Numstr1
                    ElseIf tmp = 0 Then
                        Numstr2 = "0." & Numstr2 & Numstr1
                    Else
                        Numstr2 = "0." & StrDup(-tmp, "0") & Numstr2 & Numstr1
                    End If
                End If
                If flag2 Then Numstr2 = "-" & Numstr2
            End If
            ' The whole power and the rewritten fractional factor are joined with BigNumberRun
            ' mode 3, to Npiont digits.
            str = BigNumberRun(str, Numstr2, Npiont, 3)
        End If
        ' The point is removed from the joined value and its fraction length is added to the
        ' scale, so str is again an integer whose decimal scale is n2.
        n2 = n2 * n1
        tmp = str.IndexOf(".")
        If tmp > 0 Then
            Numstr1 = Mid(str, 1, tmp)
            Numstr2 = Mid(str, tmp + 2, str.Length - tmp - 1)
            str = Numstr1 & Numstr2
            n2 = n2 + Numstr2.Length
        End If

        ' A negative exponent passes 10^n2 ("1" and n2 zeros) and the scaled integer to
        ' BigNumberRun mode 4. For base 0.5 and n = -2 the mantissa is 5 with n2 = 2 after
        ' squaring, so the operands are "100" and "25", whose quotient 4 is 0.5^-2.
        If n < 0 Then
            Numstr1 = "1" & StrDup(n2, "0")
            str = BigNumberRun(Numstr1, str, Npiont, 4)
        Else
            ' A positive exponent only puts the point back n2 digits from the right, after
            ' left-padding so that one integer digit remains. For 0.05^2 the mantissa is 5 and n2
            ' = 4, so "25" is padded to "00025" and gives "0.0025". The fraction is cut, not
            ' rounded, to Npiont digits, and is dropped when Npiont is 0.
            tmp = n2 + 1 - str.Length
            If tmp > 0 Then str = StrDup(tmp, "0") & str
            Numstr1 = Mid(str, 1, str.Length - n2)
            If str.Length = Numstr1.Length Then
                Numstr2 = ""
            Else
                Numstr2 = Mid(str, str.Length - n2 + 1, n2)
            End If
            If Npiont > 0 And Numstr2 <> "" Then
                If Numstr2.Length > Npiont Then Numstr2 = Mid(Numstr2, 1, Npiont)
                Numstr1 = Numstr1 & "." & Numstr2
            End If
            str = Numstr1
        End If
        ' An odd integer exponent of a negative base gives a negative result.
        If flag Then str = "-" & str

        Return str
    End Function

    ''' <summary>
    ''' Resolves each of f, n and np through the symbol table before parsing, so any of them may be
    ''' a stored variable name. Every failure sets f to a message and jumps to L0, the single place
    ''' where text is appended; only a non-empty, non-message result is stored under name_.
    ''' </summary>
    Private Sub BigNumberPow2(ByVal f As String, ByVal n As String, ByVal np As String, ByVal name_ As String)
        Dim Index As Integer = GetSymIndex(f)
        If Index <> -1 Then f = SymsMath(1, Index)
        Index = GetSymIndex(n)
        If Index > -1 Then n = SymsMath(1, Index)
        Dim n2 As Double
        Try
            n2 = CDbl(n)
        Catch ex As Exception
            f = "无法识别的数字变量:" & n
            GoTo L0
        End Try

        Index = GetSymIndex(np)
        If Index > -1 Then np = SymsMath(1, Index)
        Dim n1 As Integer
        Try
            n1 = CInt(np)
            If n1 < 0 Then
                f = "小数点保留位数必须不小于0"
                GoTo L0
            End If
        Catch ex As Exception
            f = "无法识别的数字变量:" & np
            GoTo L0
        End Try

        f = BigNumberPow2(f, n2, n1)
        ' The zero-base message is shown as it is, and the variable is left unchanged.
        If f = "0的次方数必须为正数" Then GoTo L0
        If f <> "" Then
            Index = SymIndex(name_)
            SymsMath(1, Index) = f
            f = name_ & " =" & vbCrLf & """" & f & """"
        Else
            f = "数据有误"
        End If
L0:
        RichTextBox_math1.Text &= vbCrLf & f
    End Sub

    ''' <summary>
    ''' 求曲线某点的切线、法线作图
    ''' </summary>
    ''' <param name="f">表达式</param>
    ''' <param name="x0">x0</param>
    ''' <param name="x">变量</param>
    ''' <param name="IsType">作图类型</param>
    ''' <remarks></remarks>
    Public Sub GeometryPlot(ByVal f As String, ByVal x0 As String, ByVal x As String, ByVal IsType As String)
        Dim Index As Integer = GetSymIndex(f)
        If Index > -1 Then f = SymsMath(1, Index)

        ' The same VBScript ScriptControl evaluates every curve value, with the variable replaced
        ' as a whole word. If two fixed probe values give equal results, the curve is rejected,
        ' which also rejects any constant expression.
        Dim sc = CreateObject("ScriptControl")
        With sc
            .language = "VBScript"
            Dim s1 = RegReplace(f, "\b" & x & "\b", "12.345678251")
            s1 = .Eval(s1)
            Dim s2 = RegReplace(f, "\b" & x & "\b", "3.456972158")
            s2 = .Eval(s2)
            If s1 = s2 Then
                RichTextBox_math1.Text &= vbCrLf & "曲线表达式有误"
                Exit Sub
            End If
        End With

        Dim x00 As Double, IsType_ As Integer
        Try
            x00 = CDbl(x0)
            IsType_ = CInt(IsType)
        Catch ex As Exception
            RichTextBox_math1.Text &= vbCrLf & "提供的参数数据有误."
            Exit Sub
        End Try
        If IsType_ < 1 Or IsType_ > 3 Then
            RichTextBox_math1.Text &= vbCrLf & "第三个参数只能是1、2、3"
            Exit Sub
        End If

        Dim s As String
        ' Diff_Call gives the slope vk at x0 with step 0.001, and an empty string means it failed.
        ' vb is the curve's own value at x0, the point every drawn line passes through.
        s = Diff_Call(f, x, x0, 0.001, "0")
        If s = "" Then
            RichTextBox_math1.Text &= vbCrLf & "请检查曲线方程是否正确."
            Exit Sub
        End If
        Dim vk, vb As Double
        vk = CDbl(s)
        s = RegReplace(f, "\b" & x & "\b", "(" & x0 & ")")
        With sc
            s = .Eval(s)
        End With
        vb = CDbl(s)

        ' Twenty sample abscissas run from x0 - 10 to x0 + 9 in steps of 1. For each one, yy is
        ' the curve, tyy_ the tangent vk(x - x0) + vb, and tyy the normal (x0 - x)/vk + vb, whose
        ' slope is -1/vk; tyy stays zero when vk = 0, a case the type checks below handle.
        Dim xx(0, 19), yy(0, 19), tyy(0, 19), tyy_(0, 19) As Double
        xx(0, 0) = x00 - 10
        For Index = 1 To 19
            xx(0, Index) = xx(0, Index - 1) + 1
        Next
        For Index = 0 To 19
            s = RegReplace(f, "\b" & x & "\b", "(" & xx(0, Index).ToString & ")")
            With sc
                s = .Eval(s)
            End With
            yy(0, Index) = CDbl(s)
            tyy_(0, Index) = vk * (xx(0, Index) - x00) + vb
            If vk <> 0 Then tyy(0, Index) = (x00 - xx(0, Index)) / vk + vb
        Next

        ' x1 and x2 are parallel arrays of one-row matrices with captions in ff, handed to the
        ' plot form as fp.x, fp.y and fp.xyName; entry 0 always holds the curve itself.
        Dim ff(1) As String, fp As New FormFPlot
        Dim x1(1), x2(1) As Matrix
        x1(0) = New Matrix
        x1(0).m = 1
        x1(0).SetK(xx)
        x1(1) = New Matrix
        x1(1).m = 1
        x1(1).SetK(xx)
        x2(0) = New Matrix
        x2(0).m = 1
        x2(0).SetK(yy)

        ff(0) = f

        ' Type 1 draws the tangent, type 2 the normal and type 3 both. Captions are built as text,
        ' then "+-" and "--" are folded: vk = 2, x0 = -1 and vb = -3 give "2*(x--1)+-3", then
        ' "2*(x+1)-3". The caption always writes x, whatever the variable's name.
        If IsType_ = 1 Then
ErrorDo:
            x2(1) = New Matrix
            x2(1).m = 1
            x2(1).SetK(tyy_)
            ff(1) = vk.ToString & "*(x-" & x0 & ")+" & vb.ToString
            ff(1) = ff(1).Replace("+-", "-").Replace("--", "+")
        ElseIf IsType_ = 2 Then
            ' A zero slope has no finite normal, so type 2 stops here and disposes the plot form,
            ' which was never shown.
            If vk = 0 Then
                RichTextBox_math1.Text &= vbCrLf & "曲线此点的,斜率为0,其法线就不支持作图."
                fp.Dispose()
                Exit Sub
            End If
            x2(1) = New Matrix
            x2(1).m = 1
            x2(1).SetK(tyy)
            ff(1) = (-1 / vk).ToString & "*(x-" & x0 & ")+" & vb.ToString
            ff(1) = ff(1).Replace("+-", "-").Replace("--", "+")
        Else
            ' For type 3, a zero slope jumps to ErrorDo in the type 1 branch, so only the curve
            ' and the tangent are drawn, and ff, x1 and x2 keep two entries.
            If vk = 0 Then
                RichTextBox_math1.Text &= "曲线切线斜率为0,不支持其法线作图"
                GoTo ErrorDo
            End If
            ' Only this branch grows the arrays to three entries, adding a third series on the
            ' same abscissas for the normal.
            ReDim Preserve ff(2)
            ReDim Preserve x2(2)
            ReDim Preserve x1(2)
            x1(2) = New Matrix
            x1(2).m = 1
            x1(2).SetK(xx)
            x2(1) = New Matrix
            x2(1).m = 1
            x2(1).SetK(tyy_)
            ff(1) = vk.ToString & "*(x-" & x0 & ")+" & vb.ToString
            ff(1) = ff(1).Replace("+-", "-").Replace("--", "+")

            x2(2) = New Matrix
            x2(2).m = 1
            x2(2).SetK(tyy)
            ff(2) = (-1 / vk).ToString & "*(x-" & x0 & ")+" & vb.ToString
            ff(2) = ff(2).Replace("+-", "-").Replace("--", "+")
        End If

        fp.x = x1
        fp.y = x2
        fp.xyName = ff
        fp.Number = True
        fp.Show()
    End Sub

    ''' <summary>
    ''' Both about-menu items open the same description form.
    ''' </summary>
    Private Sub 关于本程序ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 关于本程序ToolStripMenuItem.Click, 关于本程序ToolStripMenuItem1.Click
        FormDescription.Show()
    End Sub

    ''' <summary>计算3重积分</summary> 
    ''' <param name="f">被积函数</param> 
    ''' <param name="x">积分对象x</param> 
    ''' <param name="y">积分对象y</param> 
    ''' <param name="z">积分对象z</param> 
    ''' <param name="x0">定积分下限值或积分对x的函数</param> 
    ''' <param name="x1">定积分上限值或积分对x的函数</param> 
    ''' <param name="y0">定积分下限值或积分对y的函数</param> 
    ''' <param name="y1">定积分上限值或积分对y的函数</param> 
    ''' <param name="z0">定积分下限值或积分对z的函数</param> 
    ''' <param name="z1">定积分上限值或积分对z的函数</param> 
    ''' <param name="n">分割数</param> 
    ''' <returns></returns> 
    ''' <remarks></remarks> 
    Public Function Intxyz(ByVal f As String, ByVal x As String, ByVal y As String, ByVal z As String, ByVal x0 As String, ByVal x1 As String, _
                           ByVal y0 As String, ByVal y1 As String, ByVal z0 As String, ByVal z1 As String, ByVal n As String) As String
        ' The three names must differ; a clash returns an empty string, which the caller reports.
        If x = y Or x = z Or y = z Then Return ""

        ' The generated code only knows the names x, y and z. When another argument is literally
        ' named x, the two limit pairs trade places, with x used as a temporary, and the first name
        ' takes that argument's place, to be rewritten below. Otherwise the name is rewritten to x
        ' in f.
        If x <> "x" Then
            If y = "x" Then
                y = x
                x = x0
                x0 = y0
                y0 = x
                x = x1
                x1 = y1
                y1 = x
            ElseIf z = "x" Then
                z = x
                x = x0
                x0 = z0
                z0 = x
                x = x1
                x1 = z1
                z1 = x
            Else
                f = RegReplace(f, "\b" & x & "\b", "x")
            End If
        End If
        ' Once x is settled, an argument literally named y in the z slot trades limits with y the
        ' same way; otherwise the name is rewritten in f. Limits are never rewritten in this
        ' function, so a limit that depends on an outer variable must already use x or y.
        If y <> "y" Then
            If z = "y" Then
                z = y
                y = y0
                y0 = z0
                z0 = y
                y = y1
                y1 = z1
                z1 = y
            Else
                f = RegReplace(f, "\b" & y & "\b", "y")
            End If
        End If

        If z <> "z" Then
            f = RegReplace(f, "\b" & z & "\b", "z")
        End If

        ' The generated Main integrates z innermost, then y, then x. Each axis is cut into n steps
        ' of width h and sampled at offsets 0.21132486540518·h and 0.78867513459481·h. These sum
        ' to one step and sit symmetrically about its midpoint, and each sample carries weight
        ' h/2.
        Dim fc As String = "Public Function Main() as string"
        fc &= vbCrLf & "Dim x, y, z, x0, y0, z0, x1, y1, z1, z11, z12, hx, hy, hz, ret, rety, retz As Double"
        fc &= vbCrLf & "Dim i, j, k, n As Integer"
        fc &= vbCrLf & "Dim IsLoop As Boolean = True"
        fc &= vbCrLf & "Dim IsLoop2 As Boolean"
        ' n and every limit are pasted in as source text, so the y limits are evaluated once per x
        ' sample and the z limits once per (x, y) sample, which lets them depend on the outer
        ' variables.
        fc &= vbCrLf & "n = " & n
        fc &= vbCrLf & "x0 = " & x0
        fc &= vbCrLf & "x1 = " & x1
        fc &= vbCrLf & "hx = (x1 - x0) / n"
        fc &= vbCrLf & "x = x0 + hx * 0.21132486540518"
        ' The x and y axes each make two passes over the same For loop: the first at the lower
        ' offset, after which IsLoop or IsLoop2 resets the start to the upper offset and jumps
        ' back to the label. With n = 2 that gives 4 x samples × 4 y samples × 4 z samples, or 64
        ' evaluations of f.
        fc &= vbCrLf & "A:  For i = 1 To n"
        fc &= vbCrLf & "y1 = " & y1
        fc &= vbCrLf & "y0 = " & y0
        fc &= vbCrLf & "hy = (y1 - y0) / n"
        ' A zero-width y range skips its whole block, including both y passes, and adds nothing.
        fc &= vbCrLf & "If hy <> 0 Then"
        fc &= vbCrLf & "rety = 0"
        fc &= vbCrLf & "y = y0 + hy * 0.21132486540518"
        fc &= vbCrLf & "IsLoop2 = True"
        fc &= vbCrLf & "B:  For j = 1 To n"
        fc &= vbCrLf & "z0 = " & z0
        fc &= vbCrLf & "z1 = " & z1
        fc &= vbCrLf & "hz = (z1 - z0) / n"
        fc &= vbCrLf & "If hz <> 0 Then"
        fc &= vbCrLf & "retz = 0"
        fc &= vbCrLf & "z11 = z0 + hz * 0.21132486540518"
        fc &= vbCrLf & "z12 = z0 + hz * 0.78867513459481"
        fc &= vbCrLf & "For k = 1 To n"
        fc &= vbCrLf & "z = z11"
        ' f is inserted as text once for each of the two z points, so its syntax must suit the
        ' language RunCode compiles.
        fc &= vbCrLf & "retz += " & f
        fc &= vbCrLf & "z = z12"
        fc &= vbCrLf & "retz += " & f
        fc &= vbCrLf & "z11 += hz"
        fc &= vbCrLf & "z12 += hz"
        fc &= vbCrLf & "Next"
        ' Each level scales its sum by its own h/2 once the inner sum for the current outer point
        ' is complete. ret is scaled only after both x passes have finished.
        fc &= vbCrLf & "retz *= hz / 2"
        fc &= vbCrLf & "rety += retz"
        fc &= vbCrLf & "End If"
        fc &= vbCrLf & "y += hy"
        fc &= vbCrLf & "Next"
        fc &= vbCrLf & "If IsLoop2 Then"
        fc &= vbCrLf & "y = y0 + hy * 0.78867513459481"
        fc &= vbCrLf & "IsLoop2 = False"
        fc &= vbCrLf & "GoTo B"
        fc &= vbCrLf & "End If"
        fc &= vbCrLf & "ret += rety * hy / 2"
        fc &= vbCrLf & "End If"
        fc &= vbCrLf & "x += hx"
        fc &= vbCrLf & "Next"
        fc &= vbCrLf & "If IsLoop Then"
        fc &= vbCrLf & "IsLoop = False"
        fc &= vbCrLf & "x = x0 + hx * 0.78867513459481"
        fc &= vbCrLf & "GoTo A"
        fc &= vbCrLf & "End If"
        fc &= vbCrLf & "ret *= hx / 2"
        fc &= vbCrLf & "Return ret.ToString"
        fc &= vbCrLf & "End Function"
        Return RunCode(fc)
    End Function

    ''' <summary>
    ''' Only f is looked up among the stored symbols; the variable names, the limits and n pass
    ''' through as typed. The result becomes a 1×1 matrix in Math1 at MathIndex(name_), replacing
    ''' that entry's contents, and is then displayed.
    ''' </summary>
    Public Sub Intxyz(ByVal f As String, ByVal x As String, ByVal y As String, ByVal z As String, ByVal x0 As String, ByVal x1 As String, _
                         ByVal y0 As String, ByVal y1 As String, ByVal z0 As String, ByVal z1 As String, ByVal n As String, ByVal name_ As String)
        Dim Index As Integer = GetSymIndex(f)
        If Index > -1 Then f = SymsMath(1, Index)

        f = Intxyz(f, x, y, z, x0, x1, y0, y1, z0, z1, n)
        If f = "" Then
            RichTextBox_math1.Text &= vbCrLf & "请检查积分表达式是否有误!"
        Else
            Index = MathIndex(name_)
            Dim m(0, 0) As Double
            m(0, 0) = CDbl(f)
            Math1(Index).m = 1
            Math1(Index).SetK(m)

            显示矩阵(m, 1, Index)
        End If
    End Sub

    ''' <summary>
    ''' 高斯法计算2重积分
    ''' </summary>
    ''' <param name="f">被积函数(可以为空)</param>
    ''' <param name="x">关于x积分</param>
    ''' <param name="x0">x积分【下】限(【下】限可以是符号x)</param>
    ''' <param name="x1">x积分【上】限(【上】限可以是符号x)</param>
    ''' <param name="y">关于y积分</param>
    ''' <param name="y0">y积分【下】限(【下】限可以是符号y)</param>
    ''' <param name="y1">y积分【上】限(【上】限可以是符号y)</param>
    ''' <param name="n">积分分割数</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GaussIntxy(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal x1 As String, _
                               ByVal y As String, ByVal y0 As String, ByVal y1 As String, ByVal n As String) As String
        '高斯法求二重积分

        If x = y Then Return ""

        If x <> "x" Then
            If y = "x" Then
                ' The limit pairs trade places, and the first name becomes the one renamed to y.
                y = x
                x = x0
                x0 = y0
                y0 = x
                x = x1
                x1 = y1
                y1 = x
            Else
                ' The inner y limits may depend on the outer variable, so its name is rewritten to
                ' x there and in f.
                y0 = RegReplace(y0, "\b" & x & "\b", "x")
                y1 = RegReplace(y1, "\b" & x & "\b", "x")
                f = RegReplace(f, "\b" & x & "\b", "x")
            End If
        End If
        ' A y argument with another name is rewritten to y in f and in the x limits, so the check
        ' below can find it there.
        If y <> "y" Then
            x0 = RegReplace(x0, "\b" & y & "\b", "y")
            x1 = RegReplace(x1, "\b" & y & "\b", "y")
            f = RegReplace(f, "\b" & y & "\b", "y")
        End If
        ' x is reused as scratch: both x limits are joined so that one search for the word y
        ' covers them.
        x = x0 & "," & x1
        ' The outer loop evaluates x0 and x1 once, so they cannot depend on y. When they mention
        ' y, the limit pairs trade places, y is renamed to x in the former x limits, and x and y
        ' trade names in f.
        If x <> RegReplace(x, "\by\b", "") Then
            ' The swap uses a single regex pass with an evaluator, because two renames in sequence
            ' would merge x and y into the same letter.
            f = Regex.Replace(f, "\b[xy]\b", Function(m) If(m.Value = "x", "y", "x"))
            x = x0
            x0 = y0
            y0 = RegReplace(x, "\by\b", "x")

            x = x1
            x1 = y1
            y1 = RegReplace(x, "\by\b", "x")
        End If

        ' x is reused again, now for the generated source. The two x passes are written out as two
        ' copies of one loop, and each y step evaluates f at both offsets, so no GoTo is needed.
        ' The y limits are evaluated per x sample and may use x, and f is evaluated 4n² times, 400
        ' for n = 10.
        x = "Public Function Main() As String"
        x &= vbCrLf & "Dim x, y, hx, hy, ret, rety, y0, y1, y_, y_1, x1, x0,f As Double"
        x &= vbCrLf & "Dim i, j As Integer"
        x &= vbCrLf & "ret = 0"
        x &= vbCrLf & "x1 = " & x1
        x &= vbCrLf & "x0 = " & x0
        x &= vbCrLf & "hx = (x1 - x0) / " & n
        x &= vbCrLf & "x = x0 + hx * 0.21132486540518"
        x &= vbCrLf & "For i = 1 To " & n
        x &= vbCrLf & "y0 = " & y0
        x &= vbCrLf & "y1 = " & y1
        x &= vbCrLf & "hy = (y1 - y0) / " & n
        x &= vbCrLf & "y_1 = y0 + hy * 0.21132486540518"
        x &= vbCrLf & "y_ = y0 + hy * 0.78867513459481"
        x &= vbCrLf & "rety = 0"
        x &= vbCrLf & "For j = 1 To " & n
        x &= vbCrLf & "y = y_"
        x &= vbCrLf & "rety += " & f
        x &= vbCrLf & "y = y_1"
        x &= vbCrLf & "rety += " & f
        x &= vbCrLf & "y_ += hy"
        x &= vbCrLf & "y_1 += hy"
        x &= vbCrLf & "Next"
        ' Each x sample's inner sum is scaled by its own hy/2, with no zero-width guard: a zero y
        ' range simply adds zero.
        x &= vbCrLf & "ret += rety * hy / 2"
        x &= vbCrLf & "x += hx"
        x &= vbCrLf & "Next"
        x &= vbCrLf & "x = x0 + hx * 0.78867513459481"
        x &= vbCrLf & "For i = 1 To " & n
        x &= vbCrLf & "y0 = " & y0
        x &= vbCrLf & "y1 = " & y1
        x &= vbCrLf & "hy = (y1 - y0) / " & n
        x &= vbCrLf & "y_1 = y0 + hy * 0.21132486540518"
        x &= vbCrLf & "y_ = y0 + hy * 0.78867513459481"
        x &= vbCrLf & "rety = 0"
        x &= vbCrLf & "For j = 1 To " & n
        x &= vbCrLf & "y = y_"
        x &= vbCrLf & "rety += " & f
        x &= vbCrLf & "y = y_1"
        x &= vbCrLf & "rety += " & f
        x &= vbCrLf & "y_ += hy"
        x &= vbCrLf & "y_1 += hy"
        x &= vbCrLf & "Next"
        x &= vbCrLf & "ret += rety * hy / 2"
        x &= vbCrLf & "x += hx"
        x &= vbCrLf & "Next"
        x &= vbCrLf & "ret *= hx / 2"
        x &= vbCrLf & "Return ret.ToString"
        x &= vbCrLf & "End Function"

        Return RunCode(x)
    End Function

    ''' <summary>
    ''' f and all four limits are resolved through the symbol table, so a stored expression can
    ''' serve as a limit; the names x and y and the count n pass as typed. The result is stored and
    ''' shown as a 1×1 matrix in Math1 at MathIndex(name_).
    ''' </summary>
    Public Sub GaussIntxy(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal x1 As String, _
                               ByVal y As String, ByVal y0 As String, ByVal y1 As String, _
                               ByVal n As String, ByVal name_ As String)

        Dim Index As Integer = GetSymIndex(f)
        If Index > -1 Then f = SymsMath(1, Index)

        Index = GetSymIndex(x1)
        If Index > -1 Then x1 = SymsMath(1, Index)
        Index = GetSymIndex(x0)
        If Index > -1 Then x0 = SymsMath(1, Index)
        Index = GetSymIndex(y1)
        If Index > -1 Then y1 = SymsMath(1, Index)
        Index = GetSymIndex(y0)
        If Index > -1 Then y0 = SymsMath(1, Index)

        f = GaussIntxy(f, x, x0, x1, y, y0, y1, n)
        If f = "" Then
            RichTextBox_math1.Text &= vbCrLf & "请检查表达式是否有误"
        Else
            Index = MathIndex(name_)
            Dim m1(0, 0) As Double
            m1(0, 0) = CDbl(f)
            Math1(Index).m = 1
            Math1(Index).SetK(m1)

            显示矩阵(m1, 1, Index)
        End If
    End Sub

End Class
