''' <summary>
''' Browses a folder tree of ".sk" text files in a TreeView, shows the selected file as colored HTML
''' in a WebBrowser, and finds the next node whose name or content contains a search text. The
''' shared path field holds the root folder with a trailing "\", and path &amp; node.FullPath &amp;
''' ".sk" gives each node's file, so a node's text must equal its file name without extension. 打开
''' fills the top level and Open_Call recurses into subfolders. Selecting a node raises AfterSelect,
''' which renders the file. Search moves the selection and writes its own highlighted page.
''' </summary>
Public Class Form1
    Dim path As String

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        path = Application.ExecutablePath
        ' Root becomes the executable's folder, ending in "\" so that FullPath can be appended
        ' directly.
        path = My.Computer.FileSystem.GetFileInfo(path).DirectoryName & "\"
        ' Any failure while loading is swallowed, so the form opens with whatever nodes were added
        ' before it.
        Try
            打开(path)
        Catch ex As Exception
        End Try
        If TreeView1.Nodes.Count > 0 Then TreeView1.SelectedNode = TreeView1.Nodes(0)

        ' The argument is a colon-separated path of node names, compared in lower case. For
        ' example "a:b" selects child "b" of root "a", and "a" alone selects root "a".
        Dim param As String = Command().ToLower
        If param <> "" Then

            Dim para As String() = param.Split(":")
            Dim i As Integer
            Dim pi As Integer
            Dim temp As TreeNode

            ' Scans from last to first, so with duplicate names the last match wins; i ends at -1
            ' when nothing matches.
            i = TreeView1.Nodes.Count - 1
            Do While i >= 0
                If TreeView1.Nodes(i).Text.ToLower = para(0) Then Exit Do
                i -= 1
            Loop
            If i >= 0 Then
                temp = TreeView1.Nodes(i)
                For pi = 1 To para.Length - 1
                    i = (temp.Nodes.Count - 1)
                    Do While i >= 0
                        If para(pi) = temp.Nodes(i).Text.ToLower Then
                            temp.Expand()
                            temp = temp.Nodes(i)
                            Exit Do
                        End If
                        i -= 1
                    Loop
                    ' A missing segment leaves i at -1, which also skips the selection below, so a
                    ' partly matching path selects nothing.
                    If i < 0 Then Exit For
                Next
                If i >= 0 Then
                    ' Pending window messages are processed around the selection, so the
                    ' expansions above are handled before it and its AfterSelect rendering after
                    ' it.
                    Application.DoEvents()
                    TreeView1.SelectedNode = temp
                    Application.DoEvents()
                End If
            End If
        End If

    End Sub
    Private Sub 打开(ByVal p As String)

        Dim i As Integer
        Dim end_position As Integer
        '-----------搜索文件开始----------
        TreeView1.Nodes.Clear()

        ' The loop below reads result(0) through result(count - 1), relying on
        ' GetFilesFromDirectory to have filled that many entries.
        Dim result(0) As String
        Dim count As Integer = GetFilesFromDirectory(p, ".sk", result)
        If count > 0 Then
            count -= 1
            ' Files are added in the reverse of the order they hold in result.
            For i = count To 0 Step -1
                end_position = InStrRev(result(i), IO.Path.DirectorySeparatorChar) + 1
                ' Takes the name after the last separator minus ".sk". Example: "C:\b\ab.sk" has
                ' length 10 and its last "\" at 5, so this is Mid(s, 6, 10-2-6) = "ab".
                result(i) = Mid(result(i), end_position, result(i).Length - 2 - end_position)
                ' end_position is reused here to hold the index that Add returns for the new node.
                end_position = TreeView1.Nodes.Add(New TreeNode)
                TreeView1.Nodes.Item(end_position).Text = result(i) '文件名
            Next
            ' A subfolder is entered only when a same-named ".sk" file sits beside it. For
            ' example, folder "x" is read only if "x.sk" exists, and its files then become
            ' children of node "x".
            If My.Computer.FileSystem.GetDirectories(p).Count > 0 Then
                For Each dir As String In My.Computer.FileSystem.GetDirectories(p)
                    result(0) = dir
                    If My.Computer.FileSystem.FileExists(result(0) & ".sk") Then
                        end_position = InStrRev(result(0), IO.Path.DirectorySeparatorChar)
                        ' Keeps only the folder name after the last separator, so it can be
                        ' compared with node text.
                        result(0) = Mid(result(0), end_position + 1, result(0).Length - end_position)
                        i = TreeView1.Nodes.Count
                        ' Searches the nodes backwards with an exact, case-sensitive comparison
                        ' and stops at the first match.
                        Do While i > 0
                            i -= 1
                            If TreeView1.Nodes(i).Text = result(0) Then
                                Open_Call(TreeView1.Nodes(i))
                                Exit Do
                            End If
                        Loop
                    End If
                Next dir
            End If
        End If
    End Sub
    ''' <summary>
    ''' Does for one node what 打开 does for the root, using the node's FullPath under path as the
    ''' folder, and recurses the same way into matching subfolders.
    ''' </summary>
    Private Sub Open_Call(ByVal node As TreeNode)
        Dim i As Integer
        Dim end_position As Integer

        Dim p As String = path & node.FullPath
        '-----------搜索文件开始----------
        Dim result(0) As String
        Dim count As Integer = GetFilesFromDirectory(p, ".sk", result)
        If count > 0 Then
            count -= 1
            For i = count To 0 Step -1
                end_position = InStrRev(result(i), IO.Path.DirectorySeparatorChar) + 1
                result(i) = Mid(result(i), end_position, result(i).Length - 2 - end_position)
                end_position = node.Nodes.Add(New TreeNode)
                node.Nodes.Item(end_position).Text = result(i) '文件名
            Next
            If My.Computer.FileSystem.GetDirectories(p).Count > 0 Then
                For Each dir As String In My.Computer.FileSystem.GetDirectories(p)
                    result(0) = dir
                    If My.Computer.FileSystem.FileExists(result(0) & ".sk") Then
                        end_position = InStrRev(result(0), IO.Path.DirectorySeparatorChar)
                        result(0) = Mid(result(0), end_position + 1, result(0).Length - end_position)
                        i = node.Nodes.Count
                        Do While i > 0
                            i -= 1
                            If node.Nodes(i).Text = result(0) Then
                                Open_Call(node.Nodes(i))
                                Exit Do
                            End If
                        Loop
                    End If
                Next dir
            End If
        End If
    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        ' A node with no file behind it shows an empty page.
        Dim p As String = path & e.Node.FullPath & ".sk"
        If My.Computer.FileSystem.FileExists(p) Then
            Disp(p)
        Else
            WebBrowser1.DocumentText = ""
        End If
    End Sub
    ''' <summary>
    ''' Escapes the HTML characters first, then wraps matches in FONT tags in a fixed order: quoted
    ''' strings, calls, text before ":", then comments. Each later pattern runs on the output of the
    ''' earlier ones, so a comment containing an already colored string gets nested tags.
    ''' </summary>
    Private Sub Disp(ByVal f As String)

        f = My.Computer.FileSystem.ReadAllText(f)
        f = f.Replace("&", "&amp;") '处理特殊字符
        f = f.Replace("<", "&lt;")
        f = f.Replace(">", "&gt;")
        f = f.Replace(" ", "&nbsp;")
        Dim r As System.Text.RegularExpressions.Regex
        '-----字符串着色处理--------
        r = New System.Text.RegularExpressions.Regex("""" & "((?!" & """" & ").)*" & """")
        f = r.Replace(f, AddressOf Red)
        '------函数着色处理-------
        r = New System.Text.RegularExpressions.Regex("(?i)[a-z][a-z0-9_]*(?=\()")
        f = r.Replace(f, AddressOf Red)

        '------注释着色处理-------
        r = New System.Text.RegularExpressions.Regex("(?i)((?![a-z0-9A-Z_\,\、\(]).)+(?=\:)")
        f = r.Replace(f, AddressOf Blue)
        '--------
        r = New System.Text.RegularExpressions.Regex("\/\*((?!\*\/)(?s).)*\*\/|\/\/.*|\/\*((?!\*\/)(?s).)*")
        f = r.Replace(f, AddressOf Green)
        ' Each line feed starts a new styled paragraph; the first paragraph tag is prefixed
        ' separately.
        f = f.Replace(vbLf, "<P style=""FONT-FAMILY:NSimSun;FONT-SIZE:10pt;"">")
        f = "<P style=""FONT-FAMILY:NSimSun;FONT-SIZE:10pt;"">" & f
        WebBrowser1.DocumentText = f
    End Sub

    Private Function Blue(ByVal match As System.Text.RegularExpressions.Match) As String
        Return "<FONT color=" + """" + "#222299" + """" + ">" + match.Value + "</FONT>"
    End Function

    Private Function Green(ByVal match As System.Text.RegularExpressions.Match) As String
        Return "<FONT color=" + """" + "#009900" + """" + ">" + match.Value + "</FONT>"
    End Function

    Private Function Red(ByVal match As System.Text.RegularExpressions.Match) As String
        Return "<FONT color=" + """" + "#ee2200" + """" + ">" + match.Value + "</FONT>"
    End Function
    '针对筛选文件的部分
    Dim SearchText As String
    Private Sub Button_下一个_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_下一个.Click

        ' The trimmed text is written back to the box, and a lowercase copy is kept for the
        ' case-insensitive comparisons in SearchFile_Call.
        SearchText = TextBox1.Text.Trim
        If SearchText = "" Then
            MessageBox.Show("搜索的文本不能为空", "出错了", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        TextBox1.Text = SearchText
        SearchText = SearchText.ToLower
        ' Starts after the selected node, or after the first root when nothing is selected.
        If TreeView1.Nodes.Count > 0 Then Search(If(TreeView1.SelectedNode, TreeView1.Nodes(0)))
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim op As New FolderBrowserDialog
        If op.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' The chosen folder becomes the new root; nothing is selected afterwards, so the page
            ' is not updated.
            path = op.SelectedPath & "\"
            TreeView1.Nodes.Clear()
            打开(path)

        End If
    End Sub

    ''' <summary>
    ''' Looks after the start node in tree order: its descendants, then its later siblings, then
    ''' later siblings of each ancestor. It then wraps to the first root and checks it, its subtree
    ''' and the later roots. The start node itself is reached only by the wrap.
    ''' </summary>
    Private Sub Search(ByVal Start_node As TreeNode)
        If Search_In_Sub_Node(Start_node) Then Exit Sub
        If Search_In_Same_Node(Start_node) Then Exit Sub
        If Search_In_Father_Node(Start_node) Then Exit Sub

        '到最顶层目录重新搜索
        Start_node = TreeView1.Nodes(0)
        If SearchFile_Call(Start_node) Then Exit Sub '搜索同级文件
        If Search_In_Sub_Node(Start_node) Then Exit Sub '搜索子结点
        If Search_In_Same_Node(Start_node) Then Exit Sub '增加搜索同级文件
        MessageBox.Show("没有找到", "搜索结果", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Scans the siblings after Father with their subtrees, then repeats from the parent, so the
    ''' climb continues until the later root nodes have been scanned. The parent itself is not
    ''' tested again.
    ''' </summary>
    Private Function Search_In_Father_Node(ByVal Father As TreeNode) As Boolean
        '先搜索父节点之后文件，如果没有找到，搜索父节点的所有子节点
        Dim dstnode As TreeNode
        If Father.Level = 0 Then '已经到了根节点，
            For Each dstnode In TreeView1.Nodes
                If dstnode.Index > Father.Index Then
                    If SearchFile_Call(dstnode) Then Return True
                    If Search_In_Sub_Node(dstnode) Then Return True
                End If
            Next
            Return False
        Else
            Dim parent As TreeNode
            parent = Father.Parent
            For Each dstnode In parent.Nodes
                If dstnode.Index > Father.Index Then
                    If SearchFile_Call(dstnode) Then Return True
                    If Search_In_Sub_Node(dstnode) Then Return True
                End If
            Next

            Return Search_In_Father_Node(parent)
        End If

    End Function
    ''' <summary>
    ''' Depth-first: each child is tested before its own descendants, and the first hit stops the
    ''' whole walk.
    ''' </summary>
    Private Function Search_In_Sub_Node(ByVal node As TreeNode) As Boolean
        '搜索子节点递归到最后一个
        Dim dstnode As TreeNode
        If node.Nodes.Count > 0 Then
            For Each dstnode In node.Nodes
                If SearchFile_Call(dstnode) Then Return True
                If Search_In_Sub_Node(dstnode) Then Return True
            Next
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same sibling scan as Search_In_Father_Node, but without climbing to the parent.
    ''' </summary>
    Private Function Search_In_Same_Node(ByVal node As TreeNode) As Boolean
        '搜索下一个文件
        Dim dstnode As TreeNode
        Dim parent As TreeNode
        If node.Level = 0 Then '已经到了根节点，
            For Each dstnode In TreeView1.Nodes
                If dstnode.Index > node.Index Then
                    If SearchFile_Call(dstnode) Then Return True
                    If Search_In_Sub_Node(dstnode) Then Return True
                End If
            Next
        Else
            parent = node.Parent
            For Each dstnode In parent.Nodes
                If dstnode.Index > node.Index Then
                    If SearchFile_Call(dstnode) Then Return True
                    If Search_In_Sub_Node(dstnode) Then Return True
                End If
            Next
        End If
        Return False

    End Function

    '搜索所有文件：
    Private Function SearchFile_Call(ByVal temp As TreeNode) As Boolean
        '功能：过滤文本，以提供搜索功能
        '输入参数
        '  temp：当前树形控件中的结点
        '  SearchText:待搜索文本内容（小写子符串）
        Dim i As Integer
        ' A match in the node name selects it without reading the file.
        If temp.Text.ToLower.IndexOf(SearchText) <> -1 Then
            TreeView1.SelectedNode = temp
            TreeView1.Focus()
            Return True
        End If

        Dim p As String = path & temp.FullPath & ".sk"
        Dim f As String
        f = My.Computer.FileSystem.ReadAllText(p).ToLower
        i = f.IndexOf(SearchText)
        ' Selecting raises AfterSelect, which renders the colored page; the DocumentText set below
        ' then replaces it with an uncolored page in which only this match is bold red.
        If i <> -1 Then
            TreeView1.SelectedNode = temp
            p = path & temp.FullPath & ".sk"
            f = My.Computer.FileSystem.ReadAllText(p)

            ' The needle is escaped the same way as the text, and looked for from where the text
            ' before the match ends once escaped, so a needle such as "lt" or "sp" is not found
            ' inside the escape of a "<" or a space before the match.
            SearchText = SearchText.Replace("&", "&amp;") '处理特殊字符
            SearchText = SearchText.Replace("<", "&lt;")
            SearchText = SearchText.Replace(">", "&gt;")
            SearchText = SearchText.Replace(" ", "&nbsp")
            ' i becomes the length of the escaped text before the match. Example: for the text
            ' "a<b" and the needle "b", i is 2, "a<" escapes to "a&lt;" of length 5, and the
            ' search below starts at 5 and finds "b".
            i = Mid(f, 1, i).Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace(" ", "&nbsp").Length
            ' The escaped needle stays in SearchText until the next click sets it again.
            f = f.Replace("&", "&amp;") '处理特殊字符
            f = f.Replace("<", "&lt;")
            f = f.Replace(">", "&gt;")
            f = f.Replace(" ", "&nbsp")

            ' Lowercase is used only to find the position; the page keeps the original case.
            i = f.ToLower.IndexOf(SearchText, i)
            If i > -1 Then
                ' Mid is 1-based, so Mid(f, 1, i) is the text before the 0-based index i, and
                ' Mid(f, i + 1, len) is the match itself.
                p = Mid(f, 1, i) & "<FONT color=""#ee2200""><STRONG>" & Mid(f, i + 1, SearchText.Length) & "</STRONG></FONT>"
                i += SearchText.Length
                ' The rest is appended only when something follows the match.
                If f.Length > i Then
                    f = Mid(f, i + 1, f.Length - i)
                    f = p & f
                Else
                    f = p
                End If
            End If

            f = f.Replace(vbLf, "<P style=""FONT-FAMILY:NSimSun;FONT-SIZE:10pt;"">")
            f = "<P style=""FONT-FAMILY:NSimSun;FONT-SIZE:10pt;"">" & f
            WebBrowser1.DocumentText = f

            TreeView1.Focus()
            Return True
        End If
        Return False
    End Function

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Enter Then
            TextBox1.Text = TextBox1.Text.Trim
            ' Enter reuses the button handler, but empty text is ignored here without the message
            ' box.
            If TextBox1.Text <> "" Then
                Button_下一个_Click(Nothing, Nothing)
            End If
        End If
    End Sub
End Class
