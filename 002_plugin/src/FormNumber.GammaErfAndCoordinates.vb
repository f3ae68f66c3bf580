' Applies special functions and distribution formulas to each element of the form's stored
' matrices, rotates coordinate matrices, and provides a few string-number helpers and menu
' handlers. The matrix routines share one flow. Each argument is looked up with GetMathIndex; a
' hit is read from Math1 (its row count from .m and its values through GetK), and a miss is parsed
' as a 1×1 scalar. Each element is then transformed, and the result is written to the Math1 slot
' that MathIndex returns for the output name, setting m before SetK and then calling 显示矩阵. On bad
' input, a message is appended to RichTextBox_math1 and the sub exits before anything is stored.
Imports System.Text.RegularExpressions

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Result dimensions always match the input f, and a scalar input gives a 1×1 result. The shape
    ''' parameter a is read only from a_, so the order of steps is: resolve f, parse a_, validate
    ''' per Type_, transform, then store.
    ''' </summary>
    Private Sub GammaOrErf(ByVal f As String, ByVal a_ As String, ByVal name_ As String, ByVal Type_ As Short)
        'type=1 表示后面是1和2种Gamma函数,type=2 表示参数 =2的Gamma函数,type=3 表示 t分布函数,type=4表示 x^2分布函数
        Dim i, j, k, n As Integer
        Dim x As Double
        Dim a As Double
        Dim m1(0, 0) As Double
        ' k ends as the last row index and j as the last column index, both zero-based, so the
        ' loops below cover every element.
        i = GetMathIndex(f)
        If i = -1 Then
            Try
                m1(0, 0) = CDbl(f)
            Catch ex As Exception
                RichTextBox_math1.Text &= vbCrLf & "无法识别的数据或者矩阵:" & f
                Exit Sub
            End Try
            k = 0
            j = 0
        Else
            k = Math1(i).m
            Math1(i).GetK(m1)
            ' Columns come from the total element count divided by rows; for a 3×4 matrix, 12 \ 3
            ' - 1 = 3, and k then drops from 3 to 2.
            j = m1.Length \ k - 1
            k -= 1
        End If
        ' When a_ is Nothing, a stays 0, so types 1, 3 and 4 reject the call; type 2 never reads
        ' a.
        If a_ IsNot Nothing Then
            Try
                a = CDbl(a_)
            Catch ex As Exception
                RichTextBox_math1.Text &= vbCrLf & "无法识别的数据:" & a_
                Exit Sub
            End Try
        End If

        If Type_ = 1 Then
            If a <= 0 Then
                RichTextBox_math1.Text &= vbCrLf & "不完全伽马函数的第一个参数必须大于0:" & a_
                Exit Sub
            End If
            For i = 0 To k
                For n = 0 To j
                    m1(i, n) = Module_Math_CopyCode.Gamma(a, m1(i, n))
                Next
            Next
        ElseIf Type_ = 2 Then
            For i = 0 To k
                For n = 0 To j
                    ' In VB, 1 / 2 is floating division and gives 0.5, not 0. Each element is
                    ' multiplied by its absolute value, so Gamma's odd extension keeps erf odd.
                    m1(i, n) = Module_Math_CopyCode.Gamma(1 / 2, m1(i, n) * Math.Abs(m1(i, n)))
                Next
            Next
        ElseIf Type_ = 3 Then
            ' CInt rounds to the nearest integer, with halves going to the even one, before
            ' halving; an input of 5.5 becomes 6 and then a = 3, and x restores the whole count,
            ' 6.
            a = CInt(a) / 2
            If a <= 0 Then
                RichTextBox_math1.Text &= vbCrLf & "t分布里的n必须大于0:" & a_
                Exit Sub
            End If
            x = a + a
            For i = 0 To k
                For n = 0 To j
                    ' With x = 4 and an element t = 2, this gives 4 / (4 + 4) = 0.5, and the
                    ' element then becomes 1 - Beta2(2, 0.5, 0.5). The element slot holds the
                    ' intermediate value between the two lines.
                    m1(i, n) = x / (x + m1(i, n) * m1(i, n))
                    m1(i, n) = 1 - Beta2(a, 1 / 2, m1(i, n))
                Next
            Next
        ElseIf Type_ = 4 Then
            ' The rounded count is halved for the shape, and each element is halved for the second
            ' argument, so n = 4 and element 3 call Gamma(2, 1.5).
            a = CInt(a) / 2
            If a <= 0 Then
                RichTextBox_math1.Text &= vbCrLf & "第二个参数必须大于0:" & a_
                Exit Sub
            End If
            For i = 0 To k
                For n = 0 To j
                    m1(i, n) = Module_Math_CopyCode.Gamma(a, m1(i, n) / 2)
                Next
            Next
        End If

        ' k is turned back into a row count for .m, which must be set before SetK stores the
        ' array.
        i = MathIndex(name_)
        k += 1
        Math1(i).m = k
        Math1(i).SetK(m1)
        显示矩阵(m1, k, i)
    End Sub

    ''' <summary>
    ''' a_ and b_ must be plain numbers, while x_ may name a stored matrix or be a scalar; the
    ''' result keeps x_'s shape and goes to name_. In type 3, a acts as the location and b as the
    ''' scale.
    ''' </summary>
    Private Sub Beta(ByVal a_ As String, ByVal b_ As String, ByVal x_ As String, ByVal name_ As String, ByVal IsType_ As Short)
        'IsType=1 表示前面有2个数变量,IsType=2 = F统计量,3 = 拉普拉斯分布
        Dim a, b As Double
        Dim n As Integer
        Dim m1(0, 0) As Double
        Dim m, i As Integer
        Try
            a = CDbl(a_)
        Catch ex As Exception
            RichTextBox_math1.Text &= vbCrLf & "错误的数字变量:" & a_
            Exit Sub
        End Try

        Try
            b = CDbl(b_)
        Catch ex As Exception
            RichTextBox_math1.Text &= vbCrLf & "错误的数字变量:" & b_
            Exit Sub
        End Try

        i = GetMathIndex(x_) : Dim k, l As Integer
        If i = -1 Then
            Try
                m1(0, 0) = CDbl(x_)
            Catch ex As Exception
                RichTextBox_math1.Text &= vbCrLf & "无法识别的数字或者矩阵变量:" & x_
                Exit Sub
            End Try
            k = 0
            l = 0
        Else
            k = Math1(i).m
            Math1(i).GetK(m1)
            l = m1.Length \ k - 1
            k -= 1
        End If

        If IsType_ = 1 Then
            If a < 0 Or b < 0 Then
                RichTextBox_math1.Text &= vbCrLf & "前2个参数的值不能小于0"
                Exit Sub
            End If
            For m = 0 To k
                For n = 0 To l
                    m1(m, n) = Beta2(a, b, m1(m, n))
                Next
            Next
        ElseIf IsType_ = 2 Then
            If a < 0 Or b < 0 Then
                RichTextBox_math1.Text &= vbCrLf & "前2个参数的值不能小于0"
                Exit Sub
            End If
            ' Both counts are rounded before use, so 2.4 and 4.6 become 2 and 5.
            a = CInt(a)
            b = CInt(b)
            Dim m0, m1_ As Double
            m0 = a / 2
            m1_ = b / 2
            For m = 0 To k
                For n = 0 To l
                    ' Each element is mapped to b / (b + a·x) and passed to Beta2 with the shapes
                    ' swapped (b/2 first). For a = 2, b = 4 and x = 1, this gives 4/6 ≈ 0.667 and
                    ' then Beta2(2, 1, 0.667).
                    m1(m, n) = b / (b + a * m1(m, n))
                    m1(m, n) = Beta2(m1_, m0, m1(m, n))
                Next
            Next
        ElseIf IsType_ = 3 Then
            If b <= 0 Then
                RichTextBox_math1.Text &= vbCrLf & "尺度参数必须大于0::" & b_
                Exit Sub
            End If
            ' Each element is shifted by a and scaled by b. Below the location, the result is
            ' exp(d)/2; otherwise it is 1 - exp(-d)/2. With a = 0 and b = 1, x = 0 gives 0.5 and x
            ' = -1 gives about 0.184.
            For m = 0 To k
                For n = 0 To l
                    m1(m, n) -= a
                    If m1(m, n) < 0 Then
                        m1(m, n) /= b
                        m1(m, n) = (Math.Exp(m1(m, n)) / 2)
                    Else
                        m1(m, n) /= b
                        m1(m, n) = (Math.Exp(-1 * m1(m, n)) / 2)
                        m1(m, n) = (1 - m1(m, n))
                    End If
                Next
            Next
        End If
        k += 1
        i = MathIndex(name_)
        Math1(i).m = k
        Math1(i).SetK(m1)
        显示矩阵(m1, k, i)
    End Sub

    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
        窗口置前ToolStripMenuItem_Click(sender, e)
    End Sub

    'str1表示字符串,IsType表示:1=sin 2=cos,3=tan
    Private Function Big_Sin_Cos_Tan(ByVal str1 As String, ByVal IsType_ As Short) As String
        ' Returns "" on any malformed input: a lone "-", a leading or trailing point, or any
        ' non-digit characters. Otherwise it returns the sine, cosine or tangent as a Double
        ' string.
        Dim re1 As New Regex("\d+")
        Dim fs1 As String
        Dim s1 As Integer
        Dim fs2 As String
        Dim dps As Double
        Dim IsMinus As Boolean
        ' Cosine is even, so for type 2 the sign is dropped; for sine and tangent the sign is
        ' carried into the big-number product.
        If str1.StartsWith("-") Then
            If IsType_ <> 2 Then
                IsMinus = True
            Else
                IsMinus = False
            End If
            If str1.Length = 1 Then Return ""
            str1 = Mid(str1, 2, str1.Length - 1)
        Else
            IsMinus = False
        End If
        '如果小数点在第一个字符就返回错误
        s1 = str1.IndexOf(".")
        ' An empty string also returns here, because IndexOf gives -1, which equals Length - 1.
        If s1 = 0 Or s1 = str1.Length - 1 Then Return ""
        If s1 > 0 Then
            ' IndexOf is zero-based and Mid is one-based, so s1 + 2 starts just after the point.
            fs2 = Mid(str1, s1 + 2, str1.Length - s1 - 1)
            str1 = Mid(str1, 1, s1)
        Else
            fs2 = "0"
        End If
        If (Not re1.IsMatch(str1)) Or (Not re1.IsMatch(fs2)) Then Return ""
        ' Each part must be matched in full by \d+, so "12a" is rejected even though it contains
        ' digits.
        If re1.Match(str1).Value <> str1 Or re1.Match(fs2).Value <> fs2 Then Return ""
        fs1 = "628318530717958647692528676655900576839433880"
        ' The fraction is padded or truncated to exactly 44 digits, so str1 & fs2 is the input
        ' scaled by 10^44. "1.5" becomes "15" followed by 43 zeros.
        s1 = 44 - fs2.Length
        If s1 > 0 Then
            fs2 &= StrDup(s1, "0")
        ElseIf s1 < 0 Then
            fs2 = Mid(fs2, 1, 44)
        End If
        '开始对小数部分进行乘方运算
        str1 &= fs2
        If IsMinus = True Then str1 = "-" & str1
        ' The scaled input and the 45-digit constant fs1 go to BigNumberRun in mode 7. Its result
        ' is expected to fit 45 digits, and anything longer is treated as an error below.
        fs2 = BigNumberRun(str1, fs1, 0, 7)
        s1 = 45 - fs2.Length
        If s1 > 0 Then
            fs2 = StrDup(s1, "0") & fs2
        ElseIf s1 < 0 Then
            MessageBox.Show("当你看到这个对话框时,表示程序运行期间出现了错误,请把你操作的表达式发给我看一下,以便修正!")
            Return ""
        End If
        ' The first of the 45 digits is read as the integer part and the next 18 as the fraction,
        ' which keeps the Double parse within its precision.
        str1 = Mid(fs2, 1, 1)
        fs1 = Mid(fs2, 2, 18)
        str1 = str1 & "." & fs1
        dps = CDbl(str1)
        If IsType_ = 1 Then
            dps = Math.Sin(dps)
        ElseIf IsType_ = 2 Then
            dps = Math.Cos(dps)
        Else
            dps = Math.Tan(dps)
        End If
        Return dps.ToString
    End Function


    ''' <summary>
    ''' Sums the decimal digits over and over until one character is left; "987" gives 24 and then
    ''' "6". Any character CInt can't read gives "". A single-character string is returned as it is,
    ''' without being checked.
    ''' </summary>
    Private Function NumberRoot(ByVal str As String) As String
        Dim i As Integer = str.Length
        Dim k As Integer = 0
        Try
            While i > 1
                While i > 0
                    k += CInt(Mid(str, i, 1))
                    i -= 1
                End While
                str = k.ToString : i = str.Length : k = 0
            End While
            Return str
        Catch ex As Exception
            Return ""
        End Try
    End Function

    '生成指定数量的随机数
    Private Function BgRand(ByVal i As Integer) As String
        If i < 1 Then Return ""
        ' The seed is the tick count, so two calls within the same tick produce the same digits.
        Dim random1 As New Random(My.Computer.Clock.TickCount)
        Dim yc As String
        Dim j As Integer
        j = i : yc = ""
        i = 0
        ' Whole Random.Next values are appended until there are at least i characters, and the
        ' excess is then cut off, so the result has exactly i digits.
        While i < j
            yc &= random1.Next.ToString
            i = yc.Length
        End While
        yc = Mid(yc, 1, j)
        Return yc
    End Function

    ''' <summary>
    ''' At least two of x, y and z must be given. Each may be a stored matrix name, "e", "pi" or a
    ''' number. Rotated results are stored under name_ followed by "x", "y" or "z", and only for the
    ''' coordinates that were given.
    ''' </summary>
    Private Sub CoorTransf(ByVal x As String, ByVal y As String, ByVal z As String, ByVal xy As String, ByVal yz As String, ByVal zx As String, ByVal name_ As String)
        '坐标转换
        Dim j, m, n As Integer
        Dim xj, yj, zj, tmp As Double
        Dim m_x(0, 0) As Double, m1 As Integer
        Dim m_y(0, 0) As Double, m2 As Integer
        Dim m_z(0, 0) As Double, m3 As Integer
        '判断
        If x = "" Then
            ' Without x, both y and z are needed; with x, one of them is enough.
            If y = "" Or z = "" Then
                RichTextBox_math1.Text &= vbCrLf & "缺少坐标数据"
                Exit Sub
            End If
        Else
            If y = "" And z = "" Then
                RichTextBox_math1.Text &= vbCrLf & "缺少坐标数据"
                Exit Sub
            End If
        End If

        ' An empty angle means 0 and leaves that plane unrotated; a non-empty string that isn't a
        ' number aborts the call.
        Try
            xj = CDbl(xy)
        Catch ex As Exception
            If xy <> "" Then
                RichTextBox_math1.Text &= vbCrLf & "无法识别的变量:" & xy
                Exit Sub
            Else
                xj = 0
            End If
        End Try

        Try
            yj = CDbl(yz)
        Catch ex As Exception
            If yz <> "" Then
                RichTextBox_math1.Text &= vbCrLf & "无法识别的变量:" & yz
                Exit Sub
            Else
                yj = 0
            End If
        End Try

        Try
            zj = CDbl(zx)
        Catch ex As Exception
            If zx <> "" Then
                RichTextBox_math1.Text &= vbCrLf & "无法识别的变量:" & zx
                Exit Sub
            Else
                zj = 0
            End If
        End Try

        If x <> "" Then
            m = GetMathIndex(x)
            ' A scalar counts as one row, which lets it pair with another 1×1 coordinate in the
            ' dimension checks.
            If m = -1 Then
                If x = "e" Then
                    m_x(0, 0) = Math.E
                ElseIf x = "pi" Then
                    m_x(0, 0) = Math.PI
                Else
                    Try
                        m_x(0, 0) = CDbl(x)
                    Catch ex As Exception
                        RichTextBox_math1.Text &= vbCrLf & "无法识别的变量:" & x
                        Exit Sub
                    End Try
                End If
                m1 = 1
            Else
                m1 = Math1(m).m
                Math1(m).GetK(m_x)
            End If
        End If

        If y <> "" Then
            m = GetMathIndex(y)
            If m = -1 Then
                If y = "e" Then
                    m_y(0, 0) = Math.E
                ElseIf y = "pi" Then
                    m_y(0, 0) = Math.PI
                Else
                    Try
                        m_y(0, 0) = CDbl(y)
                    Catch ex As Exception
                        RichTextBox_math1.Text &= vbCrLf & "无法识别的变量:" & y
                        Exit Sub
                    End Try
                End If
                m2 = 1
            Else
                m2 = Math1(m).m
                Math1(m).GetK(m_y)
            End If
        End If

        If z <> "" Then
            m = GetMathIndex(z)
            If m = -1 Then
                If z = "e" Then
                    m_z(0, 0) = Math.E
                ElseIf z = "pi" Then
                    m_z(0, 0) = Math.PI
                Else
                    Try
                        m_z(0, 0) = CDbl(z)
                    Catch ex As Exception
                        RichTextBox_math1.Text &= vbCrLf & "无法识别的变量:" & z
                        Exit Sub
                    End Try
                End If
                m3 = 1
            Else
                m3 = Math1(m).m
                Math1(m).GetK(m_z)
            End If
        End If
        ' Each angle is in radians, as Sin and Cos take it.
        ' m1, m2 and m3 stay 0 for an omitted coordinate, and 0 marks it as absent below. The
        ' rotations run in the order xy, xz, yz. Each one uses the values already rotated by the
        ' previous one, so changing the order changes the result.
        If m1 > 0 Then
            If m2 > 0 Then
                ' Both the row count and the element count must match, so a 2×3 matrix can't pair
                ' with a 3×2 one.
                If Not (m2 = m1 And m_x.Length = m_y.Length) Then
                    RichTextBox_math1.Text &= vbCrLf & "x,y坐标矩阵维数不对应:" & x & "、" & y
                    Exit Sub
                End If
                '处理x,y坐标
                Dim sn_r, cs_r As Double
                sn_r = Math.Sin(xj)
                cs_r = Math.Cos(xj)
                j = m_x.Length \ m1 - 1
                For m = 0 To m1 - 1
                    For n = 0 To j
                        ' With an angle of π/2, sine is 1 and cosine is about 0, so the point (1,
                        ' 0) becomes (0, -1); tmp holds the new x until y has been computed from
                        ' the old x.
                        tmp = (cs_r * m_x(m, n) + sn_r * m_y(m, n))
                        m_y(m, n) = (cs_r * m_y(m, n) - sn_r * m_x(m, n))
                        m_x(m, n) = tmp
                    Next
                Next
            End If
            If m3 > 0 Then
                If Not (m3 = m1 And m_x.Length = m_z.Length) Then
                    RichTextBox_math1.Text &= vbCrLf & "x,z坐标矩阵维数不对应:" & x & "、" & z
                    Exit Sub
                End If
                '处理x,z坐标
                Dim sn_r, cs_r As Double
                sn_r = Math.Sin(zj)
                cs_r = Math.Cos(zj)
                j = m_x.Length \ m1 - 1
                For m = 0 To m1 - 1
                    For n = 0 To j
                        ' This pass uses the angle from zx and reads x as already turned by the xy
                        ' pass.
                        tmp = (cs_r * m_z(m, n) + sn_r * m_x(m, n))
                        m_x(m, n) = (cs_r * m_x(m, n) - sn_r * m_z(m, n))
                        m_z(m, n) = tmp
                    Next
                Next
            End If
        End If
        If m2 > 0 And m3 > 0 Then
            If Not (m_y.Length = m_z.Length And m2 = m3) Then
                RichTextBox_math1.Text &= vbCrLf & "y,z坐标矩阵维数不对应:" & y & "、" & z
                Exit Sub
            End If
            Dim sn_r, cs_r As Double
            sn_r = Math.Sin(yj)
            cs_r = Math.Cos(yj)
            j = m_y.Length \ m2 - 1
            For m = 0 To m2 - 1
                For n = 0 To j
                    ' This pass uses the angle from yz on y and z, both possibly already rotated
                    ' by the earlier passes.
                    tmp = (cs_r * m_y(m, n) + sn_r * m_z(m, n))
                    m_z(m, n) = (cs_r * m_z(m, n) - sn_r * m_y(m, n))
                    m_y(m, n) = tmp
                Next
            Next
        End If

        ' Nothing is stored until every dimension check has passed, so a mismatch leaves no
        ' partial results.
        If m1 > 0 Then
            m = MathIndex(name_ & "x")
            Math1(m).m = m1
            Math1(m).SetK(m_x)
            显示矩阵(m_x, m1, m)
        End If

        If m2 > 0 Then
            m = MathIndex(name_ & "y")
            Math1(m).m = m2
            Math1(m).SetK(m_y)
            显示矩阵(m_y, m2, m)
        End If

        If m3 > 0 Then
            m = MathIndex(name_ & "z")
            Math1(m).m = m3
            Math1(m).SetK(m_z)
            显示矩阵(m_z, m3, m)
        End If

    End Sub

    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        ' Shows the number of characters currently selected in RichTextBox_math1.
        MessageBox.Show(RichTextBox_math1.SelectionLength.ToString, "选区文本长度", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub ContextMenuStrip11_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip11.Opening
        Dim file As String
        ' Counts only the top-level files in the help folder next to the executable. A missing
        ' folder disables ToolStripMenuItem10 and puts a missing-file notice in its tooltip.
        file = Application.ExecutablePath
        file = My.Computer.FileSystem.GetFileInfo(file).DirectoryName & "\Calculator_Data\矩阵运算"
        If My.Computer.FileSystem.DirectoryExists(file) Then
            file = My.Computer.FileSystem.GetFiles(file).Count.ToString
            file = "目前有 " & file & " 个函数的帮助信息."
            ToolStripMenuItem10.Enabled = True
        Else
            file = "帮助文件丢失!"
            ToolStripMenuItem10.Enabled = False
        End If
        ToolStripMenuItem10.ToolTipText = file
    End Sub


End Class
