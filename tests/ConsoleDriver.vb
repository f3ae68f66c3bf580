Imports System.Reflection

''' <summary>
''' Drives the calculator's matrix console as a user does: text typed at the end, then Enter.
''' </summary>
Public Module ConsoleDriver
    ''' <summary>The real main form, shown so that its Load handler runs, with lines typed in it.</summary>
    Public Function NewCalculator(ParamArray lines() As String) As plugin.FormNumber
        Dim f As New plugin.FormNumber
        f.Show()
        Application.DoEvents()
        For Each l In lines : Run(f, l) : Next
        Return f
    End Function

    ''' <summary>Types line at the end of the console, presses Enter, returns what was added.</summary>
    Public Function Run(f As plugin.FormNumber, line As String) As String
        Dim box As RichTextBox = f.RichTextBox_math1
        box.Text = If(box.Text = "", line, box.Text & vbLf & line)
        box.SelectionStart = box.TextLength
        Dim before As String = box.Text
        Dim e As New KeyEventArgs(Keys.Enter)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {e})
        Application.DoEvents()
        If box.Text.StartsWith(before) Then Return box.Text.Substring(before.Length).Trim
        Return box.Text.Trim
    End Function

    ''' <summary>Runs action, closing the first modal dialog it opens; returns that dialog's title.</summary>
    Public Function Dialog(action As Action) As String
        Dim seen As String = Nothing
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each w As Form In Application.OpenForms
                                   If w.Modal Then seen = w.Text : w.Close() : Exit For
                               Next
                           End Sub
        t.Start()
        action()
        t.Stop()
        Return seen
    End Function
End Module
