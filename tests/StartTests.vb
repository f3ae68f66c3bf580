Imports System.IO
Imports System.Reflection

''' <summary>
''' A line typed at the console either stores and prints a matrix or returns an error text.
''' </summary>
Public Class CalculatorStartTests
    <Fact>
    Public Sub MatrixLiteralIsStoredAndShown()
        Dim f = NewCalculator()
        Dim out = Run(f, "a=[1 2;3 4]")
        Assert.StartsWith("a =", out)
        Assert.Contains("3.00000000000000", out)
        ' A ragged row is rejected.
        Assert.Equal("输入数据有误", Run(f, "b=[1 2;3]"))
        ' c=a prints a's values under the new name.
        Assert.Contains("4.00000000000000", Run(f, "c=a"))
    End Sub

    <Fact>
    Public Sub ElementWiseExpressionComputesThroughRunCode()
        Dim f = NewCalculator()
        Run(f, "a=[1 2;3 4]")
        ' Row 2 of a*2+1 is [7 9].
        Dim out = Run(f, "b=a*2+1")
        Assert.StartsWith("b =", out)
        Assert.Contains("9.00000000000000", out)
        ' Fourteen columns end each row with a line continuation before its closing brace.
        Run(f, "w=[1 2 3 4 5 6 7 8 9 10 11 12 13 14]")
        Assert.Contains("29.0000000000000", Run(f, "y=w*2+1"))
        ' Integer division between matrices, element by element.
        Run(f, "d=[7 9;5 8]")
        ' 7\1 = 7, 9\2 = 4, 5\3 = 1 and 8\4 = 2.
        Assert.Matches("7\.0+\s+4\.0+\s+1\.0+\s+2\.0+ \]", Run(f, "q=d\a"))
    End Sub
End Class

Public Class HelpReaderTests
    ''' <summary>
    ''' Both path and 打开 are private, so they are set and called by reflection. Both receive the
    ''' directory with a trailing backslash.
    ''' </summary>
    Private Shared Function OpenReader(dir As String) As 电子书阅读器.Form1
        Dim r As New 电子书阅读器.Form1
        r.Show()
        GetType(电子书阅读器.Form1).GetField("path", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(r, dir & "\")
        GetType(电子书阅读器.Form1).GetMethod("打开", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(r, {dir & "\"})
        Return r
    End Function

    <Fact>
    Public Sub TreeIsBuiltFromSkFilesAndSearched()
        ' A GUID gives each run its own directory, so repeated runs never share files.
        Dim dir = Path.Combine(Path.GetTempPath(), "reader" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.Combine(dir, "book"))
        ' book.sk sits beside the folder book, yet the tree shows "book" only once, with the
        ' folder's pages beneath it.
        File.WriteAllText(Path.Combine(dir, "book.sk"), "cover")
        File.WriteAllText(Path.Combine(dir, "book", "alpha.sk"), "first page")
        File.WriteAllText(Path.Combine(dir, "book", "beta.sk"), "needle here")
        File.WriteAllText(Path.Combine(dir, "loose.sk"), "x")
        Dim r = OpenReader(dir)
        Assert.Equal({"book", "loose"}, r.TreeView1.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray)
        Assert.Equal({"alpha", "beta"}, r.TreeView1.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray)
        r.TreeView1.SelectedNode = r.TreeView1.Nodes(0)
        ' "ALPHA" matches the node named "alpha", so names are compared without case.
        r.TextBox1.Text = "ALPHA"
        r.Button_下一个.PerformClick()
        Assert.Equal("alpha", r.TreeView1.SelectedNode.Text)
        ' "needle" appears only in beta's text, so page content is searched as well.
        r.TextBox1.Text = "needle"
        r.Button_下一个.PerformClick()
        Assert.Equal("beta", r.TreeView1.SelectedNode.Text)
        r.TextBox1.Text = "nowhere"
        Assert.Equal("搜索结果", Dialog(Sub() r.Button_下一个.PerformClick()))
        r.TextBox1.Text = "  "
        ' A search of only spaces ends in a different message from a search with no match.
        Assert.Equal("出错了", Dialog(Sub() r.Button_下一个.PerformClick()))
    End Sub
End Class
