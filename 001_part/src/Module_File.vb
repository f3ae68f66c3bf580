''' <summary>
''' Collects the files directly inside a directory whose lowercased path ends with the lowercased
''' extension, keeps their original case, orders them by descending lowercased path and returns how
''' many it found.
''' </summary>
Module Module_File
    Function GetFilesFromDirectory(ByVal DirectoryPath As String, ByVal Extension As String, ByRef Files() As String) As Integer
        '函数：从一个目录中搜索所有特定扩展名的文件，包括子文件夹
        '输入参数：
        '  DirectoryPath:目录完整路径
        '  Extension:待搜索文件扩展名
        '输出：
        '  Files:文件数组，以绝对路径表示
        '返回值
        '  返回文件数，如果发生错误返回值为-1

        Dim result As String()


        '-----------搜索文件开始----------
        If My.Computer.FileSystem.GetFiles(DirectoryPath).Count = 0 Then
            Return (0)
        End If

        result = My.Computer.FileSystem.GetFiles(DirectoryPath).ToArray '搜索目录
        Dim mi As Integer, mj As Integer
        Dim count As Integer = result.Length - 1
        mi = 0
        Extension = Extension.ToLower
        '-----------筛选文件开始----------
        If count = 0 Then
            '筛选数组仅有1个元素，单独处理
            If result(0).ToLower.EndsWith(Extension) Then
                ReDim Files(0)
                Files(0) = result(0)
                Return (1)
            Else
                Return (0)
            End If
        Else
            '筛选数组有多个元素：
            ReDim Files(count)
            '1、把原始元素复制到Files，并把不符合扩展名要求的文件清空
            For mi = 0 To count
                Files(mi) = result(mi)
                result(mi) = result(mi).ToLower
                If Not result(mi).EndsWith(Extension) Then
                    ' Entries that do not match become empty strings in both arrays rather than
                    ' being removed, so result and Files stay paired index by index.
                    result(mi) = ""
                    Files(mi) = ""
                End If
            Next
            '2、依需求排序
            For mi = 0 To count - 1
                For mj = mi + 1 To count
                    ' The sort is descending, so empty strings, the least value, sink to the end.
                    ' For example, "a.txt", "", "c.txt" become "c.txt", "a.txt", "".
                    If result(mi) < result(mj) Then
                        ' DirectoryPath is ByVal, so using it as the swap temporary leaves the
                        ' caller's value alone.
                        DirectoryPath = result(mi)
                        result(mi) = result(mj)
                        result(mj) = DirectoryPath
                        DirectoryPath = Files(mi)
                        Files(mi) = Files(mj)
                        Files(mj) = DirectoryPath
                    End If
                Next
            Next
            mi = Files.Length
            ' Drops the trailing empty entries by shrinking Files to its last non-empty index. The
            ' example above keeps two.
            Do While mi > 0
                mi = mi - 1
                If Files(mi) <> "" Then
                    ReDim Preserve Files(mi)
                    Exit Do
                End If
            Loop
            ' When nothing matched, the loop never shrank Files, so it still holds count+1 empty
            ' strings.
            If Files(0) = "" Then Return (0)
            Return (Files.Length)
        End If

    End Function
End Module
