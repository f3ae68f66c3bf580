' Matrix helpers for the form, working on 2-D Double arrays whose row count is passed separately;
' the column count is derived as the element count divided by it. Results come back through a
' ByRef array, and many functions signal bad input by returning False, which in an Integer or
' Short function is 0. SVD, FindMath and disp1 also read and write the form's Math1 list of named
' Matrix entries, write text to RichTextBox_math1 and show results with 显示矩阵. Sort and Max_Min use
' the same flatten-then-sort steps, and Pow1 hands the power computation to the recursive
' Pow1_Call.
Imports System.Windows.Forms.DataVisualization.Charting
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Puts A·x − B into column 0 of Ret, and A times the second column of x into column 1. A has
    ''' Am rows and Xm columns, and B must hold Am elements. A shape mismatch returns False (0);
    ''' otherwise the function returns Xm. Example: A = [[1,2],[3,4]], first column of x = [1,1] and
    ''' B = [3,7] give a residual of [0,0].
    ''' </summary>
    Private Function Polyeigs2(ByVal A(,) As Double, ByVal B(,) As Double, ByVal x(,) As Double, ByVal Am As Integer, ByVal Bm As Integer, ByVal Xm As Integer, ByRef Ret(,) As Double) As Integer
        Dim An As Integer = A.Length / Am
        Dim TempApp(,) As Double, i As Integer
        If B.Length <> Bm Or Bm <> Am Or An <> Xm Then Return False
        Am -= 1
        An -= 1
        ReDim TempApp(An, 1), Ret(Am, 1)
        For i = 0 To An
            TempApp(i, 0) = x(i, 0)
        Next
        ' The second column of x is read only when x holds more than Xm elements; otherwise column
        ' 1 of TempApp stays zero, and so does column 1 of Ret.
        If (x.Length > Xm) Then
            For i = 0 To An
                TempApp(i, 1) = x(i, 1)
            Next
        End If
        For k As Integer = 0 To Am
            For m As Integer = 0 To An
                Ret(k, 0) += A(k, m) * TempApp(m, 0)
                Ret(k, 1) += A(k, m) * TempApp(m, 1)
            Next
            ' B is subtracted only from column 0, so column 1 is a plain product.
            Ret(k, 0) -= B(k, 0)
        Next k
        Return Xm
    End Function
    ''' <summary>
    ''' Reads A's elements row by row and refills them row by row into a new newm×newn matrix. Extra
    ''' source elements are dropped, and missing ones leave zeros. A size below 1 returns False (0);
    ''' otherwise the function returns the new row count. Example: 2×3 [[1,2,3],[4,5,6]] into 3×2
    ''' gives [[1,2],[3,4],[5,6]].
    ''' </summary>
    Private Function Bulid(ByVal A(,) As Double, ByVal m1 As Integer, ByVal newm As Integer, ByVal newn As Integer, ByRef Ret(,) As Double) As Integer
        If newm < 1 Or newn < 1 Then Return False
        Dim m, n, n1, k, k1 As Integer
        newm -= 1 : newn -= 1
        ReDim Ret(newm, newn)
        m = 0 : n = 0
        n1 = 0 : k1 = A.Length / m1 - 1
        m1 -= 1
        For k = 0 To m1
            For n = 0 To k1
                ' n1 is the next target column; moving past the last column wraps to the start of
                ' the next target row.
                If n1 > newn Then
                    n1 = 0 : m = m + 1
                    ' Once every target row is full, k is pushed past m1 and the inner loop exits,
                    ' so the outer loop ends at its next increment.
                    If m > newm Then k = m1 + 1 : Exit For
                End If
                Ret(m, n1) = A(k, n) : n1 = n1 + 1
            Next
        Next
        Return newm + 1
    End Function
    ''' <summary>
    ''' Passes A to Math_Matrix_SvdSplit, which fills U, S and V and their row counts. On success,
    ''' each matrix is stored in the Math1 entry named u, s or v and all three are shown. On
    ''' failure, a message is appended and the caret moves to the end.
    ''' </summary>
    Private Sub SVD(ByVal A(,) As Double, ByVal m1 As Integer)
        Dim S(,) As Double = {{0}}, ms As Short, U(,) As Double, mU As Short, V(,) As Double = {{0}}, mv As Short
        ReDim U(0, 0)
        If Math_Matrix_SvdSplit(A, m1, V, mv, S, ms, U, mU) Then
            Dim k As Integer, Count As Integer = Math1.Length
            Dim TempApp(2) As Integer
            ' The search starts at index 1, so entry 0 is never matched; a missing name leaves k =
            ' Count, and a new entry is appended at that index.
            k = 1
            While k < Count
                If Math1(k).Name = "u" Then Exit While
                k += 1
            End While
            If k = Count Then
                ' Count grows with each append so that the later searches also see the new entry;
                ' the v search comes last, so it needs no increment.
                Count += 1
                Dim tempApps As New Matrix
                tempApps.Name = "u"
                ReDim Preserve Math1(k)
                Math1(k) = tempApps
                tempApps = Nothing
            End If
            Math1(k).m = mU
            Math1(k).SetK(U)
            ' TempApp keeps the three Math1 indices so that each matrix is shown against its own
            ' entry.
            TempApp(0) = k
            k = 1
            While k < Count
                If Math1(k).Name = "s" Then Exit While
                k += 1
            End While
            If k = Count Then
                Count += 1
                Dim tempApps As New Matrix
                tempApps.Name = "s"
                ReDim Preserve Math1(k)
                Math1(k) = tempApps
                tempApps = Nothing
            End If
            Math1(k).m = ms
            Math1(k).SetK(S)
            TempApp(1) = k
            k = 1
            While k < Count
                If Math1(k).Name = "v" Then Exit While
                k += 1
            End While
            If k = Count Then
                Dim tempApps As New Matrix
                tempApps.Name = "v"
                ReDim Preserve Math1(k)
                Math1(k) = tempApps
                tempApps = Nothing
            End If
            Math1(k).m = mv
            Math1(k).SetK(V)
            TempApp(2) = k
            显示矩阵(U, mU, TempApp(0))
            显示矩阵(S, ms, TempApp(1))
            显示矩阵(V, mv, TempApp(2))
        Else
            RichTextBox_math1.Text &= vbCrLf & "奇异值分解失败"
            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
        End If
    End Sub
    ''' <summary>
    ''' Collects the elements of matrix variable a that compare to value as type_ says, and stores
    ''' them as a one-row matrix under name_. '&gt;' keeps greater elements, '&lt;' smaller ones,
    ''' '=' equal ones, and any other type_ keeps unequal ones. Apart from '=', the matches come out
    ''' in ascending order. Example: [[5,1],[3,9]] with '&gt;' and 2 gives [3 5 9].
    ''' </summary>
    Private Sub FindMath(ByVal a As String, ByVal value As String, ByVal type_ As String, ByVal name_ As String)
        Dim i As Integer = GetMathIndex(a)
        If i = -1 Then RichTextBox_math1.Text &= vbCrLf & "无法识别的矩阵变量:" & a : Exit Sub
        Dim data As Double
        Try
            ' The implicit String-to-Double conversion throws on text that is not a number; that
            ' case is reported and ends the call.
            data = value
        Catch ex As Exception
            RichTextBox_math1.Text &= vbCrLf & "错误的数字变量:" & value
            Exit Sub
        End Try
        Dim aa(,) As Double = {{0}}, j, k As Integer, B() As Double
        Math1(i).GetK(aa)
        k = Math1(i).m
        ' k is the row count and j the last column index. B has room for every element, which is
        ' the most that can match.
        j = aa.Length \ k - 1
        k -= 1
        ReDim B(aa.Length - 1)
        Dim count As Integer = 0, p As Integer, o As Integer
        If type_ = ">" Then
            ' i is reused here as the row index and no longer holds a's Math1 index.
            For i = 0 To k
                For n As Integer = 0 To j
                    If aa(i, n) > data Then
                        ' Inserts into the sorted prefix B(0..count-1): scans back for the first
                        ' entry not above the new value, shifts everything after it right by one
                        ' and places the value just after it. Setting p = 2 marks that the value
                        ' was placed. Example: B = [5] and 3: B(0) is larger, the scan ends with p
                        ' = 0, and 3 goes to the front, giving [3 5].
                        p = count
                        While p > 0
                            p -= 1
                            If (aa(i, n) >= B(p)) Then
                                o = p + 1
                                p = count
                                While p > o
                                    B(p) = B(p - 1)
                                    p -= 1
                                End While
                                B(o) = aa(i, n)
                                p = 2
                                Exit While
                            End If
                        End While
                        ' p is below 2 here only when every earlier entry is larger, so the value
                        ' becomes the new smallest at index 0.
                        If p < 2 Then
                            p = count
                            While p > 0
                                B(p) = B(p - 1)
                                p -= 1
                            End While
                            B(0) = aa(i, n)
                        End If
                        count += 1
                    End If
                Next
            Next
        ElseIf type_ = "<" Then
            ' Same sorted insertion as the '>' branch, for elements below value.
            For i = 0 To k
                For n As Integer = 0 To j
                    If aa(i, n) < data Then
                        p = count
                        While p > 0
                            p -= 1
                            If (aa(i, n) >= B(p)) Then
                                o = p + 1
                                p = count
                                While p > o
                                    B(p) = B(p - 1)
                                    p -= 1
                                End While
                                B(o) = aa(i, n)
                                p = 2
                                Exit While
                            End If
                        End While
                        If p < 2 Then
                            p = count
                            While p > 0
                                B(p) = B(p - 1)
                                p -= 1
                            End While
                            B(0) = aa(i, n)
                        End If
                        count += 1
                    End If
                Next
            Next
        ElseIf type_ = "=" Then
            ' Every match equals data, so matches are appended in scan order without sorting.
            For i = 0 To k
                For n As Integer = 0 To j
                    If aa(i, n) = data Then
                        B(count) = aa(i, n)
                        count += 1
                    End If
                Next
            Next

        Else
            ' Any type_ other than '>', '<' or '=' selects the elements not equal to value,
            ' inserted in sorted order as above.
            For i = 0 To k
                For n As Integer = 0 To j
                    If aa(i, n) <> data Then
                        p = count
                        While p > 0
                            p -= 1
                            If (aa(i, n) >= B(p)) Then
                                o = p + 1
                                p = count
                                While p > o
                                    B(p) = B(p - 1)
                                    p -= 1
                                End While
                                B(o) = aa(i, n)
                                p = 2
                                Exit While
                            End If
                        End While
                        If p < 2 Then
                            p = count
                            While p > 0
                                B(p) = B(p - 1)
                                p -= 1
                            End While
                            B(0) = aa(i, n)
                        End If
                        count += 1
                    End If
                Next
            Next
        End If
        ' count becomes the last used index; -1 means nothing matched, which is reported and
        ' leaves the target variable unchanged.
        count -= 1
        If count < 0 Then RichTextBox_math1.Text &= vbCrLf & "没有发现合适的数据" : Exit Sub
        ReDim aa(0, count)
        For i = 0 To count
            aa(0, i) = B(i)
        Next
        ' The result goes to the Math1 entry that MathIndex returns for name_, as a single row (m
        ' = 1).
        i = MathIndex(name_)
        Math1(i).m = 1 : Math1(i).SetK(aa)
        显示矩阵(aa, 1, i)
    End Sub
    ''' <summary>
    ''' Needs a square arry with m1 rows, else returns False. Multiplies the Math_Matrix_T result of
    ''' arry with arry in both orders and returns what Isequ, given a last argument of 0, reports
    ''' for the two products, so the result tells whether arry commutes with that matrix.
    ''' </summary>
    Private Function Spd(ByVal arry(,) As Double, ByVal m1 As Short) As Boolean
        If m1 * m1 <> arry.Length Then Return False
        Dim A(,) As Double = {{0}}, B(,) As Double = {{0}}, C(,) As Double = {{0}}
        Math_Matrix_T(arry, m1, A)
        Math_Matrix_Mul(A, arry, m1, B)
        Math_Matrix_Mul(arry, A, m1, C)
        Return Isequ(B, m1, C, m1, 0)
    End Function
    ''' <summary>
    ''' Sorts all elements of K in ascending order and writes them back in the same shape, filling
    ''' row by row when Type1 is True and column by column otherwise. Example: [[3,1],[4,2]] sorts
    ''' to 1,2,3,4, giving [[1,2],[3,4]] with Type1 True and [[1,3],[2,4]] with False.
    ''' </summary>
    Private Sub Sort(ByVal K(,) As Double, ByVal m As Integer, ByVal Type1 As Boolean, ByRef ret(,) As Double)
        Dim n As Integer = K.Length \ m, i As Integer, j As Integer, list() As Double, idx As Integer, t As Double, bl2 As Boolean, c As Integer
        ReDim list(K.Length - 1)
        idx = 0
        For i = 0 To m - 1
            For j = 0 To n - 1
                list(idx) = K(i, j)
                idx += 1
            Next
        Next
        m = K.Length : i = 0
        ' Below 26 elements, each position is compared with every later one and swapped when
        ' larger, a quadratic exchange sort.
        If K.Length < 26 Then
            While i < m
                j = i + 1
                While j < m
                    If list(i) > list(j) Then
                        t = list(i)
                        list(i) = list(j)
                        list(j) = t
                    End If
                    j += 1
                End While
                i += 1
            End While
        Else
            ' Larger inputs use gapped passes. c starts at half the count, rounded up, and a pass
            ' repeats until it makes no swap; then c is halved. The loop exits only after a
            ' swap-free pass at gap 1, so list ends fully sorted.
            c = (m + 1) \ 2 : bl2 = True
            While bl2
                bl2 = False : i = 0
                While i <= m - c - 1
                    If list(i) > list(c + i) Then
                        bl2 = True
                        t = list(i)
                        list(i) = list(c + i)
                        list(c + i) = t
                    End If
                    i += 1
                End While
                If bl2 = False Then
                    c = c \ 2 : If c = 0 Then Exit While
                    bl2 = True
                End If
            End While
        End If
        ' m was overwritten with the element count for sorting, so the last row index is recovered
        ' from that count and n.
        m = K.Length / n - 1 : n -= 1
        ReDim ret(m, n)
        idx = 0
        If Type1 Then
            For i = 0 To m
                For j = 0 To n
                    ret(i, j) = list(idx)
                    idx += 1
                Next
            Next
        Else
            For j = 0 To n
                For i = 0 To m
                    ret(i, j) = list(idx)
                    idx += 1
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Extracts part of K using 1-based selectors, where 0 means all. (0,0) copies K, (0,c) gives
    ''' column c as m×1, (r,0) gives row r as 1×n, and (r,c) gives the single element. Returns the
    ''' result's row count, or False (0) when a selector is negative or beyond K's size. Example: a
    ''' 2×3 K with (0,2) yields its second column and returns 2.
    ''' </summary>
    Private Function GetMatrix(ByVal K(,) As Double, ByVal m As Short, ByVal CommantM As Short, ByVal CommantN As Short, ByRef Ret(,) As Double) As Short
        Dim i As Short, j As Short, n As Short = K.Length / m
        If CommantM < 0 Or CommantM > m Or CommantN < 0 Or CommantN > n Then Return False
        If CommantM = 0 Then
            If CommantN = 0 Then
                n -= 1 : m -= 1 : ReDim Ret(m, n)
                For i = 0 To m
                    For j = 0 To n
                        Ret(i, j) = K(i, j)
                    Next
                Next
                ' m was lowered to the last row index for the copy and is restored here, so the
                ' return value is the row count.
                m += 1
            Else
                CommantN -= 1 : ReDim Ret(m - 1, 0)
                For i = 0 To m - 1
                    Ret(i, 0) = K(i, CommantN)
                Next
            End If
        Else
            ' Every selection that has a row selector yields a single row.
            m = 1
            If CommantN = 0 Then
                CommantM -= 1 : n -= 1
                ReDim Ret(0, n)
                For i = 0 To n
                    Ret(0, i) = K(CommantM, i)
                Next
            Else
                ReDim Ret(0, 0) : Ret(0, 0) = K(CommantM - 1, CommantN - 1)
            End If
        End If
        Return m
    End Function
    ''' <summary>
    ''' Both operands must have m rows and the same element count, so the same size.
    ''' </summary>
    Private Function SubMatrix(ByVal sub1(,) As Double, ByVal sub2(,) As Double, ByRef ret(,) As Double, ByVal m As Short) As Boolean
        ' n comes from a rounding conversion, so the product check rejects a sub1 whose length is
        ' not a multiple of m: length 7 with m = 2 gives n = 4, and 8 <> 7.
        Dim i As Short, j As Short, n As Short = sub1.Length / m
        If m * n <> sub1.Length Then Return False
        If sub2.GetLength(0) <> m Or sub2.Length <> sub1.Length Then Return False
        m -= 1 : n -= 1
        ReDim ret(m, n)
        For i = 0 To m
            For j = 0 To n
                ret(i, j) = sub1(i, j) - sub2(i, j)
            Next
        Next
        Return True
    End Function
    ''' <summary>
    ''' Builds a diagonal matrix from elements of K, with 1-based selectors where 0 means all. (0,0)
    ''' puts every element, row by row, on the diagonal of a square matrix of size m·n. (0,c) uses
    ''' column c, (r,0) uses row r, and (r,c) uses the diagonal of K that starts at (r,c) and runs
    ''' down and right. Returns the diagonal length, or False (0) when a selector is out of range.
    ''' </summary>
    Private Function Diag(ByVal K(,) As Double, ByVal m As Short, ByVal CommantM As Short, ByVal CommantN As Short, ByRef Ret(,) As Double) As Short
        Dim i As Short, j As Short, n As Short = K.Length / m, cnt As Short
        If CommantM < 0 Or CommantN < 0 Or CommantM > m Or CommantN > n Then Return False
        If CommantM = 0 Then
            If CommantN = 0 Then
                cnt = m * n - 1 : ReDim Ret(cnt, cnt) : cnt = 0 : n -= 1
                For i = 0 To m - 1
                    For j = 0 To n
                        Ret(cnt, cnt) = K(i, j) : cnt += 1
                    Next
                Next
            Else
                cnt = m : m -= 1 : CommantN -= 1
                ReDim Ret(m, m)
                For i = 0 To m
                    Ret(i, i) = K(i, CommantN)
                Next
            End If
        Else
            If CommantN = 0 Then
                cnt = n : n -= 1 : CommantM -= 1
                ReDim Ret(n, n)
                For i = 0 To n
                    Ret(i, i) = K(CommantM, i)
                Next
            Else
                ' The diagonal from (r,c) has min(m − r, n − c) + 1 elements, and cnt is set to
                ' one less for the ReDim. Example: a 3×3 K with (2,1) gives cnt = 1, a 2×2 result
                ' holding K(1,0) and K(2,1), and a return of 2.
                cnt = m - CommantM : i = n - CommantN
                If cnt > i Then cnt = i
                ReDim Ret(cnt, cnt) : cnt = 0
                i = CommantM - 1 : j = CommantN - 1
                While i < m
                    If j >= n Then Exit While
                    Ret(cnt, cnt) = K(i, j) : cnt += 1
                    i += 1 : j += 1
                End While
            End If
        End If
        Return cnt
    End Function
    ''' <summary>
    ''' Builds a retm×retn matrix from K, which has km rows. With Is1 True, it copies the
    ''' overlapping top-left block and leaves the rest zero, so it crops or pads. With Is1 False, it
    ''' lays K's rows out in order across target rows: each source row starts on a new target row
    ''' and wraps when it is wider, and unfilled cells stay zero.
    ''' </summary>
    Private Sub disp2(ByVal K(,) As Double, ByVal km As Short, ByVal retm As Short, ByVal retn As Short, ByVal Is1 As Boolean, ByRef ret(,) As Double)
        Dim i As Integer, j As Integer
        Dim n As Integer = K.Length / km - 1
        km -= 1 : retm -= 1 : retn -= 1
        ReDim ret(retm, retn)
        If Is1 Then
            If km > retm Then km = retm
            If n > retn Then n = retn
            For i = 0 To km
                For j = 0 To n
                    ret(i, j) = K(i, j)
                Next
            Next
        Else
            ' Example: a 2×3 K into 3×2 gives [[K(0,0),K(0,1)],[K(0,2),0],[K(1,0),K(1,1)]],
            ' because the leftover of source row 0 ends its target row early.
            Dim m, n1 As Integer
            m = 0 : n1 = 0
            For i = 0 To retm
                For j = 0 To retn
                    ret(i, j) = K(m, n1) : n1 += 1
                    If n1 > n Then Exit For
                Next
                ' Once a source row is used up, the next one begins at column 0; copying stops
                ' when source rows run out or the target is full.
                If n1 > n Then
                    m += 1
                    If m > km Then Exit For
                    n1 = 0
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Rewrites RichTextBox_math1 with the symbol entries, then the square matrices when n1 is 1 or
    ''' the non-square ones when n1 is -1; any other n1 does nothing.
    ''' </summary>
    Private Sub disp1(ByVal n1 As Integer)
        If n1 <> 1 And n1 <> -1 Then Exit Sub
        Dim i As Integer = 0, k As Integer, tempapp(,) As Double
        RichTextBox_math1.Clear()
        ' SymsMath holds names in row 0 and values in row 1. Its column count is Length \ 2, and
        ' the loop lists columns from the last one down to column 1, skipping column 0.
        i = SymsMath.Length \ 2
        While i > 1
            i -= 1
            RichTextBox_math1.Text &= SymsMath(0, i) & "=" & vbCrLf & """" & SymsMath(1, i) & """" & vbCrLf
        End While
        i = 0 : k = Math1.Length : ReDim tempapp(0, 0)
        If n1 = 1 Then
            While i < k
                Math1(i).GetK(tempapp)
                ' A matrix is square when its element count divided by its row count equals the
                ' row count.
                If tempapp.Length / Math1(i).m = Math1(i).m Then
                    显示矩阵(tempapp, Math1(i).m, i)
                End If
                i += 1
            End While
            ' The empty-text message appears only when neither symbols nor matching matrices were
            ' written.
            If RichTextBox_math1.Text = "" Then RichTextBox_math1.Text = "系统还没有方阵变量"
        Else
            While i < k
                Math1(i).GetK(tempapp)
                If tempapp.Length / Math1(i).m <> Math1(i).m Then
                    显示矩阵(tempapp, Math1(i).m, i)
                End If
                i += 1
            End While
            If RichTextBox_math1.Text = "" Then RichTextBox_math1.Text = "系统还没有非方阵变量"
        End If
        RichTextBox_math1.Text = Trim_(RichTextBox_math1.Text)
        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
    End Sub
    ''' <summary>
    ''' Rounds every element of K1 to a whole number, into ret of the same shape. CLng and
    ''' Math.Round in its default mode both round halves to even, so 2.5 gives 2 and 3.5 gives 4.
    ''' </summary>
    Private Sub Int1(ByVal K1(,) As Double, ByVal m1 As Short, ByRef ret(,) As Double)
        Dim n1 As Short = K1.Length / m1 - 1
        Dim str As String, i As Short, j As Short, k As Short
        m1 -= 1 : ReDim ret(m1, n1)
        For i = 0 To m1
            For j = 0 To n1
                str = K1(i, j).ToString
                ' ToString switches to E notation for very large or very small values; then the
                ' value itself is rounded, as rounding only the mantissa would not round it.
                k = InStrRev(str, "E")
                If k = 0 Then
                    ret(i, j) = CLng(str)
                Else
                    ret(i, j) = Math.Round(K1(i, j))
                End If
            Next j
        Next i
    End Sub
    ''' <summary>
    ''' Requires a square k1 and n of at least 1. ret is set to m×m zeros before the recursion fills
    ''' it; for n = 1 it is a copy of k1.
    ''' </summary>
    Private Function Pow1(ByVal k1(,) As Double, ByVal m As Integer, ByVal n As Integer, ByRef ret(,) As Double) As Boolean
        If n < 1 Or m * m <> k1.Length Then Return False
        If n = 1 Then ret = k1.Clone : Return True
        m -= 1 : ReDim ret(m, m)
        Pow1_Call(k1, n, m, ret)
        Return True
    End Function
    ''' <summary>
    ''' Raises the square k to the n-th power by repeated squaring and writes the result into ret; m
    ''' is the last index of k. An n of 1 or less leaves ret untouched.
    ''' </summary>
    Private Sub Pow1_Call(ByVal k(,) As Double, ByVal n As Integer, ByVal m As Integer, ByRef ret(,) As Double)
        If n <= 1 Then Exit Sub
        Dim i As Integer, j As Integer, k1(,) As Double = {{0}}
        ' Odd n: squares k into k1, raises that to (n − 1)/2, then multiplies once more by k.
        ' Example: n = 5 computes (k²)² = k⁴ into ret, then ret·k = k⁵ through k1.
        If n Mod 2 = 1 Then
            n -= 1 : n \= 2
            Math_Matrix_Mul(k, k, m + 1, k1)
            ' n = 3 finishes directly as k²·k.
            If n = 1 Then Math_Matrix_Mul(k1, k, m + 1, ret) : Exit Sub
            Pow1_Call(k1, n, m, ret)
            ' The product goes into k1 and is then copied element by element, so ret is never both
            ' an operand and the destination of the same multiplication.
            Math_Matrix_Mul(ret, k, m + 1, k1)
            For i = 0 To m
                For j = 0 To m
                    ret(i, j) = k1(i, j)
                Next
            Next
        Else
            ' Even n: squares k into ret and raises that square to n/2; for n = 2, the square is
            ' already the answer.
            Math_Matrix_Mul(k, k, m + 1, ret) : n \= 2
            If n <= 1 Then Exit Sub
            Pow1_Call(ret, n, m, k1)
            For i = 0 To m
                For j = 0 To m
                    ret(i, j) = k1(i, j)
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns the Number-th largest element when IsMax is True, else the Number-th smallest, with
    ''' Number counted from 1 and required to lie between 1 and the element count. Elements are
    ''' flattened and sorted ascending in the same way as in Sort. Example: [4 1 3] with Number 1
    ''' and IsMax gives 4; with Number 2 and not IsMax it gives 3.
    ''' </summary>
    Private Function Max_Min(ByVal K(,) As Double, ByVal m As Short, ByVal Number As Short, ByVal IsMax As Boolean) As Double
        Dim c As Short = K.Length \ m, f() As Double, i As Short, j As Short, t As Double
        Dim bl2 As Boolean, tll As Short
        ReDim f(m * c - 1)
        i = 0
        For q As Short = 0 To m - 1
            For m1 As Short = 0 To c - 1
                f(i) = K(q, m1)
                i += 1
            Next m1
        Next q
        ' m becomes the total element count, which is the length of f.
        m *= c : i = 0
        If K.Length < 26 Then
            While i < m
                j = i + 1
                While j < m
                    If f(i) > f(j) Then t = f(i) : f(i) = f(j) : f(j) = t
                    j += 1
                End While
                i += 1
            End While
        Else
            tll = (m + 1) \ 2 : bl2 = True
            While bl2
                bl2 = False : i = 0
                While i <= m - tll - 1
                    If f(i) > f(tll + i) Then
                        bl2 = True
                        t = f(i) : f(i) = f(tll + i) : f(tll + i) = t
                    End If
                    i += 1
                End While
                If bl2 = False Then
                    tll \= 2 : If tll = 0 Then Exit While
                    bl2 = True
                End If
            End While
        End If
        If IsMax Then Return f(m - Number)
        Return f(Number - 1)
    End Function
    ''' <summary>
    ''' Sums every element raised to number, and IsSuccess reports whether the sum is a number. [1 2]
    ''' with number 2 gives 5.
    ''' </summary>
    Private Function Sum(ByVal K(,) As Double, ByVal m1 As Short, ByVal number As Double, ByRef IsSuccess As Boolean) As Double
        ' m here holds the column count and m1 the row count.
        Dim i As Short, j As Short, m As Short = K.Length / m1, t As Double = 0
        Try
            For i = 0 To m1 - 1
                For j = 0 To m - 1
                    t += K(i, j) ^ number
                Next j
            Next i
            ' NaN, such as a negative element raised to a fractional power, reports failure. An
            ' infinite sum still reports success.
            If Double.IsNaN(t) Then IsSuccess = False : Return t
            IsSuccess = True
        Catch Ex As Exception
            IsSuccess = False
        End Try
        Return t
    End Function
    ''' <summary>
    ''' Sums each element's absolute value raised to Type, then takes the Type-th root. Type 2 on
    ''' [3 4] gives 5, Type 1 on [3 -4] gives 7.
    ''' </summary>
    Private Function norm(ByVal arry(,) As Double, ByVal m1 As Integer, ByVal [Type] As Short) As Double
        Dim n1 As Integer = arry.Length / m1 - 1
        Dim i As Integer = 0, j As Integer = 0
        m1 -= 1
        Dim n As Double = 0
        For i = 0 To m1
            For j = 0 To n1
                n += Math.Abs(arry(i, j)) ^ [Type]
            Next
        Next
        Return n ^ (1 / [Type])
    End Function
    ''' <summary>
    ''' Puts into erro the square root of the sum of squared element differences between a and b.
    ''' Returns False, leaving erro unchanged, when the lengths or the Math_Matrix_GetSize results
    ''' differ. Example: [[3,4],[0,0]] against a zero matrix gives 5.
    ''' </summary>
    Private Function norm2(ByVal a(,) As Double, ByVal b(,) As Double, ByRef erro As Double) As Boolean
        If a.Length <> b.Length Then Return False
        Dim i As Short, j As Short, m1 As Short = Math_Matrix_GetSize(a), m2 As Short = Math_Matrix_GetSize(b)
        If m2 <> m1 Then Return False
        erro = 0
        m2 = a.Length / m1 - 1 : m1 -= 1
        For i = 0 To m2
            For j = 0 To m1
                erro += (a(i, j) - b(i, j)) * (a(i, j) - b(i, j))
            Next
        Next
        erro ^= 0.5
        Return True
    End Function
End Class
