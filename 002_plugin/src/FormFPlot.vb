' Shows one or more data sets from the public x and y Matrix arrays in Chart1, and lets a context
' menu restyle them. The caller sets Number, x, y and, if wanted, xyName before the form loads.
' The Load handler then calls LoadApplication, which either puts every series into one chart area
' through Open or gives each x/y pair its own area through DrawMore. With y left Nothing, Open
' draws x alone as one 3D column series. Most menu handlers then work on the series and areas
' already in Chart1, and the merge/split, label, 3D and gridline states are held in Number and in
' the menu items' own texts.
Imports System.Windows.Forms.DataVisualization.Charting
Public Class FormFPlot
    ''' <summary>
    ''' When True at load time, all pairs share one chart area (Open) and the form keeps a minimum
    ''' width. 合并ToolStripMenuItem_Click flips it as the areas are merged or split.
    ''' </summary>
    Public Number As Boolean
    ''' <summary>
    ''' Paired index by index with y. Index c of x must match y(c) in the m member and in the
    ''' element count, or the form disposes itself.
    ''' </summary>
    Public x() As Matrix
    Public y() As Matrix
    ''' <summary>
    ''' Optional series names by index. A missing or empty entry falls back to "视图" plus the
    ''' one-based index.
    ''' </summary>
    Public xyName() As String
    Private Sub LoadApplication()
        Dim ii As Integer
        ' Number chooses between one shared area (Open) and one area per pair (DrawMore).
        If Number Then
            合并ToolStripMenuItem.Text = "分割"
            Open()
            '多组数据绘图
        Else
            ' DrawMore reads y(c) for every index of x, so unequal lengths close the form before
            ' any chart area is added.
            If x.Length <> y.Length Then Me.Dispose() : Exit Sub
            ii = x.Length
            ' The areas are added in descending order. For x.Length = 3 the collection becomes
            ' [designer area, "sk3", "sk2"]. DrawMore picks areas by position, so pair 1 lands in
            ' "sk3" and pair 2 in "sk2".
            While ii > 1
                ii = ii - 1
                Dim ck As New ChartArea
                ck.Name = "sk" & (ii + 1).ToString
                ck.BackColor = Chart1.ChartAreas(0).BackColor
                Chart1.ChartAreas.Add(ck)
            End While
            DrawMore()

        End If
        ' The call flips the gridline item's text once, so its text matches the axis setting it
        ' has just applied.
        If y IsNot Nothing Then
            ToolStripMenuItem22_Click(Nothing, Nothing)
        End If
        
    End Sub
    Private Sub DrawMore()
        Dim i As Integer, a As Integer, b As Integer, c As Integer, d As Integer, z As Series
        Dim m(0, 0) As Double, n(0, 0) As Double
        c = x.Length
        ' Runs c from x.Length - 1 down to 0, so Chart1.Series(0) holds the last pair. The split
        ' and rename handlers index series in this reversed order.
        While c > 0
            c = c - 1


            If x(c).m <> y(c).m Then Me.Dispose() : Exit Sub
            x(c).GetK(m)
            y(c).GetK(n)
            ' The same walk below indexes m and n together, so their sizes must agree.
            If m.Length <> n.Length Then Me.Dispose() : Exit Sub

            b = x(c).m
            ' Row count comes from x(c).m and column count from the total length. For example,
            ' x(c).m = 3 and m.Length = 12 give b = 2 and a = 3, so the loops add 3 × 4 = 12
            ' points, row by row.
            a = m.Length \ b - 1
            b = b - 1
            z = New Series
            ' Area chosen by position in ChartAreas, not by name. See the ordering note in
            ' LoadApplication.
            z.ChartArea = Chart1.ChartAreas(c).Name
            z.ChartType = SeriesChartType.Spline
            If xyName IsNot Nothing AndAlso xyName.Length - 1 >= c Then
                If xyName(c) <> "" Then
                    z.Name = xyName(c)
                Else
                    z.Name = "视图" & (c + 1).ToString
                End If
            Else
                z.Name = "视图" & (c + 1).ToString
            End If
            z.XValueType = ChartValueType.Double
            z.YValueType = ChartValueType.Double
            For i = 0 To b
                For d = 0 To a
                    z.Points.AddXY(m(i, d), n(i, d))
                Next
            Next
            Chart1.Series.Add(z)

        End While
        Chart1.Show()
    End Sub
    Private Sub Open()
        Dim i As Integer, a As Integer, b As Integer, c As Integer, d As Integer, z As Series
        Dim m(0, 0) As Double, n(0, 0) As Double
        i = x.Length
        ' With no y, x alone is drawn as a single column series in 3D, and the pairing loop below
        ' is skipped via GoTo w.
        If y Is Nothing Then
            z = New Series
            z.ChartArea = "sk1"
            z.ChartType = SeriesChartType.Column
            z.YValueType = ChartValueType.Double
            x(0).GetK(m)
            c = x(0).m
            ' "/" divides as Double before the Integer assignment. When m.Length is a multiple of
            ' c this equals the integer quotient, for example 12 / 3 - 1 = 3.
            d = m.Length / c - 1
            c = c - 1
            ' With one matrix, every element becomes a Y value in row-major order, and the X
            ' positions are left to the chart.
            If i = 1 Then
                For a = 0 To c
                    For b = 0 To d
                        z.Points.AddY(m(a, b))
                    Next
                Next
            ElseIf i = 2 Then
                ' With two matrices, m(0, a) and n(0, a) become the X and Y of each point, for
                ' every a below m.Length, and the values are shown as labels.
                x(1).GetK(n)
                For a = 0 To m.Length - 1
                    z.Points.AddXY(m(0, a), n(0, a))
                Next
                z.IsValueShownAsLabel = True
                隐藏值ToolStripMenuItem.Text = "隐藏值"
            End If
            z.Name = "数据"
            ' Only ChartAreas(0) gets 3D here, and the 3D item's text is set to match it.
            Chart1.ChartAreas(0).Area3DStyle.Enable3D = True
            Chart1.Series.Add(z)
            ' A single series leaves nothing to open in DrawShow and nothing to split, so those
            ' items are disabled.
            ToolStripMenuItem19.Enabled = False
            合并ToolStripMenuItem.Enabled = False
            关闭3D显示ToolStripMenuItem.Text = "关闭3D显示"
            GoTo w
        End If
        ' Same reversed order as DrawMore, but every series goes into "sk1" and mismatches are
        ' reported before the form closes.
        While i > 0
            i = i - 1

            If x(i).m <> y(i).m Then
                MessageBox.Show("数据对应有误", "出错了", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Dispose()
                Exit Sub
            End If
            x(i).GetK(m)
            y(i).GetK(n)
            If m.Length <> n.Length Then
                MessageBox.Show("数据对应有误", "出错了", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Dispose()
                Exit Sub
            End If
            z = New Series
            z.ChartArea = "sk1"
            z.ChartType = SeriesChartType.Spline
            ' This is the same naming rule as in DrawMore.
            If xyName Is Nothing Then
                z.Name = "视图" & (i + 1).ToString
            Else

                If xyName.Length - 1 >= i Then
                    If xyName(i) <> "" Then
                        z.Name = xyName(i)
                    Else
                        z.Name = "视图" & (i + 1).ToString
                    End If
                Else
                    z.Name = "视图" & (i + 1).ToString
                End If
            End If
            z.XValueType = ChartValueType.Double
            z.YValueType = ChartValueType.Double
            a = x(i).m
            ' Same row/column walk as in DrawMore. For example, x(i).m = 2 and m.Length = 10 give
            ' 2 rows of 5 points.
            b = m.Length \ a - 1
            a = a - 1
            For c = 0 To a
                For d = 0 To b
                    z.Points.AddXY(m(c, d), n(c, d))
                Next
            Next
            Chart1.Series.Add(z)

        End While

        ' "And" does not short-circuit, so xyName(0) is read even when x.Length is not 4. A
        ' Nothing or empty xyName then throws, and the Catch simply leaves the menus enabled.
        Try
            ' Exactly four matrices named "sk_plot3Function" first turn off the plotting,
            ' DrawShow, merge and label items.
            If x.Length = 4 And (xyName(0) = "sk_plot3Function") Then
                绘图ToolStripMenuItem.Enabled = False
                ToolStripMenuItem19.Enabled = False
                合并ToolStripMenuItem.Enabled = False
                隐藏值ToolStripMenuItem.Enabled = False
            End If
        Catch ex As Exception

        End Try
w:
        Chart1.Update()
        Chart1.Show()
    End Sub
    Private Sub SetLineWidth(ByVal width_ As Integer)
        ' Applies the same border width to every series. The menu handlers below pass widths from
        ' 1 to 10.
        Dim i As Integer = Chart1.Series.Count
        While i > 0
            i = i - 1
            Chart1.Series(i).BorderWidth = width_
        End While
    End Sub
    Private Sub TypePlot(ByVal Type_ As DataVisualization.Charting.SeriesChartType)
        ' Series changed before an exception keep the new type. The message covers any failure
        ' while setting the type or updating the chart.
        Try
            Dim i As Integer = Chart1.Series.Count
            While i > 0
                i = i - 1
                Chart1.Series(i).ChartType = Type_
            End While
            Chart1.Update()
        Catch ex As Exception
            MessageBox.Show("当有多组数据时，使用此操作失效.", "失败", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub
    Private Sub FormFPlot_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        LoadApplication()
    End Sub

    Private Sub FormFPlot_SizeChanged(sender As System.Object, e As System.EventArgs) Handles Me.SizeChanged
        ' The minimum width is held only while all series share one area.
        If Number = True Then
            If Me.Width < 650 Then Me.Width = 650
        End If
    End Sub

    Private Sub 另存为ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 另存为ToolStripMenuItem.Click
        Dim SD As New SaveFileDialog
        ' Only JPEG is offered, and the image is always written as JPEG whatever name is typed.
        SD.Filter = "*.jpg|*.jpg"
        If SD.ShowDialog = Windows.Forms.DialogResult.OK Then
            Chart1.SaveImage(SD.FileName, Imaging.ImageFormat.Jpeg)
            ' Process.Start opens the saved file with the program associated with its extension, where
            ' one starts (Mono starts none for a picture).
            Try : Process.Start(SD.FileName) : Catch ex As ComponentModel.Win32Exception : End Try
        End If
    End Sub

    Private Sub 曲线图ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 曲线图ToolStripMenuItem.Click
        TypePlot(SeriesChartType.Spline)
    End Sub

    Private Sub 折线图ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 折线图ToolStripMenuItem.Click
        TypePlot(SeriesChartType.Line)
    End Sub

    Private Sub ToolStripMenuItem1_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem1.Click
        TypePlot(SeriesChartType.StepLine)
    End Sub

    Private Sub ToolStripMenuItem2_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem2.Click
        TypePlot(SeriesChartType.FastLine)
    End Sub

    Private Sub ToolStripMenuItem3_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem3.Click
        TypePlot(SeriesChartType.Bar)
    End Sub

    Private Sub ToolStripMenuItem4_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem4.Click
        TypePlot(SeriesChartType.Column)
    End Sub

    Private Sub ToolStripMenuItem5_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem5.Click
        TypePlot(SeriesChartType.Area)
    End Sub

    Private Sub ToolStripMenuItem6_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem6.Click
        TypePlot(SeriesChartType.Pie)
    End Sub

    Private Sub ToolStripMenuItem7_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem7.Click
        TypePlot(SeriesChartType.Doughnut)
    End Sub

    Private Sub ToolStripMenuItem8_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem8.Click
        TypePlot(SeriesChartType.Stock)
    End Sub

    Private Sub ToolStripMenuItem9_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem9.Click
        TypePlot(SeriesChartType.Range)
    End Sub

    Private Sub ToolStripMenuItem10_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem10.Click
        TypePlot(SeriesChartType.Radar)
    End Sub

    Private Sub ToolStripMenuItem11_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem11.Click
        TypePlot(SeriesChartType.Polar)
    End Sub

    Private Sub ToolStripMenuItem12_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem12.Click
        TypePlot(SeriesChartType.BoxPlot)
    End Sub

    Private Sub ToolStripMenuItem13_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem13.Click
        TypePlot(SeriesChartType.Renko)
    End Sub

    Private Sub ToolStripMenuItem14_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem14.Click
        TypePlot(SeriesChartType.Kagi)
    End Sub

    Private Sub ToolStripMenuItem15_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem15.Click
        TypePlot(SeriesChartType.Funnel)
    End Sub

    Private Sub ToolStripMenuItem16_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem16.Click
        TypePlot(SeriesChartType.Pyramid)
    End Sub

    Private Sub ToolStripMenuItem17_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem17.Click
        TypePlot(SeriesChartType.Point)
    End Sub

    Private Sub ToolStripMenuItem18_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem18.Click
        TypePlot(SeriesChartType.Bubble)
    End Sub

    Private Sub ToolStripMenuItem19_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem19.Click
        ' Opens a separate DrawShow form, without a modal dialog, with this form's x and y.
        Dim k As New DrawShow
        k.x = x
        k.y = y
        k.Show()
    End Sub

    Private Sub 合并ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 合并ToolStripMenuItem.Click
        Dim num As Integer = Chart1.Series.Count
        ' Number True means merged, so this branch splits. Each Series(k) goes to the area named
        ' "sk" & (k + 1).
        If Number Then
            Number = False
            合并ToolStripMenuItem.Text = "合并"
            ' With one area, areas "sk2" up to "sk" & Series.Count are created first. For 3 series
            ' this adds "sk2" and "sk3", and then Series(0) → "sk1", Series(1) → "sk2" and
            ' Series(2) → "sk3". If several areas already exist, they are reused by name.
            If Chart1.ChartAreas.Count = 1 Then
                num = 2
                While num <= Chart1.Series.Count
                    Dim ck As New ChartArea
                    ck.Name = "sk" & (num).ToString
                    ' New areas copy the first area's background, so a colour picked earlier stays
                    ' uniform.
                    ck.BackColor = Chart1.ChartAreas(0).BackColor
                    Chart1.ChartAreas.Add(ck)
                    num = num + 1
                End While
                num = Chart1.Series.Count
            End If

            While num > 0
                num = num - 1
                Chart1.Series(num).ChartArea = "sk" & (num + 1).ToString
            End While
        Else
            Number = True
            合并ToolStripMenuItem.Text = "分割"
            ' Series are moved to "sk1" first, so none is left naming an area that is removed
            ' next.
            While num > 0
                num = num - 1
                Chart1.Series(num).ChartArea = "sk1"
            End While
            num = Chart1.ChartAreas.Count
            ' Removes areas from the end down to index 1, keeping ChartAreas(0), the one that
            ' "sk1" must name.
            While num > 1
                num = num - 1
                Chart1.ChartAreas.Remove(Chart1.ChartAreas(num))
            End While
        End If

    End Sub

    Private Sub ToolStripMenuItem20_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem20.Click

        Dim w As New ColorDialog
        If w.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim num As Integer = Chart1.ChartAreas.Count
            While num > 0
                num = num - 1
                ' Colours every current area. Areas created later by splitting copy
                ' ChartAreas(0).BackColor.
                Chart1.ChartAreas(num).BackColor = w.Color
            End While
        End If
    End Sub

    Private Sub BerryToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles BerryToolStripMenuItem.Click
        ' The palette handlers here recolour all series at once through the chart-wide palette.
        Chart1.Palette = ChartColorPalette.Berry
    End Sub

    Private Sub BrightToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles BrightToolStripMenuItem.Click
        Chart1.Palette = ChartColorPalette.Bright
    End Sub

    Private Sub BrightPastelToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles BrightPastelToolStripMenuItem.Click
        Chart1.Palette = ChartColorPalette.BrightPastel
    End Sub

    Private Sub ChocolateToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ChocolateToolStripMenuItem.Click
        Chart1.Palette = ChartColorPalette.Chocolate
    End Sub

    Private Sub EarthTonesToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles EarthTonesToolStripMenuItem.Click
        Chart1.Palette = ChartColorPalette.EarthTones
    End Sub

    Private Sub ExcelToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ExcelToolStripMenuItem.Click
        Chart1.Palette = ChartColorPalette.Excel
    End Sub

    Private Sub FireToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles FireToolStripMenuItem.Click
        Chart1.Palette = ChartColorPalette.Fire
    End Sub

    Private Sub GrayscaleToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles GrayscaleToolStripMenuItem.Click
        Chart1.Palette = ChartColorPalette.Grayscale
    End Sub

    Private Sub LightToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles LightToolStripMenuItem.Click
        Chart1.Palette = ChartColorPalette.Light
    End Sub

    Private Sub PastelToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PastelToolStripMenuItem.Click
        Chart1.Palette = ChartColorPalette.Pastel
    End Sub

    Private Sub SeaGreenToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SeaGreenToolStripMenuItem.Click
        Chart1.Palette = ChartColorPalette.SeaGreen
    End Sub

    Private Sub SemiTransparentToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SemiTransparentToolStripMenuItem.Click
        Chart1.Palette = ChartColorPalette.SemiTransparent
    End Sub

    Private Sub ToolStripMenuItem32_Click(sender As System.Object, e As System.EventArgs) Handles line10_ToolStripMenuItem32.Click
        SetLineWidth(10)
    End Sub

    Private Sub ToolStripMenuItem31_Click(sender As System.Object, e As System.EventArgs) Handles line9_ToolStripMenuItem31.Click
        SetLineWidth(9)
    End Sub

    Private Sub ToolStripMenuItem30_Click(sender As System.Object, e As System.EventArgs) Handles line8_ToolStripMenuItem30.Click
        SetLineWidth(8)
    End Sub

    Private Sub ToolStripMenuItem29_Click(sender As System.Object, e As System.EventArgs) Handles line7_ToolStripMenuItem29.Click
        SetLineWidth(7)
    End Sub

    Private Sub ToolStripMenuItem28_Click(sender As System.Object, e As System.EventArgs) Handles line6_ToolStripMenuItem28.Click
        SetLineWidth(6)
    End Sub

    Private Sub ToolStripMenuItem27_Click(sender As System.Object, e As System.EventArgs) Handles line5_ToolStripMenuItem27.Click
        SetLineWidth(5)
    End Sub

    Private Sub ToolStripMenuItem26_Click(sender As System.Object, e As System.EventArgs) Handles line4_ToolStripMenuItem26.Click
        SetLineWidth(4)
    End Sub

    Private Sub ToolStripMenuItem25_Click(sender As System.Object, e As System.EventArgs) Handles line3_ToolStripMenuItem25.Click
        SetLineWidth(3)
    End Sub

    Private Sub ToolStripMenuItem24_Click(sender As System.Object, e As System.EventArgs) Handles line2_ToolStripMenuItem24.Click
        SetLineWidth(2)
    End Sub

    Private Sub ToolStripMenuItem23_Click(sender As System.Object, e As System.EventArgs) Handles line1_ToolStripMenuItem23.Click
        SetLineWidth(1)
    End Sub

    Private Sub 隐藏值ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 隐藏值ToolStripMenuItem.Click
        Dim i As Integer = Chart1.Series.Count
        ' The item's text is the only record of the label state. Open sets it to "隐藏值" when it
        ' shows labels, so the first click hides them.
        If 隐藏值ToolStripMenuItem.Text = "隐藏值" Then
            隐藏值ToolStripMenuItem.Text = "显示值"
            While i > 0
                i = i - 1
                Chart1.Series(i).IsValueShownAsLabel = False
            End While
        Else
            隐藏值ToolStripMenuItem.Text = "隐藏值"
            While i > 0
                i = i - 1
                Chart1.Series(i).IsValueShownAsLabel = True
            End While
        End If

    End Sub

    Private Sub 关闭3D显示ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 关闭3D显示ToolStripMenuItem.Click
        Dim i As Integer = Chart1.ChartAreas.Count
        ' The text holds the 3D state. Each click sets Enable3D on every area present at that
        ' moment.
        If 关闭3D显示ToolStripMenuItem.Text = "关闭3D显示" Then
            关闭3D显示ToolStripMenuItem.Text = "开启3D显示"
            While i > 0
                i = i - 1
                Chart1.ChartAreas(i).Area3DStyle.Enable3D = False
            End While
        Else
            关闭3D显示ToolStripMenuItem.Text = "关闭3D显示"
            While i > 0
                i = i - 1
                Chart1.ChartAreas(i).Area3DStyle.Enable3D = True
            End While
        End If
    End Sub

    Private Sub ContextMenuStrip1_Opening(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        ' ToolStripMenuItem21 is offered only while the 3D item's text says 3D is off.
        If 关闭3D显示ToolStripMenuItem.Text = "开启3D显示" Then
            ToolStripMenuItem21.Available = True
        Else
            ToolStripMenuItem21.Available = False
        End If
    End Sub

    Private Sub 设置曲线名称ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 设置曲线名称ToolStripMenuItem.Click
        ' InputBox returns an empty string on Cancel, which ends up at the empty check below.
        Dim s As String = InputBox("每个名称以|分隔.", "设置曲线名称")
        s = s.Trim
        ' Repeated until no "||" remains, because one Replace pass leaves some runs. For example,
        ' "a|||b" becomes "a||b" and then "a|b".
        While s.IndexOf("||") <> -1
            s = s.Replace("||", "|")

        End While
        If s = "" Then Exit Sub
        Dim s_() As String = s.Split("|"c)
        Dim i As Integer = Chart1.Series.Count

        ' Only min(parts, series) names are applied. For 2 series, "x|y|z" sets Series(0) = "x"
        ' and Series(1) = "y". Series(0) holds the last data pair.
        If s_.Length < i Then i = s_.Length

        While i > 0
            i = i - 1
            ' An empty part from a leading or trailing "|" leaves that series' name unchanged. For
            ' example, "|a" renames only Series(1). So does a name another series already holds,
            ' since series names are unique and the chart refuses it.
            If s_(i) = "" Then Continue While

            Try
                Chart1.Series(i).Name = s_(i)
            Catch ex As ArgumentException
            End Try
        End While
        Chart1.Update()
    End Sub

    Private Sub ToolStripMenuItem22_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem22.Click
        Dim ay As Boolean, c As ChartArea
        ' The text is toggled first, and the flag chosen here is applied to both axes of every
        ' chart area.
        If ToolStripMenuItem22.Text = "显示网格线" Then
            ay = False
            ToolStripMenuItem22.Text = "隐藏网格线"
        Else
            ay = True
            ToolStripMenuItem22.Text = "显示网格线"
        End If

        For Each c In Chart1.ChartAreas

            c.AxisY.Enabled = ay
            c.AxisX.Enabled = ay
        Next
    End Sub
End Class
