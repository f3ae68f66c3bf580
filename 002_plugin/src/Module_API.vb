Imports System.Text.RegularExpressions

'大数运算: 大数以Int64数组存放,每个元素存9位十进制数,低位在前.
Module Module_API
    ''' <summary>
    ''' Limb base: each array element holds a value from 0 to Bs-1, which is nine decimal digits,
    ''' with the lowest limb first.
    ''' </summary>
    Private Const Bs As Int64 = 1000000000

    ''' <summary>
    ''' Schoolbook addition in which the limbs missing from the shorter operand count as 0 and t
    ''' carries into the next limb. Example: {999999999} + {1} gives d = {0, 1}, which is
    ''' 1000000000. The extra slot d(n) takes the final carry, and Tr drops it when it is 0.
    ''' </summary>
    Public Sub BigNumberAdd_(ByVal a() As Int64, ByVal b() As Int64, ByRef c() As Int64)
        Dim n As Integer = Math.Max(a.Length, b.Length), d(n) As Int64, t As Int64
        For i As Integer = 0 To n - 1
            t += If(i < a.Length, a(i), 0) + If(i < b.Length, b(i), 0)
            d(i) = t Mod Bs : t \= Bs
        Next
        d(n) = t : c = Tr(d)
    End Sub

    'a-b, a不小于b
    Public Sub BigNumberSub_(ByVal a() As Int64, ByVal b() As Int64, ByRef c() As Int64)
        ' Subtraction with borrow. A negative limb is raised by Bs and t = -1 passes the borrow to
        ' the next limb, so a must be at least b.
        Dim d(a.Length - 1) As Int64, t As Int64
        For i As Integer = 0 To a.Length - 1
            t += a(i) - If(i < b.Length, b(i), 0)
            d(i) = t : t = 0
            If d(i) < 0 Then d(i) += Bs : t = -1
        Next
        c = Tr(d)
    End Sub

    ''' <summary>
    ''' a(i)*b(j) stays below 1e18, so adding the earlier partial sum and the carry still fits in
    ''' Int64.
    ''' </summary>
    Public Sub BigNumberMul_(ByVal a() As Int64, ByVal b() As Int64, ByRef c() As Int64)
        Dim d(a.Length + b.Length) As Int64, t As Int64
        For i As Integer = 0 To a.Length - 1
            t = 0
            For j As Integer = 0 To b.Length - 1
                t += d(i + j) + a(i) * b(j)
                d(i + j) = t Mod Bs : t \= Bs
            Next
            ' This slot is still 0 when row i finishes, so the last carry can be stored directly.
            d(i + b.Length) = t
        Next
        c = Tr(d)
    End Sub

    '商q,余数r
    Public Sub BigNumberDiv_(ByVal a() As Int64, ByVal b() As Int64, ByRef q() As Int64, ByRef r() As Int64)
        ' Long division one limb at a time from the top. Each step multiplies r by Bs, brings in
        ' the next limb of a, and finds the largest quotient limb lo with b*lo <= r.
        Dim t() As Int64 = Nothing, lo, hi, md As Int64, n As Integer = b.Length
        ReDim q(a.Length - 1)
        r = New Int64() {0}
        For i As Integer = a.Length - 1 To 0 Step -1
            Dim s(r.Length) As Int64
            Array.Copy(r, 0, s, 1, r.Length) : s(0) = a(i) : r = Tr(s)
            '由高位估计商,误差不超过2
            md = Math.Floor((Vc(r, n) * Bs * Bs + Vc(r, n - 1) * Bs + Vc(r, n - 2)) / (Vc(b, n - 1) * Bs + Vc(b, n - 2)))
            lo = Math.Max(0, md - 2) : hi = Math.Min(Bs - 1, md + 2)
            ' Binary search within the clamped window for the largest md with b*md <= r, using one
            ' full multiplication per probe.
            While lo < hi
                md = (lo + hi + 1) \ 2
                BigNumberMul_(b, New Int64() {md}, t)
                If Cmp(t, r) <= 0 Then lo = md Else hi = md - 1
            End While
            BigNumberMul_(b, New Int64() {lo}, t)
            BigNumberSub_(r, t, r)
            q(i) = lo
        Next
        ' Leading quotient limbs that stayed 0 are removed.
        q = Tr(q)
    End Sub

    ''' <summary>
    ''' 大数运算.type: 1加 2减 3乘 4除(保留places位小数) 5连乘a*(a+1)*...*b 6最大公约数 7取模 8最小公倍数
    ''' </summary>
    Public Function BigNumberRun(ByVal a As String, ByVal b As String, ByVal places As Integer, ByVal type As Integer) As String
        Dim sa, sb As Integer, r As String = Nothing, lo, hi As Long
        If type = 5 Then
            ' Plain And parses both bounds. If lo > hi the loop does not run and the result is
            ' "1".
            If Not (Long.TryParse(a, lo) And Long.TryParse(b, hi)) Then Return ""
            r = "1"
            For k As Long = lo To hi : r = IMul(r, CStr(k)) : Next
            Return r
        End If
        a = Dp(a, sa) : b = Dp(b, sb)
        If a Is Nothing Or b Is Nothing Or places < 0 Then Return ""
        '对齐小数位
        Dim s As Integer = Math.Max(sa, sb), x As String = a & StrDup(s - sa, "0"c), y As String = b & StrDup(s - sb, "0"c)
        ' x and y are scaled to the same number s of decimal places. For "1.5" and "2.25", s is 2,
        ' x = "150" and y = "225", and the sum 375 becomes "3.75".
        Select Case type
            Case 1 : Return Df(IAdd(x, y), s)
            ' Subtraction adds y after toggling its leading minus sign.
            Case 2 : Return Df(IAdd(x, If(y.StartsWith("-"), y.Substring(1), "-" & y)), s)
            ' The unscaled strings are multiplied and their decimal counts add: 1.5*2.25 gives
            ' 15*225 = 3375 with 3 places, which is 3.375.
            Case 3 : Return Df(IMul(a, b), sa + sb)
            ' Both operands share scale s, so the scales cancel. The places extra zeros give the
            ' quotient places decimals, truncated toward zero. Example: 1/3 with places 2 gives
            ' 100\3 = 33, which is "0.33".
            Case 4 : x = IDiv(x & StrDup(places, "0"c), y, r) : s = places
            Case 6 : x = Gcd(x, y)
            Case 7
                If IDiv(x, y, r) Is Nothing Then Return ""
                '余数与除数同号
                If r <> "0" And r.StartsWith("-") <> y.StartsWith("-") Then r = IAdd(r, y)
                x = r
            ' lcm = |x*y| / gcd. If both operands are 0, the gcd is "0" and IDiv returns Nothing,
            ' so the result is "".
            Case 8 : x = IDiv(IMul(x.TrimStart("-"c), y.TrimStart("-"c)), Gcd(x, y), r)
        End Select
        If x Is Nothing Then Return ""
        Return Df(x, s)
    End Function

    '乘方,n为负数时保留places位小数
    Public Function BigNumberPow(ByVal str As String, ByVal n As Integer, ByVal places As Integer) As String
        ' Square-and-multiply on the digit string without its decimal point. The decimal count is
        ' multiplied by the exponent, so 1.5^3 gives 3375 with 3 places, which is 3.375. When n =
        ' 0 the result is "1".
        Dim sa As Integer, a As String = Dp(str, sa), r As String = "1", k As Integer = Math.Abs(n)
        If a Is Nothing Then Return ""
        While k > 0
            If k And 1 Then r = IMul(r, a)
            a = IMul(a, a) : k >>= 1
        End While
        ' A negative exponent takes the reciprocal through type-4 division. -sa*n is positive
        ' here.
        If n < 0 Then Return BigNumberRun("1", Df(r, -sa * n), places, 4)
        Return Df(r, sa * n)
    End Function

    '开平方:牛顿迭代至多n次,保留places位小数
    Public Function BigNumberSqrt(ByVal str As String, ByVal n As Short, ByVal places As Integer) As String
        Dim sa As Integer, a As String = Dp(str, sa), r() As Int64 = Nothing, q() As Int64 = Nothing, t() As Int64 = Nothing
        If a Is Nothing OrElse a.StartsWith("-") Or places < 0 Then Return ""
        '求 a*10^(2*places-sa) 的整数平方根
        sa = 2 * places - sa
        ' Scaling makes the integer root carry places decimals. For sqrt(2) with places 3, a
        ' becomes 2000000 and its root 1414 becomes 1.414. A negative sa cuts digits off the
        ' right.
        If sa >= 0 Then a &= StrDup(sa, "0"c) Else a = Left(a, a.Length + sa)
        ' The start value 10^ceil(digits/2) is at least the root, so Newton steps x = (x + v\x)\2
        ' decrease until they stop shrinking. n caps the number of iterations.
        Dim v() As Int64 = ToC(a), x() As Int64 = ToC("1" & StrDup((ToS(v).Length + 1) \ 2, "0"c))
        ' A zero value returns before the loop, which would otherwise divide by zero.
        If IsZ(v) Then Return "0"
        For i As Integer = 1 To n
            BigNumberDiv_(v, x, q, r) : BigNumberAdd_(x, q, t) : BigNumberDiv_(t, New Int64() {2}, q, r)
            If Cmp(q, x) >= 0 Then Exit For
            x = q
        Next
        Return Df(ToS(x), places)
    End Function

    ''' <summary>
    ''' 进制转换.type: 1二转十 2二转十六 3十转二 4十转十六 5十六转二 6十六转十,小数部分至多places位
    ''' </summary>
    Public Function Cov_2_10_16(ByVal str As String, ByVal places As Integer, ByVal type As Integer) As String
        Const D As String = "0123456789ABCDEF"
        ' Choose maps type 1 to 6 onto the source base fb and the target base tb.
        Dim fb As Integer = Choose(type, 2, 2, 10, 10, 16, 16), tb As Integer = Choose(type, 10, 16, 2, 16, 2, 10)
        Dim v() As Int64 = {0}, den() As Int64 = {1}, q() As Int64 = Nothing, r() As Int64 = Nothing, t() As Int64 = Nothing
        str = str.ToUpper
        If Not Regex.IsMatch(str, "^-?[" & Left(D, fb) & "]+(\.[" & Left(D, fb) & "]+)?$") Then Return ""
        Dim k As Integer = str.IndexOf("."), o As String = "", f As String = ""
        ' The digits are read as one integer with the point ignored: binary "10.1" gives v = 101b
        ' = 5.
        For Each ch As Char In str.TrimStart("-"c).Replace(".", "")
            BigNumberMul_(v, New Int64() {fb}, t) : BigNumberAdd_(t, New Int64() {D.IndexOf(ch)}, v)
        Next
        If k > 0 Then
            ' den = fb^(digits after point). For "10.1", k is 2 and the loop runs once, so den = 2
            ' and 5/2 = 2.5.
            For i As Integer = k + 2 To str.Length : BigNumberMul_(den, New Int64() {fb}, den) : Next
        End If
        BigNumberDiv_(v, den, q, r)
        Do
            ' Repeated division by tb yields digits from low to high, which are prepended. The Do
            ' loop emits at least "0".
            BigNumberDiv_(q, New Int64() {tb}, q, t) : o = D(t(0)) & o
        Loop Until IsZ(q)
        While f.Length < places AndAlso Not IsZ(r)
            ' Each fractional digit is (r*tb)\den. This stops at places digits or when the
            ' remainder becomes 0. For 0.5 to hex, 1*16\2 gives "8".
            BigNumberMul_(r, New Int64() {tb}, t) : BigNumberDiv_(t, den, q, r) : f &= D(q(0))
        End While
        If f <> "" Then o &= "." & f
        If str.StartsWith("-") And o <> "0" Then o = "-" & o
        Return o
    End Function

    Public Function BigNumberFibonacci(ByVal n As Integer) As String
        Dim a() As Int64 = {0}, b() As Int64 = {1}, c() As Int64 = Nothing
        ' a and b hold consecutive Fibonacci numbers starting from F(0) = 0. For n <= 0 the result
        ' is "0".
        For i As Integer = 1 To n
            BigNumberAdd_(a, b, c) : a = b : b = c
        Next
        Return ToS(a)
    End Function

    '组合数C(n,m),m>n时返回Nothing
    Public Function BigNumberCombination(ByVal n As Integer, ByVal m As Integer) As Int64()
        If m > n Then Return Nothing
        Dim c() As Int64 = {1}, r() As Int64 = Nothing
        ' Uses C(n,m) = C(n,n-m). Each division is exact because c*(n-m+i) equals i times the next
        ' binomial. Example C(5,2): 1*4/1 = 4, then 4*5/2 = 10.
        m = Math.Min(m, n - m)
        For i As Integer = 1 To m
            BigNumberMul_(c, ToC(CStr(n - m + i)), c) : BigNumberDiv_(c, ToC(CStr(i)), c, r)
        Next
        Return c
    End Function

    '数字串转为数组
    Private Function ToC(ByVal s As String) As Int64()
        ' Cuts the string into nine-digit chunks from the right, n = ceil(len/9). "1234567890"
        ' gives {234567890, 1}.
        Dim n As Integer = (s.Length + 8) \ 9, c(n - 1) As Int64, e As Integer
        For i As Integer = 0 To n - 1
            e = s.Length - 9 * i
            c(i) = CLng(s.Substring(Math.Max(0, e - 9), Math.Min(9, e)))
        Next
        Return Tr(c)
    End Function

    Private Function ToS(ByVal c() As Int64) As String
        ' The top limb is written unpadded. Lower limbs are padded to nine digits so internal
        ' zeros survive.
        Dim s As String = c(c.Length - 1).ToString
        For i As Integer = c.Length - 2 To 0 Step -1 : s &= c(i).ToString("000000000") : Next
        Return s
    End Function

    '去掉高位的0
    Private Function Tr(ByVal c() As Int64) As Int64()
        Dim n As Integer = c.Length - 1
        ' At least one limb is kept, so zero becomes {0}.
        While n > 0 AndAlso c(n) = 0 : n -= 1 : End While
        ReDim Preserve c(n)
        Return c
    End Function

    Private Function Vc(ByVal c() As Int64, ByVal k As Integer) As Double
        Return If(k >= 0 And k < c.Length, c(k), 0)
    End Function

    Private Function IsZ(ByVal c() As Int64) As Boolean
        Return c.Length = 1 And c(0) = 0
    End Function

    Private Function Cmp(ByVal a() As Int64, ByVal b() As Int64) As Integer
        ' Valid only for arrays trimmed by Tr, where more limbs means a larger value.
        If a.Length <> b.Length Then Return a.Length.CompareTo(b.Length)
        For i As Integer = a.Length - 1 To 0 Step -1
            If a(i) <> b(i) Then Return a(i).CompareTo(b(i))
        Next
        Return 0
    End Function

    '带符号整数串的加、乘、除(商向0截断,余数与被除数同号,除数为0时返回Nothing)
    Private Function IAdd(ByVal x As String, ByVal y As String) As String
        ' Equal signs add the magnitudes. Otherwise the smaller magnitude is subtracted from the
        ' larger, and the result takes the larger one's sign.
        Dim nx As Boolean = x.StartsWith("-"), a() As Int64 = ToC(x.TrimStart("-"c)), b() As Int64 = ToC(y.TrimStart("-"c)), c() As Int64 = Nothing
        If nx = y.StartsWith("-") Then
            BigNumberAdd_(a, b, c)
        ElseIf Cmp(a, b) >= 0 Then
            BigNumberSub_(a, b, c)
        Else
            BigNumberSub_(b, a, c) : nx = Not nx
        End If
        Return Sg(nx, ToS(c))
    End Function

    Private Function IMul(ByVal x As String, ByVal y As String) As String
        Dim c() As Int64 = Nothing
        BigNumberMul_(ToC(x.TrimStart("-"c)), ToC(y.TrimStart("-"c)), c)
        Return Sg(x.StartsWith("-") Xor y.StartsWith("-"), ToS(c))
    End Function

    Private Function IDiv(ByVal x As String, ByVal y As String, ByRef r As String) As String
        Dim b() As Int64 = ToC(y.TrimStart("-"c)), q() As Int64 = Nothing, m() As Int64 = Nothing
        If IsZ(b) Then Return Nothing
        BigNumberDiv_(ToC(x.TrimStart("-"c)), b, q, m)
        ' The quotient is truncated toward zero and the remainder follows the dividend: -7/2 gives
        ' q = -3 and r = -1.
        r = Sg(x.StartsWith("-"), ToS(m))
        Return Sg(x.StartsWith("-") Xor y.StartsWith("-"), ToS(q))
    End Function

    Private Function Gcd(ByVal x As String, ByVal y As String) As String
        Dim a() As Int64 = ToC(x.TrimStart("-"c)), b() As Int64 = ToC(y.TrimStart("-"c)), q() As Int64 = Nothing, r() As Int64 = Nothing
        ' Euclid on the magnitudes. Gcd("0","0") returns "0".
        While Not IsZ(b)
            BigNumberDiv_(a, b, q, r) : a = b : b = r
        End While
        Return ToS(a)
    End Function

    Private Function Sg(ByVal neg As Boolean, ByVal s As String) As String
        If neg And s <> "0" Then Return "-" & s
        Return s
    End Function

    '小数串转为带符号整数串,sc为小数位数;格式不对时返回Nothing
    Private Function Dp(ByVal s As String, ByRef sc As Integer) As String
        ' Digits are needed on both sides of any point, so "5." and ".5" give Nothing. "-12.340"
        ' gives sc = 3 and "-12340", keeping trailing zeros.
        If Not Regex.IsMatch(s, "^-?\d+(\.\d+)?$") Then Return Nothing
        sc = If(s.Contains("."), s.Length - s.IndexOf(".") - 1, 0)
        Return s.Replace(".", "")
    End Function

    '带符号整数串v除以10^sc后的小数串,去掉小数末尾的0
    Private Function Df(ByVal v As String, ByVal sc As Integer) As String
        Dim ng As Boolean = v.StartsWith("-")
        ' The round trip through limbs drops leading zeros: "007" becomes "7".
        v = ToS(ToC(v.TrimStart("-"c)))
        If sc > 0 Then
            ' Padding guarantees an integer digit: "5" with sc = 3 becomes "0005", which is
            ' "0.005". Trailing zeros and a bare point are then removed, so "3.500" becomes "3.5".
            v = v.PadLeft(sc + 1, "0"c)
            v = (v.Substring(0, v.Length - sc) & "." & v.Substring(v.Length - sc)).TrimEnd("0"c).TrimEnd("."c)
        End If
        ' The minus sign is kept only on a nonzero result.
        Return Sg(ng And v <> "0", v)
    End Function
End Module
