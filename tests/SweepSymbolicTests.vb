Imports System.Text.RegularExpressions

''' <summary>Symbolic, calculus and special-function commands typed at the matrix console.</summary>
Public Class SweepSymbolicTests
    ''' <summary>Runs line and checks the first number shown in brackets against want.</summary>
    Private Shared Sub Near(f As plugin.FormNumber, line As String, want As Double, Optional tol As Double = 0.000001)
        Dim out = Run(f, line)
        Dim m = Regex.Match(out, "\[\s*(-?[\d.]+(E[-+]?\d+)?)")
        Assert.True(m.Success, line & " -> " & out)
        Assert.True(Math.Abs(CDbl(m.Groups(1).Value) - want) < tol, line & " -> " & out)
    End Sub

    <Fact>
    Public Sub SymbolicCommands()
        ' sym with spaces around "=" stores the name without them.
        Dim f = NewCalculator("sym g = x^4", "f=""x^3+2*x""", "p=""2*3+x*2""", "q=""x^2+y""", "w=""x^2-3*x+2""", "r=""1,2,3""",
                     "tn=""tan(x)""", "g2=""1-x*sin(x)""", "p2=""atan(x)""")
        Assert.Contains("""12*x^2""", Run(f, "diffn(g,2)"))
        Assert.Contains("""2+3*x^2""", Run(f, "diffs(f)"))
        Near(f, "diffs(f,x,1)", 5)
        Near(f, "diff(f,1)", 5, 0.00001)
        Assert.Contains("""1+x+0.5*x^2+0.166666666666667*x^3""", Run(f, "taylor(exp(x),0,3)"))
        ' tan' = cos^-2; a constant or product term after "-" keeps the sign; atan' = 1/(1+x^2)
        Assert.Contains("""x+0.333333333333333*x^3+0.133333333333333*x^5""", Run(f, "taylor(tn,0,5)"))
        Near(f, "diffs(g2,x,1)", -(Math.Sin(1) + Math.Cos(1)))
        Assert.Contains("""1/(1+x^2)""", Run(f, "diffs(p2)"))
        Assert.Contains("""6+2*x""", Run(f, "simple(p)"))
        Near(f, "symvalue(q,x,y,2,3)", 7) ' names first, then values
        Assert.Contains("""(y+1)^4""", Run(f, "replace(g,x,(y+1))"))
        Assert.Matches("1\.0+\s+2\.0+\s+3\.0+ \]", Run(f, "m=symtomatrix(r)"))
        Assert.Matches("1\.0+\s+-3\.0+\s+2\.0+ \]", Run(f, "polymatrix(w)"))
    End Sub

    <Fact>
    Public Sub CalculusCommands()
        Dim f = NewCalculator("a=[1.4 2.6]", "h=""x^2-2""", "g1=""exp(-x^2)""", "v=[0.5]", "f1=""x^2+y^2-2""", "f2=""x-y""", "u=""x,y""")
        Assert.Matches("1\.0+\s+3\.0+ \]", Run(f, "int(a)"))
        Near(f, "int(x^2,0,1)", 1 / 3)
        Near(f, "int(exp(x),-inf,1)", Math.E) ' Gauss-Laguerre after x -> 1-x
        Near(f, "int(exp(x),1,-inf)", -Math.E)
        Near(f, "gaussleg(x^2,0,1)", 1 / 3) ' nodes on [-1,1], sums scaled by (b-a)/2
        Near(f, "gaussche(x^2,0,1,200)", 1 / 3, 0.0001)
        Near(f, "gaussche(x^2+1,0,1,200)", 4 / 3, 0.0001) ' the weight factor multiplies the whole sum
        Near(f, "gaussher(g1)", Math.Sqrt(Math.PI))
        Near(f, "intxy(x+y,0,2,0,x,20)", 4)
        ' x limits in y: the order of integration turns, and x and y trade places in f.
        Near(f, "intxy(x,0,y,0,1)", 1 / 6)
        ' Other variable names, also when the second one is x.
        Near(f, "intxy(s*t*t,0,1,0,2,10,s,t)", 4 / 3)
        Near(f, "intxy(s*x*x,0,1,0,2,10,s,x)", 4 / 3)
        Near(f, "intxyz(s*x*x*y*y*y,0,1,0,2,0,1,10,s,x,y)", 1 / 3)
        Near(f, "intxyz(x*y*y*z*z*z,0,1,0,2,0,3,10,x,z,y)", 18)
        Near(f, "dichotomy(h,x,0,2,0.000001)", Math.Sqrt(2), 0.00001)
        Near(f, "searchx(h,x,0.5,2,0.0001)", Math.Sqrt(2), 0.0001) ' a start with a decimal point
        Near(f, "orddiff2(y,0,1,1)", Math.E)
        ' -u''+p*u'+q*u=f: -u''+u'=0, u(0)=0, u(1)=1 gives (e^x-1)/(e-1).
        Near(f, "2orddiff(0,1,0,0,1,0,1,v)", (Math.Exp(0.5) - 1) / (Math.E - 1))
        ' The trailing m, h and precision reach the solver.
        Near(f, "roots(f1,f2,u,400,0.001,0.000000000001)", 1, 0.000000001)
    End Sub

    <Fact>
    Public Sub SpecialFunctions()
        Dim f = NewCalculator()
        Near(f, "gamma(5)", 24)
        Near(f, "gamma(2,3)", 1 - 4 * Math.Exp(-3))
        Near(f, "beta(2,3)", 1 / 12)
        Near(f, "beta(2,3,0.5)", 11 / 16)
        Near(f, "erf(-1)", -0.842700793)
        Near(f, "nordis(-1.96)", 0.0249979)
        Near(f, "expint(1)", 1.8951178)
        Near(f, "bessel(0,1)", 0.7651977)
        Near(f, "ai(0)", 0.3550281)
        Near(f, "ai(5)", 0.000108344, 0.000002) ' exp(-2/3*x^1.5)/(2*sqrt(pi)*x^0.25)
        Near(f, "sinint(1)", 0.9460831)
        Near(f, "cosint(1)", 0.3374039)
        Near(f, "cosint(1,2)", 0.4229808 - 0.3374039) ' Ci(2)-Ci(1)
        Near(f, "studis(2,5)", 0.8980605) ' P(|t|<2)
        Near(f, "x2dis(2,3)", 0.4275933)
        Near(f, "fdis(1,2,4)", 4 / 9) ' P(F>1)
        Near(f, "lapdis(1,0,1)", 1 - Math.Exp(-1) / 2)
    End Sub

    <Fact>
    Public Sub RejectedInputs()
        Dim f = NewCalculator("f=""x^3""", "h=""x^2-2""")
        For Each c In {
            "diff(f)|diff只接受2-5个参数", "diffs(f,x,1,2)|diffs只接受1-3个参数", "diffn(f,q)|错误的求导次数变量:q", "taylor(f,q)|非数字:q",
            "simple(f,2)|simple只接收一个参数.", "symvalue(f)|symvalue接收的参数个数必须大于1", "symvalue(f,q)|symvalue参数有问题:q",
            "symtomatrix(zz)|symtomatrix函数接收的符号句柄有误", "polymatrix(zz)|非多项式句柄:zz", "int(f,0)|int积分函数只接受3-4个参数",
            "intxyz(x,0,1)|intxyz只接受7-10个参数", "gaussher(f,0,inf)|错误的参数:0", "cortez(f,0,1)|cortez函数必须接受4或5个参数",
            "dichotomy(h,x,0,2)|dichotomy函数必须接受5个参数", "dichotomy(zz,x,0,2,0.1)|无法识别的函数句柄zz", "searchx(h,0)|searchx的参数个数有误",
            "roots(h,u)|roots接收的参数个数必须不小于3个", "orddiff(y,0,1)|orddiff只接受4-7个参数", "2orddiff(0,0,1,0,1,0,1,0.5,q)|参数中有错误的数字变量",
            "gamma(1,2,3,4)|Gamma只接受1-3个参数", "erf(x)|无法识别的数据或者矩阵:x", "beta(2,q,0.5)|错误的数字变量:q", "bessel(0)|bessel只接受2-3个参数",
            "cosint(q)|错误的数字变量:q", "nordis(x)|无法识别的变量:x", "studis(1)|Studis只接受2个参数", "fdis(1,2)|fdis只接受3个参数",
            "lapdis(1,0,0)|尺度参数必须大于0"}
            Dim p = c.Split("|"c)
            Assert.Contains(p(1), Run(f, p(0)))
        Next
        Assert.Contains("请检查积分表达式是否正确", Run(f, "int(x^2,0,q)")) ' generated code that does not compile
    End Sub
End Class
