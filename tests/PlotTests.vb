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
        Dim w = plot3.Plot3.Open(p)
        Assert.Equal(3, w.DrawType)
        Assert.Equal({{1.0, 1}, {2, 2}, {3, 3}}, Grid(w.DataMatrix(0)))
        Assert.Equal({{10.0, 20}, {10, 20}, {10, 20}}, Grid(w.DataMatrix(1)))
        Assert.Equal({{1.0, 2}, {3, 4}, {5, 6}}, Grid(w.DataMatrix(2)))
        w.Show()
        Assert.NotNull(w.PictureBox1.Image)
        w.Close()
        Run(f, "contour(x,y,z,5)")
        Assert.Equal("0|5", File.ReadAllText(p & "info"))
        Assert.Equal(2, plot3.Plot3.Open(p).DrawType)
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
End Class
