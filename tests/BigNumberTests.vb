''' <summary>Big-number library, through the console: x=bgXXX(...) stores and shows a text value.</summary>
Public Class BigNumberTests
    ''' <summary>
    ''' Passes when the console's added text ends with the value in double quotes, so anything
    ''' printed before the stored text is ignored.
    ''' </summary>
    Private Shared Sub Eq(f As plugin.FormNumber, line As String, value As String)
        Assert.EndsWith("""" & value & """", Run(f, line))
    End Sub

    <Fact>
    Public Sub ArithmeticOnLongDecimals()
        Dim f = NewCalculator()
        Eq(f, "x=bgadd(123456789012345678901234567890,987654321098765432109876543210)", "1111111110111111111011111111100")
        Eq(f, "x=bgadd(1.5,-2.25)", "-0.75")
        Eq(f, "x=bgsub(5,12345678901234567890)", "-12345678901234567885")
        Eq(f, "x=bgmul(123456789012345678901234567890,987654321098765432109876543210)", "121932631137021795226185032733622923332237463801111263526900")
        ' With no third argument the quotient has 100 decimals, so 1/3 prints as 0. followed by a
        ' hundred 3s.
        Eq(f, "x=bgdiv(1,3)", "0." & StrDup(100, "3"c))
        Eq(f, "x=bgdiv(-22,7,20)", "-3.14285714285714285714")
        Eq(f, "x=bgmod(100000000000000000000000000000,7)", "5")
        ' The remainder is not negative here: -7 = -3*3 + 2 gives 2, where VB's -7 Mod 3 gives -1.
        Eq(f, "x=bgmod(-7,3)", "2")
        Eq(f, "x=bggcd(12345678901234567890,98765432109876543210)", "900000000090")
        Eq(f, "x=bglcm(12345678901234567890,98765432109876543210)", "1354807012498094801236261410")
        Eq(f, "x=bgfil(30)", "265252859812191058636308480000000")
        ' With two arguments the product runs over the range, 10*11*12*13*14*15 = 3603600; with
        ' one it is 30!.
        Eq(f, "x=bgfil(10,15)", "3603600")
    End Sub

    <Fact>
    Public Sub PowersAndRoots()
        Dim f = NewCalculator()
        Eq(f, "x=bgpow(2,100)", "1267650600228229401496703205376")
        Eq(f, "x=bgpow(1.5,3)", "3.375")
        ' The third argument is the number of decimals, and trailing zeros are dropped, so 2^-3 to
        ' 10 places shows 0.125.
        Eq(f, "x=bgpow(2,-3,10)", "0.125")
        ' An odd exponent keeps the sign of a negative base.
        Eq(f, "x=bgpow(-2,3)", "-8")
        ' Digits past the tenth are cut, not rounded: -1/3.375 = -0.296296296296..., which shows
        ' as -0.2962962962.
        Eq(f, "x=bgpow(-1.5,-3,10)", "-0.2962962962")
        ' By default 50 decimals are kept, cut rather than rounded: the next digit of sqrt(2) is
        ' 8, yet the last one kept stays 4.
        Eq(f, "x=bgsqrt(2)", "1.41421356237309504880168872420969807856967187537694")
        Eq(f, "x=bgsqrt(152415787532388367504942236884722755800955129,10,100)", "12345678901234567890123")
        Eq(f, "x=bgsqrt(0.0000000000000000000000000000001)", "0.00000000000000031622776601683793319988935444327185")
    End Sub

    <Fact>
    Public Sub FibonacciCombinationsAndEulerNumbers()
        Dim f = NewCalculator()
        Eq(f, "x=bgfib(100)", "354224848179261915075")
        Eq(f, "x=bgcbat(100,50)", "100891344545564193334812497256")
        Eq(f, "x=bgeuler(30)", "-441543893249023104553682821")
    End Sub

    <Fact>
    Public Sub BaseConversions()
        Dim f = NewCalculator()
        Eq(f, "x=bg10to2(1267650600228229401496703205376)", "1" & StrDup(100, "0"c))
        Eq(f, "x=bg10to2(0.1,20)", "0.00011001100110011001")
        ' Hex output is upper-case and drops trailing zeros, so 255.5 prints as FF.8 even though 4
        ' places were asked for.
        Eq(f, "x=bg10to16(255.5,4)", "FF.8")
        Eq(f, "x=bg2to10(101.011)", "5.375")
        ' Sixty-eight 1 bits group into seventeen hex digits.
        Eq(f, "x=bg2to16(" & StrDup(68, "1"c) & ")", StrDup(17, "F"c))
        Eq(f, "x=bg16to2(ff.8)", "11111111.1")
        Eq(f, "x=bg16to10(ffffffffffffffffffff)", "1208925819614629174706175")
    End Sub

    <Fact>
    Public Sub TrigonometryOfLargeArguments()
        Dim f = NewCalculator()
        Eq(f, "x=bgsin(1)", "0.841470984807897")
        ' Trigonometric results carry fifteen significant digits, with trailing zeros dropped,
        ' even for a 1e20 argument.
        Eq(f, "x=bgcos(100000000000000000000)", "0.763970404441729")
        Eq(f, "x=bgtan(-1)", "-1.5574077246549")
    End Sub

    <Fact>
    Public Sub RejectedInputs()
        Dim f = NewCalculator()
        ' Each of these inputs gives only the same bare message, with no assignment shown: a
        ' second decimal point, a zero divisor, a negative precision, a fractional factorial, or a
        ' digit outside its base.
        For Each l In {"x=bgadd(1.2.3,1)", "x=bgdiv(1,0)", "x=bgdiv(1,3,-2)", "x=bgmod(5,0)", "x=bgfil(1.5)", "x=bg2to10(102)", "x=bg16to10(1g)", "x=bgsin(1.2.3)"}
            Assert.Equal("数据有误.", Run(f, l))
        Next
        ' A negative square root gives a different, general error message instead.
        Assert.Equal("运算出错,请仔细检查表达式是否有误", Run(f, "x=bgsqrt(-4)"))
        ' Choosing 5 from 3 is refused with a third message, one for bad arguments.
        Assert.Equal("参数有误", Run(f, "x=bgcbat(3,5)"))
    End Sub
End Class
