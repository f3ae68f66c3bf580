' Checks online for a newer release by downloading a version page and comparing its first
' four-part dotted number with the version read from the form's title after "V", part by part from
' left to right. If the server's version is newer, the user is offered the download page; if it
' matches or is older, the current version is shown. The button is disabled while checking and
' re-enabled on every path.
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.IO

Public Class FormDescription
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            ' Any failure to start the mail client is swallowed, so the click simply does nothing.
            Process.Start("mailto:author@mail.example") ' 打开自己得邮箱
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            Me.Button1.Text = "正在检测……"
            Me.Button1.Enabled = False
            Dim clients As New WebClient
            ' The whole page is read as UTF-8 text; any network failure falls through to the catch
            ' below.
            Dim reader As New StreamReader(clients.OpenRead("http://updates.example/calculator/version/"), System.Text.Encoding.UTF8)
            Dim Webcode As String = reader.ReadToEnd()
            Me.Button1.Text = "检测更新"
            clients.Dispose()

            Dim r As Regex
            ' Only the first match is used, so extra dotted numbers later in the page are ignored.
            r = New Regex("\d+\.\d+\.\d+\.\d+")
            If (Not r.IsMatch(Webcode)) Then
                MessageBox.Show("获取更新失败！", "失败")
                Exit Try
            End If
            Webcode = r.Match(Webcode).Value
            Dim list1() As String = Webcode.Split(".")
            Dim i As Integer = Me.Text.IndexOf("V")
            Dim list2() As String = (Mid(Me.Text, i + 2, Me.Text.Length - i - 1)).Split(".")

            For i = 0 To 3 Step 1
                ' A smaller part decides as well: the server's version is then the older one.
                If Val(list1(i)) < Val(list2(i)) Then Exit For
                ' Val compares parts as numbers, so "10" beats "9".
                If Val(list1(i)) > Val(list2(i)) Then
                    If MessageBox.Show("本程序已经更新到版本V " & Webcode & vbCrLf & "是否去下载?", "更新", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                        Process.Start("http://downloads.example/calculator")
                    End If
                    Exit For
                End If
            Next
            ' i reaches 4 when the versions are equal; a smaller part left the loop before it.
            If i = 4 OrElse Val(list1(i)) < Val(list2(i)) Then
                MessageBox.Show("您当前用的已经是最新版本.", "V" & list2(0) & "." & list2(1) & "." & list2(2) & "." & list2(3))
            End If
        Catch ex As Exception
            ' Any exception in the check, not only a network one, shows this message.
            MessageBox.Show("请检查你的电脑是否已经连接到网络！", "失败")
        End Try
        ' Exit Try lands here too, so the button is restored after a failed match.
        Me.Button1.Text = "检测更新"
        Me.Button1.Enabled = True
    End Sub

End Class
