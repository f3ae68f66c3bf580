Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>Console sweep: special matrices and element operations, typed as a user types them.</summary>
Public Class SweepMatrixTests
    Private Shared Function Calc() As plugin.FormNumber
        ' These variables exist in every test. Each call makes a fresh calculator, so a test may
        ' overwrite them freely.
        Return NewCalculator("a=[1 2;3 4]", "c=[1 2 3;4 5 6]", "v=[1 2 3]", "x=[1 2]", "b=[3 4]", "h=[-1.5 0.5;2.5 -3.7]")
    End Function

    ''' <summary>The numbers of a result rounded to 4 places, rows split by ";": "[ 1.0000 2.5\n 3 4 ]" gives "1 2.5;3 4".</summary>
    Private Shared Function V(s As String) As String
        ' Only numbers written with a decimal point count, so lines without such numbers, such as
        ' name headers, drop out. Math.Round to 4 places turns 1/3 into 0.3333 and 2.0000000 into
        ' 2.
        Dim rows = From l In s.Split(ChrW(10)) Let n = Regex.Matches(l, "-?\d+\.\d+(E[-+]\d+)?").Cast(Of Match)
                   Where n.Any Select String.Join(" ", n.Select(Function(m) Math.Round(Double.Parse(m.Value, CultureInfo.InvariantCulture), 4).ToString(CultureInfo.InvariantCulture)))
        Return String.Join(";", rows)
    End Function

    Private Shared Sub Check(f As plugin.FormNumber, cases As String(,))
        For i = 0 To cases.GetLength(0) - 1
            ' The command appears on both sides, so a failing assertion names the command that
            ' failed.
            Assert.Equal(cases(i, 0) & " -> " & cases(i, 1), cases(i, 0) & " -> " & V(Run(f, cases(i, 0))))
        Next
    End Sub

    <Fact>
    Public Sub MatricesBuiltFromSizes()
        Dim f = Calc()
        Run(f, "z=[1 0.0004 0.002]")
        ' eye(b) gives b scaled to length 1: 3/5 and 4/5. In zeros(z,3), 0.0004 shows as 0 while
        ' 0.002 stays.
        Check(f, {{"eye(2,3)", "1 0 0;0 1 0"}, {"eye(b)", "0.6 0.8"}, {"zeros(2)", "0 0;0 0"}, {"zeros(z,3)", "1 0 0.002"},
                  {"ones(2,3)", "1 1 1;1 1 1"}, {"magic(3)", "8 1 6;3 5 7;4 9 2"}, {"hilbert(3)", "1 0.5 0.3333;0.5 0.3333 0.25;0.3333 0.25 0.2"},
                  {"pascal(3)", "1 1 1;1 2 3;1 3 6"}, {"hadamard(4)", "1 1 1 1;1 -1 1 -1;1 1 -1 -1;1 -1 -1 1"},
                  {"lehmer(3)", "1 0.5 0.3333;0.5 1 0.6667;0.3333 0.6667 1"}, {"linspace(0,1,5)", "0 0.25 0.5 0.75 1"}})
        Assert.StartsWith("17 3 4 14;", V(Run(f, "magic(4,2)")))
        ' Random values are checked only by shape (2 rows) and by lying within 0 to 100.
        Dim r = V(Run(f, "rand(100,2,3)")).Split(";"c)
        Assert.Equal(2, r.Length)
        Assert.All(r.SelectMany(Function(l) l.Split(" "c)), Sub(n) Assert.InRange(CDbl(n), 0, 100))
        r = V(Run(f, "bandsym(4,1,10)")).Split(";"c)
        ' With band width 1, row 0 is zero beyond column 1. The next line checks that the band is
        ' mirrored: entry (0,1) equals entry (1,0).
        Assert.Equal("0 0", r(0).Split(" "c)(2) & " " & r(0).Split(" "c)(3))
        Assert.Equal(r(0).Split(" "c)(1), r(1).Split(" "c)(0))
    End Sub

    <Fact>
    Public Sub MatricesBuiltFromVectors()
        Dim f = Calc()
        For Each l In {"y=[3 4 5]", "s=[2 1;1 2]", "p=[1 2 3 4]"}
            Run(f, l)
        Next
        ' cauchy gives 1/(x_i - y_j), for example 1/(1-3) = -0.5. givens(3,4) gives 3/5 and 4/5.
        ' peaks at (0,0) gives 3e⁻¹ - e⁻¹/3 = 0.981.
        Check(f, {{"hankel(v)", "1 2 3;2 3 0;3 0 0"}, {"vander(v)", "1 1 1;1 2 3;1 4 9"}, {"toeplitz(v)", "1 2 3;2 1 2;3 2 1"},
                  {"toeplitz(v,b)", "1 4;2 1;3 2"}, {"cauchy(x,y)", "-0.5 -0.3333 -0.25;-1 -0.5 -0.3333"}, {"hamilton(s)", "-1 -2;2 1"},
                  {"hurwitz(p)", "2 4 0 0;1 3 0 0;0 2 4 0;0 1 3 0;0 0 2 4"}, {"givens(3,4)", "0.6 0.8;-0.8 0.6"},
                  {"meshgrid(1:2:4)", "1 3;1 3"}, {"m=meshgrid(-1:1:1)", "-1 0 1;-1 0 1;-1 0 1"}, {"peaks(0,0)", "0.981"}})
        ' n is the transposed grid, so entry (1,1) of both m and n is 0, and peaks there gives
        ' 0.981 again.
        Run(f, "n=m'")
        Assert.Equal("0.981", V(Run(f, "peaks(m,n)")).Split(";"c)(1).Split(" "c)(1))
    End Sub

    <Fact>
    Public Sub PickingReshapingAndSums()
        Dim f = Calc()
        Run(f, "d=[1 2 3 4]")
        ' get(c,0,3) yields column 3, and disp(a,3) pads a to 3x3 with zeros. colsum(c) gives 6
        ' and 15, the sums of c's two rows.
        Check(f, {{"diag(a)", "1 0;0 4"}, {"diag(a,0,2)", "2 0;0 4"}, {"diag(a,2,0)", "3 0;0 4"}, {"get(a)", "1 2;3 4"},
                  {"get(a,2,0)", "3 4"}, {"get(a,1,2)", "2"}, {"get(c,0,3)", "3;6"}, {"disp(a)", "1 2;3 4"}, {"disp(a,3)", "1 2 0;3 4 0;0 0 0"},
                  {"disp(c,2,2)", "1 2;4 5"}, {"disp2(d,2)", "1 2;3 4"}, {"colsum(c)", "6;15"}, {"mulsum(a)", "10"}, {"mulsum(c,4)", "10"}})
        Dim all = Run(f, "disp(all,-1)")
        Assert.Contains("c =", all)
        Assert.DoesNotContain("a =", all)
    End Sub

    <Fact>
    Public Sub OrderingComparingAndFinding()
        Dim f = Calc()
        For Each l In {"q=[5 1 3]", "r=[3 1;2 4]", "t3=[3 1;1 2;2 3]", "u=[3 1 2;1 2 3]", "ii=[1 2.001]", "g=[5 1 3 7]"}
            Run(f, l)
        Next
        ' max(q,2) and min(q,2) both yield 3, the second-largest and second-smallest value.
        ' find(g,3) gives the values above 3, namely 5 and 7.
        Check(f, {{"max(q)", "5"}, {"max(q,2)", "3"}, {"min(q)", "1"}, {"min(q,2)", "3"}, {"sort(r)", "1 2;3 4"}, {"sort(r,1)", "1 3;2 4"},
                  {"sortcol(t3,1)", "1 2;2 3;3 1"}, {"sortcol2(t3,1)", "3 1;2 3;1 2"}, {"sortrow(u,1)", "1 2 3;2 3 1"},
                  {"sortrow2(u,1)", "3 2 1;1 3 2"}, {"find(g,3)", "5 7"}, {"find(g,<,4)", "1 3"}, {"find(g,=,3)", "3"}})
        Assert.Equal("2矩阵不相等。", Run(f, "isequ(x,ii)"))
        ' With 2 as the third argument, the 0.001 difference between 2 and 2.001 no longer counts.
        Assert.Equal("2矩阵相等", Run(f, "isequ(x,ii,2)"))
    End Sub

    <Fact>
    Public Sub ElementFunctionsAloneAndInExpressions()
        Dim f = Calc()
        Run(f, "w=[0.5 1]")
        ' round(h) sends -1.5 to -2 and 2.5 to 2, halves going to the even neighbour. pow(a,2) is
        ' the matrix product a·a, not squaring each element.
        Check(f, {{"abs(h)", "1.5 0.5;2.5 3.7"}, {"sqrt(9)", "3"}, {"exp(1)", "2.7183"}, {"log(e)", "1"}, {"log10(a)", "0 0.301;0.4771 0.6021"},
                  {"sin(pi)", "0"}, {"cos(0)", "1"}, {"tan(a)", "1.5574 -2.185;-0.1425 1.1578"}, {"asin(w)", "0.5236 1.5708"},
                  {"acos(0.5)", "1.0472"}, {"atan(1)", "0.7854"}, {"sinh(1)", "1.1752"}, {"cosh(1)", "1.5431"}, {"tanh(1)", "0.7616"},
                  {"round(h)", "-2 0;2 -4"}, {"floor(h)", "-2 0;2 -4"}, {"ceiling(h)", "-1 1;3 -3"}, {"truncate(h)", "-1 0;2 -3"},
                  {"sign(h)", "-1 1;1 -1"}, {"pow(a,2)", "7 10;15 22"}, {"pow(a,1)", "1 2;3 4"}})
        ' Functions inside expressions compile at run time; every operand name must still be found.
        Check(f, {{"k=sqrt(a)*2", "2 2.8284;3.4641 4"}, {"k=asin(w)+acos(w)", "1.5708 1.5708"},
                  {"k=round(h)+floor(h)-sign(h)", "-3 -1;3 -7"}})
    End Sub

    <Fact>
    Public Sub RejectedArguments()
        Dim f = Calc()
        For Each l In {"u=[5]", "q=[5 1 3]", "w=[3;4]", "t3=[3 1;1 2;2 3]"}
            Run(f, l)
        Next
        Dim cases = {
            "toeplitz(v,x,a)|Toeplitz只接受2-5个参数", "find(q)|find只接受2-4个参数", "meshgrid(a,x)|meshgrid只接受1个参数",
            "givens(a,b,c)|givens只接受1-2个参数", "sortcol(a)|sortcol:命令参数有误", "sin(a,h)|sin:命令参数有误",
            "find(zz,3)|无法识别的矩阵变量:zz", "givens(zz)|非矩阵变量或者非数字变量:zz", "toeplitz(zz)|非矩阵变量:zz",
            "hurwitz(zz)|无法识别的句柄:zz", "meshgrid(x)|错误的参数", "abs(zz)|abs:命令参数有误", "linspace(0,1,x)|linspace:命令参数有误",
            "disp(zz)|错误的参数", "peaks(a,v)|2矩阵维数不一致。", "givens(w,v)|矩阵维数不对应,行数必须一致", "k=a+c|运算出错",
            "cauchy(v,v)|数据出现除0的情况", "hamilton(a)|2n*2n的对称阵", "vander(u)|不能少于2个", "hurwitz(u)|不能少于2个",
            "max(q,4)|范围不对", "sortcol(t3,3)|第二个参数设置有误", "get(a,3,3)|矩阵设置的维数不正确", "diag(a,5,5)|设置的维数不正确",
            "pow(c,2)|运算出错。", "eye(0)|维数不正确", "zeros(0,2)|必须大于0", "ones(-1)|维数不正确", "rand(0)|不能设置为0",
            "magic(2)|不能小于3", "hilbert(0)|Hilbert方阵的n不能小于1", "pascal(0)|Pascal方阵的n不能小于1", "hadamard(3)|2的幂级数",
            "lehmer(0)|阶数不能小于1", "bandsym(5,3,10)|参数设置有误", "linspace(0,1,0)|不能小于0", "disp(a,0)|维数设置错误",
            "disp2(c,0)|维数设置错误", "mulsum(c,0)|第二个参数设置有误"}
        For Each c In cases
            Dim p = c.Split("|"c)
            ' A case passes when the output contains the expected text. A failure prints "?"
            ' beside the command that failed.
            Assert.Equal(p(0) & " -> " & p(1), p(0) & " -> " & If(Run(f, p(0)).Contains(p(1)), p(1), "?"))
        Next
    End Sub
End Class
