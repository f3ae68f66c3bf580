Imports System.IO
Imports System.Reflection

''' <summary>
''' Each test drives a calculator form through its controls and checks the exact text that comes
''' back. Reflection is used wherever a key press has to reach a control's protected handler.
''' </summary>
Public Class GlueTests
    ''' <summary>Types line at the end of the complex-number console and presses Enter.</summary>
    Private Shared Function RunComplex(f As plugin.FormNumber, line As String) As String
        Dim box As RichTextBox = f.RichTextBox_express
        ' An empty box gets no leading line feed, so a first line starts at position 0.
        box.Text = If(box.Text = "", line, box.Text & vbLf & line)
        ' The caret is moved after the new line, where it would be after a user typed it.
        box.SelectionStart = box.TextLength
        ' The text is captured before Enter so that only the output is returned. If the handler
        ' made the text shorter than this, Substring would throw.
        Dim before As String = box.Text
        ' OnKeyDown is protected on Control, so it is reached by reflection with NonPublic and
        ' Instance.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {New KeyEventArgs(Keys.Enter)})
        ' Removing carriage returns lets expected strings use vbLf alone. Trim drops the line
        ' break that leads the output.
        Return box.Text.Substring(before.Length).Replace(vbCr, "").Trim
    End Function

    <Fact>
    Public Sub MatrixConsoleEnterAndPaste()
        Dim f = NewCalculator()
        Assert.StartsWith("a =", Run(f, "a=[1 2;3 4]"))
        Assert.Equal("", Run(f, "clc"))
        Assert.Equal("", f.RichTextBox_math1.Text)
        ' Ctrl+V rewrites the clipboard with tabs as spaces before the paste.
        Clipboard.SetText("1" & vbTab & "2")
        ' KeyData combines Control and V in a single value, the way Windows Forms reports the
        ' chord.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.RichTextBox_math1, {New KeyEventArgs(Keys.Control Or Keys.V)})
        Assert.Equal("1 2", Clipboard.GetText)
    End Sub

    <Fact>
    Public Sub ComplexConsoleEvaluatesStoresAndDeletes()
        Dim f = NewCalculator()
        ' This click comes before any complex input. Clicking it again at the end leaves
        ' ToolStripMenuItem12 with no items.
        f.ToolStripMenuItem11.PerformClick()
        ' (1+2i)(3-i) = 3 - i + 6i - 2i² = 5 + 5i.
        Assert.Equal("ans =" & vbLf & " 5 + 5i", RunComplex(f, "(1+2i)*(3-i)"))
        ' Storing ans again must leave the constant i alone.
        Assert.Equal("ans =" & vbLf & " -1", RunComplex(f, "i*i"))
        ' The second run overwrites an existing ans, which is the case the comment above guards.
        Assert.Equal("ans =" & vbLf & " -1", RunComplex(f, "i*i"))
        Assert.Equal("x =" & vbLf & " 2 + 3i", RunComplex(f, "x=2+3i"))
        ' 2π + e ≈ 9.00147 for the real part, and 3π ≈ 9.42478 for the imaginary part.
        Assert.Equal("ans =" & vbLf & " 9.00146713563863 + 9.42477796076937i", RunComplex(f, "x*pi+e"))
        Assert.Equal("数据有误!", RunComplex(f, "1+*"))
        Assert.Equal("禁用的变量名称!", RunComplex(f, "pi=3"))
        ' ToolStripMenuItem12 holds one item per stored variable, named after it. Clicking "x"
        ' deletes x.
        f.ToolStripMenuItem12.DropDownItems.Cast(Of ToolStripItem).First(Function(t) t.Text = "x").PerformClick()
        Assert.EndsWith("变量已经清除:x = 2 + 3i", f.RichTextBox_express.Text.TrimEnd)
        ' Only ans remains: x has been deleted, and the constant i was never listed.
        Assert.Equal({"ans"}, f.ToolStripMenuItem12.DropDownItems.Cast(Of ToolStripItem).Select(Function(t) t.Text).ToArray)
        Assert.Equal("数据有误!", RunComplex(f, "x+1"))
        f.ToolStripMenuItem11.PerformClick()
        Assert.Equal(0, f.ToolStripMenuItem12.DropDownItems.Count)
    End Sub

    <Fact>
    Public Sub FindGoesForwardBackwardAndReports()
        Dim f = NewCalculator()
        Run(f, "a=[1 2;3 4]")
        f.ToolStripMenuItem9.PerformClick()
        ' Last picks the finder opened just now, even if earlier ones are still open.
        Dim d = Application.OpenForms.OfType(Of plugin.FormFind).Last
        Dim box As RichTextBox = f.RichTextBox_math1
        ' An uppercase "A" finds "a", so the search ignores case.
        d.TextBox1.Text = "A"
        Dim pos As New List(Of Integer)
        For Each b In {d.Button1, d.Button1, d.Button2, d.Button2}
            b.PerformClick()
            pos.Add(box.SelectionStart)
        Next
        ' "a" stands at 0 and at "a =" after the typed line; both ways wrap round.
        Dim k = box.Text.IndexOf("a =")
        Assert.Equal({0, k, 0, k}, pos.ToArray)
        ' The match is selected over exactly the length of the search text.
        Assert.Equal(1, box.SelectionLength)
        d.TextBox1.Text = " "
        ' A blank search and a search with no match end in two different messages.
        Assert.Equal("出错", Dialog(Sub() d.Button1.PerformClick()))
        d.TextBox1.Text = "zzz"
        Assert.Equal("失败", Dialog(Sub() d.Button2.PerformClick()))
        d.Close()
    End Sub

    <Fact>
    Public Sub MatlabOnWithAndWithoutTheStandIn()
        Dim f = NewCalculator()
        Run(f, "a=[1 2;3 4]")
        Dim dll = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Matlab.dll")
        File.Move(dll, dll & ".off")
        Try
            Assert.Equal("启动失败:Matlab请仔细检查你电脑上是否已经安装Matlab或者安装的Matlab是否已经在系统注册.", Run(f, "matlab(on)"))
        Finally
            File.Move(dll & ".off", dll)
        End Try
        Assert.Equal("Matlab已经开启", Run(f, "matlab(on)"))
        ' While on, every line goes to the stand-in, which hands the command back.
        Assert.Equal("x=inv(a)", Run(f, "x=inv(a)"))
        Assert.Equal("Matlab调用已经关闭", Run(f, "matlab(off)"))
        ' Once it is off, det is handled by the built-in evaluator again.
        Assert.StartsWith("ans =", Run(f, "det(a)"))
        Assert.Equal("Matlab命令只接受参数为:on或者off的参数", Run(f, "matlab(x)"))
    End Sub
End Class
