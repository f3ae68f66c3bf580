''' <summary>Console sweep, data and geometry: each command typed as a user would, checked by hand values.</summary>
Public Class SweepDataTests
    ''' <summary>Types every line in turn and returns what the last one added.</summary>
    Private Shared Function Go(f As plugin.FormNumber, ParamArray lines() As String) As String
        Dim o As String = ""
        For Each l In lines : o = Run(f, l) : Next
        Return o
    End Function

    <Fact>
    Public Sub StatisticsOfData()
        ' Each test builds its own calculator, so variables typed in one test never reach another.
        Dim f = NewCalculator()
        Run(f, "a=[1 2 3 4 5 6 7 8 9 10]")
        Assert.Contains("[ 0.00000000000000     -1.2000000000000 ]", Run(f, "b=datafeat(a)"))
        ' p·n whole: the mean of the two middle values; else the value at its floor.
        Assert.Contains("[ 5.50000000000000 ]", Run(f, "q=dataquan(a)"))
        ' With p = 0.35, p·n = 3.5 is not whole, so its floor 3 picks the fourth value (zero-based
        ' index 3), which is 4. The default case gives 5.5 from the fifth and sixth values, 5 and
        ' 6.
        Assert.Contains("[ 4.00000000000000 ]", Run(f, "q=dataquan(0.35,a)"))
        Go(f, "x=[1 2 3 4 5]", "y=[2 4 5 4 5]")
        ' With means 3 and 4, the deviation products sum to 6, Sxx = 10 and Syy = 6, so r =
        ' 6/sqrt(60) = 0.7745966.
        Assert.Contains("0.77459666924148", Run(f, "p=datapearson(x,y)"))
        ' Tied y values share the mean of their ranks, giving y ranks 1, 2.5, 4.5, 2.5, 4.5
        ' against x ranks 1 to 5. Then r = 7/sqrt(10·9) = 0.7378648.
        Assert.Contains("0.73786478737262", Run(f, "s=dataspearman(x,y)"))
        ' The deviation product sum 6 is divided by n = 5, not n-1, and var likewise gives 10/5 =
        ' 2.
        Assert.Contains("[ 1.20000000000000 ]", Run(f, "c=cov(x,y)"))
        Assert.Contains("[ 2.00000000000000 ]", Run(f, "v=var(x)"))
    End Sub

    <Fact>
    Public Sub PlaneFiguresAreaCentroidInertia()
        Dim f = NewCalculator()
        Go(f, "p=[0 4 4 0]", "q=[0 0 3 3]")
        ' The shoelace sum for the 4 by 3 rectangle gives 12.
        Assert.Contains("[ 12.0000000000000 ]", Run(f, "ar=pgarea(p,q)"))
        Assert.Contains("[ 2.00000000000000" & vbCrLf & "  1.50000000000000 ]", Run(f, "ce=pgcent(p,q)"))
        ' For the rectangle at the origin these are moments about the x and y axes, not about the
        ' centroid: 4·3³/3 = 36 and 3·4³/3 = 64. The third value is their sum, 100.
        Assert.Contains("[ 36.0000000000000" & vbCrLf & "  64.0000000000000" & vbCrLf & "  100.000000000000 ]", Run(f, "m=mechmoi(p,q)"))
        ' Axis through (1,0) and (0,1): x+y=1 gives 50, its normal through (1,0) gives 14.
        Assert.Contains("[ 50.0000000000000" & vbCrLf & "  14.0000000000000", Go(f, "dx=[1 0]", "dy=[0 1]", "m=mechmoi(p,q,dx,dy)"))
        ' Concave: the triangle (0,0),(4,0),(0,4) less the notch (4,0),(1,1),(0,4).
        Go(f, "p=[4 1 0 0]", "q=[0 1 4 0]")
        ' The triangle's area 8 less the notch's area 4.
        Assert.Contains("[ 4.00000000000000 ]", Run(f, "ar=pgarea(p,q)"))
        ' Area-weighted centroids: (8·4/3 - 4·5/3)/4 = 1 on each axis.
        Assert.Contains("[ 1.00000000000000" & vbCrLf & "  1.00000000000000 ]", Run(f, "ce=pgcent(p,q)"))
        ' The triangle's ∫y²dA is 64/3, and the notch's is 14, leaving 22/3 = 7.3333 about each
        ' axis. By symmetry both axes match, and the polar value is 44/3.
        Assert.Contains("[ 7.33333333333333" & vbCrLf & "  7.33333333333333" & vbCrLf & "  14.6666666666667 ]", Run(f, "m=mechmoi(p,q)"))
    End Sub

    <Fact>
    Public Sub LinesPlanesAndSurfacesInSpace()
        Dim f = NewCalculator()
        Go(f, "p1=[0 0 0]", "p2=[1 0 0]", "q1=[0 1 0]", "u1=[0 0 1]", "c1=[1 0 1]", "d1=[1 1 0]")
        ' The lines through (1,1,1),(3,3,1) and (0,2,1),(2,0,1) cross at s1 itself.
        Assert.Contains("[ 1.00000000000000     1.00000000000000     1.00000000000000 ]",
                        Go(f, "s1=[1 1 1]", "s2=[3 3 1]", "t1=[0 2 1]", "t2=[2 0 1]", "r=geolineinter(s1,s2,t1,t2)"))
        ' The x-axis and its parallel through (0,1,0) do not meet.
        Assert.Equal("2直线没有交点", Go(f, "e1=[1 1 0]", "r=geolineinter(p1,p2,q1,e1)"))
        ' The expected value is pi/4, the angle between the vectors (1,0,0) and (1,1,0).
        Assert.Contains("0.78539816339744", Run(f, "an=geolineangle(p2,d1)"))
        ' x-axis and the line through (0,0,1),(0,1,0): 1/sqrt(2).
        Assert.Contains("0.70710678118654", Run(f, "ds=geolinespace(p1,p2,u1,q1)"))
        ' The y-axis and the vertical line through (2,0) are 2 apart along x.
        Assert.Contains("[ 2.00000000000000 ]", Go(f, "z1=[2 0 0]", "z2=[2 0 5]", "ds=geolinespace(p1,q1,z1,z2)"))
        ' A 1x4 plane row. Here it is 0x + 0y + 1z - 2 = 0, the plane z = 2.
        Run(f, "pl=[0 0 1 -2]")
        ' The line from the origin through (1,0,1) rises at 45° and meets z = 2 at (2,0,2).
        Assert.Contains("0.78539816339744", Run(f, "an=geolpangle(p1,c1,pl)"))
        Assert.Contains("[ 2.00000000000000     0.00000000000000     2.00000000000000 ]", Run(f, "r=geolpinter(p1,c1,pl)"))
        Assert.Equal("u1 变量的维数必须是1*4的.", Run(f, "r=geolpinter(p1,c1,u1)"))
        ' The x-axis meets the sphere of radius 3 at x = ±3; the output must contain (3,0,0).
        Assert.Contains("[ 3.00000000000000     0.00000000000000     0.00000000000000 ]", Run(f, "r=geolsinter(p1,p2,x^2+y^2+z^2-9)"))
        ' The distance from (1,0,1) to x+y+z = 0 is 2/sqrt(3).
        Assert.Contains("[ 1.15470053837925 ]", Go(f, "pn=[1 1 1 0]", "d=geoppspace(c1,pn)"))
        ' The point (1,0,1) lies sqrt(1²+1²) from the y-axis.
        Assert.Contains("[ 1.41421356237310 ]", Run(f, "d=geoplspace(c1,p1,q1)"))
    End Sub

    <Fact>
    Public Sub SequencesAndCoordinateTransform()
        Dim f = NewCalculator()
        ' Geometric terms: first term 2, ratio 3, four terms.
        Assert.Contains("[ 2.00000000000000     6.00000000000000     18.0000000000000     54.0000000000000 ]", Run(f, "s=seq(2,3,4)"))
        Assert.Contains("0.07407407407407", Run(f, "s=seq(2,3,4,1)"))
        ' Each term is f of the one before: 1, 1²+1 = 2, 5, 26.
        Assert.Contains("[ 1.00000000000000     2.00000000000000     5.00000000000000     26.0000000000000 ]", Run(f, "s=seqf(1,x^2+1,4)"))
        ' A quoted string variable serves as the function, giving 1, 2, 4, 8.
        Assert.Contains("8.00000000000000", Go(f, "g=""x*2""", "s=seqf(1,g,4)"))
        Dim o = Go(f, "x=[1 0]", "y=[0 1]", "p=transf(x,y,0)")
        Assert.Contains("px =" & vbCrLf & "[ 1.00000000000000     0.00000000000000 ]", o)
        Assert.Contains("py =", o)
        ' The angle is in radians: pi turns both points half round.
        o = Run(f, "p=transf(x,y,pi)")
        Assert.Contains("px =" & vbCrLf & "[ -1.0000000000000 ", o)
        Assert.Contains("-1.0000000000000 ]", o)
    End Sub

    <Fact>
    Public Sub PrimesAndClearingVariables()
        Dim f = NewCalculator()
        Assert.Equal("是素数.", Run(f, "isprime(2)"))
        ' This value exceeds Int32.MaxValue, so the check must work past 32-bit integers.
        Assert.Equal("是素数.", Run(f, "isprime(2147483659)"))
        ' 91 = 7·13, and the reported divisor is 7.
        Assert.Equal("非素数.因为其有一个质数:7", Run(f, "isprime(91)"))
        Run(f, "a=[1 2]")
        Assert.Equal("a:变量已经清除", Run(f, "die(a)"))
        ' After die, the name is gone, so reading it and clearing it again both fail.
        Assert.Equal("数据有误", Run(f, "b=a"))
        Assert.Equal("无法识别的变量名称:a", Run(f, "die(a)"))
        Assert.Equal("变量清除完毕", Run(f, "die(all)"))
    End Sub

    <Fact>
    Public Sub RangesCopiesTransposesScalarsAndClc()
        Dim f = NewCalculator()
        Assert.Contains("[ 1.00000000000000     1.50000000000000     2.00000000000000     2.50000000000000     3.00000000000000 ]", Run(f, "r=1:0.5:3"))
        ' With no step given, the range counts down by 1 from 5.
        Assert.Contains("[ 5.00000000000000     4.00000000000000     3.00000000000000", Run(f, "r=5:1"))
        ' The end is not passed when the span is no whole number of steps.
        Assert.EndsWith("[ 1.00000000000000     3.00000000000000 ]", Run(f, "r=1:2:4"))
        Run(f, "a=[1 2 3;4 5 6]")
        Assert.Contains("[ 1.00000000000000     2.00000000000000     3.00000000000000", Run(f, "b=a"))
        ' The apostrophe transposes the 2x3 matrix, so the first row becomes 1 4.
        Assert.Contains("[ 1.00000000000000     4.00000000000000" & vbCrLf & "  2.00000000000000", Run(f, "c=a'"))
        Assert.Contains("[ 6.00000000000000 ]", Go(f, "x=3", "y=x*2"))
        Assert.Equal("", Run(f, "clc"))
        ' clc must also empty the calculator's text display, not only return nothing.
        Assert.Equal("", f.RichTextBox_math1.Text)
    End Sub

    <Fact>
    Public Sub ErrorPathsCountsNonNumbersAndSizes()
        Dim f = NewCalculator()
        Go(f, "a=[1 2 3 4 5 6 7 8 9 10]", "x=[1 2 3 4 5]", "z=[1 2]", "p1=[0 0 0]", "p2=[1 0 0]")
        ' Bad argument counts.
        Assert.Equal("pgarea只接受2个参数", Run(f, "pgarea(x)"))
        Assert.Equal("mechmoi函数只接收2、4个参数", Run(f, "mechmoi(x,x,z)"))
        Assert.Equal("geolinespace只接受4个参数", Run(f, "geolinespace(p1,p2,p1)"))
        Assert.Equal("transf只接受3、5、6个参数", Run(f, "transf(x,x,x,1)"))
        Assert.Equal("seq只接受2-4个参数", Run(f, "seq(2)"))
        Assert.Equal("datapearson接收的参数个数不得少于2个", Run(f, "datapearson(x)"))
        Assert.Equal("cov:命令参数有误.请使用help(cov)进行详细查询其用法", Run(f, "cov(x)"))
        ' Arguments that are not numbers or not known matrices.
        Assert.Equal("错误的数据", Run(f, "seq(q,3)"))
        Assert.Equal("此参数必须为数字变量:q", Run(f, "dataquan(q,a)"))
        Assert.Equal("isprime:命令参数有误.请使用help(isprime)进行详细查询其用法", Run(f, "isprime(abc)"))
        Assert.Equal("数据有误", Run(f, "r=q:3"))
        Assert.Equal("无法识别的矩阵变量:zz", Run(f, "datafeat(zz)"))
        Assert.Equal("错误的变量:zz", Run(f, "geolineinter(p1,p2,p1,zz)"))
        ' Sizes and values the commands refuse.
        Assert.Equal("矩阵维数不对应.", Run(f, "cov(x,z)"))
        Assert.Equal("维数不一致", Run(f, "var(x,z)"))
        Assert.Equal("矩阵维数不对应:z", Run(f, "pgarea(x,z)"))
        Assert.Equal("z:矩阵变量维数与前面的矩阵变量的维数不对应", Run(f, "datapearson(x,z)"))
        Assert.Equal("x,y坐标矩阵维数不对应:x、z", Run(f, "transf(x,z,1)"))
        Assert.Equal("错误的变量:z", Run(f, "geolineangle(p1,z)"))
        ' Five values are refused here, while the ten values of a in StatisticsOfData are
        ' accepted.
        Assert.StartsWith("本程序规定", Run(f, "datafeat(x)"))
        Assert.Equal("此参数的范围必须是在[0,1)之间:1.5", Run(f, "dataquan(1.5,a)"))
        Assert.Equal("数据数不能小于1:0", Run(f, "seq(2,3,0)"))
        ' Passing p1 twice gives a zero direction, so no line exists.
        Assert.Equal("提供的坐标数据不能构成一条直线", Go(f, "pl=[0 0 1 0]", "geolpangle(p1,p1,pl)"))
    End Sub
End Class
