''' <summary>
''' plot3.exe: plot3 and contour (FormNumber.Plot3) write plot3.x, plot3.y, plot3.z and
''' plot3.info beside it and start it; it shows plot3 in the calculator's own DrawPlot3D and
''' contour as contour lines in a window of its own.
''' </summary>
Public Module Plot3
    Sub Main()
        Application.Run(Open(Application.StartupPath & "\plot3."))
    End Sub

    ''' <summary>
    ''' path ends in "plot3.". x holds len(x) values, y len(y), z len(x) lines of len(y) values, so
    ''' z(i,j) belongs to x(i), y(j). Info "1|" gives the 3D view (DrawType 3) of the three
    ''' len(x)×len(y) grids x(i,j)=x(i), y(i,j)=y(j), z(i,j); "0|k" the contour lines of k levels.
    ''' </summary>
    Function Open(ByVal path As String) As Form
        Dim x() As Double = Array.ConvertAll(IO.File.ReadAllText(path & "x").Split(" "c), Function(s) CDbl(s))
        Dim y() As Double = Array.ConvertAll(IO.File.ReadAllText(path & "y").Split(" "c), Function(s) CDbl(s))
        Dim lines() As String = IO.File.ReadAllLines(path & "z")
        Dim z(x.Length - 1, y.Length - 1) As Double, i, j, k As Integer
        For i = 0 To x.Length - 1
            Dim row() As String = lines(i).Split(" "c)
            For j = 0 To y.Length - 1
                z(i, j) = CDbl(row(j))
            Next
        Next
        Dim info() As String = IO.File.ReadAllText(path & "info").Split("|"c)
        If info(0) <> "1" Then Return ContourWindow(x, y, Contour(x, y, z, CInt(info(1))))
        Dim f As New plugin.DrawPlot3D With {.DrawType = 3}
        ReDim f.DataMatrix(2)
        For k = 0 To 2
            Dim g(x.Length - 1, y.Length - 1) As Double
            For i = 0 To x.Length - 1
                For j = 0 To y.Length - 1
                    g(i, j) = If(k = 0, x(i), If(k = 1, y(j), z(i, j)))
                Next
            Next
            f.DataMatrix(k) = New plugin.Matrix With {.m = x.Length}
            f.DataMatrix(k).SetK(g)
        Next
        Return f
    End Function

    ''' <summary>
    ''' Contour lines of z(i,j) over x(i), y(j) at k levels evenly spaced strictly between the least
    ''' and the greatest z. In each grid cell the edges where z crosses a level give points by linear
    ''' interpolation, joined in pairs as segments {x1, y1, x2, y2} (marching squares).
    ''' </summary>
    Function Contour(ByVal x() As Double, ByVal y() As Double, ByVal z(,) As Double, ByVal k As Integer) As List(Of Double())
        Dim s As New List(Of Double()), zmin As Double = Double.MaxValue, zmax As Double = Double.MinValue
        For Each v As Double In z
            zmin = Math.Min(zmin, v) : zmax = Math.Max(zmax, v)
        Next
        For l As Integer = 1 To k
            Dim c As Double = zmin + (zmax - zmin) * l / (k + 1)
            For i As Integer = 0 To x.Length - 2
                For j As Integer = 0 To y.Length - 2
                    ' The cell's corners in turn round it; edge e runs from corner e to corner e+1.
                    Dim ci() As Integer = {i, i + 1, i + 1, i, i}, cj() As Integer = {j, j, j + 1, j + 1, j}
                    Dim p As New List(Of Double)
                    For e As Integer = 0 To 3
                        Dim z0 As Double = z(ci(e), cj(e)), z1 As Double = z(ci(e + 1), cj(e + 1))
                        If (z0 < c) <> (z1 < c) Then
                            Dim t As Double = (c - z0) / (z1 - z0)
                            p.Add(x(ci(e)) + t * (x(ci(e + 1)) - x(ci(e))))
                            p.Add(y(cj(e)) + t * (y(cj(e + 1)) - y(cj(e))))
                        End If
                    Next
                    For e As Integer = 0 To p.Count - 4 Step 4
                        s.Add(p.GetRange(e, 4).ToArray)
                    Next
                Next
            Next
        Next
        Return s
    End Function

    ''' <summary>contour's window: the segments drawn on a Bitmap in a PictureBox, x across and y up.</summary>
    Function ContourWindow(ByVal x() As Double, ByVal y() As Double, ByVal s As List(Of Double())) As Form
        Dim w As New Form With {.Text = "contour", .ClientSize = New Size(600, 500)}
        Dim box As New PictureBox With {.Size = w.ClientSize, .Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.StretchImage}
        w.Controls.Add(box)
        Dim bit As New Bitmap(box.Width, box.Height)
        Dim graphic As Graphics = Graphics.FromImage(bit)
        Dim xmin As Double = x.Min, ymin As Double = y.Min
        Dim xs As Double = (box.Width - 40) / (x.Max - xmin), ys As Double = (box.Height - 40) / (y.Max - ymin)
        graphic.DrawRectangle(Pens.Black, 20, 20, box.Width - 40, box.Height - 40)
        For Each q As Double() In s
            graphic.DrawLine(Pens.Blue, CSng(20 + (q(0) - xmin) * xs), CSng(box.Height - 20 - (q(1) - ymin) * ys),
                             CSng(20 + (q(2) - xmin) * xs), CSng(box.Height - 20 - (q(3) - ymin) * ys))
        Next
        box.Image = bit
        Return w
    End Function
End Module
