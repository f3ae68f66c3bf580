' Stand-in for the chart library (see DataVisualization.vbproj): the members that FormFPlot uses,
' and a plain painter for them: the areas stacked top to bottom, each with its own scales, and a
' legend at the right. Enum values are those of the library, which plugin.exe holds as numbers.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms

Namespace System.Windows.Forms.DataVisualization.Charting
    Public Enum SeriesChartType
        Point
        FastPoint
        Bubble
        Line
        Spline
        StepLine
        FastLine
        Bar
        Column = 10
        Area = 13
        Pie = 17
        Doughnut
    End Enum

    Public Enum ChartColorPalette
        None
        Bright
        Grayscale
        Excel
        Light
        Pastel
        EarthTones
        SemiTransparent
        Berry
        Chocolate
        Fire
        SeaGreen
        BrightPastel
    End Enum

    Public Enum ChartValueType
        Auto
    End Enum

    Public Enum ChartDashStyle
        NotSet
    End Enum

    Public Enum AxisEnabled
        Auto
        [True]
        [False]
    End Enum

    Public Class ChartArea
        Public Property Name As String
        Public Property BackColor As Color
        Public ReadOnly Property Area3DStyle As New ChartArea3DStyle
        Public ReadOnly Property AxisX As New Axis
        Public ReadOnly Property AxisY As New Axis
    End Class

    Public Class ChartArea3DStyle
        Public Property Enable3D As Boolean
    End Class

    Public Class Axis
        Public Property Enabled As AxisEnabled
    End Class

    Public Class Legend
        Public Property Name As String
    End Class

    Public Class DataPointCustomProperties
        Public Property IsValueShownAsLabel As Boolean
        Public Property BorderWidth As Integer = 1
    End Class

    Public Class Series
        Inherits DataPointCustomProperties
        Public Property Name As String
        Public Property ChartArea As String
        Public Property ChartType As SeriesChartType
        Public Property XValueType As ChartValueType
        Public Property YValueType As ChartValueType
        Public ReadOnly Property Points As New DataPointCollection
    End Class

    ''' <summary>Each point is {x, y}; AddY numbers its points 1, 2, 3...</summary>
    Public Class DataPointCollection
        Inherits List(Of Double())
        Public Function AddXY(ByVal xValue As Double, ByVal yValue As Double) As Integer
            Add({xValue, yValue})
            Return Count - 1
        End Function
        Public Function AddY(ByVal yValue As Double) As Integer
            Return AddXY(Count + 1, yValue)
        End Function
    End Class

    Public Class ChartAreaCollection
        Inherits Collection(Of ChartArea)
    End Class

    Public Class LegendCollection
        Inherits Collection(Of Legend)
    End Class

    Public Class SeriesCollection
        Inherits Collection(Of Series)
    End Class

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize
        Public ReadOnly Property ChartAreas As New ChartAreaCollection
        Public ReadOnly Property Legends As New LegendCollection
        Public ReadOnly Property Series As New SeriesCollection
        Public Property Palette As ChartColorPalette
        Public Property BorderlineDashStyle As ChartDashStyle
        ' The first colours of each palette, in ChartColorPalette order; None takes BrightPastel's.
        Private Shared ReadOnly Palettes() As String = {
            "#418CF0 #FCB441 #E0400A #056492 #BFBFBF #1A3B69 #FFE382 #129CDD",
            "Green Blue Purple Lime Fuchsia Teal Yellow Gray",
            "#C8C8C8 #A7A7A7 #868686 #656565 #444444 #BDBDBD #9C9C9C #7B7B7B",
            "#9999FF #993366 #FFFFCC #CCFFFF #660066 #FF8080 #0066CC #CCCCFF",
            "Lavender LavenderBlush PeachPuff LemonChiffon MistyRose Honeydew AliceBlue WhiteSmoke",
            "SkyBlue LimeGreen MediumOrchid LightCoral SteelBlue YellowGreen Turquoise HotPink",
            "#FF8000 DarkGoldenrod #C04000 OliveDrab Peru #C0C000 ForestGreen Chocolate",
            "Red Lime Blue Yellow Aqua Fuchsia #AA7814 Teal",
            "BlueViolet MediumOrchid RoyalBlue MediumVioletRed Blue Orchid MediumSlateBlue Purple",
            "Sienna Chocolate DarkRed Peru Brown SandyBrown SaddleBrown Firebrick",
            "Gold Red DeepPink Crimson DarkOrange Magenta Yellow OrangeRed",
            "SeaGreen MediumAquamarine SteelBlue DarkCyan CadetBlue MediumSeaGreen MediumTurquoise SkyBlue",
            "#418CF0 #FCB441 #E0400A #056492 #BFBFBF #1A3B69 #FFE382 #129CDD"}

        Public Sub New()
            BackColor = Color.White
            DoubleBuffered = True
            ResizeRedraw = True
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Sub SaveImage(ByVal imageFileName As String, ByVal format As ImageFormat)
            Using b As New Bitmap(Width, Height), g As Graphics = Graphics.FromImage(b)
                Draw(g)
                b.Save(imageFileName, format)
            End Using
        End Sub

        ''' <summary>
        ''' In the library, chart elements invalidate the chart themselves when a property changes;
        ''' this painter only widens partial repaints.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            ' Setting a property repaints nothing here, so a partial repaint (a menu or a dialog
            ' closing over the chart) is widened to the whole chart: what the menu changed shows.
            If e.ClipRectangle <> ClientRectangle Then Invalidate() : Return
            Draw(e.Graphics)
        End Sub

        Private Function Colour(ByVal i As Integer) As Color
            Dim names() As String = Palettes(Palette).Split(" "c)
            Dim c As Color = ColorTranslator.FromHtml(names(i Mod names.Length))
            Return If(Palette = ChartColorPalette.SemiTransparent, Color.FromArgb(150, c), c)
        End Function

        Private Sub Draw(ByVal g As Graphics)
            g.Clear(BackColor)
            Dim w As Integer = If(Legends.Count > 0, Width - 110, Width)
            For i As Integer = 0 To Series.Count - 1
                g.FillRectangle(New SolidBrush(Colour(i)), w, 20 + i * 18, 12, 12)
                g.DrawString(Series(i).Name, Font, Brushes.Black, w + 16, 18 + i * 18)
            Next
            Dim h As Integer = Height \ Math.Max(ChartAreas.Count, 1)
            For k As Integer = 0 To ChartAreas.Count - 1
                Dim a As ChartArea = ChartAreas(k), r As New Rectangle(60, k * h + 10, w - 80, h - 40)
                g.FillRectangle(New SolidBrush(a.BackColor), r)
                Dim ss As List(Of Series) = Series.Where(Function(s) s.ChartArea = a.Name AndAlso s.Points.Count > 0).ToList
                If ss.Count = 0 Then Continue For
                Dim all As IEnumerable(Of Double()) = ss.SelectMany(Function(s) s.Points)
                Dim x0 As Double = all.Min(Function(p) p(0)), x1 As Double = all.Max(Function(p) p(0))
                Dim y0 As Double = Math.Min(0, all.Min(Function(p) p(1))), y1 As Double = Math.Max(0, all.Max(Function(p) p(1)))
                If x1 = x0 Then x1 += 1 : x0 -= 1
                ' Columns keep half a step of room at both ends.
                Dim pad As Double = If(ss.Any(Function(s) s.ChartType = SeriesChartType.Column OrElse s.ChartType = SeriesChartType.Bar), (x1 - x0) / ss.Max(Function(s) s.Points.Count) / 2, 0)
                x0 -= pad : x1 += pad
                If y1 = y0 Then y1 += 1
                y1 += (y1 - y0) / 20 ' room for the value labels
                Dim px = Function(v As Double) CSng(r.Left + (v - x0) / (x1 - x0) * r.Width)
                Dim py = Function(v As Double) CSng(r.Bottom - (v - y0) / (y1 - y0) * r.Height)
                ' The grid and scale labels are drawn for every area, pie and doughnut included,
                ' whereas the library draws pie charts without axes.
                For t As Integer = 0 To 4
                    Dim gx As Single = r.Left + r.Width * t / 4, gy As Single = r.Bottom - r.Height * t / 4
                    If a.AxisX.Enabled <> AxisEnabled.False Then
                        g.DrawLine(Pens.LightGray, gx, r.Top, gx, r.Bottom)
                        g.DrawString((x0 + (x1 - x0) * t / 4).ToString("G4"), Font, Brushes.Black, gx - 12, r.Bottom + 3)
                    End If
                    If a.AxisY.Enabled <> AxisEnabled.False Then
                        g.DrawLine(Pens.LightGray, r.Left, gy, r.Right, gy)
                        g.DrawString((y0 + (y1 - y0) * t / 4).ToString("G4"), Font, Brushes.Black, 2, gy - 7)
                    End If
                Next
                g.DrawRectangle(Pens.Black, r)
                g.SetClip(r)
                For Each s As Series In ss
                    Dim c As Color = Colour(Series.IndexOf(s))
                    Dim p() As PointF = s.Points.Select(Function(q) New PointF(px(q(0)), py(q(1)))).ToArray
                    ' The 3D look: the same shape, darker, set back up and to the right.
                    If a.Area3DStyle.Enable3D Then DrawSeries(g, s, ControlPaint.Dark(c), p.Select(Function(q) New PointF(q.X + 6, q.Y - 6)).ToArray, py(0), r)
                    DrawSeries(g, s, c, p, py(0), r)
                    If s.IsValueShownAsLabel Then
                        For Each q As Double() In s.Points
                            g.DrawString(q(1).ToString("G4"), Font, Brushes.Black, px(q(0)), py(q(1)) - 15)
                        Next
                    End If
                Next
                g.ResetClip()
            Next
        End Sub

        ' p holds the points in pixels; zero is at height baseY.
        Private Sub DrawSeries(ByVal g As Graphics, ByVal s As Series, ByVal c As Color, ByVal p() As PointF, ByVal baseY As Single, ByVal r As Rectangle)
            Dim b As New SolidBrush(c), pen As New Pen(c, s.BorderWidth)
            Select Case s.ChartType
                ' A bubble is a fixed 8-pixel dot here, whereas in the library its size comes from
                ' a second Y value.
                Case SeriesChartType.Point, SeriesChartType.FastPoint, SeriesChartType.Bubble
                    For Each q As PointF In p
                        g.FillEllipse(b, q.X - 4, q.Y - 4, 8, 8)
                    Next
                ' Bar is drawn upright like Column here, whereas the library lays a Bar series out
                ' horizontally with the axes swapped.
                Case SeriesChartType.Column, SeriesChartType.Bar
                    Dim bw As Single = Math.Max(2, r.Width / p.Length / 2)
                    For Each q As PointF In p
                        g.FillRectangle(b, q.X - bw / 2, Math.Min(q.Y, baseY), bw, Math.Abs(baseY - q.Y))
                    Next
                Case SeriesChartType.Area
                    g.FillPolygon(b, {New PointF(p(0).X, baseY)}.Concat(p).Concat({New PointF(p(p.Length - 1).X, baseY)}).ToArray)
                Case SeriesChartType.Pie, SeriesChartType.Doughnut
                    Dim sum As Double = s.Points.Sum(Function(q) Math.Abs(q(1))), a0 As Single = 0, d As Integer = Math.Min(r.Width, r.Height)
                    For i As Integer = 0 To p.Length - 1
                        Dim sweep As Single = CSng(360 * Math.Abs(s.Points(i)(1)) / sum)
                        g.FillPie(New SolidBrush(Colour(i)), r.Left + (r.Width - d) \ 2, r.Top + (r.Height - d) \ 2, d, d, a0, sweep)
                        a0 += sweep
                    Next
                    ' The hole is painted white whatever the area's BackColor, whereas the library
                    ' leaves the middle of a doughnut unpainted.
                    If s.ChartType = SeriesChartType.Doughnut Then g.FillEllipse(Brushes.White, r.Left + (r.Width - d \ 2) \ 2, r.Top + (r.Height - d \ 2) \ 2, d \ 2, d \ 2)
                Case Else
                    If p.Length < 2 Then Return
                    If s.ChartType = SeriesChartType.Spline Then
                        g.DrawCurve(pen, p)
                    ElseIf s.ChartType = SeriesChartType.StepLine Then
                        g.DrawLines(pen, p.SelectMany(Function(q, i) If(i = 0, {q}, {New PointF(q.X, p(i - 1).Y), q})).ToArray)
                    Else
                        g.DrawLines(pen, p)
                    End If
            End Select
        End Sub
    End Class
End Namespace
