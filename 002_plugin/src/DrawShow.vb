' Plots curves from pairs of Matrix objects on the form's picture box and lets the user read
' values off the plot with a movable crosshair. On load, three x matrices with a y array of
' another length go through Draw3D_ to an oblique 3D wireframe; otherwise each x(k) is paired with
' y(k), and StartDraw draws all pairs in one shared pixel frame in the style held in TypeDraw.
' StartDraw leaves the data minima and ranges in the Min_/Max_ fields, and Drawp later uses them
' to turn a crosshair pixel back into data values. The crosshair is drawn on a copy of bit_all, so
' the plot under it stays unmarked, and bit is the image Button2 saves.
Imports System.Drawing

Public Class DrawShow
    ''' <summary>
    ''' Last full plot bitmap and the one Button2 saves; the crosshair is only ever drawn on copies,
    ''' so it never appears in this image.
    ''' </summary>
    Dim bit As Bitmap
    Public x As Matrix()    'x 值
    Public y As Matrix()    'y 值
    Public xyName As String() '曲线名称(符号函数作图时给出)
    ''' <summary>
    ''' Style used by StartDraw: 1 cardinal curve, 2 Bezier, 3 connected segments, 4 closed polygon;
    ''' 5 draws nothing.
    ''' </summary>
    Dim TypeDraw As Short   '绘制图形代号
    ''' <summary>
    ''' Crosshair background: the plot without the crosshair, copied afresh by each Drawp call;
    ''' Nothing while the crosshair is off.
    ''' </summary>
    Dim bit_all As Image    '用于存储只含所画线的图片
    ''' <summary>
    ''' Crosshair position in picture-box pixels, X then Y.
    ''' </summary>
    Dim NowP(1) As Integer
    ''' <summary>
    ''' Data bounds over every x/y pair, filled by StartDraw and read by Drawp.
    ''' </summary>
    Dim Max_x, Max_y As Double  '最大值 
    Dim Min_x, Min_y As Double  '最小值

#Region "绘制3D图像 中间参数theta用于计算旋转角度 m(所用数组的行数)"

    ''' <summary>
    ''' Normalises the three grids, projects them obliquely, rescales the projected x and z to fill
    ''' the picture box, then draws a curve along every column and every row. m is the row count and
    ''' n comes from x.Length \ m - 1, so all three arrays must share one shape. The arrays are
    ''' changed in place, and the local Max_/Min_ variables shadow the fields, so the fields keep
    ''' their old values.
    ''' </summary>
    Private Sub Draw3D(ByVal x As Double(,), ByVal y As Double(,), ByVal z As Double(,), ByVal theta As Double, ByVal m As Integer)
        '绘制图片
        Dim graphic As Graphics
        Dim i, j As Integer
        ' Starting both bounds at the first element lets each ElseIf test the minimum only when
        ' the value is not a new maximum.
        Dim Max_x As Double = x(0, 0), Max_y As Double = y(0, 0), Max_z As Double = z(0, 0)
        Dim Min_x As Double = Max_x, Min_y As Double = Max_y, Min_z As Double = Max_z
        Dim n As Integer = x.Length \ m - 1
        m -= 1
        For i = 0 To m
            For j = 0 To n
                If Max_x < x(i, j) Then      '求最大数和最小数
                    Max_x = x(i, j)
                ElseIf Min_x > x(i, j) Then
                    Min_x = x(i, j)
                End If

                If Max_y < y(i, j) Then
                    Max_y = y(i, j)
                ElseIf Min_y > y(i, j) Then
                    Min_y = y(i, j)
                End If

                If Max_z < z(i, j) Then
                    Max_z = z(i, j)
                ElseIf Min_z > z(i, j) Then
                    Min_z = z(i, j)
                End If
            Next
        Next

        Max_x -= Min_x                           '差值
        Max_y -= Min_y
        Max_z -= Min_z

        ' Ranges become pixel-per-unit factors; y uses the full width, so after scaling it spans 0
        ' to Width.
        Max_x = (PictureBox1.Width - 10) / Max_x  '系数
        Max_y = (PictureBox1.Width) / Max_y
        Max_z = (PictureBox1.Height - 10) / Max_z

        '坐标调用
        For i = 0 To m
            For j = 0 To n
                x(i, j) -= Min_x
                x(i, j) *= Max_x
                y(i, j) -= Min_y
                y(i, j) *= Max_y
                z(i, j) -= Min_z
                z(i, j) *= Max_z
                ' Oblique projection: a point further along y moves left in x and up in z, e.g. a
                ' scaled y of 50 shifts the point 50 pixels left and 50 up once z is flipped
                ' below.
                x(i, j) -= y(i, j)
                z(i, j) += y(i, j)
            Next
        Next

        ' The projection widened the extents, so the bounds of x and z are searched again before
        ' the final fit.
        Max_x = x(0, 0)        '最小值
        Min_x = Max_x
        Max_z = z(0, 0)        '最小值
        Min_z = Max_z

        For i = 0 To m
            For j = 0 To n
                If Max_x < x(i, j) Then         '求最大数和最小数
                    Max_x = x(i, j)
                ElseIf Min_x > x(i, j) Then
                    Min_x = x(i, j)
                End If

                If Max_z < z(i, j) Then
                    Max_z = z(i, j)
                ElseIf Min_z > z(i, j) Then
                    Min_z = z(i, j)
                End If
            Next
        Next

        Max_x -= Min_x
        Max_z -= Min_z

        ' Final fit leaves 10 pixels at the left and top and 20 at the right and bottom, e.g. a
        ' width of 330 maps x onto 10 to 310.
        Max_x = (PictureBox1.Width - 30) / Max_x '调整系数
        Max_z = (PictureBox1.Height - 30) / Max_z

        For i = 0 To m
            For j = 0 To n
                x(i, j) -= Min_x
                x(i, j) *= Max_x
                x(i, j) += 10
                z(i, j) -= Min_z
                z(i, j) *= Max_z
                z(i, j) += 10

                ' Flipped so that larger z is drawn higher, since screen Y grows downward.
                z(i, j) = PictureBox1.Height - z(i, j)
            Next
        Next
        ' v first holds one point per row (m+1 after the decrement) for the column curves; ReDim
        ' v(n) later resizes it to one point per column for the row curves.
        Dim v(m) As Point
        bit = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        graphic = Graphics.FromImage(bit)
        For i = 0 To n
            For j = 0 To m
                v(j).X = x(j, i)
                v(j).Y = z(j, i)
            Next   '来确定这些点的值
            graphic.DrawCurve(Pens.DarkGreen, v)
        Next
        ReDim v(n)   '来确定这些点的值
        For i = 0 To m
            For j = 0 To n   '画线
                v(j).X = x(i, j)
                v(j).Y = z(i, j)
            Next
            graphic.DrawCurve(Pens.DarkGreen, v)
        Next

        ' Axis marker at x 200 and half the height: z 100 pixels up, x 100 right, y 50 left and 60
        ' down, each with a two-stroke arrow head; it shows directions only, not the data origin.
        i = 200     '坐标参照
        j = PictureBox1.Height / 2
        n = j - 100
        graphic.DrawLine(Pens.Red, i, j, i, n)           'z
        graphic.DrawLine(Pens.Red, i, n, i - 3, n + 5)
        graphic.DrawLine(Pens.Red, i, n, i + 3, n + 5)
        graphic.DrawString("z", New Font("宋体", 10), Brushes.Red, i + 3, n)

        m = i + 100                                      'x
        graphic.DrawLine(Pens.Red, i, j, m, j)
        graphic.DrawLine(Pens.Red, m - 5, j + 3, m, j)
        graphic.DrawLine(Pens.Red, m - 5, j - 3, m, j)
        graphic.DrawString("x", New Font("宋体", 10), Brushes.Red, m - 3, j + 2)

        m = i - 50                                       'y
        n = j + 60
        graphic.DrawLine(Pens.Red, i, j, m, n)
        graphic.DrawLine(Pens.Red, m + 6, n - 3, m, n)
        graphic.DrawLine(Pens.Red, m + 2, n - 7, m, n)
        graphic.DrawString("y", New Font("宋体", 10), Brushes.Red, m - 10, n - 9)

        PictureBox1.Image = bit
    End Sub

#End Region
#Region "三位图绘制的处理"
    ''' <summary>
    ''' Takes the three x matrices as the x, y and z grids; the y array is not read here. 45 is
    ''' passed as theta and x(0).m as the row count.
    ''' </summary>
    Private Sub Draw3D_()
        Dim x_(0, 0), y_(0, 0), z_(0, 0) As Double
        If x(0).m <> x(1).m Or x(0).m <> x(2).m Then Dispose()
        x(0).GetK(x_)
        x(1).GetK(y_)
        x(2).GetK(z_)
        Draw3D(x_, y_, z_, 45, x(0).m)
    End Sub
#End Region
#Region "二维线图绘制"
    Private Sub DrawShow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Three x matrices with a y array of any other length select the 3D view; otherwise the 2D
        ' plot starts in style 1.
        If (x.Length = 3 And y.Length <> 3) Then
            Draw3D_()
            Exit Sub
        End If
        If x.Length <> y.Length Then Dispose()
        ' Any exception while drawing closes the form.
        Try
            TypeDraw = 1
            StartDraw()
        Catch ex As Exception
            Me.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Works in two passes: first the bounds over every x(k)/y(k) pair, so all curves share one
    ''' frame, then each pair is mapped to pixels and drawn. Points are collected row by row into
    ''' Mp_, so a matrix with several rows becomes one connected path. A 20-pixel margin is kept on
    ''' every side: x runs from 20 to Width-20, and y from Height-20 at the minimum up to 20 at the
    ''' maximum.
    ''' </summary>
    Private Sub StartDraw()
        Dim g As Graphics           '图片
        Dim H, L, i, j, u, v As Integer        'H 行，L 列， u总个数，v图片显示高度
        Dim Mp_() As Point          '每个点点数据
        Dim x_(0, 0) As Double      'x 值
        Dim y_(0, 0) As Double      'y 值
        Dim p_ As Integer           '列表 点坐标
        Dim withh As Integer        '图片显示大小

        x(0).GetK(x_)               '获取信息
        y(0).GetK(y_)
        If x_.Length <> y_.Length And x(0).m <> y(0).m Then Dispose()
        Max_x = x_(0, 0)
        Min_x = Max_x

        Min_y = y_(0, 0)
        Max_y = Min_y
        H = x(0).m                  '行
        ' Last column index, from the element count divided by the row count; H is then lowered to
        ' the last row index.
        L = x_.Length \ H - 1
        H -= 1
        For j = 0 To H               '获取最大值 最小值
            For i = 0 To L
                If Max_x < x_(j, i) Then        '求最大数和最小数
                    Max_x = x_(j, i)
                ElseIf Min_x > x_(j, i) Then
                    Min_x = x_(j, i)
                End If

                If Max_y < y_(j, i) Then        '求最大数和最小数
                    Max_y = y_(j, i)
                ElseIf Min_y > y_(j, i) Then
                    Min_y = y_(j, i)
                End If
            Next
        Next

        ' Pair 0 was scanned above, so this walks pairs Length-1 down to 1.
        u = x.Length
        While u > 1         '其余各组（第0组上面已求过）
            u -= 1
            x(u).GetK(x_)   '获取信息
            y(u).GetK(y_)
            If x_.Length <> y_.Length And x(u).m <> y(u).m Then Dispose()
            H = x(u).m      '行
            L = x_.Length \ H - 1
            H -= 1
            For j = 0 To H '获取最大值 最小值
                For i = 0 To L
                    If Max_x < x_(j, i) Then            '求最大数和最小数
                        Max_x = x_(j, i)
                    ElseIf Min_x > x_(j, i) Then
                        Min_x = x_(j, i)
                    End If

                    If Max_y < y_(j, i) Then            '求最大数和最小数
                        Max_y = y_(j, i)
                    ElseIf Min_y > y_(j, i) Then
                        Min_y = y_(j, i)
                    End If
                Next
            Next

        End While
        bit = Nothing       '回收H内存
        bit = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        g = Graphics.FromImage(bit)
        withh = PictureBox1.Width - 40
        v = PictureBox1.Height - 40     '减少回收
        ' From here on Max_x and Max_y hold the ranges, not the maxima. Drawp depends on this when
        ' it turns a pixel back into a value. A zero range (all values equal) is taken as 1.
        Max_x -= Min_x
        Max_y -= Min_y
        If Max_x = 0 Then Max_x = 1
        If Max_y = 0 Then Max_y = 1

        u = x.Length        '获取总个数
        ReDim Mp_(0)
        ' Pixel position of the data origin (0,0), where the blue axes cross. E.g. Min_x = -2,
        ' range 4 and withh 400 give 2/4*400+20 = 220; data that does not span zero puts the axes
        ' in the margin or off the picture.
        x_(0, 0) = -Min_x
        x_(0, 0) = x_(0, 0) / Max_x * withh + 20                      '将数据放缩小图片范围上
        y_(0, 0) = -Min_y
        y_(0, 0) = 20 + (1 - y_(0, 0) / Max_y) * v
        H = x_(0, 0)
        L = y_(0, 0)
        g.DrawLine(Pens.Blue, 0, L, PictureBox1.Width, L)      '绘制X轴线
        g.DrawLine(Pens.Blue, H, 0, H, PictureBox1.Height)     '绘制Y轴线

        While u > 0
            u -= 1
            x(u).GetK(x_)   '获取信息
            y(u).GetK(y_)
            L = y(u).m      '行
            H = x_.Length \ L - 1
            L -= 1
            ' Sized to every element of x_, so each pair's points form one array.
            ReDim Mp_(x_.Length - 1)
            p_ = 0
            For i = 0 To L  '设置点上坐标
                For j = 0 To H
                    x_(i, j) -= Min_x                      '平移
                    y_(i, j) -= Min_y
                    x_(i, j) = x_(i, j) / Max_x * withh + 20  'x缩小
                    ' Y is inverted: Min_y lands at 20+v, i.e. Height-20, and Min_y plus the range
                    ' lands at 20.
                    y_(i, j) = 20 + (1 - y_(i, j) / Max_y) * v   'Y缩小
                    Mp_(p_).X = x_(i, j)
                    Mp_(p_).Y = y_(i, j)
                    p_ += 1
                Next
            Next   '来确定这些点的值
            If TypeDraw = 1 Then
                g.DrawCurve(Pens.Red, Mp_)  '曲线
            ElseIf TypeDraw = 2 Then
                ' DrawBeziers needs 3k+1 points, so the trailing points are cut off. For example,
                ' 9 points give (9-4) Mod 3 = 2, then i = 6, which keeps 7 points. Fewer than 4
                ' points are first made up to 4 by repeating the last one.
                If Mp_.Length < 4 Then
                    i = Mp_.Length - 1
                    ReDim Preserve Mp_(3)
                    For j = i + 1 To 3 : Mp_(j) = Mp_(i) : Next
                End If
                i = (Mp_.Length - 4) Mod 3
                If i > 0 Then
                    i = Mp_.Length - i - 1
                    ReDim Preserve Mp_(i)
                End If
                g.DrawBeziers(Pens.Red, Mp_)  '贝塞尔曲线
            ElseIf TypeDraw = 3 Then
                g.DrawLines(Pens.Red, Mp_)  '线段
            ElseIf TypeDraw = 4 Then
                g.DrawPolygon(Pens.Red, Mp_)  '多段线
            ElseIf TypeDraw = 5 Then

            End If
        End While

        ' The window title follows the style; style 5 keeps the current title.
        If TypeDraw = 1 Then        '窗口标题
            Text = "曲线图形"
        ElseIf TypeDraw = 2 Then
            Text = "贝塞尔线图形"
        ElseIf TypeDraw = 3 Then
            Text = "线段图形"
        ElseIf TypeDraw = 4 Then
            Text = "多段线图形"
        ElseIf TypeDraw = 5 Then

        End If
        g.Dispose()
        ' The image replaced is released, unless the crosshair keeps it in bit_all.
        If PictureBox1.Image IsNot Nothing AndAlso PictureBox1.Image IsNot bit_all Then PictureBox1.Image.Dispose()
        PictureBox1.Image = bit     '确保图像第一时间显示于窗体上
    End Sub

    ''' <summary>
    ''' Redraws at the new size; if the crosshair is on, the new plot becomes its background and the
    ''' crosshair restarts at the centre. Any exception is swallowed.
    ''' </summary>
    Private Sub DrawShow_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        '重新绘制
        Try
            StartDraw()
            If CheckBox1.Checked = True Then
                NowP(0) = PictureBox1.Width \ 2
                NowP(1) = PictureBox1.Height \ 2
                bit_all = PictureBox1.Image
                ' Drawp(1) applies one left step of NumericUpDown1.Value, so the crosshair ends
                ' that many pixels left of the centre; the same holds for the double-click and
                ' checkbox paths.
                Drawp(1)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub PictureBox1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.DoubleClick
        If CheckBox1.Checked = True Then
            Dim p As Point
            ' The cursor position is converted from screen to picture-box coordinates.
            p = PictureBox1.PointToClient(Cursor.Position)
            NowP(0) = p.X
            NowP(1) = p.Y
            Drawp(1)
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        '开始执行
        If CheckBox1.Checked = True Then
            Dim bitt As Bitmap
            ' The copy is taken before the shown image is disposed, because the copy becomes both
            ' the crosshair background and bit.
            bitt = New Bitmap(PictureBox1.Image)
            PictureBox1.Image.Dispose()      '避免重负
            bit_all = bitt                  '先赋值引用不会增加内存，再PictureBox1.Image = bit_all 不在增加内存
            bit = bitt                      'the image disposed above was bit, so the save takes the copy
            PictureBox1.Image = bitt
            NowP(0) = PictureBox1.Width \ 2
            NowP(1) = PictureBox1.Height \ 2
            Drawp(1)
        Else
            ' Turning the crosshair off shows the plain plot again and drops the background
            ' reference.
            PictureBox1.Image = bit_all
            bit_all = Nothing
        End If
    End Sub

    Private Sub Button_right_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_right.Click
        Drawp(2)
    End Sub


    ''' <summary>
    ''' Type_ 1 to 4 moves the crosshair left, right, up or down by NumericUpDown1.Value pixels, and
    ''' any other value also moves it down. A move outside 1..Width or 1..Height is refused with a
    ''' message, and NowP stays unchanged. The crosshair is drawn on a fresh copy of bit_all, then
    ''' the pixel is mapped back to data values by inverting StartDraw's scaling.
    ''' </summary>
    Private Sub Drawp(ByVal Type_ As Short) '绘制测绘线
        If CheckBox1.Checked = False Then
            MessageBox.Show("请先选中[显示绘制线]再来执行次操作", "出错咧", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Dim gr As Graphics
        Dim p(1) As Integer
        Dim p_(1) As Double
        Dim bit__ As Bitmap '绘制图片
        p(0) = NowP(0)
        p(1) = NowP(1)
        Select Case Type_
            Case 1
                p(0) = NowP(0) - NumericUpDown1.Value
            Case 2
                p(0) = NowP(0) + NumericUpDown1.Value
            Case 3
                p(1) = NowP(1) - NumericUpDown1.Value
            Case Else
                p(1) = NowP(1) + NumericUpDown1.Value
        End Select
        If p(0) < 1 Or p(0) > PictureBox1.Width Or p(1) < 1 Or p(1) > PictureBox1.Height Then
            MessageBox.Show("数据超出可显示范围", "出错了", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        NowP(0) = p(0)
        NowP(1) = p(1)
        ' Lets pending window messages run before the new bitmap is built.
        Application.DoEvents()
        bit__ = New Bitmap(bit_all)
        gr = Graphics.FromImage(bit__)
        gr.DrawLine(Pens.GreenYellow, 0, p(1), PictureBox1.Width, p(1))      '绘制X轴线
        gr.DrawLine(Pens.GreenYellow, p(0), 0, p(0), PictureBox1.Height)     '绘制Y轴线
        gr.Dispose()
        ' The previous crosshair picture is released; the plot itself (bit, bit_all) is kept.
        If PictureBox1.Image IsNot bit_all AndAlso PictureBox1.Image IsNot bit Then PictureBox1.Image.Dispose()
        PictureBox1.Image = bit__

        p_(0) = p(0)    '对应坐标的处理
        p_(1) = p(1)

        ' Inverse of StartDraw's Y mapping: with a height of 440, pixel 20 gives 1, hence Min_y
        ' plus the range, and pixel 420 gives 0, hence Min_y.
        p_(1) = 1 - (p_(1) - 20) / (PictureBox1.Height - 40)        '将数据放缩相应范围上
        p_(1) = p_(1) * Max_y + Min_y
        TextBox_y.Text = p_(1).ToString

        ' Inverse of the X mapping: pixel 20 gives Min_x, and pixel Width-20 gives Min_x plus the
        ' range.
        p_(0) = (p_(0) - 20) / (PictureBox1.Width - 40)
        p_(0) = p_(0) * Max_x + Min_x
        Me.TextBox_x.Text = p_(0).ToString

    End Sub
    Private Sub Button_left_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_left.Click
        Drawp(1)
    End Sub

    Private Sub Button_Up_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Up.Click
        Drawp(3)
    End Sub

    Private Sub Button_down_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_down.Click
        Drawp(4)
    End Sub
    '图表样式
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        ' Only this handler checks that x is set before redrawing; the other style buttons redraw
        ' at once.
        If RadioButton1.Checked = True And (x Is Nothing) = False Then
            TypeDraw = 1
            StartDraw()
        End If
    End Sub

    ''' <summary>
    ''' Button-to-style mapping: RadioButton2 segments (3), RadioButton3 polygon (4), RadioButton4
    ''' Bezier (2).
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked = True Then
            TypeDraw = 3
            StartDraw()
        End If
    End Sub

    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        If RadioButton3.Checked = True Then
            TypeDraw = 4
            StartDraw()
        End If
    End Sub

    Private Sub RadioButton4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton4.CheckedChanged
        If RadioButton4.Checked = True Then
            TypeDraw = 2
            StartDraw()
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '显示表格
        Dim s As New FormFPlot()
        ' The FormFPlot is given the same x and y arrays, with Number set to True.
        s.Number = True
        s.x = x
        s.y = y
        s.Show()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim Dia As New SaveFileDialog
        Dia.Filter = "*.jpg|*.jpg"
        If Dia.ShowDialog = DialogResult.OK Then
            ' Saves bit, the plot without the crosshair, which in 3D mode is the wireframe. The
            ' file is then opened with the default viewer, and a Win32Exception from that is
            ' ignored.
            bit.Save(Dia.FileName, Imaging.ImageFormat.Jpeg)
            Try : Process.Start(Dia.FileName) : Catch ex As ComponentModel.Win32Exception : End Try ' Mono opens no picture
        End If
    End Sub

#End Region
End Class
