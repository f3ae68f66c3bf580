Imports System.IO

Public Class HelpPagesTests
    ''' <summary>
    ''' Each *.sk file here is a help page. Its file name is a function name, and its first line is
    ''' the summary that the listing shows.
    ''' </summary>
    Private Shared ReadOnly Pages As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "Calculator_Data", "矩阵运算")

    <Fact>
    Public Sub FunctionListsEveryPageAndBareNameShowsIt()
        Dim f = NewCalculator()
        Dim files = Directory.GetFiles(Pages, "*.sk")
        Dim out = Run(f, "function") & vbNewLine
        ' The count in the header equals the number of page files.
        Assert.StartsWith("共有函数:" & files.Length & "个", out)
        For Each p In files
            Assert.Contains(vbNewLine & Path.GetFileNameWithoutExtension(p) & "|" & File.ReadAllLines(p)(0) & vbNewLine, out)
        Next
        out = Run(f, "det")
        Assert.StartsWith("//**********************det***********************//", out)
        Assert.Contains("det(A) 求方阵A的行列式", out)
        ' A function name can't be assigned to.
        Assert.Contains("禁用的变量名称:det.因为本名称已经被作为函数使用.", Run(f, "det=2"))
        Assert.Equal("det:命令参数有误.请使用help(det)进行详细查询其用法", Run(f, "det(1,2,3,4)"))
        ' An unknown name gives a bare error with no suggestion to use help.
        Assert.Equal("数据有误", Run(f, "nosuchname"))
    End Sub

    <Fact>
    Public Sub GetPiAndGeteGiveDigitsAndRejectBadCounts()
        Dim f = NewCalculator()
        Assert.Equal("p=" & vbCrLf & """3.14159265358979323846264338327950288419716939937510""", Run(f, "p=getpi(50)"))
        Assert.Equal("q=" & vbCrLf & """2.71828182845904523536028747135266249775724709369995""", Run(f, "q=gete(50)"))
        Dim pi = File.ReadAllText(Path.Combine(Pages, "pi.s")), n = File.ReadAllText(Path.Combine(Pages, "e.s")).Length - 2
        ' With no count, getpi returns all the digits stored in pi.s.
        Assert.EndsWith(pi & """", Run(f, "getpi()"))
        ' A count of 0 is rejected, so the valid range starts at 1.
        Assert.Equal("超出范围的的数字变量:0", Run(f, "getpi(0)"))
        Assert.Equal("超出范围的的数字变量:" & (n + 1), Run(f, "gete(" & (n + 1) & ")"))
        Assert.Equal("错误的数字变量", Run(f, "getpi(a)"))
    End Sub
End Class
