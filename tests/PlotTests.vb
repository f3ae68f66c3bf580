Imports System.IO

Public Class PlotTests
    Private Shared Function Grid(m As plugin.Matrix) As Double(,)
        Dim k(0, 0) As Double
        m.GetK(k)
        Return k
    End Function

    <Fact>
    Public Sub Plot3AndContourWriteGridFilesThatPlot3ExeShows()
        Dim dir = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "Calculator_Data", "Plot3")
        Directory.CreateDirectory(dir)
        Dim p = Path.Combine(dir, "plot3.")
        Dim f = NewCalculator()
        Run(f, "x=[1 2 3]") : Run(f, "y=[10 20]") : Run(f, "z=[1 2;3 4;5 6]")
        Run(f, "plot3(x,y,z)")
        Assert.Equal("1 2 3", File.ReadAllText(p & "x"))
        Assert.Equal("10 20", File.ReadAllText(p & "y"))
        Assert.Equal("1 2" & vbCrLf & "3 4" & vbCrLf & "5 6", File.ReadAllText(p & "z"))
        Assert.Equal("1|2", File.ReadAllText(p & "info"))
        Dim w = CType(plot3.Plot3.Open(p), plugin.DrawPlot3D)
        Assert.Equal(3, w.DrawType)
        Assert.Equal({{1.0, 1}, {2, 2}, {3, 3}}, Grid(w.DataMatrix(0)))
        Assert.Equal({{10.0, 20}, {10, 20}, {10, 20}}, Grid(w.DataMatrix(1)))
        Assert.Equal({{1.0, 2}, {3, 4}, {5, 6}}, Grid(w.DataMatrix(2)))
        w.Show()
        Assert.NotNull(w.PictureBox1.Image)
        w.Close()
        ' One depth value: every y is equal, so the depth has no range to scale by.
        Run(f, "v=[10]") : Run(f, "c=[1;2;3]")
        Run(f, "plot3(x,v,c)")
        w = CType(plot3.Plot3.Open(p), plugin.DrawPlot3D)
        w.Show()
        Assert.NotNull(w.PictureBox1.Image)
        w.Close()
        ' The 2D view of values that are all equal is a flat line.
        w = New plugin.DrawPlot3D With {.DrawType = 2}
        ReDim w.DataMatrix(1)
        w.DataMatrix(0) = New plugin.Matrix With {.m = 1} : w.DataMatrix(0).SetK({{1.0, 2, 3}})
        w.DataMatrix(1) = New plugin.Matrix With {.m = 1} : w.DataMatrix(1).SetK({{5.0, 5, 5}})
        w.Show()
        Assert.NotNull(w.PictureBox1.Image)
        w.Close()
        Run(f, "contour(x,y,z,5)")
        Assert.Equal("0|5", File.ReadAllText(p & "info"))
        Dim c = plot3.Plot3.Open(p)
        c.Show()
        Assert.NotNull(CType(c.Controls(0), PictureBox).Image)
        c.Close()
        ' z = x + y on a 3×3 grid, levels 4/3 and 8/3: three segments of the line x + y = level each.
        Dim s = plot3.Plot3.Contour({0.0, 1, 2}, {0.0, 1, 2}, {{0.0, 1, 2}, {1, 2, 3}, {2, 3, 4}}, 2)
        Assert.Equal(6, s.Count)
        For Each q In s
            Assert.Equal(If(s.IndexOf(q) < 3, 4 / 3, 8 / 3), q(0) + q(1), 9)
            Assert.Equal(q(0) + q(1), q(2) + q(3), 9)
            Assert.NotEqual(q(0), q(2))
        Next
        ' A saddle cell crosses the level on all four edges and gives two segments.
        Assert.Equal(2, plot3.Plot3.Contour({0.0, 1}, {0.0, 1}, {{0.0, 1}, {1, 0}}, 1).Count)
    End Sub

    <Fact>
    Public Sub Plot3RejectsWrongSizes()
        Dim f = NewCalculator()
        Run(f, "x=[1 2 3]") : Run(f, "y=[10 20]") : Run(f, "a=[1 2;3 4]")
        Assert.Equal("矩阵维数不对应:a", Run(f, "plot3(a,y,a)"))
        Assert.Equal("矩阵维数不对应:a", Run(f, "contour(x,y,a)"))
        Assert.Equal("无法识别的矩阵变量:q", Run(f, "plot3(x,y,q)"))
        Assert.Equal("plot3函数只接收3-4个参数", Run(f, "plot3(x,y)"))
    End Sub

    Private Shared Function Opened(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().Last()
    End Function

    ' The chart, late bound: its members are the same in the library and in its stand-in.
    Private Shared Function Chart(w As Form) As Object
        Return w.Controls.Find("Chart1", True)(0)
    End Function

    <Fact>
    Public Sub PlotHandsVectorsAndFunctionsToDrawShowAndRejectsUnequalSizes()
        Dim f = NewCalculator()
        Run(f, "x=[1 2 3]") : Run(f, "y=[4 5 6]") : Run(f, "w=[1 2]")
        Run(f, "plot(x,y)")
        Dim d = Opened(Of plugin.DrawShow)()
        Assert.Equal({"x", "y"}, {d.x(0).Name, d.y(0).Name})
        Assert.NotNull(d.PictureBox1.Image)
        d.Close()
        Run(f, "g=""x^2""") : Run(f, "plot(g,x)")
        Assert.Equal({{1.0, 4, 9}}, Grid(Opened(Of plugin.DrawShow)().y(0)))
        Assert.Equal("本函数使用出错.请使用help(plot)命令进行详细查询其用法", Run(f, "plot(x,w)"))
        ' Bézier style on three points: the curve still runs across the picture.
        Run(f, "plot(x,y)")
        d = Opened(Of plugin.DrawShow)()
        d.RadioButton4.Checked = True
        Assert.Equal("贝塞尔线图形", d.Text)
        Dim img = CType(d.PictureBox1.Image, Drawing.Bitmap)
        Assert.Contains(Enumerable.Range(0, img.Height), Function(k) img.GetPixel(img.Width \ 2, k).ToArgb = Drawing.Color.Red.ToArgb)
        d.Close()
        ' Values that are all equal are drawn as a flat line.
        Run(f, "c=[5 5 5]") : Run(f, "plot(x,c)")
        d = Opened(Of plugin.DrawShow)()
        Assert.False(d.IsDisposed)
        Assert.NotNull(d.PictureBox1.Image)
        d.Close()
        ' Two series: the scale takes in a (0..10) and b (0..100), so the crosshair at mid height reads 50.
        Run(f, "a=[0 10]") : Run(f, "b=[0 100]") : Run(f, "plot(a,b,x,y)")
        d = Opened(Of plugin.DrawShow)()
        d.CheckBox1.Checked = True
        Assert.Equal(50, CDbl(d.TextBox_y.Text), 0)
        ' With the crosshair shown the plot can still be saved.
        Dim bit = CType(GetType(plugin.DrawShow).GetField("bit", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(d), Drawing.Bitmap)
        Dim file = Path.GetTempFileName()
        bit.Save(file, Drawing.Imaging.ImageFormat.Jpeg)
        Assert.True(New FileInfo(file).Length > 0)
        IO.File.Delete(file)
        d.Close()
    End Sub

    <Fact>
    Public Sub FplotSubplotAndSymbolicFplotOpenTheChart()
        Dim f = NewCalculator()
        Run(f, "x=[1 2 3]") : Run(f, "y=[4 5 6]") : Run(f, "z=[7 8 9]") : Run(f, "g=""x^2""")
        Run(f, "fplot(x,y)")
        Dim w = Opened(Of plugin.FormFPlot)()
        Assert.True(w.Number)
        Assert.Equal({"x", "y"}, {w.x(0).Name, w.y(0).Name})
        Assert.Equal(3, Chart(w).Series(0).Points.Count)
        Run(f, "subplot(x,y,x,z)")
        w = Opened(Of plugin.FormFPlot)()
        ' Pairs are taken from the end, and series added from the last pair, each in its own area.
        Assert.Equal({"z", "y"}, {w.y(0).Name, w.y(1).Name})
        Assert.Equal(2, Chart(w).ChartAreas.Count)
        Assert.Equal(Chart(w).ChartAreas(1).Name, Chart(w).Series(0).ChartArea)
        Run(f, "fplot(g,x)")
        w = Opened(Of plugin.FormFPlot)()
        Assert.Equal("x^2", w.xyName(0))
        Assert.Equal({{1.0, 4, 9}}, Grid(w.y(0)))
    End Sub

    <Fact>
    Public Sub FplotAndSubplotWindowsCloseOnPairsOfUnequalSize()
        Dim a As New plugin.Matrix With {.m = 1} : a.SetK(New Double(,) {{1, 2, 3}})
        Dim b As New plugin.Matrix With {.m = 1} : b.SetK(New Double(,) {{1, 2}})
        Dim c As New plugin.Matrix With {.m = 3} : c.SetK(New Double(,) {{1}, {2}, {3}})
        ' An error in the window's Load reaches Application.ThreadException.
        Dim err As Exception = Nothing
        Dim h As Threading.ThreadExceptionEventHandler = Sub(s, e) err = e.Exception
        AddHandler Application.ThreadException, h
        Try
            ' Merged: element counts differ, then first dimensions differ; the window says so and closes.
            For Each y In {b, c}
                Dim p As New plugin.FormFPlot With {.Number = True, .x = {a}, .y = {y}}
                Assert.Equal("出错了", Dialog(Sub() p.Show()))
                Assert.True(p.IsDisposed)
            Next
            ' Split: a pair whose sizes differ, and more x matrices than y; the window closes.
            For Each p In {New plugin.FormFPlot With {.x = {a}, .y = {b}}, New plugin.FormFPlot With {.x = {a, a}, .y = {a}}}
                p.Show()
                Assert.True(p.IsDisposed)
            Next
        Finally
            RemoveHandler Application.ThreadException, h
        End Try
        Assert.Null(err)
    End Sub

    <Fact>
    Public Sub DataplotCountsValuesIntoBins()
        Dim f = NewCalculator()
        Run(f, "a=[1 3 2 5 4 6]") : Run(f, "b=[0 2 4 6]") : Run(f, "c=[2 1]") : Run(f, "d=[1]")
        Run(f, "dataplot(a)")
        Dim w = Opened(Of plugin.FormFPlot)()
        Assert.Equal("a", w.x(0).Name)
        Assert.Equal(6, Chart(w).Series(0).Points.Count)
        Run(f, "dataplot(a,b)")
        w = Opened(Of plugin.FormFPlot)()
        Assert.Equal({{1.0, 3, 5}}, Grid(w.x(0)))
        Assert.Equal({{1.0, 2, 2}}, Grid(w.x(1)))
        Assert.Equal("c:矩阵变量里的数据不是由小到大排列的", Run(f, "dataplot(a,c)"))
        Assert.Equal("d:矩阵变量里的数据不能少于2个", Run(f, "dataplot(a,d)"))
    End Sub

    <Fact>
    Public Sub GeoplotDrawsCurveTangentAndNormal()
        Dim f = NewCalculator()
        Run(f, "h=""x^2""")
        Run(f, "geoplot(h,1,3)")
        Dim w = Opened(Of plugin.FormFPlot)()
        Assert.Equal(3, w.y.Length)
        ' Samples run from x0-10 = -9; the tangent at (1,1) has slope 2, the normal -1/2.
        Assert.Equal(81, Grid(w.y(0))(0, 0), 6)
        Assert.Equal(-19, Grid(w.y(1))(0, 0), 3)
        Assert.Equal(6, Grid(w.y(2))(0, 0), 3)
        Assert.Equal("第三个参数只能是1、2、3", Run(f, "geoplot(h,1,4)"))
    End Sub
End Class
