''' <summary>
''' plot3.exe: plot3 and contour (FormNumber.12.vb Plot3) write plot3.x, plot3.y, plot3.z and
''' plot3.info beside it and start it; it shows them in the calculator's own DrawPlot3D.
''' </summary>
Public Module Plot3
    Sub Main()
        Application.Run(Open(Application.StartupPath & "\plot3."))
    End Sub

    ''' <summary>
    ''' path ends in "plot3.". x holds len(x) values, y len(y), z len(x) lines of len(y) values; they
    ''' become three len(x)×len(y) grids: x(i,j)=x(i), y(i,j)=y(j), z(i,j). Info "1|" gives the 3D
    ''' view (DrawType 3, plot3), "0|" the 2D one (DrawType 2, contour).
    ''' </summary>
    Function Open(ByVal path As String) As plugin.DrawPlot3D
        Dim x() As String = IO.File.ReadAllText(path & "x").Split(" "c)
        Dim y() As String = IO.File.ReadAllText(path & "y").Split(" "c)
        Dim z() As String = IO.File.ReadAllLines(path & "z")
        Dim f As New plugin.DrawPlot3D, i, j, k As Integer
        ReDim f.DataMatrix(2)
        For k = 0 To 2
            Dim g(x.Length - 1, y.Length - 1) As Double
            For i = 0 To x.Length - 1
                For j = 0 To y.Length - 1
                    g(i, j) = CDbl(If(k = 0, x(i), If(k = 1, y(j), z(i).Split(" "c)(j))))
                Next
            Next
            f.DataMatrix(k) = New plugin.Matrix With {.m = x.Length}
            f.DataMatrix(k).SetK(g)
        Next
        f.DrawType = If(IO.File.ReadAllText(path & "info").StartsWith("1"), 3, 2)
        Return f
    End Function
End Module
