Imports System.Text.RegularExpressions

Module Module_Math_CopyCode
    ''' <summary>
    ''' Shared regex state for the symbolic routines. Diff and Simplef each assign these before
    ''' running their recursive helpers and set them to Nothing when done, so Diff1, Diff1_Call,
    ''' Diff4, SimpleX and Simplef_Call only work while one of those two entry points is running.
    ''' Simplef gives RegX a different pattern from Diff, so Diff may call Simplef only while its
    ''' own set is not in use: before assigning it and after clearing it.
    ''' </summary>
    Public RegX As Regex
    Public RegX2 As Regex
    Public RegX4 As Regex
    Public RegX8 As Regex
    ''' <summary>
    ''' Name of the variable Diff differentiates by. Diff1_Call and Diff4 compare factors against it
    ''' and write it into the derivative text, so it must stay set for the whole of a Diff call.
    ''' </summary>
    Public x As String
    ''' <summary>
    ''' Scratch table for the complex evaluator. Each helper appends a Plural to Data and the name
    ''' "sk" plus its index to DataName at the same index, then writes that name into the expression
    ''' text in place of the value. The two arrays must stay the same length. PluralRunMain cuts
    ''' both back to their length at entry once it finishes.
    ''' </summary>
    Public Data(0) As Plural
    Public DataName(0) As String
    ''' <summary>
    ''' Returns the natural log of the gamma function, which Gamma uses below 1. Six fixed
    ''' coefficients divided by value+1 through value+6 are added to a base constant. The log of
    ''' that sum is then corrected by the term kept in t(1). Slot 0 of t first counts the shifted
    ''' argument and at the end holds the result.
    ''' </summary>
    Function Gammln(ByVal value As Double) As Double
        Dim temp() As Double = New Double() {76.18009172947146, -86.50532032941678, 24.01409824083091, -1.231739572450155, 0.001208650973866179, -0.000005395239384953}
        Dim t() As Double = New Double(2) {}
        t(0) = value
        t(1) = value + 5.5
        ' t(1) ends as (value+5.5) − (value+0.5)·ln(value+5.5) and is subtracted at the end; for
        ' value 1 that is 6.5 − 1.5·ln 6.5 ≈ 3.692.
        t(1) -= (value + 0.5) * Math.Log(t(1))
        t(2) = 1.000000000190015
        ' t(0) is raised before each division, so the six coefficients are divided by value+1,
        ' value+2, … value+6 in order.
        For i As Integer = 0 To 5
            t(0) += 1
            t(2) += temp(i) / t(0)
        Next
        ' The sum is divided by value itself here, because the loop's denominators started one
        ' above value.
        t(0) = Math.Log(2.5066282746310007 * t(2) / value) - t(1)
        Return t(0)
    End Function

    ''' <summary>
    ''' Gamma by the recurrence Γ(v) = (v−1)·Γ(v−1). Arguments of 1 or more are stepped down by 1
    ''' per recursive call until they reach exactly 1 or fall below 1, where the log series takes
    ''' over. Example: 4 → 3·Γ(3) → 3·2·Γ(2) → 3·2·1·Γ(1) = 6, while 3.5 → 2.5·1.5·0.5·Γ(0.5).
    ''' Recursion depth grows with the argument, and large arguments overflow Double to infinity.
    ''' Arguments at or below 0 also go to Gammln.
    ''' </summary>
    Function Gamma(ByVal value As Double) As Double
        If value < 1 Then Return Math.Exp(Gammln(value))
        If value = 1 Then Return 1.0
        value -= 1
        Return value * Gamma(value)
    End Function

    ''' <summary>
    ''' Regularized lower incomplete gamma P(a, value). Below a+1 it sums a power series; otherwise
    ''' it evaluates a continued fraction for the upper part and returns 1 minus it. Both branches
    ''' scale by e^(−value)·value^a/Γ(a), with num holding value^a computed as exp(a·ln value). Each
    ''' branch stops once the relative change is under 1e-7, or after 100 terms. A negative value is
    ''' mirrored to −P(a, −value), 0 gives 0, and anything above 1e35 gives 1 at once.
    ''' </summary>
    Function Gamma(ByVal a As Double, ByVal value As Double) As Double
        If value = 0 Then Return 0
        If value > 10 ^ 35 Then Return 1
        If value < 0 Then
            value = -value
            Return -Gamma(a, value)
        End If
        Dim temp As Double
        Dim t As Double
        Dim ap, summ, del As Double
        Dim x_ As Double
        x_ = Math.Log(value)
        x_ = x_ * a
        Dim num As Double = Math.Exp(x_)
        ' Series branch: t accumulates 1/a + value/(a(a+1)) + value²/(a(a+1)(a+2)) + …, each term
        ' being the previous one times value/ap. Example a = 1, value = 0.5: terms 1, 0.25,
        ' 0.0417, 0.0052 … sum to ≈ 1.297, and 1.297·e^−0.5·0.5 ≈ 0.3935.
        If value < (a + 1) Then
            ap = a
            temp = 1 / a
            t = temp
            For i As Integer = 1 To 100
                ap += 1
                temp = temp * value / ap
                t += temp
                If Math.Abs(temp) < Math.Abs(t) * 10 ^ -7 Then
                    t = t * Math.Exp(-value) * num / Gamma(a)
                    Return t
                End If
            Next
        Else
            ' Continued-fraction branch. del and summ are the previous and current numerators, c
            ' and b the matching denominators. Each pass applies one step with coefficient (i−a)
            ' and one with i·value. ap/x_ is the new convergent of the upper tail, compared with
            ' the previous one kept in t.
            t = 1.0 / value
            del = 0
            summ = 1
            Dim c As Double = 1
            Dim b As Double = value
            For i As Integer = 1 To 100
                del = summ + (i - a) * del
                c = b + (i - a) * c
                ap = del * value + i * summ
                x_ = c * value + i * b
                ' A zero denominator skips the convergent test for this pass; the assignments
                ' after the If still advance summ and b, so the recurrence goes on.
                If x_ <> 0 Then
                    Dim t_ As Double = ap / x_
                    summ = ap
                    b = x_
                    If Math.Abs((t_ - t) / t_) < 10 ^ -7 Then
                        t = t_ * Math.Exp(-value) * num / Gamma(a)
                        ' The fraction gives the upper part Q, so the lower part is returned as 1
                        ' − Q.
                        Return 1 - t
                    End If
                    t = t_
                End If
                summ = ap
                b = x_
            Next
        End If
        ' Reached only when 100 passes end without meeting the tolerance; the last estimate is
        ' scaled and subtracted from 1.
        t = 1 - t * Math.Exp(-value) * num / Gamma(a)
        Return t
    End Function

    ''' <summary>
    ''' Returns 1 minus the integral from 0 to value of b^a·s^(a−1)·e^(−b·s)/Γ(a), the upper tail of
    ''' a gamma distribution with shape a and rate b. The integral uses 1000 equal panels, each with
    ''' two points half-width/√3 either side of its midpoint, and the sum is multiplied by panel
    ''' width/2. Example a = 1, b = 1, value = 1: the integral is ≈ 0.632, so the result is ≈ 0.368.
    ''' </summary>
    Function GammaP(ByVal a As Double, ByVal b As Double, ByVal value As Double) As Double
        ' −1 is the failure sentinel: shapes must be in (0, 17], and the rate and value must not
        ' be negative.
        If a <= 0 Or a > 17 Or b < 0 Or value < 0 Then Return -1
        Dim c As Double = Gamma(a)
        c = b ^ a / c
        Dim sum As Double = 0
        Dim x As Double = value
        ' f is the panel width, d the half-width and e the offset of each sample point from the
        ' panel midpoint; value 0 gives f = 0, y = 0 and a result of 1.
        Dim f As Double = x / 1000
        Dim d As Double = f / 2
        Dim e As Double = d / Math.Sqrt(3)
        Dim n As Integer = 1000
        Dim y As Double = 0
        Dim t As Double = 0
        ' a is lowered by one here because the integrand uses s^(a−1).
        a -= 1
        Do While n > 0
            sum = t + d + e
            y += Math.Exp(-b * sum) * sum ^ a
            sum = t + d - e
            y += Math.Exp(-b * sum) * sum ^ a
            t += f
            n -= 1
        Loop
        y = y * f
        y = y / 2
        value = 1 - c * y
        Return value
    End Function

    ''' <summary>
    ''' Γ(x)Γ(y)/Γ(x+y), with −1 returned for non-positive arguments or a zero denominator. Example
    ''' Beta(2,3) = 1·2/24 ≈ 0.0833.
    ''' </summary>
    Function Beta(ByVal x As Double, ByVal y As Double) As Double
        If x <= 0 Or y <= 0 Then Return -1
        Dim a As Double = Gamma(x)
        Dim b As Double = Gamma(y)
        x = Gamma(x + y)
        If x = 0 Then Return -1
        y = a * b / x
        Return y
    End Function

    ''' <summary>
    ''' Integral of sin(t)/t from a to b. SinInt_Call only takes |a| and |b|, and each result gets
    ''' its argument's sign back, since this integral from 0 is odd in its upper limit. Example: a =
    ''' −1, b = 1 gives twice the value at 1.
    ''' </summary>
    Function SinInt(ByVal a As Double, ByVal b As Double) As Double
        Dim f, g As Double
        If a < 0 Then f = -a Else f = a
        If b < 0 Then g = -b Else g = b
        f = SinInt_Call(f)
        g = SinInt_Call(g)
        If a < 0 Then f = -f
        If b < 0 Then g = -g
        g = g - f
        Return g
    End Function

    ''' <summary>
    ''' Integrates sin(t)/t from 0 to x over i equal panels of width y. Five fixed nodes on [−1,1]
    ''' with matching weights are mapped into each panel. i grows by one per pass until the relative
    ''' change between passes is at most 1e-10, or the panel width falls to x/1000. Last_re starts
    ''' at 1e35, so the first pass never counts as converged. The caller passes only x ≥ 0.
    ''' </summary>
    Private Function SinInt_Call(ByVal x As Double) As Double
        Dim Joint() As Double = New Double(4) {-0.9061798459, -0.5384693101, 0, 0.5384693101, 0.9061798459}
        Dim Weight() As Double = New Double(4) {0.2369268851, 0.4786286705, 0.5688888889, 0.4786286705, 0.2369268851}
        Dim step_j As Double = 10 ^ -1
        Dim i As Integer = 1
        Dim step_i As Double = x / 1000
        Dim y As Double = x
        If x = 0 Then Return 0
        Dim Last_re, re, x0, x1, ret_y, temp As Double
        Last_re = 10 ^ 35
        Do While step_j > 10 ^ -10 And y > step_i
            re = 0
            For ii As Integer = 1 To i
                x1 = y * ii
                x0 = x1 - y
                ret_y = 0
                For j As Integer = 0 To 4
                    ' This maps a node from [−1,1] to x0 + (x1−x0)(node+1)/2 inside panel [x0,
                    ' x1]. All nodes lie strictly inside and x > 0, so temp is never 0.
                    temp = (y * Joint(j) + x1 + x0) / 2
                    ret_y += Math.Sin(temp) / temp * Weight(j)
                Next
                re += ret_y
            Next
            ' The weighted sum is scaled by half the panel width, the stretch factor of the map
            ' from [−1,1].
            re = re * y / 2
            step_j = Math.Abs(re - Last_re) / (1 + Math.Abs(re))
            Last_re = re
            i += 1
            y = x / i
        Loop
        Return re
    End Function

    ''' <summary>
    ''' A fixed constant plus ln x minus the integral of (1−cos t)/t from 0 to x. The integral uses
    ''' the same five-node rule and panel-refinement loop as SinInt_Call, stopping at 1e-10 relative
    ''' change or a panel width of x/1000.
    ''' </summary>
    Private Function CosInt_Call(ByVal x As Double) As Double
        Dim Joint() As Double = New Double(4) {-0.9061798459, -0.5384693101, 0, 0.5384693101, 0.9061798459}
        Dim Weight() As Double = New Double(4) {0.2369268851, 0.4786286705, 0.5688888889, 0.4786286705, 0.2369268851}
        Dim i As Integer = 1
        Dim temp As Double
        Dim Last_re = 10 ^ 35
        ' x = 0 is replaced by 1e-35 so the log stays finite and the loop still gets a positive
        ' panel width.
        If x = 0 Then x = 10 ^ -35
        Dim Re As Double = 0.5772156649015329 + Math.Log(x)
        Dim y As Double = x
        Dim step_j As Double = 0.1
        Do While step_j > 10 ^ -10 And y > 0.001 * x
            temp = 0
            For ii As Integer = 1 To i
                Dim x1 = y * ii
                Dim x0 = x1 - y
                Dim ret_y As Double = 0
                For j As Integer = 0 To 4
                    Dim temp1 = (y * Joint(j) + x1 + x0) / 2
                    ret_y += (1 - Math.Cos(temp1)) / temp1 * Weight(j)
                Next
                temp += ret_y
            Next
            temp = temp * y / 2
            step_j = Math.Abs(temp - Last_re) / (1 + Math.Abs(temp))
            i += 1
            y = x / i
            Last_re = temp
        Loop
        ' Only the integral from the final pass is subtracted.
        Re -= temp
        Return Re
    End Function

    ''' <summary>
    ''' Value at |b| minus value at |a|, each negated when its argument is negative. a = 0
    ''' contributes 0 rather than the log at 0, while b = 0 still goes through the 1e-35 substitute.
    ''' </summary>
    Function CosInt(ByVal a As Double, ByVal b As Double) As Double
        Dim f, g As Double
        If a < 0 Then f = -a Else f = a
        If b < 0 Then g = -b Else g = b
        If a = 0 Then f = 0 Else f = CosInt_Call(f)
        g = CosInt_Call(g)
        If a < 0 Then f = -f
        If b < 0 Then g = -g
        Return g - f
    End Function

    ''' <summary>
    ''' b = 0 returns just the value at a; otherwise it returns ExpInt_Call(b) − ExpInt_Call(a). a ≤
    ''' 0 or a negative b gives −1.
    ''' </summary>
    Function ExpInt(ByVal a As Double, ByVal b As Double) As Double
        If a <= 0 Then Return -1
        Dim f As Double = ExpInt_Call(a)
        If b = 0 Then
            Return f
        ElseIf b <= 0 Then
            Return -1
        End If
        b = ExpInt_Call(b)
        Return b - f
    End Function

    ''' <summary>
    ''' Fixed constant + ln a + Σ a^n/(n·n!) for n ≥ 1. t1 holds a^n, num holds n! and y the next
    ''' term, and terms are added until one is at most 1e-11. Example a = 1: terms 1, 1/4, 1/18,
    ''' 1/96, … a must be positive for the log.
    ''' </summary>
    Function ExpInt_Call(ByVal a As Double) As Double
        Dim e As Double = 0.5772156649015329 + Math.Log(a)
        Dim n As Double = 1.0
        Dim y As Double = a
        Dim t1 As Double = a
        Dim num As Double = 1
        Do While y > 10 ^ -11
            e += y
            t1 = t1 * a
            n += 1
            num = num * n
            y = t1 / (num * n)
        Loop
        Return e
    End Function


    ''' <summary>
    ''' Solves A·x = B for a square sparse A stored as coordinate entries: entry k is data(k) at
    ''' 1-based row RowNumber(k) and column ColNumber(k), sorted by row. a(i,0..1) is the index
    ''' range of row i's entries. Pivoting swaps these ranges and the B values rather than moving
    ''' entries. Forward elimination, then back substitution fills x as an n×1 matrix. Returns False
    ''' for unsorted or out-of-range indices or an inconsistent singular system. B is overwritten,
    ''' and data too until fill-in reallocates it.
    ''' </summary>
    Function Math_Matrix_SparseSolveGauss(ByVal data() As Double, ByVal ColNumber() As Integer, ByVal RowNumber() As Integer, ByVal B() As Double, ByRef x(,) As Double) As Boolean
        Dim kk, last_entry, m_max, i, j, Index_j, temp_j As Integer
        Dim ret As Double
        m_max = B.Length - 1
        last_entry = data.Length - 1
        ' Checks rows are non-decreasing and columns lie in 1..B.Length; with the first and last
        ' row numbers range-checked after the loop, sortedness bounds every row.
        For i = 0 To last_entry - 1
            If RowNumber(i) > RowNumber(i + 1) Then Return False
            If ColNumber(i) < 1 Or ColNumber(i) > B.Length Then Return False
        Next
        If RowNumber(0) < 1 Or RowNumber(last_entry) > B.Length Then Return False
        ' Example: RowNumber {1,1,3} with B of length 3 gives row 0 → (0,1), row 1 → (−1,−2) since
        ' no entry has row 2, and row 2 → (2,2).
        Dim a(m_max, 1) As Integer
        Dim m(m_max) As Double
        j = 0
        For i = 0 To m_max
            kk = i + 1
            ' OrElse keeps RowNumber from being read past its end for rows after the last entry.
            If j > last_entry OrElse RowNumber(j) > kk Then
                a(i, 0) = -1 : a(i, 1) = -2 ' a row with no entries; back substitution runs over none
            Else
                temp_j = j
                Do While RowNumber(j) = kk
                    j += 1
                    If j > last_entry Then Exit Do
                Loop
                a(i, 0) = temp_j
                a(i, 1) = j - 1
            End If
        Next
        ' Pivot search over rows i and below: each row's entry in column i+1 is compared, and j
        ' keeps the row with the largest magnitude. ret staying 0 means this column has no usable
        ' pivot.
        For i = 0 To m_max
            ret = 0
            For kk = i To m_max
                If a(kk, 0) <> -1 Then
                    For temp_j = a(kk, 0) To a(kk, 1)
                        If ColNumber(temp_j) = i + 1 Then
                            If Not (Math.Abs(data(temp_j)) > ret) Then Exit For
                            ret = Math.Abs(data(temp_j))
                            j = kk
                            Exit For
                        End If
                    Next
                Else
                    Continue For
                End If
            Next
            ' A column without a pivot is skipped, so row i's diagonal is absent or zero for back
            ' substitution to treat as free or inconsistent.
            If ret > 0 Then
                ' Only the index ranges in a and the B values swap; data stays in place.
                If j > i Then
                    temp_j = a(i, 0)
                    a(i, 0) = a(j, 0)
                    a(j, 0) = temp_j
                    temp_j = a(i, 1)
                    a(i, 1) = a(j, 1)
                    a(j, 1) = temp_j
                    ret = B(i)
                    B(i) = B(j)
                    B(j) = ret
                End If
                For kk = a(i, 0) To a(i, 1)
                    If ColNumber(kk) = i + 1 Then
                        ret = data(kk)
                        Exit For
                    End If
                Next
                ' m is a dense copy of the normalized pivot row, indexed by column−1. It is
                ' cleared for each pivot so that SparseFillIn and the subtraction see only this
                ' row.
                For j = 0 To m_max
                    m(j) = 0
                Next
                ' The pivot row and B(i) are divided by the pivot, making the row's column-i entry
                ' 1.
                For j = a(i, 0) To a(i, 1)
                    data(j) /= ret
                    m(ColNumber(j) - 1) = data(j)
                Next
                B(i) /= ret
                kk = i
                ' Each later row with an entry in column i is divided by that entry, making it 1,
                ' and the pivot row is then subtracted, zeroing it. Rows are rescaled, which
                ' leaves the solution unchanged. Example: pivot row [1, 0.5 | 2] and row [4, 1 |
                ' 6] become [1, 0.25 | 1.5], then [0, −0.25 | −0.5].
                Do While kk < m_max
                    kk += 1
                    If a(kk, 0) <> -1 Then
                        For j = a(kk, 0) To a(kk, 1)
                            If ColNumber(j) - 1 = i Then
                                ret = data(j)
                                If ret = 0 Then Exit For
                                ' The subtraction only walks this row's own entries, so wherever
                                ' the pivot row is nonzero and this row has no entry, SparseFillIn
                                ' must first add a zero slot to receive −m.
                                SparseFillIn(m, data, ColNumber, a, kk)
                                ' The For bounds are read after SparseFillIn, so they cover the
                                ' grown or moved range it wrote back into a.
                                For Index_j = a(kk, 0) To a(kk, 1)
                                    data(Index_j) /= ret
                                    data(Index_j) -= m(ColNumber(Index_j) - 1)
                                Next
                                B(kk) /= ret
                                B(kk) -= B(i)
                                Exit For
                            End If
                        Next
                    Else
                        Continue Do
                    End If
                Loop
            Else
                Continue For
            End If
        Next
        ' Back substitution from the last row up. Entries right of the diagonal subtract known x
        ' values, and the diagonal is captured in ret. Entries left of it are zeros left by
        ' elimination.
        ReDim x(m_max, 0)
        For i = m_max To 0 Step -1
            ret = 0
            For j = a(i, 0) To a(i, 1)
                kk = ColNumber(j) - 1
                If kk > i Then
                    B(i) -= x(kk, 0) * data(j)
                ElseIf kk = i Then
                    ret = data(j)
                End If
            Next
            ' A zero diagonal marks a column that got no pivot. If B(i) is within 1e-12 of 0 the
            ' unknown is free and set to 1; otherwise there is no solution. Empty rows (range
            ' −1..−2) land here because their loop runs zero times.
            If ret = 0 Then
                If Math.Abs(B(i)) <= 10 ^ -12 Then
                    x(i, 0) = 1
                Else
                    Return False
                End If
            Else
                x(i, 0) = B(i) / ret
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Adds to row r of a sparse matrix (entries a(r,0)..a(r,1) of data and ColNumber) a zero in each
    ''' column where pivot is nonzero and row r has no entry, so that elimination can fill it in. The
    ''' row is first moved to the end of the arrays, where it can grow.
    ''' </summary>
    Private Sub SparseFillIn(ByVal pivot() As Double, ByRef data() As Double, ByRef ColNumber() As Integer, ByVal a(,) As Integer, ByVal r As Integer)
        Dim j, t As Integer
        For j = 0 To pivot.Length - 1
            ' Array.IndexOf searches only row r's own range, so the column counts as missing even
            ' if other rows have it.
            If pivot(j) <> 0 AndAlso Array.IndexOf(ColNumber, j + 1, a(r, 0), a(r, 1) - a(r, 0) + 1) < 0 Then
                ' A row that does not already end at the last slot is copied to the end of both
                ' arrays so it can grow; its old slots stay behind unused. Example: length 10 and
                ' row at 2..4 → arrays grow to 13, the row moves to 10..12 and a(r,*) becomes
                ' (10,12).
                If a(r, 1) < data.Length - 1 Then
                    t = data.Length
                    ReDim Preserve data(t + a(r, 1) - a(r, 0)), ColNumber(t + a(r, 1) - a(r, 0))
                    Array.Copy(data, a(r, 0), data, t, a(r, 1) - a(r, 0) + 1)
                    Array.Copy(ColNumber, a(r, 0), ColNumber, t, a(r, 1) - a(r, 0) + 1)
                    a(r, 1) += t - a(r, 0) : a(r, 0) = t
                End If
                ' The new slot gets column j+1 and the value 0 from ReDim Preserve. Later missing
                ' columns append directly, since the row now ends at the last slot. a is an array,
                ' so the caller sees the updated range.
                a(r, 1) += 1
                ReDim Preserve data(a(r, 1)), ColNumber(a(r, 1))
                ColNumber(a(r, 1)) = j + 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rank of a sparse matrix in the same coordinate layout as Math_Matrix_SparseSolveGauss, sized
    ''' from the largest row and column numbers. Elimination goes column by column but keeps a
    ''' separate pivot-row counter r, so a column with no pivot uses up no row and the result is in
    ''' row-echelon form. x receives the number of rows still holding a value above the tolerance.
    ''' The Boolean only reports index errors.
    ''' </summary>
    Function Math_Matrix_Sparse_Rank(ByVal data() As Double, ByVal ColNumber() As Integer, ByVal RowNumber() As Integer, ByVal erro_ As Double, ByRef x As Double) As Boolean
        Dim k_max, m_max, m, i, ii, iii, r As Integer
        Dim a(,) As Integer
        Dim max As Double
        m_max = 0
        k_max = 0
        Dim kk As Integer = data.Length - 1
        ' Entries 0..kk−1 are checked for order and positivity here, and the last one after the
        ' loop. m_max and k_max become the largest 1-based row and column.
        For i = 0 To kk - 1
            If RowNumber(i) > RowNumber(i + 1) Then Return False
            If RowNumber(i) < 1 Then Return False
            If RowNumber(i) > m_max Then m_max = RowNumber(i)
            If ColNumber(i) < 1 Then Return False
            If ColNumber(i) > k_max Then k_max = ColNumber(i)
        Next
        If RowNumber(kk) < 1 Then Return False
        If RowNumber(kk) > m_max Then m_max = RowNumber(kk)
        If ColNumber(kk) < 1 Then Return False
        If ColNumber(kk) > k_max Then k_max = ColNumber(kk)
        m_max -= 1
        k_max -= 1
        ReDim a(m_max, 1)
        Dim b(k_max) As Double
        m = 0
        ' m_max is the largest row number, so the final row consumes the last entry and RowNumber
        ' is never read past its end. Rows with no entries get a(i,0) = −1.
        For i = 0 To m_max
            ii = i + 1
            If RowNumber(m) > ii Then
                a(i, 0) = -1
            Else
                iii = m
                Do While RowNumber(m) = ii
                    m += 1
                    If m > kk Then Exit Do
                Loop
                a(i, 0) = iii
                a(i, 1) = m - 1
            End If
        Next
        ' Column i is eliminated with a pivot taken from rows r..m_max, and a column without one keeps row r for the next.
        r = 0
        For i = 0 To k_max
            max = 0
            For ii = r To m_max
                If a(ii, 0) <> -1 Then
                    For iii = a(ii, 0) To a(ii, 1)
                        If ColNumber(iii) = i + 1 Then
                            If Not (Math.Abs(data(iii)) > max) Then Exit For
                            max = Math.Abs(data(iii))
                            m = ii
                            Exit For
                        End If
                    Next
                Else
                    Continue For
                End If
            Next
            If max > 0 Then
                If m > r Then
                    iii = a(r, 0)
                    a(r, 0) = a(m, 0)
                    a(m, 0) = iii
                    iii = a(r, 1)
                    a(r, 1) = a(m, 1)
                    a(m, 1) = iii
                End If
                For ii = a(r, 0) To a(r, 1)
                    If ColNumber(ii) = i + 1 Then
                        max = data(ii)
                        Exit For
                    End If
                Next
                For m = 0 To k_max
                    b(m) = 0
                Next
                For m = a(r, 0) To a(r, 1)
                    data(m) /= max
                    b(ColNumber(m) - 1) = data(m)
                Next
                ' Elimination runs below row r, not below i, to build the echelon form. It uses
                ' the same divide-then-subtract scheme as the solver, without a right-hand side.
                m = r
                Do While m < m_max
                    m += 1
                    If a(m, 0) <> -1 Then
                        For ii = a(m, 0) To a(m, 1)
                            If ColNumber(ii) - 1 = i Then
                                max = data(ii)
                                If max = 0 Then Exit For
                                SparseFillIn(b, data, ColNumber, a, m)
                                For iii = a(m, 0) To a(m, 1)
                                    data(iii) /= max
                                    data(iii) -= b(ColNumber(iii) - 1)
                                Next
                                Exit For
                            End If
                        Next
                    Else
                        Continue Do
                    End If
                Loop
                r += 1
            Else
                Continue For
            End If
        Next
        ' The tolerance is 10^−|erro_| with the exponent capped at 16, so −6 gives 1e-6. erro_ = 0
        ' leaves a tolerance of 0, so any nonzero stored value counts.
        erro_ = Math.Abs(erro_)
        If erro_ > 16 Then erro_ = 16
        If erro_ <> 0 Then erro_ = 0.1 ^ erro_
        x = 0
        ' A row counts when any stored value exceeds the tolerance; stored zeros and rounding
        ' residue left by elimination don't count.
        For i = 0 To m_max
            If a(i, 0) <> -1 Then
                For j As Integer = a(i, 0) To a(i, 1)
                    If Math.Abs(data(j)) > erro_ Then
                        x += 1
                        Exit For
                    End If
                Next
            Else
                Continue For
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Piecewise formula, with x reused to hold the result. Above 4 it is a decaying exponential
    ''' over x^(1/4) with fixed constants, and on (0, 4] a degree-10 polynomial. At exactly 0 a
    ''' closed form uses Gamma(2/3), and on [−4, 0) a second degree-10 polynomial is used. Below −4
    ''' it is a sine over |x|^(1/4).
    ''' </summary>
    Function Ai(ByVal x As Double) As Double
        If x > 0 Then
            If x > 4 Then
                ' Sqrt(x·x·x) is x^1.5, so the numerator is exp(−(2/3)·x^1.5).
                x = Math.Exp(-2 * Math.Sqrt(x * x * x) / 3) / (3.54490770181104 * Math.Sqrt(Math.Sqrt(x)))
            Else
                x = 5.06119827E-07 * x ^ 10 - 0.000012994346245 * x ^ 9 + 0.000142610607765 * x ^ 8 - 0.000835645394822 * x ^ 7 + 0.00245417070008 * x ^ 6 - 0.000472905476192 * x ^ 5 - 0.021275686478459 * x ^ 4 + 0.059065936257805 * x ^ 3 + 1.8997634313E-05 * x ^ 2 - 0.258820607471031 * x + 0.355028053612983
            End If
        ElseIf x = 0 Then
            x = 2.080083823051904 * Gamma(2 / 3)
            x = 1 / x
        Else
            If x < -4 Then
                x = -x
                ' x is negated first so that x^1.5 and the fourth root are taken of a positive
                ' number.
                x = Math.Sin(2 / 3 * Math.Sqrt(x * x * x) + 0.785398163397448) / (Math.Sqrt(Math.Sqrt(x)) * 1.77245385090552)
            Else
                x = -9.411255903E-06 * x ^ 10 - 0.000320023353643 * x ^ 9 - 0.003466705368797 * x ^ 8 - 0.016838253321301 * x ^ 7 - 0.042663639401761 * x ^ 6 - 0.075455295674474 * x ^ 5 - 0.100964742837297 * x ^ 4 + 0.008807512398235 * x ^ 3 - 0.017847742235117 * x ^ 2 - 0.261857094124093 * x + 0.354852827129427
            End If
        End If
        Return x
    End Function

    ''' <summary>
    ''' Same structure with break points 5 and −10. Above 5 it is a growing exponential, on (0, 5]
    ''' and [−10, 0) it uses polynomials, and at 0 a closed form. Below −10 it is a cosine over
    ''' |x|^(1/4).
    ''' </summary>
    Function Bi(ByVal x As Double) As Double
        If x > 5 Then
            x = Math.Exp(Math.Sqrt(x * x * x) * 0.666666666666667) / (Math.Sqrt(Math.Sqrt(x)) * 1.77245385090552)
        ElseIf x > 0 Then
            x = 0.006316008785898 * x ^ 10 - 0.134474282987342 * x ^ 9 + 1.249793897276128 * x ^ 8 - 6.556252680430538 * x ^ 7 + 21.204779863327094 * x ^ 6 - _
            43.41094300372271 * x ^ 5 + 55.857763282370016 * x ^ 4 - 43.168642906776945 * x ^ 3 + 18.590908277903562 * x ^ 2 - _
            3.314448672886724 * x + 0.862527660092485
        ElseIf x = 0 Then
            x = Gamma(2 / 3) * 3 ^ 0.166666666666667
            x = 1 / x
        Else
            If x >= -10 Then
                x = 1.0538660699E-05 * x ^ 10 + 0.000543772410871 * x ^ 9 + 0.011939686923519 * x ^ 8 + 0.145329390460317 * x ^ 7 + 1.070164789627536 * x ^ 6 + _
                4.880434013071499 * x ^ 5 + 13.551594511241035 * x ^ 4 + 21.65791903262155 * x ^ 3 + 17.990215718607796 * x ^ 2 + 6.906340479860954 * x + 1.224240483054692
            Else
                x = -x
                x = Math.Cos(0.785398163397448 + 0.666666666666667 * Math.Sqrt(x * x * x)) / (Math.Sqrt(Math.Sqrt(x)) * 1.77245385090552)
            End If
        End If
        Return x
    End Function

    ''' <summary>
    ''' Averages cos(a·y − x·sin y) over y from 0 to 1000·0.00628318530717958. There are 1000 panels
    ''' with two samples each, at fixed offsets symmetric about the panel midpoint that add up to
    ''' the panel width. The sum times the width divided by twice the span equals the mean of the
    ''' 2000 samples.
    ''' </summary>
    Private Function Bessel1_Call_integer(ByVal a As Double, ByVal x As Double) As Double
        If a >= 0 Then
            Dim y As Double = 0
            Dim i As Int16 = 1000
            Dim ret As Double = 0
            Dim t As Double = 0
            Dim t1 As Double
            Do While i > 0
                y = t + 0.00495539201781979
                ret += Math.Cos(a * y - x * Math.Sin(y))
                y = t + 0.00132779328935979
                ret += Math.Cos(a * y - x * Math.Sin(y))
                t += 0.00628318530717958
                i -= 1
            Loop
            t1 = ret * 0.00628318530717958
            t1 = t1 / 12.5663706143592
            Return t1
        Else
            Dim y = -a
            ' A negative order is made positive, and the result is negated when its magnitude is
            ' odd; any non-integer magnitude also takes the negated path, since Mod 2 is then not
            ' 0.
            If y Mod 2 = 0 Then Return Bessel1_Call_integer(y, x) Else Return -Bessel1_Call_integer(y, x)
        End If
    End Function

    ''' <summary>
    ''' Replaces each element of k in place by Bessel1_Call_integer of order a at that element. k
    ''' must have k_m rows, and columns are counted as k.Length \ k_m: a 2×3 array with k_m = 2
    ''' gives columns 0..2.
    ''' </summary>
    Sub Bessel1(ByRef k(,) As Double, ByVal k_m As Integer, ByVal a As Integer)
        Dim ii, jj As Integer
        Dim j As Integer = k.Length \ k_m - 1
        k_m -= 1
        For ii = 0 To k_m
            For jj = 0 To j
                k(ii, jj) = Bessel1_Call_integer(a, k(ii, jj))
            Next
        Next
    End Sub


    ''' <summary>
    ''' A negative order recurses on |a| and flips every element when |a| is odd. Otherwise a scalar
    ''' factor sum1/sum2 is built from two truncated alternating series in a·π. Each element of k is
    ''' then set, in place, to Bessel1_Call_integer(a, element) times that factor. j_max is taken
    ''' from k's total length before any recursion.
    ''' </summary>
    Sub Bessel2(ByRef k(,) As Double, ByVal k_m As Integer, ByVal a As Integer)
        Dim i, j As Integer
        Dim j_max As Integer = k.Length \ k_m - 1
        If a < 0 Then
            a = -a
            Bessel2(k, k_m, a)
            If a Mod 2 = 1 Then
                k_m -= 1
                For i = 0 To k_m
                    For j = 0 To j_max
                        k(i, j) = -k(i, j)
                    Next
                Next
            End If
        Else
            Dim sum1, sum2, temp, temp1, x2, x1, term As Double
            Dim F As Boolean
            k_m -= 1
            x1 = a * Math.PI
            x2 = x1 * x1
            ' sum1 starts as 1 − (aπ)²/2 + (aπ)⁴/24. The loop continues with alternating
            ' (aπ)^(2n)/(2n)!, building the factorial in temp two factors per pass. It stops when
            ' a term drops below 1e-4 or the factor index reaches 19.
            temp1 = x2
            sum1 = 1 - temp1 / 2
            sum2 = x1
            F = True
            temp1 *= x2
            sum1 += temp1 / 24
            i = 5
            temp = 24
            Do While i < 7 * 2 + 5
                temp *= i
                i += 1
                temp *= i
                i += 1
                temp1 *= x2
                term = temp1 / temp
                If term < 10 ^ -4 Then Exit Do
                If F = True Then
                    sum1 -= term
                    F = False
                Else
                    sum1 += term
                    F = True
                End If
            Loop
            ' For integer a the cosine of aπ is +1 for even a and −1 for odd a, and this subtracts
            ' that value from the series.
            If a Mod 2 = 0 Then sum1 -= 1 Else sum1 += 1
            ' sum2 starts at aπ and subtracts (aπ)³/6. The loop then adds alternating terms whose
            ' numerator doubles each pass and whose denominator is a running factorial, with the
            ' same 1e-4 and index cut-offs.
            x1 *= x2
            sum2 -= x1 / 6
            x1 *= 2
            sum2 += x1 / 120
            F = True
            i = 6
            temp = 120
            Do While i < 7 * 2 + 5
                temp *= i
                i += 1
                temp *= i
                i += 1
                x1 *= 2
                term = x1 / temp
                If term < 10 ^ -4 Then Exit Do
                If F = True Then
                    sum2 -= term
                    F = False
                Else
                    sum2 += term
                    F = True
                End If

            Loop
            ' This one ratio scales every element of the result.
            sum1 /= sum2
            For i = 0 To k_m
                For j = 0 To j_max
                    k(i, j) = Bessel1_Call_integer(a, k(i, j)) * sum1
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Matrix exponential by Taylor series: ret = I + K + K²/2! + …, with b1 the current power of K
    ''' and num its factorial. Each pass adds b1/num. The series stops after the first pass in which
    ''' no added element exceeds 0.01 in magnitude; that pass's terms are still added. Example 1×1
    ''' [1]: terms 1, 0.5, 0.1667, 0.0417, 0.0083 give ≈ 2.7167. Powers come from Math_Matrix_Mul
    ''' into b2 and are copied back into b1.
    ''' </summary>
    Function Expm(ByVal k(,) As Double, ByVal m As Integer, ByRef ret(,) As Double) As Boolean
        Dim i, j As Integer
        Dim num As Double = 1.0

        Dim F As Boolean = True
        m -= 1
        Dim b1(m, m) As Double
        Dim b2(m, m) As Double
        ReDim ret(m, m)
        For i = 0 To m
            ret(i, i) = 1
            For j = 0 To m
                b1(i, j) = k(i, j)
            Next
        Next
        ' ii is the next factorial factor: after adding K^n/n!, num is multiplied by n+1, so the
        ' next power is divided by (n+1)!.
        Dim ii As Integer = 1
        Do While F = True
            ii += 1
            For i = 0 To m
                For j = 0 To m
                    Dim f_i As Double = b1(i, j) / num
                    ret(i, j) += f_i
                    If F = True Then
                        If Math.Abs(f_i) > 10 ^ -2 Then
                            F = False
                        End If
                    End If
                Next
            Next
            If F = True Then Exit Do
            F = True
            Math_Matrix_Mul(b1, k, m + 1, b2)
            For i = 0 To m
                For j = 0 To m
                    b1(i, j) = b2(i, j)
                Next
            Next
            num *= ii
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Regularized incomplete beta. The prefactor x^a(1−x)^b·Γ(a+b)/(Γ(a)Γ(b)) is built through
    ''' logs and multiplied by the fraction from Beta2_Call. Below x = (a+1)/(a+b+2) the fraction is
    ''' used directly, divided by a. At or above that point the code uses the complement 1 − I(1−x;
    ''' b, a). x = 0 gives 0 and x = 1 gives 1, since the prefactor is 0 there. Outside [0,1] it
    ''' returns −1.
    ''' </summary>
    Public Function Beta2(ByVal a As Double, ByVal b As Double, ByVal x As Double) As Double
        Dim y As Double
        If x < 0 Then
            Return -1
        ElseIf x > 1 Then
            Return -1
        ElseIf x = 0 Or x = 1 Then
            y = 0
        Else
            y = Math.Log(x) * a + Math.Log(1 - x) * b
            y = Math.Exp(y)
            y *= Gamma(a + b) / (Gamma(a) * Gamma(b))
        End If
        If x < (a + 1) / (a + 2 + b) Then
            y *= Beta2_Call(a, b, x) / a
        Else
            y = 1 - y * Beta2_Call(b, a, 1 - x) / b
        End If
        Return y
    End Function

    ''' <summary>
    ''' Evaluates the continued fraction by forward recurrence. Pass e applies the odd coefficient
    ''' −(a+e−1)(a+b+e−1)x/((a+2e−2)(a+2e−1)) and the even one e(b−e)x/((a+2e−1)(a+2e)). ret1 and
    ''' ret2 are numerators, ret3 and ret4 denominators. ret5 and ret6 are the pass's two
    ''' convergents, and it returns when they agree within 1e-7 relative, or after 100 passes with
    ''' the last ret6.
    ''' </summary>
    Private Function Beta2_Call(ByVal a As Double, ByVal b As Double, ByVal x As Double) As Double
        Dim dd As Double
        Dim e As Integer
        Dim ret1, ret2, ret3, ret4, ret5, ret6 As Double
        ret1 = 0
        ret2 = 1
        ret3 = 1
        ret4 = 1
        For e = 1 To 100
            dd = (a + e - 1) * (a + e + b - 1) * x
            dd /= -((a + e + e - 2) * (a + e + e - 1))
            ret1 = ret2 + dd * ret1
            ret3 = ret4 + dd * ret3
            ret5 = ret1 / ret3
            dd = (e * (b - e) * x) / ((a + e + e - 1) * (a + e + e))
            ret2 = ret1 + ret2 * dd
            ret4 = ret3 + ret4 * dd
            ret6 = ret2 / ret4
            If Math.Abs(ret5 - ret6) < Math.Abs(ret6) * 10 ^ -7 Then
                Return ret6
            End If
        Next
        Return ret6
    End Function

    ''' <summary>
    ''' Solves −u″ + p·u′ + q·u = f on [a, b] with u(a) = ua and u(b) = ub by central differences
    ''' over n steps, then interpolates at the points in x0. f, p and q are expression strings in
    ''' the variable named x. They are evaluated at the interior nodes by generating a VB function
    ''' and running it through FormNumber.RunCode. The tridiagonal system goes to
    ''' Math_Matrix_Sparse_3DiagSolve. x0 is overwritten in place, with points outside [a, b] set to
    ''' −1.
    ''' </summary>
    Function OrdDifferential2(ByVal f As String, ByVal p As String, ByVal q As String, ByVal ua As Double, ByVal ub As Double, ByVal x As String, ByVal a As Double, ByVal b As Double, ByVal n As Integer, ByRef x0(,) As Double, ByVal x0_m As Integer) As Boolean
        If a = b Or n < 4 Then Return False
        ' A reversed interval is swapped together with its boundary values so that a < b below.
        If b < a Then
            Dim num As Double = a
            a = b
            b = num
            num = ua
            ua = ub
            ub = num
        End If
        Dim h As Double = (b - a) / n
        ' The variable is renamed to x by whole-word replacement so the generated code can declare
        ' x itself.
        If x <> "x" Then
            f = FormNumber.RegReplace(f, "\b" + x + "\b", "x")
            q = FormNumber.RegReplace(q, "\b" + x + "\b", "x")
            p = FormNumber.RegReplace(p, "\b" + x + "\b", "x")
        End If
        ' n becomes the last interior index. Example a = 0, b = 1, n = 4: h = 0.25, nodes 0.25,
        ' 0.5, 0.75, and n is now 2.
        n -= 2
        ' Generated Main steps x across the interior nodes and returns three space-separated
        ' lists, f, q and p values in that order, joined by ";".
        Dim str As String = "Public Function Main() as string"
        str += vbCrLf + "dim x,f as double"
        str += vbCrLf + "dim retf,retq,retp as string"
        str += vbCrLf + "dim i as integer"
        str += vbCrLf + "x=" + (a + h).ToString
        str += vbCrLf + "For i=0 to " + n.ToString
        str += vbCrLf + "f=" + f
        str += vbCrLf + "retf+=Cstr(f)+"" """
        str += vbCrLf + "f=" + q
        str += vbCrLf + "retq+=Cstr(f)+"" """
        str += vbCrLf + "f=" + p
        str += vbCrLf + "retp+=Cstr(f)+"" """
        str += vbCrLf + "x+=" + h.ToString
        str += vbCrLf + "Next"
        str += vbCrLf + "return retf+"";""+retq+"";""+retp" + vbCrLf + "End Function"
        str = FormNumber.RunCode(str)
        If str = "" Then Return False
        ' Every list ends in a space. Taking m−1 characters drops it from the f list, and the next
        ' Mid leaves off the final character, which is the p list's trailing space.
        Dim m As Integer = str.IndexOf(";")
        x = Mid(str, 1, m - 1)
        m += 2
        str = Mid(str, m, str.Length - m)
        Dim f1(n, 0) As Double
        Dim m2(n, 2) As Double
        Dim strs() As String = x.Split(" ")
        For i As Integer = 0 To n
            f1(i, 0) = CDbl(strs(i))
        Next

        ' Row i reads −u(i−1)/h² + (q + 2/h²)·u(i) − u(i+1)/h² + p·(u(i+1) − u(i−1))/(2h) = f. m2
        ' columns 0, 1 and 2 hold the sub-diagonal, diagonal and super-diagonal. Known boundary
        ' values move to the right side, so row 0 gains ua/h² and row n gains ub/h².
        Dim hh As Double = 1 / (h * h)
        f1(0, 0) += ua * hh
        f1(n, 0) += ub * hh
        Dim hh2 As Double = 2 * hh
        hh = -hh
        m = str.IndexOf(";")
        x = Mid(str, 1, m - 1)
        m += 2
        str = Mid(str, m, str.Length - m + 1)
        strs = x.Split(" ")
        m2(0, 1) = CDbl(strs(0)) + hh2
        m2(0, 2) = hh
        For i As Integer = 1 To n - 1
            m2(i, 1) = CDbl(strs(i)) + hh2
            m2(i, 0) = hh
            m2(i, 2) = hh
        Next
        m2(n, 0) = hh
        m2(n, 1) = CDbl(strs(n)) + hh2
        hh2 = 1 / (2 * h)
        strs = str.Split(" ")
        ' The p term moves the boundary values as well: +p·ua/(2h) on the first row and −p·ub/(2h)
        ' on the last. Only the in-range neighbour gets a matrix coefficient.
        f1(0, 0) += CDbl(strs(0)) * hh2 * ua : m2(0, 2) += CDbl(strs(0)) * hh2
        f1(n, 0) -= CDbl(strs(n)) * hh2 * ub : m2(n, 0) -= CDbl(strs(n)) * hh2
        For i As Integer = 1 To n - 1
            hh = CDbl(strs(i)) * hh2
            m2(i, 0) -= hh
            m2(i, 2) += hh
        Next
        Dim ex(0, 0) As Double
        If Math_Matrix_Sparse_3DiagSolve(m2, f1, n + 1, ex) = False Then Return False

        ' f1 is reused to hold the node abscissas a+h, a+2h, … for interpolation.
        f1(0, 0) = a + h
        For i As Integer = 1 To n
            f1(i, 0) = f1(i - 1, 0) + h
        Next
        ' k1 is x0's last column index, taken from its total length and row count x0_m.
        Dim k1 As Integer = CInt(x0.Length / x0_m - 1)
        x0_m -= 1
        Dim idx As Integer
        For i As Integer = 0 To x0_m
            For j As Integer = 0 To k1
                If x0(i, j) < a Or x0(i, j) > b Then
                    x0(i, j) = -1
                    Continue For
                End If
                ' idx becomes the first node at or above the point, or n+1 when the point lies
                ' past the last node.
                For idx = 0 To n
                    If x0(i, j) <= f1(idx, 0) Then Exit For
                Next
                ' Linear interpolation, with ua and ub as the values at a and b. Example with
                ' nodes 0.25, 0.5, 0.75 and point 0.6: idx = 2, giving (0.15·ex(1) +
                ' 0.1·ex(2))/0.25 = 0.6·ex(1) + 0.4·ex(2).
                If idx = 0 Then
                    x0(i, j) = ua * (f1(0, 0) - x0(i, j)) + ex(0, 0) * (x0(i, j) - a)
                ElseIf idx = n + 1 Then
                    x0(i, j) = ex(n, 0) * (b - x0(i, j)) + ub * (x0(i, j) - f1(n, 0))
                Else
                    x0(i, j) = ex(idx - 1, 0) * (f1(idx, 0) - x0(i, j)) + ex(idx, 0) * (x0(i, j) - f1(idx - 1, 0))
                End If
                x0(i, j) /= h
            Next
        Next

        Return True
    End Function

    ''' <summary>
    ''' Solves f(i) = 0 for the unknowns named in x from the start values x0 by generating VB source
    ''' and running it through FormNumber.RunCode. Each iteration evaluates all f as B and stops
    ''' once every |B| ≤ erro. Otherwise it fills A with each f evaluated with one unknown shifted
    ''' by h, solves A·Z = B, moves each unknown by −h·Z/(1 − ΣZ) and halves h. The result is a 1×n
    ''' row of final values, or Nothing on mismatched arrays or a failed run.
    ''' </summary>
    Function NonLinerSolve(ByVal f() As String, ByVal x() As String, ByVal x0() As String, ByVal erro_ As String, ByVal h As String, ByVal Loop_ As Int16) As Double(,)
        If f.Length > x.Length Or x.Length <> x0.Length Then Return Nothing
        Dim i, n As Integer
        Dim jj As Integer = f.Length
        Dim str As String
        ' Each unknown's name is replaced as a whole word by x_(i). f is a passed array, so the
        ' caller's strings change too.
        Do While jj > 0
            jj -= 1
            For i = 0 To x.Length - 1
                f(jj) = FormNumber.RegReplace(f(jj), "\b" + x(i) + "\b", "x_(" + i.ToString + ")")
            Next
        Loop
        n = x.Length - 1
        str = "Public Function Main() as string"
        ' A is equations × unknowns and B and Z are equations × 1. erro_ and h are pasted in as
        ' text, so they must be valid VB expressions.
        str += vbCrLf + "dim x_(" + n.ToString + "),A(" + (f.Length - 1).ToString + "," + n.ToString + "),B(" + (f.Length - 1).ToString + ",0),Z(" + (f.Length - 1).ToString + ",0),temp,h,erro as double"
        str += vbCrLf + "dim i,j,Loop_ as integer"
        For i = 0 To n
            str += vbCrLf + "x_(" + i.ToString() + ")=" + x0(i)
        Next
        str += vbCrLf + "Loop_=" + Loop_.ToString()
        str += vbCrLf + "erro=" + erro_
        str += vbCrLf + "h=" + h
        str += vbCrLf + "While Loop_>0"
        str += vbCrLf + "Loop_-=1"
        For i = 0 To f.Length - 1
            str += vbCrLf + "B(" + (i).ToString + ",0)=" + f(i)
        Next
        str += vbCrLf + "i=0"
        str += vbCrLf + "while i<" + (f.Length).ToString
        str += vbCrLf + "If abs(B(i,0))>erro then"
        str += vbCrLf + "Exit while"
        str += vbCrLf + "end if"
        str += vbCrLf + "i+=1"
        str += vbCrLf + "End While"
        str += vbCrLf + "If i=" + (f.Length).ToString() + " then"
        str += vbCrLf + "Exit while"
        str += vbCrLf + "end if"
        ' A(i,j) is f_i evaluated with only x_(j) raised by h; x_(j) is lowered back right after,
        ' so the current point is unchanged.
        For i = 0 To f.Length - 1
            str += vbCrLf + "For i=0 to " + (x.Length - 1).ToString()
            str += vbCrLf + "x_(i)+=h"
            str += vbCrLf + "A(" + i.ToString + ",i)=" + f(i)
            str += vbCrLf + "x_(i)-=h"
            str += vbCrLf + "Next"
        Next
        str += vbCrLf + "If Math_Matrix_Sove2(A,B," + f.Length.ToString() + "," + (f.Length).ToString + ",Z)=False then"
        str += vbCrLf + "Exit While"
        str += vbCrLf + "End If"
        str += vbCrLf + "temp=0"
        str += vbCrLf + "For i=0 to " + n.ToString()
        str += vbCrLf + "temp+=Z(i,0)"
        str += vbCrLf + "Next"
        ' ΣZ = 1 would divide by zero in the update, so the loop ends instead.
        str += vbCrLf + "If temp=1 then"
        str += vbCrLf + "exit while"
        str += vbCrLf + "end if"
        str += vbCrLf + "temp=1-temp"
        str += vbCrLf + "For i=0 to " + n.ToString()
        str += vbCrLf + "x_(i)-=(h*Z(i,0)/temp)"
        str += vbCrLf + "Next"
        str += vbCrLf + "h/=2"
        str += vbCrLf + "End While"
        str += vbCrLf + "dim s as string"
        str += vbCrLf + "For i=0 to " + n.ToString()
        str += vbCrLf + "s+=Cstr(x_(i))+"","""
        str += vbCrLf + "Next"
        str += vbCrLf + "return s" + vbCrLf + "End Function"

        ' Generated helper: Gaussian elimination with full pivoting. The largest remaining element
        ' is brought to the pivot position by a row swap (with b) and a column swap recorded in
        ' Index. Index(k) then names the unknown whose column sits at k. A_m must equal b.Length,
        ' and A needs at least as many columns as rows.
        str += vbCrLf + " Public Function Math_Matrix_Sove2(ByVal A(,) As Double, ByVal b(,) As Double, ByVal A_m As Integer, ByVal B_m As Integer, ByRef X(,) As Double) As Boolean"
        str += vbCrLf + "If A_m <> B_m Or B_m <> b.Length Then"
        str += vbCrLf + "Return False"
        str += vbCrLf + "End If"
        str += vbCrLf + "Dim n As Integer = A.Length \ A_m"
        str += vbCrLf + "If n < A_m Then"
        str += vbCrLf + "Return False"
        str += vbCrLf + "End If"
        str += vbCrLf + "n -= 1"
        str += vbCrLf + "A_m -= 1"
        str += vbCrLf + "Dim i As Integer"
        str += vbCrLf + "Dim Indez_i As Integer"
        str += vbCrLf + "Dim Index_j As Integer"
        str += vbCrLf + "Dim temp_i As Integer"
        str += vbCrLf + "Dim temp_j As Integer"
        str += vbCrLf + "Dim max As Double"
        str += vbCrLf + "Dim temp As Double"
        str += vbCrLf + "Dim Index(n) As Integer"
        str += vbCrLf + "ReDim X(n, 0)"
        str += vbCrLf + "For i = 0 To n"
        str += vbCrLf + "Index(i) = i"
        str += vbCrLf + "Next"
        str += vbCrLf + "For i = 0 To A_m"
        str += vbCrLf + "max = 0"
        str += vbCrLf + "For temp_i = i To A_m"
        str += vbCrLf + "For temp_j = i To n"
        str += vbCrLf + "temp = Math.Abs(A(temp_i, temp_j))"
        str += vbCrLf + "If temp > max Then"
        str += vbCrLf + "max = temp"
        str += vbCrLf + "Index_j = temp_j"
        str += vbCrLf + "Indez_i = temp_i"
        str += vbCrLf + "End If"
        str += vbCrLf + "Next"
        str += vbCrLf + "Next"
        str += vbCrLf + "If max > 0 Then"
        str += vbCrLf + "If Indez_i > i Then"
        str += vbCrLf + "For temp_j = i To n"
        str += vbCrLf + "temp = A(i, temp_j)"
        str += vbCrLf + "A(i, temp_j) = A(Indez_i, temp_j)"
        str += vbCrLf + "A(Indez_i, temp_j) = temp"
        str += vbCrLf + "Next"
        str += vbCrLf + "temp = b(i, 0)"
        str += vbCrLf + "b(i, 0) = b(Indez_i, 0)"
        str += vbCrLf + "b(Indez_i, 0) = temp"
        str += vbCrLf + "End If"
        str += vbCrLf + "If Index_j > i Then"
        str += vbCrLf + "temp_i = Index(i)"
        str += vbCrLf + "Index(i) = Index(Index_j)"
        str += vbCrLf + "Index(Index_j) = temp_i"
        str += vbCrLf + "For temp_i = 0 To A_m"
        str += vbCrLf + "temp = A(temp_i, i)"
        str += vbCrLf + "A(temp_i, i) = A(temp_i, Index_j)"
        str += vbCrLf + "A(temp_i, Index_j) = temp"
        str += vbCrLf + "Next"
        str += vbCrLf + "End If"
        str += vbCrLf + "temp_i = i"
        ' The lower row is scaled so its pivot-column entry equals the pivot, then the pivot row
        ' is subtracted from the columns to the right. The pivot column below the diagonal keeps
        ' stale values, which back substitution never reads.
        str += vbCrLf + "While temp_i < A_m"
        str += vbCrLf + "temp_i += 1"
        str += vbCrLf + "If A(temp_i, i) <> 0 Then"
        str += vbCrLf + "temp = A(i, i) / A(temp_i, i)"
        str += vbCrLf + "'A(temp_i, i)=0"
        str += vbCrLf + "temp_j = i"
        str += vbCrLf + "While temp_j < n"
        str += vbCrLf + "temp_j += 1"
        str += vbCrLf + "A(temp_i, temp_j) = A(temp_i, temp_j) * temp - A(i, temp_j)"
        str += vbCrLf + "End While"
        str += vbCrLf + "b(temp_i, 0) = b(temp_i, 0) * temp - b(i, 0)"
        str += vbCrLf + "End If"
        str += vbCrLf + "End While"
        ' A zero pivot means the remaining block is all zero, so elimination stops there.
        str += vbCrLf + "Else"
        str += vbCrLf + "Exit For"
        str += vbCrLf + "End If"
        str += vbCrLf + "Next"
        str += vbCrLf + "If A_m > n Then"
        str += vbCrLf + "For temp_i = A_m + 1 To n"
        str += vbCrLf + "If b(temp_i, 0) <> 0 Then"
        str += vbCrLf + "Return False"
        str += vbCrLf + "End If"
        str += vbCrLf + "Next"
        str += vbCrLf + "End If"
        ' With more unknowns than equations, each extra unknown is fixed at 1 and its column is
        ' folded into b.
        str += vbCrLf + "If n > A_m Then"
        str += vbCrLf + "For temp_i = A_m + 1 To n"
        str += vbCrLf + "X(Index(temp_i), 0) = 1"
        str += vbCrLf + "Next"
        str += vbCrLf + "For temp_i = 0 To A_m"
        str += vbCrLf + "For temp_j = A_m + 1 To n"
        str += vbCrLf + "b(temp_i, 0) -= A(temp_i, temp_j)"
        str += vbCrLf + "Next"
        str += vbCrLf + "Next"
        str += vbCrLf + "End If"
        ' Back substitution upward. A zero diagonal with a nonzero right side returns False;
        ' otherwise that unknown is set to 1. Each solved value is removed from the rows above,
        ' and X is written through Index to undo the column swaps.
        str += vbCrLf + "For temp_i = A_m To 0 Step -1"
        str += vbCrLf + "If A(temp_i, temp_i) = 0 Then"
        str += vbCrLf + "If b(temp_i, 0) <> 0 Then"
        str += vbCrLf + "Return False"
        str += vbCrLf + "End If"
        str += vbCrLf + "X(Index(temp_i), 0) = 1"
        str += vbCrLf + "Else"
        str += vbCrLf + "X(Index(temp_i), 0) = b(temp_i, 0) / A(temp_i, temp_i)"
        str += vbCrLf + "End If"
        str += vbCrLf + "temp_j = temp_i"
        str += vbCrLf + "While temp_j > 0"
        str += vbCrLf + "temp_j -= 1"
        str += vbCrLf + "b(temp_j, 0) -= A(temp_j, temp_i) * X(Index(temp_i), 0)"
        str += vbCrLf + "End While"
        str += vbCrLf + "Next"
        str += vbCrLf + "Return True"
        str += vbCrLf + "End Function"


        str = FormNumber.RunCode(str)
        If str = "" Then Return Nothing
        Dim XX(0, n) As Double
        ' Values come joined by commas with a trailing comma, so the element after index n is
        ' empty and is not read.
        Dim strs() As String = str.Split(",")
        For i = 0 To n
            XX(0, i) = CDbl(strs(i))
        Next
        Return XX
    End Function

    ''' <summary>
    ''' Pearson correlation matrix of the p+1 columns of x over its n+1 rows (n and p are last
    ''' indices). Column means come first, then the upper triangle of centred cross-products. Each
    ''' off-diagonal is divided by the square root of its two diagonal sums and mirrored. A constant
    ''' column has a zero sum of squares and gives NaN from 0/0 in its row and column.
    ''' </summary>
    Function DataPearson(ByVal x(,) As Double, ByVal n As Integer, ByVal p As Integer) As Double(,)
        Dim listposition(p, p) As Double
        Dim ret(p) As Double
        Dim i, j, k1 As Integer
        For i = 0 To p
            For j = 0 To n
                ret(i) += x(j, i)
            Next
            ret(i) /= (n + 1)
        Next
        For i = 0 To p
            For k1 = i To p
                For j = 0 To n
                    listposition(i, k1) += (x(j, i) - ret(i)) * (x(j, k1) - ret(k1))
                Next
            Next
        Next
        For i = 0 To p
            j = i
            Do While j < p
                j += 1
                listposition(i, j) = listposition(i, j) / Math.Sqrt(listposition(i, i) * listposition(j, j))
                listposition(j, i) = listposition(i, j)
            Loop
            ' The diagonal becomes 1 only after its row's divisions, which need the raw sum; later
            ' rows read only diagonals that are still raw.
            listposition(i, i) = 1
        Next
        Return listposition
    End Function

    ''' <summary>
    ''' Spearman rank correlation. Each of the n+1 columns of the (m+1)-row x is sorted, and sorted
    ''' values get ranks, ties sharing their mean rank. Every original value is replaced by its
    ''' rank, and the result is DataPearson of the ranks.
    ''' </summary>
    Function DataSpearman(ByVal x(,) As Double, ByVal m As Integer, ByVal n As Integer) As Double(,)
        Dim temp(m, 1) As Double
        Dim i, j, ii, jj As Integer
        Dim temp_re As Double
        Dim x_re(,) As Double = CType(x.Clone(), Double(,))
        x = CType(x.Clone(), Double(,)) ' sorted below; the caller's array stays as given
        ' Exchange sort per column: each element is compared with every later one and swapped when
        ' larger, leaving the column ascending.
        For j = 0 To n
            For i = 0 To m
                jj = i
                Do While jj < m
                    jj += 1
                    If x(i, j) > x(jj, j) Then
                        temp_re = x(i, j)
                        x(i, j) = x(jj, j)
                        x(jj, j) = temp_re
                    End If
                Loop
            Next
        Next
        ' temp(k,0) and temp(k,1) hold the k-th sorted value and its rank, and ii counts the
        ' current run of equal values. When a run ends before position i, its rank i − (ii−1)/2 is
        ' the mean of its 1-based positions and is copied back over the run. Example [1, 2, 2, 3]
        ' gives 1, 2.5, 2.5, 4.
        For j = 0 To n
            ii = 1
            For i = 1 To m
                jj = i - 1
                If x(i, j) > x(jj, j) Then
                    temp(jj, 0) = x(jj, j)
                ElseIf i = m Then
                    jj = i
                    temp(jj, 0) = x(jj, j)
                    i += 1
                    ii += 1
                Else
                    ii += 1
                    Continue For
                End If
                temp(jj, 1) = i - (ii - 1) / 2
                Do While ii > 1
                    ii -= 1
                    jj -= 1
                    temp(jj, 0) = temp(i - 1, 0)
                    temp(jj, 1) = temp(i - 1, 1)
                Loop
                ' A last element that differs from its predecessor is a run of one and gets rank
                ' m+1.
                If i = m Then
                    temp(i, 0) = x(i, j)
                    temp(i, 1) = i + 1
                    Continue For
                End If
                ii = 1
            Next
            ' Each original value is replaced by the rank of its first match in the table; tied
            ' values share one rank, so the first match is enough.
            For i = 0 To m
                For jj = 0 To m
                    If x_re(i, j) = temp(jj, 0) Then
                        x_re(i, j) = temp(jj, 1)
                        Exit For
                    End If
                Next
            Next
        Next
        Return DataPearson(x_re, m, n)
    End Function

    ''' <summary>
    ''' Area of a polygon given in vertex order. The fan of triangles from vertex 0 is summed with
    ''' signed areas, so triangles that turn the other way subtract. The absolute value makes the
    ''' result independent of direction. Example unit square (0,0),(1,0),(1,1),(0,1): 0.5 + 0.5 = 1.
    ''' Fewer than three points give 0.
    ''' </summary>
    Function PolyArea(ByVal x() As Double, ByVal y() As Double) As Double
        Dim i As Integer
        Dim ret, num As Double
        ret = 0
        For i = 2 To x.Length - 1
            num = PolyArea_(x(0), y(0), x(i - 1), y(i - 1), x(i), y(i))
            ret += num
        Next
        Return Math.Abs(ret)
    End Function

    ''' <summary>
    ''' Centroid of the same fan as an area-weighted running average of triangle centroids, so ans
    ''' always holds the centroid of the triangles seen so far. Zero-area triangles are skipped,
    ''' which also keeps the first update from dividing 0 by 0. The unit square combines (2/3, 1/3)
    ''' and (1/3, 2/3) into (0.5, 0.5). With no nonzero triangle the 2×1 result stays (0, 0).
    ''' </summary>
    Function PolyCentroid(ByVal x() As Double, ByVal y() As Double) As Double(,)
        Dim ret, num As Double
        Dim ans(1, 0) As Double
        Dim i As Integer
        For i = 2 To x.Length - 1
            num = PolyArea_(x(0), y(0), x(i - 1), y(i - 1), x(i), y(i))
            If Math.Abs(num) > 0 Then
                ans(0, 0) = (ret * ans(0, 0) + num * (x(0) + x(i) + x(i - 1)) / 3) / (ret + num)
                ans(1, 0) = (ret * ans(1, 0) + num * (y(0) + y(i) + y(i - 1)) / 3) / (ret + num)
                ret += num
            End If
        Next
        Return ans
    End Function

    ''' <summary>The triangle's area, negative when it turns clockwise, so that a fan of them adds up a concave polygon.</summary>
    Private Function PolyArea_(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double,
                              ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double) As Double
        ' The cross product gives the orientation and Heron's formula the size; x1 and x2 are
        ' reused for the semi-perimeter and the squared area. Example (0,0),(1,0),(1,1): sides 1,
        ' √2, 1, s ≈ 1.707, area 0.5 with sign +1.
        Dim s As Integer = Math.Sign((x2 - x1) * (y3 - y1) - (x3 - x1) * (y2 - y1))
        Dim a As Double = (x1 - x2) ^ 2 + (y1 - y2) ^ 2
        a = Math.Sqrt(a)
        Dim b As Double = (x1 - x3) ^ 2 + (y1 - y3) ^ 2
        b = Math.Sqrt(b)
        Dim c As Double = (x2 - x3) ^ 2 + (y2 - y3) ^ 2
        c = Math.Sqrt(c)
        x1 = (a + b + c) / 2
        x2 = x1 * (x1 - a) * (x1 - b) * (x1 - c)
        x2 = Math.Sqrt(x2)
        Return s * x2
    End Function

    ''' <summary>
    ''' Sums second-moment values of a polygon with respect to the axis through (Direx(0), Direy(0))
    ''' and (Direx(1), Direy(1)). The polygon is fanned from vertex 0. Each triangle's three values
    ''' come from TriangleInertiaMoment_ and are added with the orientation sign. ret(3) is ret(0) +
    ''' ret(1). Triangles the helper cannot split are skipped.
    ''' </summary>
    Function TriangleInertiaMoment(ByVal x() As Double, ByVal y() As Double, ByVal Direx() As Double, ByVal Direy() As Double) As Double()
        Dim x_() As Double = New Double(2) {}
        Dim y_() As Double = New Double(2) {}
        Dim ret() As Double = New Double(3) {}
        Dim ret_ As Double()
        Dim i As Integer = x.Length
        x_(0) = x(0)
        x_(1) = x(1)
        x_(2) = x(2)
        y_(0) = y(0)
        y_(1) = y(1)
        y_(2) = y(2)
        Dim j As Integer = 2
        ' Each fan triangle counts with the sign of its turn against the polygon's, as in PolyArea.
        Dim s As Double = 0, t As Double
        For j = 2 To i - 1 : s += PolyArea_(x(0), y(0), x(j - 1), y(j - 1), x(j), y(j)) : Next
        j = 2
        ' x_ and y_ form a sliding window: slot 0 stays on vertex 0, slot 1 takes the old slot 2,
        ' and slot 2 takes the next vertex, giving triangles (0,1,2), (0,2,3), …
        Do While j < i
            ret_ = TriangleInertiaMoment_(x_, y_, Direx, Direy)
            If ret_ IsNot Nothing Then
                t = If(s * PolyArea_(x_(0), y_(0), x_(1), y_(1), x_(2), y_(2)) < 0, -1, 1)
                ret(0) += t * ret_(0)
                ret(1) += t * ret_(1)
                ret(2) += t * ret_(2)
            End If
            x_(1) = x_(2)
            y_(1) = y_(2)
            j += 1
            If j < i Then
                x_(2) = x(j)
                y_(2) = y(j)
            End If
        Loop
        ret(3) = ret(0) + ret(1)
        Return ret
    End Function

    ''' <summary>
    ''' Splits the triangle at its largest angle. x_ first holds each vertex's angle cosine, and k
    ''' picks the smallest. The other two angles are then acute, so the altitude from k meets the
    ''' opposite side between its ends. The two halves are right triangles with the right angle at
    ''' the foot (retx, rety), and their TriangleInertiaMoment_call2 values are added. Returns
    ''' Nothing when the opposite side's end points coincide.
    ''' </summary>
    Private Function TriangleInertiaMoment_(ByVal x() As Double, ByVal y() As Double, ByVal Direx() As Double, ByVal Direy() As Double) As Double()
        Dim x_(2) As Double
        Dim i, j, k As Integer
        For i = 0 To 2
            j = i + 1
            If j = 3 Then j = 0
            k = j + 1
            If k = 3 Then k = 0
            ' Cosine at vertex i = (Pj−Pi)·(Pk−Pi)/(|Pj−Pi|·|Pk−Pi|); a repeated vertex makes this
            ' 0/0.
            x_(i) = (x(i) - x(j)) ^ 2 + (y(i) - y(j)) ^ 2
            x_(i) *= (x(i) - x(k)) ^ 2 + (y(i) - y(k)) ^ 2
            x_(i) ^= 0.5
            x_(i) = ((x(i) - x(j)) * (x(i) - x(k)) + (y(i) - y(j)) * (y(i) - y(k))) / x_(i)
        Next
        k = 0
        If x_(1) < x_(0) Then k = 1
        If x_(2) < x_(k) Then k = 2
        i = k + 1
        If i = 3 Then i = 0
        j = i + 1
        If j = 3 Then j = 0
        Dim retx, rety As Double
        If Not TriangleInertiaMoment_call(x(i), y(i), x(j), y(j), x(k), y(k), retx, rety) Then Return Nothing
        Dim ret() As Double
        ret = TriangleInertiaMoment_call2(x(i), y(i), retx, rety, x(k), y(k), Direx(0), Direy(0), Direx(1), Direy(1))
        x_ = TriangleInertiaMoment_call2(x(j), y(j), retx, rety, x(k), y(k), Direx(0), Direy(0), Direx(1), Direy(1))
        ret(0) += x_(0)
        ret(1) += x_(1)
        ret(2) += x_(2)
        Return ret

    End Function


    ''' <summary>
    ''' Right triangle with legs P2–P1 (length b) and P2–P3 (length c) meeting at P2, area a =
    ''' b·c/2. d1 = a·c²/18 and e1 = a·b²/18 are the moments about centroidal axes parallel to each
    ''' leg, and d3 = a²/18 the product term. These are rotated to the axis direction
    ''' (px1,py1)→(px2,py2), then shifted by area times squared distances from the centroid. Returns
    ''' Nothing when the first leg or the axis has zero length.
    ''' </summary>
    Private Function TriangleInertiaMoment_call2(ByVal x1 As Double, ByVal y1 As Double,
                                           ByVal x2 As Double, ByVal y2 As Double,
                                           ByVal x3 As Double, ByVal y3 As Double,
                                           ByVal px1 As Double, ByVal py1 As Double,
                                           ByVal px2 As Double, ByVal py2 As Double) As Double()
        Dim a, b, c, d, d1, d2, d3, e, e1, e3 As Double
        Dim bb As Double = x2 - x1
        Dim cc As Double = y2 - y3
        Dim IsSwap As Boolean
        If bb < 0 Then
            IsSwap = cc < 0
        Else
            IsSwap = cc > 0
        End If
        ' Exchanging P1 and P3 according to the signs of x2−x1 and y2−y3 fixes which leg is
        ' measured against the axis, and so the sign of f.
        If IsSwap Then
            bb = x1
            x1 = x3
            x3 = bb
            cc = y1
            y1 = y3
            y3 = cc
        End If
        b = (x1 - x2) ^ 2 + (y1 - y2) ^ 2
        b = Math.Sqrt(b)
        c = (x3 - x2) ^ 2 + (y3 - y2) ^ 2
        c = Math.Sqrt(c)
        a = b * c / 2
        d1 = a * c * c / 18
        e1 = a * b * b / 18
        d3 = a ^ 2 / 18
        c = (x1 - x2) ^ 2 + (y1 - y2) ^ 2
        c *= (px1 - px2) ^ 2 + (py1 - py2) ^ 2
        If c = 0 Then Return Nothing
        bb = x1 - x2
        cc = y1 - y2
        d = px1 - px2
        e = py1 - py2
        c = (bb * d + cc * e) / Math.Sqrt(c)
        b = c * c
        Dim f As Double = Math.Sqrt(1 - b)
        ' f is the sine of the axis angle, measured from the first leg away from the apex (x3, y3).
        If d * (x3 - x2) + e * (y3 - y2) > 0 Then f = -f
        ' With cos² = b, sin² = 1 − b and the 2·sin·cos term d2, e3 becomes the centroidal moment
        ' about the axis direction, d2 the one about its perpendicular, and d1 the rotated product
        ' term.
        d2 = 2 * d3 * c * f
        e3 = e1 * (1 - b) + d1 * b - d2
        d2 += e1 * b + d1 * (1 - b)
        d1 = (d1 - e1) / 2 + d3 * (b - 1 + b)
        x3 = (x1 + x2 + x3) / 3
        y3 = (y1 + y2 + y3) / 3
        ' The foot of the perpendicular from the centroid (x3, y3) onto the axis line is written
        ' into x1, y1, which are no longer needed as a vertex. b is then the squared distance from
        ' centroid to axis, and c the squared distance along the axis from (px1, py1) to that
        ' foot.
        TriangleInertiaMoment_call(px1, py1, px2, py2, x3, y3, x1, y1)
        b = (x3 - x1) ^ 2 + (y3 - y1) ^ 2
        d = b * a + e3
        c = (px1 - x1) ^ 2 + (py1 - y1) ^ 2
        e = c * a + d2
        ' d adds area·b and e adds area·c. f adds area·√(b·c), a product of the two distances that
        ' is never negative.
        f = Math.Sqrt(b * c) * a + d1
        Dim ret() As Double = New Double(2) {}
        ret(0) = d
        ret(1) = e
        ret(2) = f
        Return ret
    End Function
    ''' <summary>
    ''' Foot of the perpendicular from (x3, y3) onto the line through (x1, y1) and (x2, y2),
    ''' returned in retx and rety. Direction components under 1e-10 count as 0. A vertical line
    ''' gives (x2, y3) directly. Otherwise, with slope s, the foot's y is (y2 + s(x3−x2) +
    ''' s²y3)/(1+s²). Example: line through (1,1) and (0,0) with point (0,2) gives s = 1, y = 1, x =
    ''' (2−1)·1 + 0 = 1.
    ''' </summary>
    Private Function TriangleInertiaMoment_call(ByVal x1 As Double, ByVal y1 As Double,
                                               ByVal x2 As Double, ByVal y2 As Double,
                                               ByVal x3 As Double, ByVal y3 As Double,
                                               ByRef retx As Double, ByRef rety As Double) As Boolean
        retx = x1 - x2
        rety = y1 - y2
        If Math.Abs(retx) < 10 ^ -10 Then retx = 0
        If Math.Abs(rety) < 10 ^ -10 Then rety = 0
        If retx = 0 Then
            If rety = 0 Then Return False
            retx = x2
            rety = y3
        Else
            Dim x_ As Double = rety / retx
            Dim ff As Double = (y2 + (x3 - x2) * x_ + x_ * x_ * y3) / (1 + x_ * x_)
            retx = (y3 - ff) * rety / retx + x3
            rety = ff
        End If
        Return True
    End Function
    ''' <summary>
    ''' (a+bi)(c+di) = (ac−bd) + (ad+bc)i, written into a new Plural so neither operand changes.
    ''' </summary>
    Public Function PluralMul(ByVal obj1 As Plural, ByVal obj2 As Plural) As Plural
        Dim ret As New Plural
        Dim t1 As Double = obj1.real * obj2.real - obj1.Imag * obj2.Imag
        ret.Imag = obj1.real * obj2.Imag + obj1.Imag * obj2.real
        ret.real = t1
        Return ret
    End Function

    ''' <summary>
    ''' Multiplies by the conjugate: real (ac+bd)/(c²+d²), imaginary (bc−ad)/(c²+d²). Example
    ''' (1+2i)/(1+i) = 1.5 + 0.5i. A zero divisor returns Nothing, which callers store as it is.
    ''' </summary>
    Public Function PluralDiv(ByVal obj1 As Plural, ByVal obj2 As Plural) As Plural
        If obj2.real = 0 And obj2.Imag = 0 Then Return Nothing
        Dim ret As New Plural
        Dim temp1 As Double = obj2.real * obj2.real + obj2.Imag * obj2.Imag
        Dim temp2 As Double = obj1.real * obj2.real + obj1.Imag * obj2.Imag
        ret.Imag = -obj1.real * obj2.Imag + obj1.Imag * obj2.real
        ret.real = temp2 / temp1
        ret.Imag /= temp1
        Return ret
    End Function

    ''' <summary>
    ''' z^n = exp(n·log z), with log z = ln|z| + i·arg z and arg in (−π, π] taken from Atan and the
    ''' signs of z's parts. Example i²: ln|i| = 0 and arg = π/2, so n·log z = iπ and the result is ≈
    ''' −1. A zero base gives ln 0 = −∞, so an exponent with positive real part yields 0.
    ''' </summary>
    Public Function PluralPow(ByVal obj As Plural, ByVal n As Plural) As Plural
        Dim a As New Plural
        Dim r, s, x As Double
        x = (obj.real ^ 2 + obj.Imag ^ 2)
        x = Math.Log(Math.Sqrt(x))
        If obj.real = 0 Then
            If obj.Imag >= 0 Then s = Math.PI / 2 Else s = -Math.PI / 2
        ElseIf obj.real > 0 Then
            s = Math.Atan(obj.Imag / obj.real)
        Else
            s = Math.Atan(obj.Imag / obj.real)
            ' For a negative real part the Atan angle is off by π; it is moved up by π in the
            ' upper half-plane (including the negative real axis) and down by π in the lower.
            If obj.Imag >= 0 Then s += Math.PI Else s -= Math.PI
        End If
        r = n.real * x - n.Imag * s
        s = n.real * s + n.Imag * x
        x = Math.Exp(r)
        a.real = x * Math.Cos(s)
        a.Imag = x * Math.Sin(s)
        Return a
    End Function


    ''' <summary>
    ''' Scalar overloads: both parts are multiplied or divided by the same real number.
    ''' </summary>
    Public Function PluralMul(ByVal obj1 As Plural, ByVal obj2 As Double) As Plural
        Dim ret As New Plural
        ret.Imag = obj1.Imag * obj2
        ret.real = obj1.real * obj2
        Return ret
    End Function

    ''' <summary>
    ''' Division by a real 0 returns Nothing.
    ''' </summary>
    Public Function PluralDiv(ByVal obj1 As Plural, ByVal obj2 As Double) As Plural
        If obj2 = 0 Then Return Nothing
        Dim ret As New Plural
        ret.Imag = obj1.Imag / obj2
        ret.real = obj1.real / obj2
        Return ret
    End Function

    ''' <summary>
    ''' Evaluates a complex-valued expression of numbers, + − * / ^ and the functions known to
    ''' PluralRunMain_Call. Spaces and line feeds are removed and full-width characters narrowed.
    ''' Innermost parenthesised groups, with any lowercase function name, are replaced one at a time
    ''' by the name of a Data entry holding their value, and PluralRunMain_Call2 reduces the flat
    ''' rest. Any exception gives False. Example "sqrt(-4)+1" ends as ≈ 1 + 2i.
    ''' </summary>
    Function PluralRunMain(ByVal temp As String, ByRef real As Double, ByRef imag As Double) As Boolean
        Dim i As Integer = Data.Length
        Dim re As Boolean = True
        temp = StrConv(temp, VbStrConv.Narrow, 0).Replace(" ", "").Replace(vbLf, "")
        Try
            Dim reg As New Regex("[a-z]*\([^\(\)]+\)")
            Do While reg.IsMatch(temp)
                temp = reg.Replace(temp, AddressOf PluralRunMain_Call)
            Loop
            temp = PluralRunMain_Call2(temp)
            Dim ii As Integer
            ' Names are searched newest first; ii ends at −1 when nothing matched, and the text
            ' must then parse as a plain number.
            For ii = Data.Length - 1 To 0 Step -1
                If temp = DataName(ii) Then Exit For
            Next
            If ii = -1 Then real = CDbl(temp) : imag = 0 : GoTo A
            real = Data(ii).real
            imag = Data(ii).Imag
        Catch ex As Exception
            re = False
        End Try
A:
        ' Trimming to the entry length frees every name made during this call, so the next
        ' evaluation reuses the same names.
        ReDim Preserve Data(i - 1)
        ReDim Preserve DataName(i - 1)
        Return re
    End Function

    ''' <summary>
    ''' Regex callback for one innermost group. A bare "(…)" is reduced by PluralRunMain_Call2. For
    ''' "name(…)" the argument is reduced, looked up or parsed as a number, and the named function
    ''' applied into a new Data entry whose name is returned for the text. An unknown name returns
    ''' Nothing.
    ''' </summary>
    Function PluralRunMain_Call(ByVal temp As Match) As String
        Dim value As String = temp.Value
        If value.StartsWith("(") Then
            value = Mid(value, 2, value.Length - 2)
            Return PluralRunMain_Call2(value)
        End If
        Dim i = value.IndexOf("(")
        Dim b, a As Double
        Dim symbol As String = Mid(value, 1, i)
        i += 2
        value = Mid(value, i, value.Length - i)
        value = PluralRunMain_Call2(value)
        '寻找
        i = Data.Length
        ' The result slot is created before the argument search, and the search starts just below
        ' it, so the new entry is never matched.
        ReDim Preserve Data(i)
        ReDim Preserve DataName(i)
        Data(i) = New Plural
        DataName(i) = "sk" + i.ToString
        i -= 1
        Do While i >= 0
            If value = DataName(i) Then Exit Do
            i -= 1
        Loop
        If i = -1 Then a = CDbl(value) : b = 0 Else a = Data(i).real : b = Data(i).Imag
        i = Data.Length - 1
        Dim k(3) As Double
        ' sin(a+bi) = sin a·cosh b + i·cos a·sinh b, with cosh and sinh of b built from k(2) = e^b
        ' and k(3) = e^−b.
        If symbol = "sin" Then
            k(0) = Math.Sin(a)
            k(1) = Math.Cos(a)
            k(2) = Math.Exp(b)
            k(3) = 1 / k(2)
            Data(i).real = (k(3) + k(2)) / 2
            Data(i).Imag = (k(2) - k(3)) / 2
            Data(i).real *= k(0)
            Data(i).Imag *= k(1)
        ElseIf symbol = "cos" Then
            ' cos(a+bi) = cos a·cosh b − i·sin a·sinh b.
            k(0) = Math.Sin(a)
            k(1) = Math.Cos(a)
            k(2) = Math.Exp(b)
            k(3) = 1 / k(2)
            Data(i).real = (k(3) + k(2)) / 2
            Data(i).Imag = (k(3) - k(2)) / 2
            Data(i).real *= k(1)
            Data(i).Imag *= k(0)
        ElseIf symbol = "tan" Then
            ' tan(a+bi) = (t + ih)/(1 − i·t·h) with t = tan a and h = tanh b, taken from e^(−2|b|)
            ' with b's sign. That gives real (t − t·h²)/(1 + t²h²) and imaginary (t²h + h)/(1 +
            ' t²h²). Above |t| = 1e5 the limit for large t is used instead: real stays 0 and
            ' imaginary is 1/h.
            k(0) = Math.Tan(a)
            a = Math.Abs(b)
            k(1) = Math.Exp(-a - a)
            If b > 0 Then k(2) = (1 - k(1)) / (1 + k(1)) Else k(2) = (k(1) - 1) / (1 + k(1))
            If Math.Abs(k(0)) > 10 ^ 5 Or k(0).ToString = "非数字" Then
                Data(i).Imag = 1 / k(2)
            Else
                k(3) = k(0) * k(2)
                b = 1 + k(3) ^ 2
                Data(i).real = (k(0) - k(3) * k(2)) / b
                Data(i).Imag = (k(0) * k(3) + k(2)) / b
            End If
        ElseIf symbol = "exp" Then
            ' e^a·(cos b + i·sin b).
            k(0) = Math.Exp(a)
            Data(i).real = k(0) * Math.Cos(b)
            Data(i).Imag = k(0) * Math.Sin(b)
        ElseIf symbol = "log" Then
            ' Principal log: ln|z| + i·arg z, with the same quadrant rule as PluralPow.
            Data(i).real = Math.Log(Math.Sqrt(a ^ 2 + b ^ 2))
            If a = 0 Then
                If b >= 0 Then Data(i).Imag = 1.5707963267949 Else Data(i).Imag = -1.5707963267949
            ElseIf a > 0 Then
                Data(i).Imag = Math.Atan(b / a)
            Else
                Data(i).Imag = Math.Atan(b / a)
                If b >= 0 Then
                    Data(i).Imag += Math.PI
                Else
                    Data(i).Imag -= Math.PI
                End If
            End If
        ElseIf symbol = "log10" Then
            ' Base-10 log of the modulus; the argument is multiplied by a fixed factor.
            Data(i).real = Math.Log10(Math.Sqrt(a ^ 2 + b ^ 2))
            If a = 0 Then
                If b >= 0 Then Data(i).Imag = 1.5707963267949 Else Data(i).Imag = -1.5707963267949
            ElseIf a > 0 Then
                Data(i).Imag = Math.Atan(b / a)
            Else
                Data(i).Imag = Math.Atan(b / a)
                If b >= 0 Then
                    Data(i).Imag += Math.PI
                Else
                    Data(i).Imag -= Math.PI
                End If
            End If
            Data(i).Imag *= 0.43429448190325
        ElseIf symbol = "asin" Or symbol = "acos" Then
            ' Forms z² − 1 (real a² − 1 − b², imaginary 2ab), takes its square root with PluralPow
            ' and adds z, giving w = z + √(z² − 1). For asin, w is multiplied by i through the
            ' swap (a, b) → (−b, a). The result is −i·log w, built by exchanging the log's parts.
            ' Example acos(0): w ≈ i, log w ≈ 1.5708i, result ≈ 1.5708.
            Data(i).Imag = 2 * a * b
            Data(i).real = a ^ 2 - 1 - b ^ 2
            Dim temp_num As New Plural
            temp_num.real = 1 / 2
            Dim temp2 As Plural = PluralPow(Data(i), temp_num)
            a += temp2.real
            b += temp2.Imag
            If symbol = "asin" Then
                k(0) = a
                a = -b
                b = k(0)
            End If
            Data(i).real = Math.Log(Math.Sqrt(a ^ 2 + b ^ 2))
            Data(i).Imag = 0
            If a = 0 Then
                If b >= 0 Then Data(i).Imag = 1.5707963267949 Else Data(i).Imag = -1.5707963267949
            ElseIf a > 0 Then
                Data(i).Imag = Math.Atan(b / a)
            Else
                Data(i).Imag = Math.Atan(b / a)
                If b >= 0 Then
                    Data(i).Imag += Math.PI
                Else
                    Data(i).Imag -= Math.PI
                End If
            End If
            a = Data(i).Imag
            Data(i).Imag = -Data(i).real
            Data(i).real = a
        ElseIf symbol = "atan" Then
            ' Forms (1 + iz)/(1 − iz) in k(0..3), takes its log and returns −(i/2)·log: real is
            ' half the log's imaginary part, imaginary minus half its real part. Example atan(1):
            ' the quotient is i, its log ≈ 1.5708i, result ≈ 0.7854.
            k(0) = 1 - b
            k(1) = a
            k(2) = 1 + b
            k(3) = -a
            a = k(0) * k(2) + k(1) * k(3)
            b = k(1) * k(2) - k(3) * k(0)
            k(0) = k(2) ^ 2 + k(3) ^ 2
            a /= k(0)
            b /= k(0)
            Data(i).real = Math.Log(Math.Sqrt(a ^ 2 + b ^ 2))
            If a = 0 Then
                If b >= 0 Then Data(i).Imag = 1.5707963267949 Else Data(i).Imag = -1.5707963267949
            ElseIf a > 0 Then
                Data(i).Imag = Math.Atan(b / a)
            Else
                Data(i).Imag = Math.Atan(b / a)
                If b >= 0 Then
                    Data(i).Imag += Math.PI
                Else
                    Data(i).Imag -= Math.PI
                End If
            End If
            k(0) = Data(i).Imag
            Data(i).Imag = -Data(i).real / 2
            Data(i).real = k(0) / 2
        ElseIf symbol = "sinh" Then
            ' (e^z − e^−z)/2 with e^±z expanded into cos b and sin b; cosh below uses the sum
            ' instead.
            k(0) = Math.Exp(a)
            k(1) = Math.Exp(-a)
            k(2) = k(0) * Math.Cos(b)
            k(3) = k(0) * Math.Sin(b)
            k(0) = k(1) * Math.Cos(b)
            k(1) = -k(1) * Math.Sin(b)
            a = k(2) - k(0)
            b = k(3) - k(1)
            Data(i).real = a / 2
            Data(i).Imag = b / 2
        ElseIf symbol = "cosh" Then
            k(0) = Math.Exp(a)
            k(1) = Math.Exp(-a)
            k(2) = k(0) * Math.Cos(b)
            k(3) = k(0) * Math.Sin(b)
            k(0) = k(1) * Math.Cos(b)
            k(1) = -k(1) * Math.Sin(b)
            a = k(2) + k(0)
            b = k(3) + k(1)
            Data(i).real = a / 2
            Data(i).Imag = b / 2
        ElseIf symbol = "tanh" Then
            ' For |a| > 7 the result is ±1 with the imaginary part left unset. Otherwise, with
            ' k(2) = e^(2a) and t = tan b, ((k2−1) + i(k2+1)t) is divided by ((k2+1) + i(k2−1)t)
            ' by the conjugate rule. For |t| above 1e5 a separate closed form in k(2)² is used.
            If a > 7 Then
                Data(i).real = 1
            ElseIf a < -7 Then
                Data(i).real = -1
            Else
                k(2) = Math.Exp(a + a)
                k(0) = Math.Tan(b)
                If Math.Abs(k(0)) > 10 ^ 5 Or k(0).ToString = "非数字" Then
                    k(1) = k(2) ^ 2
                    Data(i).real = (k(1) - 1) / (k(1) + 1)
                    Data(i).Imag = (k(2) + k(2)) / (k(1) + 1)
                Else
                    a = k(2) + 1
                    b = (k(2) - 1) * k(0)
                    Data(i).real = k(2) - 1
                    Data(i).Imag = (k(2) + 1) * k(0)
                    k(0) = a ^ 2 + b ^ 2
                    k(1) = Data(i).real * a + Data(i).Imag * b
                    Data(i).Imag = (Data(i).Imag * a - Data(i).real * b) / k(0)
                    Data(i).real = k(1) / k(0)
                End If
            End If
        ElseIf symbol = "arg" Then
            ' Argument of z in (−π, π] as the real part. real, imag and abs below also set only
            ' the real part.
            If a = 0 Then
                If b >= 0 Then Data(i).real = 1.5707963267949 Else Data(i).real = -1.5707963267949
            ElseIf a > 0 Then
                Data(i).real = Math.Atan(b / a)
            Else
                Data(i).real = Math.Atan(b / a)
                If b >= 0 Then
                    Data(i).real += Math.PI
                Else
                    Data(i).real -= Math.PI
                End If
            End If
        ElseIf symbol = "real" Then
            Data(i).real = a
        ElseIf symbol = "imag" Then
            Data(i).real = b
        ElseIf symbol = "abs" Then
            Data(i).real = Math.Sqrt(a ^ 2 + b ^ 2)
        ElseIf symbol = "sqrt" Then
            ' Principal square root through PluralPow with exponent 1/2.
            Dim num As New Plural
            Dim num2 As New Plural
            num.real = a
            num.Imag = b
            num2.real = 1 / 2
            Data(i) = PluralPow(num, num2)
        Else
            Return Nothing
        End If
        Return DataName(i)
    End Function

    ''' <summary>
    ''' Reduces a parenthesis-free expression by precedence. One pass turns each "a^b" into its
    ''' value. Then "+" is prefixed so every "*" or "/" pair has a sign before it, and pairs are
    ''' folded left to right until none remain. Finally "-" becomes "+-" and signed pairs are added
    ''' down to one operand. Operands are numbers or "sk" names. Example "2*3-4" → "+6-4" → "6+-4" →
    ''' "2".
    ''' </summary>
    Function PluralRunMain_Call2(ByVal temp As String) As String
        Dim reg As New Regex("[a-z0-9\.]+\^[a-z0-9\.]+")
        ' The power regex is applied once, so a freshly produced value is not matched again in
        ' this call.
        If reg.IsMatch(temp) Then temp = reg.Replace(temp, AddressOf PluralRunMain_Call2_1)
        temp = "+" + temp
        reg = New Regex("(?<=[\+\-])[a-z0-9\.]+[\*\/][a-z0-9\.]+")
        Do While reg.IsMatch(temp)
            temp = reg.Replace(temp, AddressOf PluralRunMain_Call2_2)
        Loop

        temp = Mid(temp, 2, temp.Length - 1)
        temp = temp.Replace("-", "+-")
        If temp.StartsWith("+") Then temp = Mid(temp, 2, temp.Length - 1)
        reg = New Regex("\-*[a-z0-9\.]+\+\-*[a-z0-9\.]+")
        Do While reg.IsMatch(temp)
            temp = reg.Replace(temp, AddressOf PluralRunMain_Call2_3)
        Loop

        ' A leftover "-name" or "-number" is folded into a new negated entry, so the returned text
        ' never starts with a sign.
        If temp.StartsWith("-") Then
            Dim str As String = Mid(temp, 2, temp.Length - 1)
            Dim i, j As Integer

            For j = Data.Length - 1 To 0 Step -1
                If DataName(j) = str Then Exit For
            Next
            i = Data.Length
            ReDim Preserve Data(i)
            ReDim Preserve DataName(i)
            Data(i) = New Plural
            DataName(i) = "sk" + i.ToString
            If j >= 0 Then
                Data(i).real = -Data(j).real
                Data(i).Imag = -Data(j).Imag
            Else
                Data(i).real = CDbl(temp)
            End If
            temp = DataName(i)
        End If
        Return temp
    End Function

    ''' <summary>
    ''' Callback for "base^exponent", where each side is a Data name or a number. Two numbers use
    ''' Double ^: a non-negative result goes back as text, a negative one as a new entry. Any named
    ''' side goes through PluralPow into a new entry named "sk" plus its index.
    ''' </summary>
    Function PluralRunMain_Call2_1(ByVal temp As Match) As String
        Dim str As String = temp.Value
        Dim i As Integer = str.IndexOf("^")
        Dim str2 As String = Mid(str, i + 2, str.Length - i - 1)
        str = Mid(str, 1, i)
        Dim s1, s2 As Integer

        For s2 = Data.Length - 1 To 0 Step -1
            If DataName(s2) = str2 Then Exit For
        Next
        For s1 = Data.Length - 1 To 0 Step -1
            If DataName(s1) = str Then Exit For
        Next
        i = Data.Length
        If s1 = -1 Then
            If s2 = -1 Then
                Dim re As Double = CDbl(str) ^ CDbl(str2)
                If re < 0 Then
                    ReDim Preserve Data(i)
                    Data(i) = New Plural
                    Data(i).real = re
                Else
                    Return re.ToString
                End If
            Else
                ReDim Preserve Data(i)
                Dim n As New Plural
                n.real = CDbl(str)
                Data(i) = PluralPow(n, Data(s2))
            End If
        ElseIf s2 = -1 Then
            ' For a named base with a numeric exponent, s2 is repointed at the base entry so the
            ' power reads Data(s2).
            s2 = s1
            s1 = i
            ReDim Preserve Data(i)
            Dim n As New Plural
            n.real = CDbl(str2)
            Data(i) = PluralPow(Data(s2), n)
        Else
            Dim t1 As Integer = s1
            s1 = i
            ReDim Preserve Data(i)
            Data(i) = PluralPow(Data(t1), Data(s2))
        End If
        ReDim Preserve DataName(i)
        DataName(i) = "sk" + i.ToString
        Return DataName(i)
    End Function
    ''' <summary>
    ''' Callback for one product or quotient of two operands, each a Data name or a number. Two
    ''' numbers combine as Double and return as text. Number times name uses the scalar PluralMul,
    ''' and number divided by name the complex PluralDiv. Name by number scales both parts, with
    ''' division by 0 returning Nothing. Two names use the complex overloads. Results other than
    ''' plain numbers go into a new entry.
    ''' </summary>
    Function PluralRunMain_Call2_2(ByVal temp As Match) As String
        Dim str As String = temp.Value
        Dim i As Integer = str.IndexOf("*")
        Dim IsMul As Boolean

        If i = -1 Then
            IsMul = False
            i = str.IndexOf("/")
        Else
            IsMul = True
        End If
        Dim str2 As String = Mid(str, i + 2, str.Length - i - 1)
        str = Mid(str, 1, i)

        Dim k As Double
        Dim j1, j2 As Integer

        For j1 = Data.Length - 1 To 0 Step -1
            If str = DataName(j1) Then Exit For
        Next

        For j2 = Data.Length - 1 To 0 Step -1
            If str2 = DataName(j2) Then Exit For
        Next

        i = Data.Length
        If j1 = -1 Then
            k = CDbl(str)
            If j2 = -1 Then
                If IsMul = True Then
                    k *= CDbl(str2)
                Else
                    k /= CDbl(str2)
                End If
                Return k.ToString
            Else
                ReDim Preserve Data(i)
                Data(i) = New Plural
                If IsMul = True Then
                    Data(i) = PluralMul(Data(j2), k)
                Else
                    Dim k_ As New Plural
                    k_.real = k
                    Data(i) = PluralDiv(k_, Data(j2))
                End If
            End If
        ElseIf j2 = -1 Then
            j2 = Data.Length
            ReDim Preserve Data(j2)
            Data(j2) = New Plural
            k = CDbl(str2)
            If IsMul = True Then
                Data(j2).real = Data(j1).real * k
                Data(j2).Imag = Data(j1).Imag * k
            Else
                If k = 0 Then Return Nothing
                Data(j2).real = Data(j1).real / k
                Data(j2).Imag = Data(j1).Imag / k
            End If
            j1 = j2
        Else
            ReDim Preserve Data(i)
            If IsMul = True Then
                Data(i) = PluralMul(Data(j1), Data(j2))
            Else
                Data(i) = PluralDiv(Data(j1), Data(j2))
            End If
        End If


        ReDim Preserve DataName(i)
        DataName(i) = "sk" + i.ToString
        Return DataName(i)
    End Function
    ''' <summary>
    ''' Callback for a sum of two operands, each optionally prefixed by "-". s2 indexes the first
    ''' and s1 the second, looked up with the sign stripped. Two numbers are added as Double: a
    ''' non-negative sum returns as text, a negative one as a new entry. Any other result goes into
    ''' a new entry named "sk" plus its index.
    ''' </summary>
    Function PluralRunMain_Call2_3(ByVal temp As Match) As String
        Dim str As String = temp.Value
        Dim i As Integer = str.IndexOf("+")
        Dim str2 As String = Mid(str, i + 2, str.Length - i - 1)
        str = Mid(str, 1, i)
        Dim s1, s2 As Integer
        Dim l As Double
        Dim str3 As String
        s2 = Data.Length - 1
        s1 = s2
        If str.StartsWith("-") Then str3 = Mid(str, 2, str.Length - 1) Else str3 = str
        For s2 = s2 To 0 Step -1
            If str3 = DataName(s2) Then Exit For
        Next
        If str2.StartsWith("-") Then str3 = Mid(str2, 2, str2.Length - 1) Else str3 = str2
        For s1 = s1 To 0 Step -1
            If str3 = DataName(s1) Then Exit For
        Next
        i = Data.Length - 1
        If s2 = -1 Then
            l = CDbl(str)
            If s1 = -1 Then
                l += CDbl(str2)
                If l < 0 Then
                    i += 1
                    ReDim Preserve Data(i)
                    Data(i) = New Plural
                    Data(i).real = l
                    GoTo GGG
                Else
                    Return l.ToString
                End If
            End If
        ElseIf s1 = -1 Then
            ' When only the first operand is a name, roles are swapped: l takes the number, s1 the
            ' name and str2 the name's signed text. The shared code below then computes l ±
            ' Data(s1) for either order. Example "sk3+-2" with sk3 = 1+2i gives −1+2i.
            s1 = s2
            l = CDbl(str2)
            str2 = str
        Else
            i += 1
            ReDim Preserve Data(i)
            Data(i) = New Plural
            If str.StartsWith("-") Then
                Data(i).real = -Data(s2).real
                Data(i).Imag = -Data(s2).Imag
            Else
                Data(i).real = Data(s2).real
                Data(i).Imag = Data(s2).Imag
            End If

            If str2.StartsWith("-") Then
                Data(i).real -= Data(s1).real
                Data(i).Imag -= Data(s1).Imag
            Else
                Data(i).real += Data(s1).real
                Data(i).Imag += Data(s1).Imag
            End If
            GoTo GGG
        End If
        i += 1
        ReDim Preserve Data(i)
        Data(i) = New Plural
        If str2.StartsWith("-") Then
            Data(i).real = l - Data(s1).real
            Data(i).Imag = -Data(s1).Imag
        Else
            Data(i).real = l + Data(s1).real
            Data(i).Imag = Data(s1).Imag
        End If
GGG:
        ReDim Preserve DataName(i)
        DataName(i) = "sk" + i.ToString
        Return DataName(i)
    End Function


    ''' <summary>
    ''' Symbolic derivative of f with respect to the variable named x1, returned as simplified text.
    ''' It returns "" when f fails Simplef's syntax check or differentiation throws, including the
    ''' CInt("") throws used for unsupported forms. Simplef normalises f first. Diff1 applies the
    ''' sum rule, Diff1_Call the product, quotient, power and chain rules, and Diff4 handles terms
    ''' without parentheses. Doubled signs are then cleaned up and the text simplified again.
    ''' </summary>
    Public Function Diff(ByVal f As String, ByVal x1 As String) As String
        f = Simplef(f)
        If f = "" Then Return ""
        x = x1
        ' RegX finds the variable as a whole word. RegX2 matches a factor with its leading * or /
        ' and optional exponent. RegX4 matches one factor: a balanced group with optional function
        ' name, or a bare name or number. RegX8 splits text into top-level additive terms, each
        ' ending with its + or − or at the end of the text.
        RegX = New Regex("\b" + x + "\b")
        RegX2 = New Regex("[\*\/][a-z0-9\.]+(\^[a-z0-9\.]+|\b)")
        RegX4 = New Regex("[a-z]*\((?>[^\(\)]+|\((?<Open>)|\)(?<-Open>))*(?(Open)(?!))\)|[a-z0-9\.]+")
        RegX8 = New Regex("(?x)(?<test>([^()]+?|(?<push>\()|(?<-push>\)))+?)(?(push)(?!))([+\-]|$)")
        Try
            f = Diff1(f)
        Catch ex As Exception
            Return ""
        End Try
        f = f.Replace("+-", "-").Replace("-+", "-").Replace("--", "+")
        RegX = Nothing
        RegX2 = Nothing
        RegX4 = Nothing
        RegX8 = Nothing
        If f.StartsWith("+") Then f = Mid(f, 2, f.Length - 1)
        Return Simplef(f)
    End Function


    ''' <summary>
    ''' Sum rule: text without the variable gives "0"; otherwise each top-level term, with its
    ''' trailing sign, is replaced by its derivative, so the signs between terms survive.
    ''' </summary>
    Public Function Diff1(ByVal f As String) As String
        If RegX.IsMatch(f) = False Then Return "0"
        Return RegX8.Replace(f, AddressOf Diff1_Call)
    End Function


    ''' <summary>
    ''' Derivative of one top-level term. Terms without the variable give "0", and terms without
    ''' parentheses go to Diff4. Other terms are walked factor by factor with state 1 after "*", 2
    ''' after "/" and 3 when a factor is the base of "^". Each varying factor contributes the term
    ''' with that factor replaced by "1", times its derivative (product rule). Divided factors add a
    ''' minus and the factor to the power −2 (quotient rule).
    ''' </summary>
    Public Function Diff1_Call(ByVal temp As Match) As String
        ' Mid(…, temp.Length) is the term's last character, the separator that is kept after the
        ' "0".
        If RegX.IsMatch(temp.Value) = False Then Return If(temp.Value.EndsWith("+") Or temp.Value.EndsWith("-"), "0" & Mid(temp.Value, temp.Length), "0")
        Dim str As String = Mid(temp.Value, temp.Length, 1)
        If str = "+" Or str = "-" Then
            str = Mid(temp.Value, 1, temp.Length - 1)
        Else
            str = temp.Value
        End If
        If str.IndexOf("(") = -1 Then
            str = Diff4(str)
        Else
            Dim state As UShort = 1
            Dim index As Integer
            Dim re1, re2, re3, temp1_1 As String
            re1 = ""
            temp1_1 = ""
            re3 = ""
            For Each strt As Match In RegX4.Matches(str)
                If state = 3 Then
                    ' Base and exponent are tested together; if neither contains the variable the
                    ' power is a constant factor and only the state is reset.
                    If RegX.IsMatch(temp1_1 + "^" + strt.Value) Then
                        re2 = Mid(str, 1, index) + "1"
                        If strt.Index + strt.Length < str.Length Then re2 += Mid(str, strt.Length + strt.Index + 1, str.Length - strt.Length - strt.Index)
                        If RegX.IsMatch(temp1_1) Then
                            If RegX.IsMatch(strt.Value) Then
                                ' Three power cases. With both varying, u^v gives u^(v−1)·(u·log
                                ' u·v′ + v·u′); a varying base alone gives u′·v·u^(v−1); a varying
                                ' exponent alone gives u^v·log u·v′. re2 is the term with the
                                ' whole power replaced by "1".
                                re3 = "*" + temp1_1 + "^(" + strt.Value + "-1)*(" + temp1_1 + "*log(" + temp1_1 + ")*(" + Diff1(strt.Value) + ")+" + strt.Value + "*(" + Diff1(temp1_1) + "))"
                            Else
                                re3 = "*(" + Diff1(temp1_1) + ")*" + strt.Value + "*" + temp1_1 + "^(" + strt.Value + "-1)"
                            End If
                        Else
                            re3 = "*" + temp1_1 + "^" + strt.Value + "*log(" + temp1_1 + ")*(" + Diff1(strt.Value) + ")"
                        End If
                        If index > 0 Then
                            ' A power after "/" gets the quotient-rule minus and the extra factor
                            ' u^(−2·v).
                            If Mid(str, index, 1) = "/" Then
                                re1 = re1 + "-" + re2 + re3 + "*" + temp1_1 + "^(-2*" + strt.Value + ")"
                            Else
                                re1 += "+" + re2 + re3
                            End If
                        Else
                            re1 += "+" + re2 + re3
                        End If
                    Else
                        state = 1
                    End If
                Else
                    If (strt.Index + strt.Length) < str.Length Then
                        If Mid(str, strt.Index + strt.Length + 1, 1) = "^" Then
                            temp1_1 = strt.Value
                            index = strt.Index
                            state = 3
                            Continue For
                        End If
                    End If
                    If RegX.IsMatch(strt.Value) Then
                        ' Example "x*sin(x)": the first factor contributes "1*sin(x)", the second
                        ' "x*1" times cos(x) times Diff1 of x; Diff's final Simplef tidies the
                        ' sum.
                        re2 = Mid(str, 1, strt.Index) + "1"
                        If strt.Index + strt.Length < str.Length Then re2 += Mid(str, strt.Index + 1 + strt.Length, str.Length - strt.Index - strt.Length)
                        If strt.Value <> x Then
                            If strt.Value.StartsWith("(") Then
                                re3 = Diff1(Mid(strt.Value, 2, strt.Length - 2))
                                If RegX8.Matches(re3).Count > 1 Then re3 = "(" + re3 + ")"
                                re2 = re2 + "*" + re3
                                If state = 1 Then
                                    re1 += "+" + re2
                                Else
                                    re1 = re1 + "-" + re2 + "*" + strt.Value + "^(-2)"
                                End If
                            Else
                                ' index is reused as the position of "(", so re3 takes the
                                ' function name and temp1_1 its argument. The chain rule
                                ' multiplies by the outer derivative and then by Diff1 of the
                                ' argument.
                                index = strt.Value.IndexOf("(")
                                re3 = Mid(strt.Value, 1, index)
                                temp1_1 = Mid(strt.Value, index + 2, strt.Length - index - 2)

                                If state = 2 Then
                                    re2 = "-" + re2 + "*" + strt.Value + "^(-2)"
                                ElseIf state = 1 Then
                                    re2 = "+" + re2
                                End If
                                If re3 = "sin" Then
                                    re2 += "*cos(" + temp1_1 + ")*("
                                ElseIf re3 = "cos" Then
                                    re2 += "*(-sin(" + temp1_1 + "))*("
                                ElseIf re3 = "tan" Then
                                    re2 += "*cos(" + temp1_1 + ")^(-2)*("
                                ElseIf re3 = "exp" Then
                                    re2 += "*" + strt.Value + "*("
                                ElseIf re3 = "log" Then
                                    re2 += "/(" + temp1_1 + ")*("
                                ElseIf re3 = "asin" Then
                                    re2 += "*(1-(" + temp1_1 + ")^2)^(-0.5)*("
                                ElseIf re3 = "acos" Then
                                    ' acos's derivative is the negative of asin's, so the leading
                                    ' sign of re2 is flipped before the same factor is appended.
                                    If re2.StartsWith("+") Then
                                        re2 = "-" + Mid(re2, 2, re2.Length - 1)
                                    Else
                                        re2 = "+" + Mid(re2, 2, re2.Length - 1)
                                    End If
                                    re2 += "*(1-(" + temp1_1 + ")^2)^(-0.5)*("
                                ElseIf re3 = "atan" Then
                                    re2 += "/(1+(" + temp1_1 + ")^2)*("
                                ElseIf re3 = "sqrt" Then
                                    re2 += "*0.5/(" + temp1_1 + ")^0.5*("
                                ElseIf re3 = "sinh" Then
                                    re2 += "*cosh(" + temp1_1 + ")*("
                                ElseIf re3 = "cosh" Then
                                    re2 += "*sinh(" + temp1_1 + ")*("
                                ElseIf re3 = "tanh" Then
                                    re2 += "*cosh(" + temp1_1 + ")^(-2)*("
                                Else
                                    ' An unknown function name makes CInt("") throw, which Diff
                                    ' turns into "".
                                    index = CInt("")
                                End If
                                re2 += Diff1(temp1_1) + ")"
                                re1 += re2
                            End If
                        ElseIf state = 1 Then
                            re1 += "+" + re2
                        Else
                            re1 = re1 + "-" + re2 + "*" + x + "^(-2)"
                        End If
                    End If
                End If
                ' The separator after this factor sets the state for the next one. A "^" while a
                ' power is already pending throws the same way, so a^b^c is refused.
                If strt.Index + strt.Length < str.Length Then
                    re3 = Mid(str, strt.Index + strt.Length + 1, 1)
                    If re3 = "*" Then
                        state = 1
                    ElseIf re3 = "/" Then
                        state = 2
                    Else
                        If state = 3 Then index = CInt("")
                        state = 3
                    End If
                End If
            Next

            If re1.StartsWith("+") Then re1 = Mid(re1, 2, re1.Length - 1)

            If RegX8.Matches(re1).Count > 1 Then str = "(" + re1 + ")" Else str = re1
        End If
        ' The separator is put back so Regex.Replace rebuilds the sum with its original signs.
        If temp.Value.EndsWith("+") Then
            str += "+"
        ElseIf temp.Value.EndsWith("-") Then
            str += "-"
        End If
        Return str
    End Function

    ''' <summary>
    ''' Derivative of a sum without parentheses. "-" becomes "+-", the text is split on "+", and
    ''' SimpleX breaks each term into a signed constant ks, an exponent sum nn of the variable, and
    ''' a product aa of constant bases whose exponents hold the variable. Constant terms drop out,
    ''' and terms are walked last to first, so output order is reversed. Example "3*x^2" gives
    ''' "3*2*x^(2-1)".
    ''' </summary>
    Public Function Diff4(ByVal f As String) As String
        If RegX.IsMatch(f) = False Then Return "0"
        f = f.Replace("-", "+-")
        If f.StartsWith("+") Then f = Mid(f, 2, f.Length - 1)
        Dim aa, ss, nn As String
        Dim ss_n() As String = f.Split("+")
        Dim ss_n_l As Integer = ss_n.Length
        Dim ret As String = ""
        Do While ss_n_l > 0
            ss_n_l -= 1
            If SimpleX(ss_n(ss_n_l), ss, nn, aa) = False Then Continue Do
            If ss.StartsWith("-") Then ret += ss Else ret += "+" + ss
            ' nn = "0" means only aa^x varies, so the derivative is ks·log(aa)·aa^x, with aa
            ' parenthesised when it contains * or /.
            If nn = "0" Then
                ret += "*log(" + aa + ")*"
                If aa.IndexOf("*") = -1 And aa.IndexOf("/") = -1 Then
                    ret += aa
                Else
                    ret += "(" + aa + ")"
                End If
                ret += "^" + x
            Else
                If aa = "1" Then
                    ' An exponent containing the variable, as in x^x, gets x^(nn−1)·(nn +
                    ' count·x·log x), where count is how often the variable occurs in nn.
                    ' Otherwise the plain power rule nn·x^(nn−1) is used.
                    If RegX.IsMatch(nn) Then
                        ret += "*" + x + "^(" + nn + "-1)*(" + nn + "+" + RegX.Matches(nn).Count.ToString + "*" + x + "*log(" + x + "))"
                    ElseIf nn.IndexOf("+") = -1 And nn.IndexOf("-") = -1 Then
                        ret += "*" + nn + "*" + x + "^(" + nn + "-1)"
                    Else
                        ret += "*(" + nn + ")*" + x + "^(" + nn + "-1)"
                    End If
                Else
                    ss = "log(" + aa + ")*"
                    If aa.IndexOf("*") = -1 And aa.IndexOf("/") = -1 Then
                        ss += aa
                    Else
                        ss += "(" + aa + ")"
                    End If
                    ss += "^" + x + "*" + x + "^(" + nn + "-1)"
                    If RegX.IsMatch(nn) Then
                        ss += "*(" + nn + "+" + x + "*log(" + x + ")*" + RegX.Matches(nn).Count.ToString + ")"
                    ElseIf nn.IndexOf("+") = -1 And nn.IndexOf("-") = -1 Then
                        ss = nn + "*" + ss
                    Else
                        ss = "(" + nn + ")*" + ss
                    End If
                    ret += "*" + ss
                End If
            End If
        Loop
        If ret = "" Then Return "0"
        If ret.StartsWith("-") Then
            Return ret
        Else
            Return Mid(ret, 2, ret.Length - 1)
        End If
    End Function

    ''' <summary>
    ''' Splits one product term for Diff4. It takes the leading sign and builds ks from the constant
    ''' factors with their operators. n is the signed sum of the variable's exponents (+1 for "*x",
    ''' −1 for "/x", ±e for x^e). ab collects constant bases whose exponent contains the variable. A
    ''' "*" is prefixed so every factor matches RegX2 with an operator. Example "-2*x/x^3": ks "-2",
    ''' n "1-3", ab "1".
    ''' </summary>
    Public Function SimpleX(ByVal f As String, ByRef ks As String, ByRef n As String, ByRef ab As String) As Boolean
        If RegX.IsMatch(f) = False Then Return False
        Dim i As Integer
        Dim IsNeg As Boolean

        If f.StartsWith("-") Then
            f = Mid(f, 2, f.Length - 1)
            IsNeg = True
        Else
            IsNeg = False
        End If

        f = "*" + f
        n = ""
        ks = ""
        ab = "1"
        Dim temp As Match
        Dim temp1_1, temp1_2 As String
        For Each temp In RegX2.Matches(f)
            If RegX.IsMatch(temp.Value) Then
                i = temp.Value.IndexOf("^")
                If i = -1 Then
                    If temp.Value.StartsWith("*") Then
                        n += "+1"
                    Else
                        n += "-1"
                    End If
                Else
                    temp1_1 = Mid(temp.Value, 2, i - 1)
                    temp1_2 = Mid(temp.Value, i + 2, temp.Length - i - 1)
                    If RegX.IsMatch(temp1_1) Then
                        If temp.Value.StartsWith("*") Then
                            n += "+" + temp1_2
                        Else
                            n += "-" + temp1_2
                        End If
                    Else
                        If temp.Value.StartsWith("*") Then
                            ab += "*" + temp1_1
                        Else
                            ab += "/" + temp1_1
                        End If
                    End If
                End If
            Else
                ks += temp.Value
            End If
        Next
        If n = "" Then
            n = "0"
        ElseIf n.StartsWith("+") Then
            n = Mid(n, 2, n.Length - 1)
        End If
        ' ks drops its first operator character, and with no constant factors it is "1".
        If ks = "" Then ks = "1" Else ks = Mid(ks, 2, ks.Length - 1)
        If ab.StartsWith("1*") Then ab = Mid(ab, 3, ab.Length - 2)
        If IsNeg = True Then ks = "-" + ks
        Return True
    End Function

    ''' <summary>
    ''' Validates and simplifies an expression. Spaces are removed, full-width characters narrowed
    ''' and letters lowered. "" is returned for two operators in a row, an operator before ")", "("
    ''' followed by an operator other than "-", an identifier followed by a dot, or a dot followed
    ''' by letters. Leading or trailing operators or dots are also refused. Valid text goes to
    ''' Simplef_Call, with RegX set to match one negated term.
    ''' </summary>
    Public Function Simplef(ByVal f As String) As String
        f = f.Replace(" ", "")
        If f = "" Then Return ""
        f = StrConv(f, VbStrConv.Narrow, 0).ToLower
        RegX = New Regex("[\+\-\*\/\^\.][\+\-\*\/\^\.\)]|\([\+\*\/\^\.\)]|[a-z_][0-9a-z_]*\.|\.[0-9a-z_]*[a-z_]")
        If RegX.IsMatch(f) Then
            RegX = Nothing
            Return ""
        End If

        Dim temp As String = Mid(f, 1, 1)
        If temp = "." Or temp = "+" Or temp = "*" Or temp = "/" Or temp = "^" Or temp = ")" Then Return ""
        temp = Mid(f, f.Length, 1)
        If temp = "." Or temp = "+" Or temp = "-" Or temp = "*" Or temp = "/" Or temp = "^" Or temp = "(" Then Return ""
        ' Removing every operand and group, then every operator, must leave nothing: "x%2" leaves
        ' "%" and is refused.
        temp = FormNumber.RegReplace(f, "[a-z]*\((?>[^\(\)]+|\((?<Open>)|\)(?<-Open>))*(?(Open)(?!))\)|[a-z0-9\.]+", "")
        temp = FormNumber.RegReplace(temp, "[\+\-\*\/\^]+", "")
        If temp <> "" Then Return ""
        RegX8 = New Regex("(?x)(?<test>([^()]+?|(?<push>\()|(?<-push>\)))+?)(?(push)(?!))([+\-]|$)")
        RegX4 = New Regex("[a-z]*\((?>[^\(\)]+|\((?<Open>)|\)(?<-Open>))*(?(Open)(?!))\)|[a-z0-9\.]+")
        RegX = New Regex("\-[\d\._a-z\*\/\^\(\)]+")
        f = Simplef_Call(f)
        RegX8 = Nothing
        RegX = Nothing
        RegX4 = Nothing
        Return f
    End Function

    ''' <summary>
    ''' Simplifies a sum term by term. Numeric factors gather in value as "1*…/…" and symbolic ones
    ''' in temp3. Exponent 0 or base 1 drops a power, exponent 1 keeps the base, and groups are
    ''' simplified recursively. value is evaluated with PluralRunMain, and a zero coefficient drops
    ''' the term. Numeric terms accumulate in d and symbolic ones in sym with their coefficient,
    ''' which is left out at magnitude 1. Returns "" when a nested part is invalid.
    ''' </summary>
    Public Function Simplef_Call(ByVal f As String) As String
        Dim d, value, temp, temp2, temp3, ss, sym As String
        d = "0"
        sym = "0"
        value = ""
        Dim IsNeg As Boolean
        Dim IsSymE As Boolean = False
        Dim IsSymS As Boolean = False
        Dim index, ii As Integer
        Dim item, temp1 As Match
        Dim num_d, num_i As Double
        ' IsNeg is the sign before the current term, set here from a leading "-" and later from
        ' each term's trailing separator.
        If f.StartsWith("-") Then
            f = Mid(f, 2, f.Length - 1)
            IsNeg = True
        Else
            IsNeg = False
        End If
        For Each item In RegX8.Matches(f)
            ss = item.Value
            If ss.EndsWith("+") Or ss.EndsWith("-") Then ss = Mid(ss, 1, ss.Length - 1)
            value = "1"
            temp3 = "1"
            IsSymE = False
            IsSymS = False
            index = -1
            For Each temp1 In RegX4.Matches(ss)
                ' A factor followed by "^" becomes the pending base through index; meeting another
                ' base before it is consumed means a chained power, and simplification fails.
                If (temp1.Index + temp1.Length) < ss.Length AndAlso Mid(ss, temp1.Length + temp1.Index + 1, 1) = "^" Then
                    If index > -1 Then Return ""
                    index = temp1.Index
                    Continue For
                End If
                temp2 = temp1.Value
                ii = temp2.IndexOf("(")
                If ii <> -1 Then GoTo E4
                If FormNumber.RegReplace(temp2, "[\d\.]+", "") <> "" Then GoTo E5
                If index = -1 Then
                    If temp1.Index = 0 Then
                        value = value + "*" + temp2
                    Else
                        value = value + Mid(ss, temp1.Index, 1) + temp2
                    End If
                    GoTo E1
                End If
                If temp2 = "0" Then
                    index = -1
                    Continue For
                ElseIf temp2 = "1" Then
                    temp2 = Mid(ss, index + 1, temp1.Index - index - 1)
                    temp2 = Simplef_Call(temp2)
                    If FormNumber.RegReplace(temp2, "[\+\-]", "") <> temp2 Then temp2 = "(" + temp2 + ")"
                Else
                    temp = Mid(ss, index + 1, temp1.Index - index - 1)
                    temp = Simplef_Call(temp)
                    If temp = "" Then Return ""
                    If temp = "1" Then
                        index = -1
                        Continue For
                    End If
                    If FormNumber.RegReplace(temp, "[\+\-\*\/\^]", "") <> temp Then temp = "(" + temp + ")"
                    temp2 = temp + "^" + temp2
                End If
E2:
                If index = 0 Then
                    If IsSymExpress(temp2) Then
                        temp3 = temp3 + "*" + temp2
                    Else
                        value += "*" + temp2
                    End If
                ElseIf Mid(ss, index, 1) = "*" Then
                    If IsSymExpress(temp2) Then
                        temp3 = temp3 + "*" + temp2
                    Else
                        value = value + "*" + temp2
                    End If
                ElseIf IsSymExpress(temp2) Then
                    temp3 = temp3 + "/" + temp2
                Else
                    value = value + "/" + temp2
                End If
                GoTo E1
E5:
                If index = -1 Then
                    If temp1.Index = 0 Then
                        temp3 = temp3 + "*" + temp1.Value
                    Else
                        temp3 = temp3 + Mid(ss, temp1.Index, 1) + temp1.Value
                    End If
                Else
                    temp2 = Mid(ss, index + 1, temp1.Index - index + temp2.Length)
                    If index = 0 Then
                        temp3 = temp3 + "*" + temp2
                    Else
                        temp3 = temp3 + Mid(ss, index, 1) + temp2
                    End If
                End If
                GoTo E1
E4:
                If index = -1 Then
                    temp = Mid(temp2, 1, ii)
                    temp2 = Mid(temp2, ii + 2, temp2.Length - ii - 2)
                    temp2 = Simplef_Call(temp2)
                    If temp2 = "" Then Return ""
                    If RegX.Matches(temp2).Count = 1 Then
                        If RegX.Match(temp2).Value = temp2 Then
                            temp2 = Mid(temp2, 2, temp2.Length - 1)
                            If temp <> "" Then
                                GoTo C1
                            End If
C2:
                            If IsSymExpress(temp2) Then
                                IsSymS = Not (IsSymS)
                            Else
                                IsSymE = Not (IsSymE)
                            End If
                            GoTo C3
C1:
                            If temp = "sin" Or temp = "tan" Or temp = "sinh" Or temp = "tanh" Then
                                temp2 = temp + "(" + temp2 + ")"
                                GoTo C2
                            ElseIf temp = "cos" Or temp = "cosh" Then
                                temp2 = temp + "(" + temp2 + ")"
                            Else : temp2 = temp + "(-" + temp2 + ")"
                            End If
                        Else
                            If IsNeg = False And temp = "" And RegX4.Matches(ss).Count = 1 Then
                                If IsSymExpress(temp2) Then
                                    temp3 = temp2
                                Else
                                    value = temp2
                                End If
                                GoTo E3
                            End If
                            temp2 = temp + "(" + temp2 + ")"
                        End If
                    ElseIf RegX8.Matches(temp2).Count > 1 Then
                        If IsNeg = False And temp = "" And RegX4.Matches(ss).Count = 1 Then
                            If IsSymExpress(temp2) Then
                                temp3 = temp2
                            Else
                                value = temp2
                            End If
                            GoTo E3
                        End If
                        temp2 = temp + "(" + temp2 + ")"
                    ElseIf temp <> "" Then
                        temp2 = temp + "(" + temp2 + ")"
                    End If
C3:
                    If IsSymExpress(temp2) Then
                        If temp1.Index = 0 Then
                            temp3 = temp3 + "*" + temp2
                        Else
                            temp3 = temp3 + Mid(ss, temp1.Index, 1) + temp2
                        End If
                    ElseIf temp1.Index = 0 Then
                        value = value + "*" + temp2
                    Else
                        value = value + Mid(ss, temp1.Index, 1) + temp2
                    End If
                Else
                    temp2 = Mid(ss, index + 1, temp1.Index - index - 1)
                    temp2 = Simplef_Call(temp2)
                    If temp2 = "" Then Return ""
                    If temp2 = "1" Then
                        index = -1
                        Continue For
                    End If
                    temp = Mid(ss, temp1.Index + 1, temp1.Length)
                    temp = Simplef_Call(temp)
                    If temp = "" Then Return ""
                    If temp = "0" Then
                        index = -1
                        Continue For
                    ElseIf temp = "1" Then
                        If FormNumber.RegReplace(temp2, "[\+\-]", "") <> temp2 Then
                            temp2 = "(" + temp2 + ")"
                        End If
                        GoTo E2
                    End If
                    If FormNumber.RegReplace(temp2, "[\+\-\*\/\^]", "") <> temp2 Then temp2 = "(" + temp2 + ")"
                    If FormNumber.RegReplace(temp, "[\+\-\*\/\^]", "") <> temp Then temp = "(" + temp + ")"
                    temp2 = temp2 + "^" + temp
                    GoTo E2
                End If
E1:
                index = -1
            Next
            If IsSymE = IsSymS Then
                IsSymE = False
            Else
                IsSymE = True
            End If
            If IsNeg = IsSymE Then
                IsSymE = False
            Else
                IsSymE = True
            End If
E3:
            num_i = 0
            PluralRunMain(value, num_d, num_i)
            If num_d <> 0 Then
                If num_d < 0 Then
                    If IsSymE Then
                        value = "+" + Math.Abs(num_d).ToString
                    Else
                        value = num_d.ToString
                    End If

                Else
                    If IsSymE = True Then value = "-" + num_d.ToString Else value = "+" + num_d.ToString
                End If
                If temp3 = "1" Then
                    d += value
                Else
                    If temp3.StartsWith("1*") Then temp3 = Mid(temp3, 3, temp3.Length - 2)
                    If Math.Abs(num_d) = 1 Then
                        If IsSymE = True Then value = "-" + temp3 Else value = "+" + temp3
                    Else
                        value = value + "*" + temp3
                    End If

                    sym += value
                End If
            End If
            If item.Value.EndsWith("+") = True Then
                IsNeg = False
            Else
                IsNeg = True
            End If
        Next
        num_i = 0
        PluralRunMain(d, num_d, num_i)
        If num_d <> 0 Then
            d = num_d.ToString
            If sym <> "0" Then d = d + Mid(sym, 2, 1) + Mid(sym, 3, sym.Length - 2)
        ElseIf sym <> "0" Then
            If sym.StartsWith("0-") Then
                d = Mid(sym, 2, sym.Length - 1)
            Else
                d = Mid(sym, 3, sym.Length - 2)
            End If

        Else
            d = "0"
        End If
        Return d
    End Function

    Public Function IsSymExpress(ByVal f As String) As Boolean
        f = FormNumber.RegReplace(f, "\b(sin|cos|tan|sqrt|asin|acos|atan|sinh|cosh|tanh|exp|log)(?=\()", "")
        f = FormNumber.RegReplace(f, "[\d\.\+\-\*\/\^\(\)]*", "")
        If f = "" Then Return False Else Return True
    End Function

    Public Function Euler(ByVal n As Integer) As Int64()
        Dim temp(0) As Int64
        If n = 0 Or n = 1 Then
            temp(0) = 1
            Return temp
        End If
        If n = 2 Then
            temp(0) = 5
            Return temp
        End If
        Dim values() As Int64 = New Int64() {5}
        Dim data2(0) As Int64
        Dim index() As Integer = New Integer() {0, 1}
        Dim index2(0) As Integer
        Dim IsSubt As Boolean = True
        For i As Integer = 3 To n
            ReDim index2(i - 1)
            ReDim data2(0)
            EulerGet(values, index, i, IsSubt, index2, data2)
            index = index2
            values = data2
            IsSubt = Not (IsSubt)
        Next
        Dim Nn As Integer = index2.Length
        n = index2(Nn - 1) - index2(Nn - 2) - 1
        ReDim temp(n)
        n = index2(Nn - 2)
        For j As Integer = 0 To temp.Length - 1
            temp(j) = data2(n)
            n += 1
        Next
        Return temp
    End Function

    Public Sub EulerGet(ByVal DataS() As Int64, ByVal Index() As Integer, ByVal n As Integer, ByVal IsSubt As Boolean, ByRef index2() As Integer, ByRef Datas2() As Int64)

        Dim data1(0) As Int64
        Dim data2(0) As Int64
        Dim data3(0) As Int64
        Dim a_(0) As Int64
        Dim s_(0) As Int64
        Dim remainder() As Int64
        Dim Is_a As Boolean = True
        Dim n_1 As Int64 = n + n - 1
        Dim n1(0) As Int64
        n1(0) = n_1 * n
        a_(0) = 1
        s_(0) = n1(0)
        Dim n_2 As Integer
        Dim i As Integer
        n_1 -= 4
        For i = 0 To n - 3 - 1
            n_2 = Index(i)
            ReDim data1(Index(i + 1) - n_2 - 1)
            For j As Integer = 0 To data1.Length - 1
                data1(j) = DataS(n_2)
                n_2 += 1
            Next
            BigNumberMul_(data1, n1, data2)
            data3(0) = ((n - 2 - i) * (n_1 - i - i))
            remainder = Nothing
            BigNumberDiv_(data2, data3, data1, remainder)
            n_2 = Datas2.Length - 1
            index2(i) = n_2
            ReDim Preserve Datas2(data1.Length + n_2)
            For j As Integer = 0 To data1.Length - 1
                Datas2(n_2) = data1(j)
                n_2 += 1
            Next
            If Is_a Then
                BigNumberAdd_(a_, data1, data2)
                a_ = data2
            Else
                BigNumberAdd_(s_, data1, data2)
                s_ = data2
            End If
            Is_a = Not (Is_a)
        Next
        'last
        n_2 = Index(i)
        ReDim data2(Index(i + 1) - n_2 - 1)
        For j As Integer = 0 To data2.Length - 1
            data2(j) = DataS(n_2)
            n_2 += 1
        Next
        BigNumberMul_(data2, n1, data1)
        n_2 = Datas2.Length - 1
        index2(i) = n_2
        ReDim Preserve Datas2(data1.Length + n_2)
        For j As Integer = 0 To data1.Length - 1
            Datas2(n_2) = data1(j)
            n_2 += 1
        Next
        If Is_a Then
            BigNumberAdd_(a_, data1, data2)
            a_ = data2
        Else
            BigNumberAdd_(s_, data1, data2)
            s_ = data2
        End If
        If IsSubt Then
            BigNumberSub_(a_, s_, data1)
        Else
            BigNumberSub_(s_, a_, data1)
        End If
        i += 1
        n_2 = Datas2.Length - 1
        index2(i) = n_2
        ReDim Preserve Datas2(data1.Length + n_2)
        For j As Integer = 0 To data1.Length - 1
            Datas2(n_2) = data1(j)
            n_2 += 1
        Next
        i += 1
        index2(i) = Datas2.Length - 1
    End Sub

End Module
