''' <summary>Matrix library part 1, through the console: a=[...] then the command.</summary>
Public Class MatrixCoreTests
    ''' <summary>
    ''' a and b are invertible 2×2, c is 2×3, q is singular with rank 1 (row 2 is twice row 1), and
    ''' z is diagonal.
    ''' </summary>
    Private Shared Function Calc() As plugin.FormNumber
        Return NewCalculator("a=[1 2;3 4]", "b=[5 6;7 8]", "c=[1 2 3;4 5 6]", "q=[1 2;2 4]", "z=[1 0;0 2]")
    End Function

    <Fact>
    Public Sub ArithmeticWithMatricesAndNumbers()
        Dim f = Calc()
        ' a+b = [6 8;10 12]; the check matches row 2.
        Assert.Contains("10.0000000000000     12.0000000000000", Run(f, "add(a,b)"))
        Assert.Contains("5.00000000000000     6.00000000000000", Run(f, "add(a,2)"))
        Assert.Contains("-4.0000000000000      -4.0000000000000", Run(f, "sub(a,b)"))
        Assert.Contains("2.00000000000000     3.00000000000000", Run(f, "sub(a,1)"))
        Assert.Equal("维数不一致", Run(f, "sub(a,c)"))
        Assert.Equal("维数不一致", Run(f, "sub(c,a)"))
        ' a*b = [19 22;43 50], which is a matrix product, not element by element.
        Assert.Contains("43.0000000000000     50.0000000000000", Run(f, "mul(a,b)"))
        ' Row 2 of a*c is 3*[1 2 3] + 4*[4 5 6] = [19 26 33].
        Assert.Contains("19.0000000000000     26.0000000000000     33.0000000000000", Run(f, "mul(a,c)"))
        ' Row 2 is 3/7 and 4/8, so div divides element by element.
        Assert.Contains("0.42857142857142     0.50000000000000", Run(f, "div(a,b)"))
        ' The result [1 1;3 2] equals a times the inverse of z, which is [1 0;0 0.5].
        Assert.Contains("3.00000000000000     2.00000000000000", Run(f, "div2(a,z)"))
        ' The last row of the 4×4 Kronecker product is 4*[0 2] beside 3*[0 2], giving [0 6 0 8].
        Assert.Contains("0.00000000000000     6.00000000000000     0.00000000000000     8.00000000000000", Run(f, "kron(a,z)"))
        Dim t = Run(f, "d=t(c)")
        Assert.Contains("3.00000000000000     6.00000000000000 ]", t)
        ' Transposing with t() and with ' must print the same text.
        Assert.Equal(t, Run(f, "d=c'"))
        ' mulsum sums in row order: 1+…+6 = 21, and the first four give 1+2+3+4 = 10. Column order
        ' would give 12.
        Assert.Contains("[ 21.0000000000000 ]", Run(f, "mulsum(c)"))
        Assert.Contains("[ 10.0000000000000 ]", Run(f, "mulsum(c,4)"))
        Assert.Contains("[ 5.00000000000000 ]", Run(f, "trace(a)"))
    End Sub

    <Fact>
    Public Sub DeterminantsInversesAndConditionNumbers()
        Dim f = Calc()
        ' The tridiagonal m has det 2(4-1) + (-1)(2) = 4, and a has det -2. All three methods must
        ' agree.
        Run(f, "m=[2 -1 0;-1 2 -1;0 -1 2]")
        For Each cmd In {"det", "det2", "det4"}
            Assert.Contains("[ -2.0000000000000 ]", Run(f, cmd & "(a)"))
            Assert.Contains("[ 4.00000000000000 ]", Run(f, cmd & "(m)"))
        Next
        ' adj(a) = [4 -2;-3 1]. Carriage returns are removed so that vbLf matches the row break.
        Assert.Contains("[ 4.00000000000000     -2.0000000000000" & vbLf & "  -3.0000000000000      1.00000000000000 ]", Run(f, "adj(a)").Replace(vbCr, ""))
        ' adj(m) equals det(m) times inv(m), which is [3 2 1;2 4 2;1 2 3].
        Assert.Contains("2.00000000000000     4.00000000000000     2.00000000000000", Run(f, "adj(m)"))
        For Each cmd In {"inv", "inv2"}
            ' inv(a) = [-2 1;1.5 -0.5]; inv(m) has middle row [0.5 1 0.5].
            Assert.Contains("1.50000000000000     -0.5000000000000", Run(f, cmd & "(a)"))
            Assert.Contains("0.50000000000000     1.00000000000000     0.50000000000000", Run(f, cmd & "(m)"))
        Next
        ' 21 is 7 × 3, the largest absolute row sums of a and of inv(a). Column sums give 6 × 3.5,
        ' also 21.
        Assert.Contains("[ 21.0000000000000 ]", Run(f, "cond(a)"))
        ' The singular values of a are about 5.465 and 0.366, and their ratio is about 14.933. For
        ' c the ratio is about 12.30.
        Assert.Contains("[ 14.93303437365", Run(f, "cond2(a)"))
        Assert.Contains("[ 12.30224550406", Run(f, "cond2(c)"))
        ' The n-norm sums absolute values: |1|+|2|+|3|+|4| and (1+8+27+64)^(1/3).
        Run(f, "n=[-1 2;-3 4]")
        Assert.Contains("[ 10.0000000000000 ]", Run(f, "norm(n,1)"))
        Assert.Contains("[ 4.64158883361", Run(f, "norm(n,3)"))
    End Sub

    <Fact>
    Public Sub RankPseudoInverseAndBases()
        Dim f = Calc()
        ' q has rank 1 and c has rank 2. An extra second argument leaves q's rank unchanged.
        Assert.Contains("[ 1.00000000000000 ]", Run(f, "rank(q)"))
        Assert.Contains("[ 2.00000000000000 ]", Run(f, "rank(c)"))
        Assert.Contains("[ 1.00000000000000 ]", Run(f, "rank(q,10)"))
        For Each cmd In {"pinv(c)", "pinv2(c)", "pinv2(c,8)"}
            ' c^T(cc^T)^-1 has middle row [-6 6]/54. All three variants must agree.
            Assert.Contains("-0.1111111111111      0.11111111111111", Run(f, cmd))
        Next
        ' For rank-1 q the pseudo-inverse is q^T/25, where 25 is the sum of squares, giving row 2
        ' = [0.08 0.16].
        Assert.Contains("0.08000000000000     0.16000000000000", Run(f, "pinv(q)"))
        Assert.Contains("0.08000000000000     0.16000000000000", Run(f, "pinv2(q)"))
        Dim gs = Run(f, "gs(c)").Replace(vbCr, "")
        ' g holds c's first two columns, and g*[1 0 -1;0 1 2] rebuilds c.
        Assert.Contains("g =" & vbLf & "[ 1.00000000000000     2.00000000000000" & vbLf & "  4.00000000000000     5.00000000000000 ]", gs)
        Assert.Contains("s =" & vbLf & "[ 1.00000000000000     0.00000000000000     -1.0000000000000", gs)
        ' The column space of q is spanned by [1;2]/√5.
        Assert.Contains("0.44721359549995" & vbLf & "  0.89442719099991 ]", Run(f, "orth(q)").Replace(vbCr, ""))
        ' The first column is a's first column [1;3] divided by √10. The second column is
        ' orthogonal to it.
        Assert.Contains("0.31622776601683     0.94868329805051" & vbLf & "  0.94868329805051     -0.3162277660168", Run(f, "schmidt(a)").Replace(vbCr, ""))
        ' c's two rows have mean [2.5 3.5 4.5]. Both rows differ from it by ±1.5, so every entry
        ' is 2 × 1.5² = 4.5.
        Assert.Contains("4.50000000000000     4.50000000000000     4.50000000000000" & vbLf, Run(f, "scatter(c)").Replace(vbCr, ""))
        For Each l In {"p=[0 0 0]", "p2=[1 0 0]", "r=[0 1 0]", "r2=[0 0 1]", "w=[0 1 1]"}
            Run(f, l)
        Next
        ' The x axis and the line from (0,1,0) to the origin meet at the origin.
        Assert.Contains("[ 0.00000000000000     0.00000000000000     0.00000000000000 ]", Run(f, "geolineinter(p,p2,r,p)"))
        ' The x axis and a line at z = 1 are skew, so they have no intersection.
        Assert.Equal("2直线没有交点", Run(f, "geolineinter(p,p2,w,r2)"))
    End Sub

    <Fact>
    Public Sub PositiveDefiniteTestAndSudoku()
        Dim f = Calc()
        Run(f, "s=[4 1;1 3]")
        ' s is symmetric with det 11 > 0. q is symmetric but singular. a is not symmetric.
        Assert.Equal("【正规、对称、正定】矩阵", Run(f, "spd(s)"))
        Assert.Equal("【正规、对称、非正定】矩阵", Run(f, "spd(q)"))
        Assert.Equal("【非正规、非对称】矩阵", Run(f, "spd(a)"))
        ' G holds 80 cells. Each test appends the 81st, so one cell can be changed on its own.
        Const G = "5 3 0 0 7 0 0 0 0;6 0 0 1 9 5 0 0 0;0 9 8 0 0 0 0 6 0;8 0 0 0 6 0 0 0 3;4 0 0 8 0 3 0 0 1;7 0 0 0 2 0 0 0 6;0 6 0 0 0 0 2 8 0;0 0 0 4 1 9 0 0 5;0 0 0 0 8 0 0 7 "
        Run(f, "u=[" & G & "9]")
        Dim out = Run(f, "sudoku(u)").Replace(vbCr, "")
        Assert.Contains("[ 5.00000000000000     3.00000000000000     4.00000000000000     6.00000000000000", out)
        Assert.EndsWith("3.00000000000000     4.00000000000000     5.00000000000000     2.00000000000000     8.00000000000000     6.00000000000000     1.00000000000000     7.00000000000000     9.00000000000000 ]", out)
        ' A final cell of 12 is out of range.
        Run(f, "v=[" & G & "12]")
        Assert.Equal("数据里有非0-9范围内的数据.", Run(f, "sudoku(v)"))
        ' Row 1 now holds two 5s.
        Run(f, "v=[" & G.Replace("5 3 0", "5 5 0") & "9]")
        Assert.Equal("不合格的9宫格数独格式.", Run(f, "sudoku(v)"))
        Assert.Equal("9宫格数独求解必须是9*9的方阵.", Run(f, "sudoku(a)"))
    End Sub

    <Fact>
    Public Sub RejectsNonSquareSingularAndMismatchedInput()
        Dim f = Calc()
        Run(f, "o=zeros(2)")
        ' Each pair holds a command and the exact error text it must produce.
        For Each p In {({"det(c)", "只有方阵才能求行列式。"}), ({"det4(c)", "只有方阵才能求行列式。"}), ({"inv(c)", "只有方阵才能求逆。"}),
                       ({"trace(c)", "只有方阵才能求迹."}), ({"schmidt(c)", "运算出错。。请检查是否是方阵。"}), ({"schmidt(q)", "运算出错。。请检查是否是方阵。"}),
                       ({"inv(q)", "求逆失败。注意：奇异矩阵不能求逆。"}), ({"inv2(q)", "求逆失败。注意：奇异矩阵不能求逆。"}),
                       ({"cond(q)", "函数执行出错."}), ({"cond(c)", "函数执行出错."}), ({"cond2(q)", "函数执行出错."}), ({"orth(o)", "求正交基失败."}),
                       ({"add(a,c)", "计算出错。请仔细检查矩阵。是否维数相同"}), ({"mul(c,a)", "矩阵相乘时左矩阵的列数必须与右矩阵的行数相同"}),
                       ({"div(a,c)", "2矩阵维数不一致。"}), ({"mulsum(c,7)", "第二个参数设置有误"})}
            Assert.Equal(p(1), Run(f, p(0)))
        Next
    End Sub
End Class
