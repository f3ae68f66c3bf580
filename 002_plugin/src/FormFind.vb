''' <summary>
''' Searches the caller's RichTextBox without regard to case, forward with Button1 or Enter and
''' backward with Button2, wrapping to the other end when nothing lies ahead. Both directions share
''' index, the 1-based position of the last match, so each search continues from the previous hit.
''' If rich is a DrawPlot3D, Button2 instead passes the point and the typed text to DrawText and
''' closes the form.
''' </summary>
Public Class FormFind
    ''' <summary>
    ''' The caller sets rich and findText before showing the form: rich is the RichTextBox to
    ''' search, or a DrawPlot3D that gets the typed text at the point "x,y" held in findText.
    ''' </summary>
    Public rich As Object
    Public findText As String
    ''' <summary>
    ''' Starts at 0, so the first forward search begins at character 1.
    ''' </summary>
    Dim index As Integer = 0

    Private Sub FormFind_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.TextBox1.Text = findText.Trim
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Starting one past the last hit skips it: a match at 5 makes the next search begin at 6.
        Dim start As Integer = index + 1
        Me.findText = Trim(TextBox1.Text).ToLower
        If findText = "" Then
            MessageBox.Show("查找的文本不能为空", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        start = InStr(start, rich.Text.ToLower, findText) '从当前光标的下一个开始 查找
        If start = 0 Then
            ' Nothing after the last hit, so the search wraps to the start of the text.
            start = InStr(rich.Text.ToLower, findText)
            If start = 0 Then
                MessageBox.Show("没有找到搜索的文本", "失败", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        End If
        index = start
        ' InStr positions are 1-based and SelectionStart is 0-based, hence the minus one.
        rich.SelectionStart = start - 1
        rich.SelectionLength = findText.Length
        rich.Focus()
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyValue = Keys.Enter Then
            ' The handler ignores its arguments, so Nothing is passed for both.
            Button1_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' This must run before findText is overwritten below, while it still holds the point.
        If TypeOf rich Is DrawPlot3D Then rich.DrawText(findText, TextBox1.Text) : Close() : Exit Sub
        Dim start As Integer = index - 1
        Me.findText = Trim(TextBox1.Text).ToLower

        If findText = "" Then
            MessageBox.Show("查找的文本不能为空", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' When index is 0 or 1, there is nothing before it, so the whole text is searched.
        If start < 1 Then '超过范围
            start = rich.TextLength
        End If

        ' With a last hit at 5, only the first 4 characters are searched, so a match counts only
        ' if it ends within them.
        start = InStrRev(Mid(rich.Text, 1, start).ToLower, findText) '从0——start查找

        If start = 0 Then
            start = InStrRev(rich.Text.ToLower, findText)
            If start = 0 Then
                MessageBox.Show("没有找到搜索的文本", "失败", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        End If
        index = start
        rich.SelectionStart = start - 1
        rich.SelectionLength = findText.Length
        rich.Focus()
    End Sub

End Class
