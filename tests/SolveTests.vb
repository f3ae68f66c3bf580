''' <summary>Solvers, polynomials, fitting, interpolation and transforms typed at the matrix console.</summary>
Public Class SolveTests
    <Fact>
    Public Sub LinearSolversGiveTheSameSolution()
        ' 2x+y=3, x+3y=5: x=0.8, y=1.4.
        Dim f = NewCalculator("a=[2 1;1 3]", "b=[3;5]")
        For Each cmd In {"gauss", "cra", "cra2", "solve", "solve2", "bandwidth"}
            Dim out = Run(f, "x=" & cmd & "(a,b)")
            Assert.Contains("0.80000000000000", out)
            Assert.Contains("1.40000000000000", out)
        Next
        ' Singular but consistent: solve sets the free unknown to 0, solve2 to 1; null solves a*x=0.
        Run(f, "s=[1 2;2 4]") : Run(f, "c=[3;6]")
        Assert.Matches("3\.0+\s+0\.0+ \]", Run(f, "x=solve(s,c)"))
        Assert.Matches("1\.0+\s+1\.0+ \]", Run(f, "x=solve2(s,c)"))
        Assert.Contains("-0.5000000000000", Run(f, "x=null(s)"))
    End Sub

    <Fact>
    Public Sub SparseSolvers()
        ' Tridiagonal rows [sub diag super]: 2x0+x1=1, x0+2x1+x2=2, x1+2x2+x3=3, x2+2x3=4.
        Dim f = NewCalculator("w=[0 2 1;1 2 1;1 2 1;1 2 0]", "r=[1;2;3;4]")
        Assert.Matches("0\.0+\s+1\.0+\s+0\.0+\s+2\.0+ \]", Run(f, "x=sptri3(w,r)"))
        ' Skyline storage of [4 1 0;1 4 1;0 1 4]: rows [4], [1 4], [1 4].
        Run(f, "v=[4;1;4;1;4]") : Run(f, "i=[0;1;3;5]") : Run(f, "b=[1;2;3]")
        Dim out = Run(f, "x=spvarbandw(v,i,b)")
        Assert.Contains("0.17857142857142", out)
        Assert.Contains("0.67857142857142", out)
        ' [1 1 1;1 1 0;1 0 1]*x=[6;3;4]: eliminating with row 1 fills in row 2's column 3 and row 3's column 2.
        Run(f, "v=[1 1 1 1 1 1 1]") : Run(f, "c=[1 2 3 1 2 1 3]") : Run(f, "r=[1 1 1 2 2 3 3]") : Run(f, "b=[6;3;4]")
        Assert.Matches("1\.0+\s+2\.0+\s+3\.0+ \]", Run(f, "x=spsolve(v,c,r,b)"))
        Assert.Contains("[ 3.00000000000000 ]", Run(f, "k=sprank(v,c,r)"))
        ' [1 1;1 0] needs the same fill-in; [1 2 3;4 5 6] has more columns than rows; [0 1;0 1] has no pivot in column 1.
        Run(f, "v=[1 1 1]") : Run(f, "c=[1 2 1]") : Run(f, "r=[1 1 2]")
        Assert.Contains("[ 2.00000000000000 ]", Run(f, "k=sprank(v,c,r)"))
        Run(f, "v=[1 2 3 4 5 6]") : Run(f, "c=[1 2 3 1 2 3]") : Run(f, "r=[1 1 1 2 2 2]")
        Assert.Contains("[ 2.00000000000000 ]", Run(f, "k=sprank(v,c,r)"))
        Run(f, "v=[1 1]") : Run(f, "c=[2 2]") : Run(f, "r=[1 2]")
        Assert.Contains("[ 1.00000000000000 ]", Run(f, "k=sprank(v,c,r)"))
        ' Rows out of order: the rank fails and says so.
        Run(f, "r=[2 1]")
        Assert.Equal("运算出错.请仔细检查稀疏矩阵求解格式是否正确.", Run(f, "k=sprank(v,c,r)"))
        ' x0+x1=2 and a second row with no entries: the free unknown is 1.
        Run(f, "c=[1 2]") : Run(f, "r=[1 1]") : Run(f, "b=[2;0]")
        Assert.Matches("1\.0+\s+1\.0+ \]", Run(f, "x=spsolve(v,c,r,b)"))
    End Sub

    <Fact>
    Public Sub LinearProgramming()
        ' max 3x1+5x2, x1<=4, 2x2<=12, 3x1+2x2<=18.
        Dim f = NewCalculator("a=[1 0;0 2;3 2]", "b=[4;12;18]", "z=[3 5]", "c=[-1;-1;-1]")
        Dim out = Run(f, "r=linprog(a,b,z,c)")
        Assert.Contains("x1=2" & vbLf & "x2=6" & vbLf & "max=36", out.Replace(vbCr, ""))
        ' Sign entry 0 leaves x1 free (-3<=x1<=5): its negative part keeps its cost.
        f = NewCalculator("a=[1;1]", "b=[5;-3]", "z=[1]", "c=[-1;1]", "s=[0]")
        out = Run(f, "r=linprog(a,b,z,c,1,s)").Replace(vbCr, "")
        Assert.Contains("x1∈R", out)
        Assert.Contains("x1=5" & vbLf & "max=5", out)
        Assert.Contains("x1=-3" & vbLf & "min=-3", Run(f, "r=linprog(a,b,z,c,0,s)").Replace(vbCr, ""))
        ' A negative sign entry keeps x1<=0.
        Run(f, "s=[-1]")
        out = Run(f, "r=linprog(a,b,z,c,1,s)").Replace(vbCr, "")
        Assert.Contains("x1≤0", out)
        Assert.Contains("max=0", out)
        ' No x1>=0 has x1<=-1.
        f = NewCalculator("a=[1]", "b=[-1]", "z=[1]", "c=[-1]")
        out = Run(f, "r=linprog(a,b,z,c)")
        Assert.Contains("求解失败", out)
        Assert.DoesNotContain("max=", out)
    End Sub

    <Fact>
    Public Sub MatrixPolynomials()
        Dim f = NewCalculator("p=[1 -3 2]", "q=[1 1]", "g=[1 -1]")
        Assert.Contains("p*q=x^3-2*x^2-x+2", Run(f, "y=polymul(p,q)"))
        Assert.Contains("p/q=x-4", Run(f, "y=polydiv(p,q)"))
        Assert.Contains("p%q=6", Run(f, "y=polymod(p,q)"))
        Assert.Contains("(p,g)=x-1", Run(f, "y=polyfactors(p,g)"))
        ' One argument: rows (c0,c1,c2,c3) = (c0*x^2+c1*x+c2)^c3, here (x-1)*(x-2).
        Assert.Matches("1\.0+\s+-1\.0+\s+1\.0+\s+0\.0+\s+1\.0+\s+-2\.0+\s+1\.0+ \]", Run(f, "y=polyfactors(p)"))
    End Sub

    <Fact>
    Public Sub SymbolicPolynomials()
        Dim f = NewCalculator("sym f=x^3-3*x+2", "sym g=x^2+2*x-3")
        Assert.Contains("""x-1""", Run(f, "h=polyfactors(f,g)"))
        Assert.Contains("""x^5+2*x^4-6*x^3-4*x^2+13*x-6""", Run(f, "h=polymul(f,g)"))
        Assert.Contains("""x-2""", Run(f, "h=polydiv(f,g)"))
        Assert.Contains("""4*x-4""", Run(f, "h=polymod(f,g)"))
        ' Distinct real roots in [x,+inf): -2 and 1.
        Assert.Contains("2.00000000000000", Run(f, "n=polysturm(f,-2)"))
        Assert.Contains("1.00000000000000", Run(f, "n=polysturm(f,-1.9)"))
        Run(f, "p=[2 -2 -10 -6]")
        Assert.Equal("h=" & vbLf & """2*(x-3)*(x+1)^2""", Run(f, "h=polyroots2(p)").Replace(vbCr, ""))
        Run(f, "p=[1 0 0 -8]")
        Assert.Contains("""(x^2+2*x+4)*(x-2)""", Run(f, "h=polyroots2(p)"))
        Assert.Contains("""2.5*x^3-1.5*x""", Run(f, "h=polycreate(2,3)"))
        Assert.Contains("""8*x^3-12*x""", Run(f, "h=polycreate(4,3)"))
    End Sub

    <Fact>
    Public Sub FittingAndInterpolation()
        Dim f = NewCalculator("x=[1;2;3;4]", "y=[2;4;6;8.5]", "xi=[1 2 3]", "yi=[1 4 9]", "sx=[0;1;2;3;4]", "sy=[0;1;8;27;64]")
        Assert.Matches("""2\.15\*x-0\.250*\d?""", Run(f, "f=polyfit(x,y,1)"))
        Assert.Contains("+2.15*x""", Run(f, "l=linefit(x,y)"))
        Run(f, "y2=[2;4;6;8]")
        Assert.Contains("""2*x""", Run(f, "f=polyfit(x,y2,1)")) ' a zero constant leaves the text ending in x^1
        Assert.Contains("6.25000000000000", Run(f, "z=interpl(xi,yi,2.5)"))
        ' A cubic is reproduced by the clamped spline given its end slopes 0 and 48.
        Assert.Contains("15.6250000000000", Run(f, "s=spline(sx,sy,0,48,2.5)"))
        ' fit maps [0,2] to [-1,1]: x^3 becomes (x+1)^3.
        Assert.Matches("""1\.0+\d*\*x\^3\+3\.0+\d*\*x\^2\+", Run(f, "q=fit(x^3,0,2,3)"))
        ' fit2's normal equations are built on [a,b]: the least-squares cubic of e^x on [-1,1].
        Run(f, "g=""exp(x)""")
        Assert.Matches("""0\.17\d*\*x\^3\+0\.53\d*\*x\^2\+0\.99\d*\*x\+0\.99\d*""", Run(f, "fit2(g,-1,1,3)"))
        ' On [0,1] the least-squares line of x^2 is x-1/6.
        Run(f, "g=""x^2""")
        Assert.Matches("""(1|0\.9{6,}\d*)\*x-0\.16666\d*""", Run(f, "fit2(g,0,1,1)"))
    End Sub

    <Fact>
    Public Sub Transforms()
        Dim f = NewCalculator("s=[1;2;3;4]")
        For Each cmd In {"dft", "fft"}
            Assert.Matches("10\.0+\s+0\.0+\s+-2\.0+\s+2\.0+\s+-2\.0+\s+\S+\s+-2\.0+\s+-2\.0+ \]", Run(f, "g=" & cmd & "(s,4)"))
        Next
        For Each cmd In {"idft", "ifft"}
            Assert.Matches("^g =\s+\[ 1\.0+\s+\S+\s+2\.0+\s+\S+\s+3\.0+\s+\S+\s+4\.0+\s+\S+ \]$", Run(f, "h=" & cmd & "(g)").Replace("h =", "g ="))
        Next
    End Sub

    <Fact>
    Public Sub RejectedInputs()
        Dim f = NewCalculator("s=[1 2;2 4]", "c=[3;7]", "k=[1 2 3;4 5 6]", "b=[1;2]", "w=[1 2 1;1 2 1;1 2 0]", "r=[1;2;3]",
                      "v=[4;1;-4;1;4]", "i=[0;1;3;5]", "x=[1;2]", "y=[1;4;9]", "sig=[1;2;3;4]")
        Assert.StartsWith("求解失败.请检查矩阵维数是否对应，或者矩阵是否非奇异", Run(f, "z=gauss(s,c)"))
        Assert.StartsWith("计算出错。请仔细检查矩阵。是否是行列式非0的方阵", Run(f, "z=cra(s,c)"))
        Assert.StartsWith("计算出错。请仔细检查矩阵。是否是行列式非0的方阵", Run(f, "z=cra2(k,b)"))
        Assert.Equal("求解失败，请仔细检查矩阵是否有误", Run(f, "z=solve(s,c)"))
        Assert.Equal("求解失败.请检查矩阵维数是否对应.", Run(f, "z=solve2(s,c)"))
        Assert.StartsWith("计算出错。请仔细检查矩阵。是否维数一致", Run(f, "z=bandwidth(s,c)"))
        Assert.StartsWith("求解失败.请仔细检查第一个参数矩阵是否是m*3", Run(f, "z=sptri3(w,r)"))
        Assert.StartsWith("程序执行失败", Run(f, "z=spvarbandw(v,i,r)"))
        Assert.StartsWith("插值失败", Run(f, "z=interpl(r,y,2)"))
        Assert.StartsWith("函数执行有误", Run(f, "z=spline(r,y,0,0,2)"))
        Assert.Equal("运算出错", Run(f, "z=polyfit(x,b,3)"))
        Assert.Equal("请检查输入的格式是否符合本程序标准.", Run(f, "z=fft(sig,3)"))
        Assert.Equal("数字变量超出范围:5", Run(f, "z=dft(sig,5)"))
        Assert.Equal("参数有误", Run(f, "z=polycreate(7,3)"))
    End Sub
End Class
