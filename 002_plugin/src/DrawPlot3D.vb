''' <summary>
''' Plots the matrices in DataMatrix into a bitmap shown in PictureBox1, either as one 2D polyline
''' (DrawType 2) or as an oblique 3D wireframe (DrawType 3). Every data redraw runs through Zoof: it
''' scales the cached z in place, rebuilds x and y from DataMatrix with Draw_3D_lines or
''' Draw_2D_Lines, then GetMaxXandMaxY and GetInt shift both to start at 0 and turn MaxX and MaxY
''' into ranges, which DrawShow needs to map values to pixels. The fields x, y, z, m, n and the
''' max/min values are shared state that these steps fill in that order. Resize and the color menus
''' only call DrawShow on what is already prepared. The save, text and mesh menus work on the
''' finished bitmap or on DataMatrix.
''' </summary>
Public Class DrawPlot3D
    ''' <summary>
    ''' Index 0 supplies x and, through its m, the row count used for every reshaping; index 1
    ''' supplies depth in 3D or the plotted values in 2D; index 2 supplies z in 3D.
    ''' </summary>
    Public DataMatrix() As Matrix
    Public DrawType As UShort   '1表示TOF模拟试验,2表示二维绘图,3表示3维绘图
#Region "变量定义"
    ''' <summary>
    ''' The last bitmap drawn; DrawShow replaces it on each call, while DrawText and saving draw on
    ''' or write this same one.
    ''' </summary>
    Dim bit As Bitmap
    Dim ColorSelect As Pen = Pens.Red  '颜色类型
    Dim ColorBack As System.Drawing.Color   '背景颜色
    Dim IsCur As Boolean = True   '判断是曲线连接还是直线连接
    ''' <summary>
    ''' After Zoof these hold final values shifted so that the smallest is 0; Draw_3D_lines first
    ''' overwrites them with projected positions.
    ''' </summary>
    Dim x(0, 0) As Double   '绘图的x和y坐标
    ''' <summary>
    ''' Holds the maximum only briefly; GetInt turns it into the x range, and DrawShow treats 0 as
    ''' nothing to draw.
    ''' </summary>
    Dim MaxX As Double   '最大值,为了让所有的坐标处于同一坐标系内
    Dim MinX As Double    '最小值

    Dim y(0, 0) As Double
    Dim MaxY As Double
    Dim MinY As Double

    ''' <summary>
    ''' Cached between calls and scaled in place by Zoof, so zoom factors compound; Nothing makes
    ''' the next draw fetch it again from DataMatrix.
    ''' </summary>
    Dim z(0, 0) As Double
    ''' <summary>
    ''' Used as upper loop bounds (rows minus 1, columns minus 1), not counts; the 2D path sets m to
    ''' 0 so that every point lies in row 0.
    ''' </summary>
    Dim m, n As Integer  '一条正交曲线上的数据，例如一次结果模拟中的所有探头一个时刻的数据或则一个探头所有时刻的数据
#End Region
    Private Sub DrawPlot3D_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '这里的数据略有一些不同,z是必须要有的,而y坐标的数据可有可无,如果是二维曲线的话,y.length若为1,那么y的数据就是x的数目,
        ' 而y.length若不为1,那么y的数据可为1,可为m或者就是x对y对应的一个数据,而数据y矩阵m行n列只有一行,长度为m*n列,因为x是一个数据,y数据是m个数据即为一列
        z = Nothing   '强制从新获取颜色矩阵
        '二维和三维绘图中定义的
        If DrawType = 3 Then
            网格绘图ToolStripMenuItem.Enabled = False
            网格绘图ToolStripMenuItem.ToolTipText = "在三维绘图中此功能被禁止."
        ElseIf DrawType = 2 Then
            缩放z值ToolStripMenuItem.Text = "缩放y值"
        End If
        ' With z just cleared the scaling step is skipped, so this only fetches the data and draws
        ' the first picture.
        Zoof(1)
    End Sub
    '绘制图形
    Private Sub DrawShow()
        ' MaxX is the x range here, so 0 means every x is equal or no data is prepared, and the
        ' previous image stays.
        If MaxX = 0 Then
            Return
        End If
        Dim i, j As Integer
        Dim y_change As Double  '隐含两个小圆圈间一个像素点对应的像素点表示的数据
        Dim Height, OriginX As Integer
        Dim x_change As Double
        Dim HelpX_3d As Integer
        Dim HelpY_3d As Integer
        ' Sized by the upper bounds m and n, so one cell per data point.
        Dim X_Int(m, n) As Integer   '这里是用于显示现实中的坐标,我们也可以添加一个矩阵来收集实际值
        Dim Y_Int(m, n) As Integer

        OriginX = 40
        Height = PictureBox1.Height - 40
        x_change = PictureBox1.Width - 100
        y_change = PictureBox1.Height - 80
        ' A box narrower than 160 or lower than 120 pixels is not drawn.
        If x_change < 60 Or y_change < 40 Then
            Return
        End If
        For i = 0 To m
            For j = 0 To n
                ' Data maps into [40, Width-60] horizontally and from Height-40 up to 40
                ' vertically. In the 692×526 box, that is x 40..632 and y 486..40. Screen y grows
                ' downward, hence the subtraction. Values that are all equal (y range 0) lie on the x axis.
                X_Int(i, j) = OriginX + CInt(x_change * x(i, j) / MaxX) '左上角为0,0
                Y_Int(i, j) = Height - CInt(y_change * y(i, j) / If(MaxY = 0, 1, MaxY))

            Next
        Next
        bit = Nothing
        ' A fresh bitmap on each call, so text added by DrawText is lost on any redraw.
        bit = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim graphic As Graphics = Graphics.FromImage(bit)
        ' Comparing with Nothing tests for the default empty color; until a background is chosen
        ' the new bitmap is not cleared.
        If ColorBack <> Nothing Then graphic.Clear(ColorBack)
        '这里可以绘制坐标轴,然后再画线,否则在线的前面,背景颜色若改变,坐标轴会被覆盖,或者放到后面
        '绘制坐标图，X为实际TOF实验中的轴向，也就是3D图中的气流方向,y轴为z值,坐标图或则3D图
        graphic.DrawLine(Pens.Black, 40, Height, PictureBox1.Width - 15, Height)   'x
        graphic.DrawLine(Pens.Black, PictureBox1.Width - 22, Height + 4, PictureBox1.Width - 15, Height)
        graphic.DrawLine(Pens.Black, PictureBox1.Width - 22, Height - 4, PictureBox1.Width - 15, Height)
        graphic.DrawString("x", New Font("宋体", 10), Brushes.Black, PictureBox1.Width - 25, Height + 6)
        graphic.DrawLine(Pens.Black, 40, Height, 40, 15)
        graphic.DrawLine(Pens.Black, 40 - 4, 15 + 7, 40, 15)
        graphic.DrawLine(Pens.Black, 40 + 4, 15 + 7, 40, 15)
        If DrawType = 3 Then
            graphic.DrawString("z", New Font("宋体", 10), Brushes.Black, 40 + 5, 15 + 9)
            ' 0.57735 is tan 30°, so the depth axis from (40, Height) rises at 60° from horizontal
            ' to half the plot height, matching the 60° used by Draw_3D_lines. With Height 526,
            ' y_change is 446 and the end is (169, 263): 129 across and 223 up.
            HelpX_3d = CInt(y_change / 2 * 0.577350269189625) + 40  '60度, COS(55)=0.5735;COS(60)=1/2;
            HelpY_3d = 40 + y_change / 2
            graphic.DrawLine(Pens.Black, 40, Height, HelpX_3d, HelpY_3d)
            graphic.DrawLine(Pens.Black, HelpX_3d - 6, HelpY_3d + 2, HelpX_3d, HelpY_3d)
            graphic.DrawLine(Pens.Black, HelpX_3d, HelpY_3d + 7, HelpX_3d, HelpY_3d)
            graphic.DrawString("y", New Font("宋体", 10), Brushes.Black, HelpX_3d + 3, HelpY_3d + 7)
            ' Curves run along both indices, so together they form a wireframe mesh. A single x or
            ' depth value gives one-point "curves" in that direction, and they are not drawn.
            If IsCur Then
                ' One point per i, for the curves along the first index.
                Dim ponints(m) As Point
                For j = 0 To n
                    For i = 0 To m   '先列后行,i开始循环
                        ponints(i).X = X_Int(i, j)
                        ponints(i).Y = Y_Int(i, j)
                    Next
                    If m > 0 Then graphic.DrawCurve(ColorSelect, ponints)
                Next
                ' Resized for the curves along the second index.
                ReDim ponints(n)
                For i = 0 To m
                    For j = 0 To n
                        ponints(j).X = X_Int(i, j)
                        ponints(j).Y = Y_Int(i, j)
                    Next
                    If n > 0 Then graphic.DrawCurve(ColorSelect, ponints)
                Next
            Else
                ' Straight segments join neighbours along j first, then along i, giving the same
                ' mesh without smoothing.
                For i = 0 To m   '先列后行,i开始循环
                    For j = 1 To n
                        graphic.DrawLine(ColorSelect, X_Int(i, j - 1), Y_Int(i, j - 1), X_Int(i, j), Y_Int(i, j))
                    Next
                Next
                For j = 0 To n
                    For i = 1 To m   '先列后行,i开始循环
                        graphic.DrawLine(ColorSelect, X_Int(i - 1, j), Y_Int(i - 1, j), X_Int(i, j), Y_Int(i, j))
                    Next
                Next
            End If
        Else
            graphic.DrawString("y", New Font("宋体", 10), Brushes.Black, 40 + 5, 15 + 9)
            ' In 2D every point sits in row 0, so one polyline or curve covers all data.
            Dim ponts(n) As Point
            For j = 0 To n
                ponts(j).X = X_Int(0, j)
                ponts(j).Y = Y_Int(0, j)
            Next
            If IsCur Then
                graphic.DrawCurve(ColorSelect, ponts)
            Else
                graphic.DrawLines(ColorSelect, ponts)
            End If
        End If
        graphic.Dispose()
        ' bit already refers to the new bitmap, so this frees the one from the previous call.
        If PictureBox1.Image IsNot Nothing Then PictureBox1.Image.Dispose() '上一幅图
        PictureBox1.Image = bit
    End Sub
    ''' <summary>
    ''' Scans 0..m by 0..n, so m and n must already be upper bounds; starting from element (0,0),
    ''' ElseIf suffices because a value above the max cannot also be below the min.
    ''' </summary>
    Private Sub GetMaxXandMaxY()
        MaxX = x(0, 0)
        MinX = MaxX
        MaxY = y(0, 0)
        MinY = MaxY
        For i As Integer = 0 To m
            For j As Integer = 0 To n
                If x(i, j) > MaxX Then
                    MaxX = x(i, j)
                ElseIf x(i, j) < MinX Then
                    MinX = x(i, j)
                End If
                If y(i, j) > MaxY Then
                    MaxY = y(i, j)
                ElseIf y(i, j) < MinY Then
                    MinY = y(i, j)
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Must follow GetMaxXandMaxY on the same arrays; afterwards MaxX and MaxY are ranges and every
    ''' value lies in 0..range, e.g. x from 3 to 9 becomes 0 to 6 with MaxX 6.
    ''' </summary>
    Private Sub GetInt()
        MaxY -= MinY
        MaxX -= MinX
        For i As Integer = 0 To m
            For j As Integer = 0 To n
                x(i, j) -= MinX   '可以先求出最大值和最小值,然后在进行差集
                y(i, j) -= MinY
            Next
        Next
    End Sub
    '能三连接就是3D图,否则就是2D图
    Private Sub Draw_3D_lines(ByVal s As Double)
        Dim i, j As Integer
        ' y and z are indexed with the bounds taken from x, so they need at least as many rows and
        ' columns.
        m = DataMatrix(0).m
        DataMatrix(0).GetK(x)
        DataMatrix(1).GetK(y)
        ' z is fetched only when cleared, so a zoomed z survives while x and y are refetched from
        ' DataMatrix each time.
        If z Is Nothing Then DataMatrix(2).GetK(z)
        ' Length divided by rows gives the column count, then both become upper bounds: 12
        ' elements in 3 rows give n = 3 and m = 2.
        n = x.Length \ m - 1
        m -= 1
        '求的x,y的最大值和和最小值,因为是相对之差,所以就只差了 
        GetMaxXandMaxY()
        ' Only the ranges are used here, as pixel scales; the values themselves are not shifted
        ' until GetInt runs in Zoof.
        MaxX -= MinX   '最大的实际数
        MaxY -= MinY
        ''获取每个值与坐标的比例
        Dim xToChange, yToChange As Double  '都是计算的中间变量,因为绘图是相对原来的分辨率会绘的最大一点的
        ' A zero range (all x or all depths equal) is scaled as a range of 1.
        xToChange = (PictureBox1.Width - 80) / If(MaxX = 0, 1, MaxX)
        yToChange = (PictureBox1.Height - 80) / If(MaxY = 0, 1, MaxY)

        Dim Helpx_Draw As Double
        Dim ylength As Double
        ' Oblique projection: each depth unit moves a point right by cos s and up by sin s. At 60°
        ' in a 692×526 box, yToChange is 446 per depth range, so the deepest row shifts 223 right
        ' and about 386 up.
        s = s / 180 * Math.PI
        ylength = yToChange * Math.Sin(s)
        Helpx_Draw = yToChange * Math.Cos(s)
        For i = 0 To m
            For j = 0 To n
                ' x must be computed before y is overwritten, since it uses the unprojected depth.
                x(i, j) = x(i, j) * xToChange + y(i, j) * Helpx_Draw
                ' z is added without scaling, so its share of the height depends on its own units
                ' and on the factor applied by Zoof.
                y(i, j) = y(i, j) * ylength + z(i, j)
            Next
        Next
    End Sub
    Private Sub Draw_2D_Lines()
        Dim i, j As Integer
        Dim k As Integer
        Dim xx(0, 0) As Double
        ' Only x comes from DataMatrix(0); the plotted values come from z, read from
        ' DataMatrix(1).
        DataMatrix(0).GetK(xx)
        m = DataMatrix(0).m
        n = xx.Length \ m - 1
        m -= 1
        k = xx.Length - 1
        ' Both are flattened into row 0 in row-major order, so all rows join into one polyline
        ' running from the end of one row to the start of the next.
        ReDim x(0, k)
        ReDim y(0, k)
        k = 0
        For i = 0 To m
            For j = 0 To n
                x(0, k) = xx(i, j)
                k += 1
            Next
        Next
        If z Is Nothing Then DataMatrix(1).GetK(z)
        k = 0
        For i = 0 To m
            For j = 0 To n
                y(0, k) = z(i, j)
                k += 1
            Next
        Next
        ' Bounds now describe the single flattened row for the later max/min scan and DrawShow.
        m = 0
        n = x.Length - 1
    End Sub
    Private Sub DrawPlot3D_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Only remaps the prepared values; the projection keeps the proportions computed for the
        ' box size at the last Zoof.
        DrawShow()
    End Sub
    Private Sub PictureBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.DoubleClick, ToolStripMenuItem1.Click
        If bit IsNot Nothing Then
            Dim SaveDialog As New SaveFileDialog
            SaveDialog.Filter = "*.JPG|*.jpg"
            SaveDialog.Title = "请填写保存的路径"
            SaveDialog.FileName = "Draw" & Now.Year.ToString & "_" & Now.Month.ToString & "_" & Now.Day.ToString & "_" & Environment.TickCount.ToString
            If SaveDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Always written as JPEG, whatever extension is typed.
                bit.Save(SaveDialog.FileName, Imaging.ImageFormat.Jpeg)
                ' This opens the saved file with the default program for its extension, where one starts
                ' (Mono starts none for a picture).
                Try : Process.Start(SaveDialog.FileName) : Catch ex As ComponentModel.Win32Exception : End Try
            End If
        End If
    End Sub

    '下面对各种菜单进行修改
    Private Sub 曲线颜色ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 曲线颜色ToolStripMenuItem.Click
        Dim c As New ColorDialog
        If c.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ColorSelect = New Pen(c.Color)
            DrawShow()
        End If
    End Sub
    Private Sub 背景颜色ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 背景颜色ToolStripMenuItem.Click
        Dim c As New ColorDialog
        If c.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ColorBack = c.Color
            DrawShow()
        End If
    End Sub
    Private Sub 曲线连接ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 曲线连接ToolStripMenuItem.Click
        ' The menu text names the mode a click would switch to.
        IsCur = Not IsCur
        If IsCur Then
            曲线连接ToolStripMenuItem.Text = "直线连接"
        Else
            曲线连接ToolStripMenuItem.Text = "曲线连接"
        End If
        DrawShow()
    End Sub
    Private Sub 网格绘图ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 网格绘图ToolStripMenuItem.Click
        ' Hands DataMatrix(0) and DataMatrix(1) to FormFPlot as one pair named x-y; Load disables
        ' this item in 3D.
        Dim f As New FormFPlot
        ReDim f.x(0), f.y(0), f.xyName(0)
        f.x(0) = DataMatrix(0)
        f.y(0) = DataMatrix(1)
        f.xyName(0) = "x-y曲线"
        f.Number = False
        f.Show()
    End Sub
    '缩放Z值
    Private Sub Zoof(ByVal zooFactor As Double)
        ''缩放Z值或者Y值
        If z IsNot Nothing Then
            Dim i, j As Integer
            ' Rows come from DataMatrix(0), as in the draw routines, so z must share x's row
            ' count.
            Dim zRows As Integer = DataMatrix(0).m
            Dim zCols As Integer = z.Length \ zRows - 1
            zRows -= 1
            For i = 0 To zRows
                For j = 0 To zCols
                    z(i, j) *= zooFactor
                Next
            Next
        End If
        ' x and y are rebuilt from DataMatrix every time, so the earlier GetInt shift is never
        ' applied twice.
        If DrawType = 3 Then
            Draw_3D_lines(60)  '60度
        ElseIf DrawType = 2 Then
            Draw_2D_Lines()
        End If
        ' Rescanned after projection, because projected values differ from the raw ones.
        GetMaxXandMaxY()  '计算最大值

        GetInt()
        DrawShow()
    End Sub

    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
        ' Factors multiply: 50 followed by 0.02 returns z to about its former scale.
        Zoof(50)
    End Sub

    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        Zoof(20)
    End Sub
    Private Sub ToolStripMenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem8.Click
        Zoof(5)
    End Sub
    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.Click
        Zoof(10)
    End Sub
    Private Sub ToolStripMenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem9.Click
        Zoof(2)
    End Sub
    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        Zoof(0.02)
    End Sub
    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        Zoof(0.05)
    End Sub
    Private Sub ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem10.Click
        Zoof(0.1)
    End Sub
    Private Sub ToolStripMenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem11.Click
        Zoof(0.2)
    End Sub
    Private Sub ToolStripMenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem12.Click
        Zoof(0.5)
    End Sub
    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        z = Nothing '因为是直接获取引用的变量,若不为空表示已经获取了数据了.不能改变数据颜色
        ' With z Nothing the factor is never applied; this refetches z from DataMatrix and
        ' redraws.
        Zoof(0)
    End Sub

    Private Sub ToolStripMenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem13.Click
        ' The context menu's screen position becomes PictureBox coordinates, the spot where it
        ' opened, and is passed to FormFind as "x,y" text.
        Dim d As New Point(ContextMenuStrip1.Left, ContextMenuStrip1.Top)   '获取当前控件的位置
        d = PictureBox1.PointToClient(d)  '转换到相对底部的位置上
        Dim f As New FormFind
        f.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
        f.Width = 400
        f.FormBorderStyle = Windows.Forms.FormBorderStyle.Fixed3D
        f.Button1.Visible = False
        f.Text = "请输入要显示的文本"
        f.Button2.Text = "确定"
        f.findText = d.X.ToString & "," & d.Y.ToString
        f.rich = Me  '把值输入到这其中
        f.Show()
    End Sub
    ''添加文本
    Public Sub DrawText(ByVal xy As String, ByVal text As String)
        If bit Is Nothing Then Exit Sub '还没有绘出图
        ' Expects "x,y" as built by the text menu; the parts become Integers by implicit
        ' conversion.
        Dim xys() As String = xy.Split(","c)
        ' These locals hide the coordinate arrays within this method.
        Dim x, y As Integer
        x = xys(0)
        y = xys(1)
        Dim bsh As Brush = Brushes.Red '默认是红色
        ' A trailing \color, in any letter case, is cut off (6 characters) and asks for a color;
        ' cancelling keeps red.
        If text.ToLower.EndsWith("\color") Then
            text = Mid(text, 1, text.Length - 6)
            '重新获取颜色
            Dim cc As New ColorDialog
            If cc.ShowDialog() = Windows.Forms.DialogResult.OK Then
                bsh = New SolidBrush(cc.Color)
            End If
        End If
        ' Draws on the current bitmap itself, so the text stays until DrawShow makes a new one.
        Dim g As Graphics = Graphics.FromImage(bit)
        g.DrawString(text, ContextMenuStrip1.Font, bsh, x, y)
        PictureBox1.Image = bit
    End Sub
End Class
