''' <summary>
''' Checks the calculator's matrix decompositions and eigenvalue routines through its console. Each
''' test builds a FormNumber with NewCalculator, which types the matrix assignments first, then
''' types commands through R and matches pieces of the printed text. Variables assigned earlier in a
''' test stay defined for its later lines. Matrices are compared as text, so the expected strings
''' fix the layout: brackets around the block, and numbers in sixteen-character fields cut rather
''' than rounded (3/7 prints as 0.42857142857142). Bad input such as non-square, non-symmetric or
''' not positive definite matrices, or mismatched sizes, is checked with Assert.Equal, so the whole
''' output must be just the message.
''' </summary>
Public Class DecomposeTests
    ''' <summary>
    ''' Carriage returns are stripped so that the expected strings can separate rows with vbLf
    ''' alone.
    ''' </summary>
    Private Shared Function R(f As plugin.FormNumber, line As String) As String
        Return Run(f, line).Replace(vbCr, "")
    End Function

    <Fact>
    Public Sub LuAndLu2()
        Dim f = NewCalculator("a=[4 3;6 3]", "b=[0 1;1 1]")
        Dim out = R(f, "lu(a)")
        Assert.Contains("l =", out)
        ' Without pivoting, l21 = 6/4 = 1.5 and u22 = 3 - 1.5*3 = -1.5.
        Assert.Contains("1.50000000000000     1.00000000000000 ]", out)
        Assert.Contains("0.00000000000000     -1.5000000000000 ]", out)
        out = R(f, "lu2(a)") ' 列主元: L为行交换后的下三角阵, LU=A
        ' With pivoting the row [6 3] comes first, so l = 4/6, cut to 0.66666666666666, and u22 =
        ' 3 - (2/3)*3 = 1.
        Assert.Contains("[ 0.66666666666666     1.00000000000000", out)
        Assert.Contains("[ 6.00000000000000     3.00000000000000", out)
        Assert.Contains("0.00000000000000     1.00000000000000 ]", out)
        ' b has a zero in its top-left corner, so the unpivoted form fails while lu2 swaps rows
        ' and succeeds.
        Assert.Equal("LU分解失败。请检查其行列式是否为0。", R(f, "lu(b)"))
        Assert.Contains("u =", R(f, "lu2(b)"))
    End Sub

    <Fact>
    Public Sub QrAndQr2()
        Dim f = NewCalculator("a=[3 1;4 2]", "g=[1 2;3 4;5 6]")
        Dim out = R(f, "qr(a)")
        ' The first column [3;4] has norm 5, so q starts with 0.6 and 0.8, and r12 = 0.6*1 + 0.8*2
        ' = 2.2.
        Assert.Contains("[ 0.60000000000000     -0.8000000000000", out)
        Assert.Contains("[ 5.00000000000000     2.20000000000000", out)
        out = R(f, "qr2(g)")
        Assert.Contains("0.40824829046386 ]", out) ' q为3*3
        Assert.Contains("[ -5.9160797830996      -7.4373574416109", out)
        Assert.Contains("0.00000000000000     0.00000000000000 ]", out) ' r为3*2
        ' g is 3*2, and only qr2 accepts a non-square matrix.
        Assert.StartsWith("QR分解失败。", R(f, "qr(g)"))
    End Sub

    <Fact>
    Public Sub CholeskySolveAndLlt()
        Dim f = NewCalculator("a=[4 1 2;1 5 3;2 3 6]", "b=[1;2;3]", "n=[0 1;1 0]", "c=[1;1]", "s=[1 2;2 1]", "h=[1 2 0;0 1 0;0 0 1]")
        For Each cmd In {"chol(a,b)", "chol2(a,b)"}
            Dim out = R(f, cmd)
            ' Both solvers must give the same solution, whose entries include 1/7 and 3/7.
            Assert.Contains("0.14285714285714", out)
            Assert.Contains("0.42857142857142 ]", out)
        Next
        ' l11 = sqrt(4) = 2, l21 = 1/2 = 0.5 and l22 = sqrt(5 - 0.25) = 2.17944947177034.
        Assert.Contains("[ 2.00000000000000     0.00000000000000     0.00000000000000" & vbLf & "  0.50000000000000     2.17944947177034", R(f, "llt(a)"))
        Assert.StartsWith("非对称矩阵不能", R(f, "chol(h,b)"))
        ' s=[1 2;2 1] is symmetric but has determinant -3, so it is not positive definite.
        Assert.StartsWith("对称矩阵不正定", R(f, "chol(s,c)"))
        Assert.StartsWith("对称矩阵不正定", R(f, "chol2(s,c)"))
        Assert.Equal("矩阵维数不相符", R(f, "chol(a,c)"))
        ' n has a zero in its top-left corner, so the first pivot already fails.
        Assert.Equal("乔累斯基分解失败,因为本矩阵不正定.", R(f, "llt(n)"))
    End Sub

    <Fact>
    Public Sub SvdAndSingularValues()
        Dim f = NewCalculator("g=[1 2;3 4;5 6]", "z=[0 0;0 0]")
        Dim out = R(f, "svd(g)")
        Assert.Contains("u =", out)
        ' For the 3*2 matrix g, s is also 3*2, with the two singular values on the diagonal and a
        ' row of zeros below.
        Assert.Contains("s =" & vbLf & "[ 9.52551809156511     0.00000000000000" & vbLf & "  0.00000000000000     0.51430058065864" & vbLf & "  0.00000000000000     0.00000000000000 ]", out)
        Assert.Contains("v =" & vbLf & "[ -0.6196294838293", out)
        Assert.Equal("ans =" & vbLf & "[ 9.52551809156511" & vbLf & "  0.51430058065864 ]", R(f, "svd2(g)"))
        Assert.Equal("此矩阵不存在奇异值。", R(f, "svd2(z)"))
    End Sub

    <Fact>
    Public Sub HessenbergTridiagonalSchurJordan()
        Dim f = NewCalculator("a=[4 1 2;1 5 3;2 3 6]", "n=[0 1 0;0 0 1;1 0 0]", "k=[2 1;0 2]", "d=[1 2 3;4 5 6]")
        ' The entries below the first pivot, 1 and 2, fold into -sqrt(5).
        Assert.Contains("[ 4.00000000000000     -2.2360679774997", R(f, "hess(a)"))
        Dim out = R(f, "stm(a)")
        Assert.Contains("-2.2360679774997      8.20000000000000     1.40000000000000", out)
        Assert.Contains("  0.00000000000000     1.40000000000000     2.80000000000000 ]", out)
        ' n is not symmetric, so the tridiagonal form is refused.
        Assert.Equal("本函数只针对称矩阵", R(f, "stm(n)"))
        ' 实Schur型: 复特征值-0.5±0.866i对应2*2块
        Assert.Contains("[ -0.5000000000000      -0.8660254038000      0.00000000000000" & vbLf & "  0.86602540380000     -0.5000000000000", R(f, "schur(n)"))
        ' The failure message is appended: the console is kept and the caret left at its end.
        Assert.Equal("矩阵约当标准化出错,请仔细检查矩阵是否有误!", R(f, "jordan(d)"))
        Assert.StartsWith("a=[4 1 2;1 5 3;2 3 6]", f.RichTextBox_math1.Text)
        Assert.Equal(f.RichTextBox_math1.TextLength, f.RichTextBox_math1.SelectionStart)
        Assert.Contains("[ 2.00000000000000     1.00000000000000" & vbLf & "  0.00000000000000     2.00000000000000 ]", R(f, "jordan(k)"))
        Assert.Contains("-0.5+0.8660254038i", R(f, "jordan(n)"))
        ' Diagonalizable repeated eigenvalues: the identity stays itself; [2 1 0;0 2 0;0 0 2] has blocks 2 and 1.
        Run(f, "w=[1 0;0 1]")
        Assert.Contains("[ 1.00000000000000     0.00000000000000" & vbLf & "  0.00000000000000     1.00000000000000 ]", R(f, "jordan(w)"))
        Run(f, "w=[2 1 0;0 2 0;0 0 2]")
        Assert.Contains("  0.00000000000000     2.00000000000000     0.00000000000000" & vbLf & "  0.00000000000000     0.00000000000000     2.00000000000000 ]", R(f, "jordan(w)"))
    End Sub

    <Fact>
    Public Sub EigenvaluesAndVectors()
        Dim f = NewCalculator("a=[4 1 2;1 5 3;2 3 6]", "n=[0 1 0;0 0 1;1 0 0]", "s=[2 1;1 2]", "g=[1 2;3 4;5 6]", "p=[1 -6 11 -6]", "q=[1 0 1]", "l=[2 -6]")
        ' The eigenvalues of the cyclic permutation n are listed as rows of real and imaginary
        ' parts: -0.5 ± 0.866i, then 1.
        Assert.Contains("[ -0.5000000000000      0.86602540000000" & vbLf & "  -0.5000000000000      -0.8660254000000" & vbLf & "  1.00000000000000     0.00000000000000 ]", R(f, "eig(n)"))
        ' The last argument cuts the printed digits, here to 0.866.
        Assert.Contains("[ -0.5000000000000      0.86600000000000", R(f, "eig(n,400,3)"))
        Assert.Equal("ans =" & vbLf & "[ 2.19439720000000" & vbLf & "  3.38677020000000" & vbLf & "  9.41883270000000 ]", R(f, "eigs(a)"))
        Dim out = R(f, "eigs2(s)")
        Assert.Contains("eigvalue =" & vbLf & "[ 1.00000000000000" & vbLf & "  3.00000000000000 ]", out)
        Assert.Contains("0.70710678118654 ]", out)
        Assert.Equal("ans =" & vbLf & "[ 1.00000000000000" & vbLf & "  1.00000000000000 ]", R(f, "eigtor(s,3)"))
        out = R(f, "eigtors(s,3)")
        Assert.Contains("其误差为:", out)
        Assert.Contains("[ 0.70710678118700", out)
        ' p holds the coefficients of x^3-6x^2+11x-6 = (x-1)(x-2)(x-3), and the roots are listed
        ' from largest to smallest.
        Assert.Contains("x(1)=3" & vbLf & "x(2)=2" & vbLf & "x(3)=1", R(f, "polyeig(p)"))
        Assert.EndsWith(vbLf & "x(1)=3", R(f, "polyeig(l)"))
        ' x^2+1 has no real roots, so it is given back as a quadratic factor.
        Assert.Contains("(x^2+0*x+1)", R(f, "polyroots(q)"))
        Assert.Equal("目前此函数只支持求方阵的特征值。", R(f, "eig(g)"))
        Assert.Equal("此函数只支持求对称矩阵的特征值。", R(f, "eigs(n)"))
        Assert.Equal("非方阵不能进行奇异值带入", R(f, "eigtor(g,1)"))
    End Sub
End Class
