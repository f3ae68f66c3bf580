' Turns one command, given as a command word plus its comma-separated argument text, into a call
' on a matching math routine of this form. The argument count decides which default values fill
' the missing parameters and in what order the values are passed. The argument text is split on
' every comma, and the bare tokens e and pi are swapped for decimal constants. A long If/ElseIf
' chain then compares the word against fixed command names and forwards name_ to most handlers,
' appending a usage line to RichTextBox_math1 when the count does not fit. Words that match no
' name go to GetArryData, then to MathCalculate, and finally get a message whose wording depends
' on whether a matching .sk file exists.
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Dispatcher that takes the command word in comment, its raw argument text in context, and
    ''' name_, which it forwards unchanged to most handlers. Only exact, case-sensitive matches of
    ''' comment select a branch, and the first match wins, so a word listed here never reaches
    ''' GetArryData or MathCalculate. Every path ends at the caret move at the bottom of the method.
    ''' </summary>
    Private Sub 命令2补充(ByVal comment As String, ByVal context As String, ByVal name_ As String)
        Dim q As Integer
        ' Splits on every comma, ignoring brackets and parentheses, so an argument that itself
        ' contains a comma is cut into several pieces and raises the count. An empty context still
        ' yields one empty element, so Length is never below 1 and "" selects every one-argument
        ' branch. Example: "sin(x),0,1" gives three elements.
        Dim temparray As String() = context.Split(",")
        q = temparray.Length
        ' Walks the indexes from Length-1 down to 0; because q is decremented first, the last pass
        ' handles index 0. Each element is handled on its own, so the order of the walk does not
        ' change the result.
        While q > 0
            q = q - 1
            ' Only whole tokens exactly equal to "e" or "pi" are replaced; "E", " pi" with a
            ' leading space, or "2*pi" stay as written. Example: "x,pi" becomes "x" and
            ' "3.14159265358979". The substitution touches only temparray, not context, so
            ' branches that reuse context (symtomatrix and the long forms of symvalue and replace)
            ' see the original text.
            If temparray(q) = "e" Then
                ' Fifteen significant digits, so big-number commands that are handed e or pi
                ' receive only this precision as text.
                temparray(q) = "2.71828182845905"
            ElseIf temparray(q) = "pi" Then
                temparray(q) = "3.14159265358979"
            End If
        End While

        ' Every branch follows the same pattern: the element count picks one call, missing
        ' trailing arguments are filled with fixed defaults written as strings, and any other
        ' count appends a usage line instead of calling anything. Values stay text here; the
        ' callee does any parsing.
        If comment = "diff" Then '微分 
            If temparray.Length = 2 Then
                ' Two arguments give the expression and a value, with "x" filled into the second
                ' parameter, "0.001" into the fourth and "1" into the fifth. Example: diff(x^2,3)
                ' calls Diff("x^2","x","3","0.001","1",name_).
                Diff(temparray(0), "x", temparray(1), "0.001", "1", name_)
            ElseIf temparray.Length = 3 Then
                Diff(temparray(0), "x", temparray(1), temparray(2), "1", name_)
            ElseIf temparray.Length = 4 Then
                ' With four or five arguments, the user's fourth value moves into the second
                ' parameter, the slot that otherwise defaults to "x". The second and third values
                ' keep their positions, so the user order is expression, value, third value,
                ' variable, and then the optional fifth value.
                Diff(temparray(0), temparray(3), temparray(1), temparray(2), "1", name_)
            ElseIf temparray.Length = 5 Then
                Diff(temparray(0), temparray(3), temparray(1), temparray(2), temparray(4), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "diff只接受2-5个参数"
            End If
        ElseIf comment = "diffs" Then '微分符号
            If temparray.Length = 1 Then
                ' For diffs, the second parameter defaults to "x" and the third to "", so the
                ' user's order matches the parameter order directly.
                Diffs(temparray(0), "x", "", name_)
            ElseIf temparray.Length = 2 Then
                Diffs(temparray(0), temparray(1), "", name_)
            ElseIf temparray.Length = 3 Then
                Diffs(temparray(0), temparray(1), temparray(2), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "diffs只接受1-3个参数"
            End If
        ElseIf comment = "diffn" Then '微分数字
            If temparray.Length = 1 Then
                ' Diffn puts its defaults in other positions: "1" fills the second parameter and
                ' "x" the third. So diffn(f,2) passes "2" where diffs(f,2) would pass it as the
                ' variable slot.
                Diffn(temparray(0), "1", "x", name_)
            ElseIf temparray.Length = 2 Then
                Diffn(temparray(0), temparray(1), "x", name_)
            ElseIf temparray.Length = 3 Then
                Diffn(temparray(0), temparray(1), temparray(2), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "diffn只接受1-3个参数"
            End If
        ElseIf comment = "pgarea" Then '平面几何面积
            If temparray.Length = 2 Then
                ' pgarea, pgcent and mechmoi share Momentofinertia and differ only in the final
                ' integer. Their two-argument forms leave the third and fourth parameters as empty
                ' strings.
                Momentofinertia(temparray(0), temparray(1), "", "", name_, 1)
            Else
                RichTextBox_math1.Text += vbCrLf + "pgarea只接受2个参数"
            End If
        ElseIf comment = "pgcent" Then '平面几何的形心
            If temparray.Length = 2 Then
                Momentofinertia(temparray(0), temparray(1), "", "", name_, 2)
            Else
                RichTextBox_math1.Text += vbCrLf + "pgcent只接受2个参数"
            End If
        ElseIf comment = "bgcbat" Then '组合运算
            If temparray.Length = 2 Then
                Combination(temparray(0), temparray(1), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "bgcbat只接受2个参数"
            End If
        ElseIf comment = "bgadd" Then '加法
            If temparray.Length = 2 Then
                ' bgadd, bgsub, bgmul and the other BigNumberFunction commands share one routine
                ' and differ only in the integer passed fourth. The third parameter is "0" for
                ' these three commands and "100" for most of the others.
                BigNumberFunction(temparray(0), temparray(1), "0", 1, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "bgadd只接受2个参数"
            End If
        ElseIf comment = "bgeuler" Then '欧拉公式
            If temparray.Length = 1 Then
                Euler(temparray(0), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "bgeuler只接受1个参数"
            End If
        ElseIf comment = "bgsub" Then '减法
            If temparray.Length = 2 Then
                BigNumberFunction(temparray(0), temparray(1), "0", 2, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "bgsub只接受2个参数"
            End If
        ElseIf comment = "bgmul" Then
            If temparray.Length = 2 Then
                BigNumberFunction(temparray(0), temparray(1), "0", 3, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "bgmul只接受2个参数"
            End If
        ElseIf comment = "bgrand" Then
            If temparray.Length = 1 Then
                ' bgrand passes empty strings for the first two parameters and puts its single
                ' user value in the third.
                BigNumberFunction("", "", temparray(0), 21, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "bgrand只接受1个参数"
            End If
        ElseIf comment = "bgdiv" Then '除法
            If temparray.Length = 2 Then
                ' Two-argument bgdiv fills the third parameter with "100"; a third user value
                ' replaces it.
                BigNumberFunction(temparray(0), temparray(1), "100", 4, name_)
            ElseIf temparray.Length = 3 Then
                BigNumberFunction(temparray(0), temparray(1), temparray(2), 4, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "bgdiv只接受2-3个参数"
            End If
        ElseIf comment = "bgpow" Then
            If temparray.Length = 2 Then
                ' bgpow goes to BigNumberPow2 instead of BigNumberFunction, with the same "100"
                ' default for the third parameter.
                BigNumberPow2(temparray(0), temparray(1), "100", name_)
            ElseIf temparray.Length = 3 Then
                BigNumberPow2(temparray(0), temparray(1), temparray(2), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "bgpow2只接受2-3个参数"
            End If
        ElseIf comment = "bgfil" Then
            If temparray.Length = 2 Then
                ' Two-argument bgfil passes both values through with "100". One-argument bgfil
                ' passes "1" first, the user value second and "0" third, so the single value lands
                ' in the second slot, not the first.
                BigNumberFunction(temparray(0), temparray(1), "100", 5, name_)
            ElseIf temparray.Length = 1 Then
                BigNumberFunction("1", temparray(0), "0", 5, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "bgdiv只接受1-2个参数"
            End If
        ElseIf comment = "bggcd" Then '最大公约数
            If temparray.Length = 2 Then
                ' bggcd, bgmod and bglcm require exactly two values, and the third parameter is
                ' fixed at "100" for each of them.
                BigNumberFunction(temparray(0), temparray(1), "100", 6, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "bggcd只接受1个参数"
            End If
        ElseIf comment = "bgfib" Then
            If temparray.Length = 1 Then
                ' bgfib hands its single value to BgFibonacci without filling any default.
                BgFibonacci(temparray(0), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "bgfib只接受1个参数"
            End If
        ElseIf comment = "bgmod" Then
            If temparray.Length = 2 Then
                BigNumberFunction(temparray(0), temparray(1), "100", 7, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "bgmod只接受1个参数"
            End If
        ElseIf comment = "bglcm" Then
            If temparray.Length = 2 Then
                BigNumberFunction(temparray(0), temparray(1), "100", 8, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "bglcm只接受1个参数"
            End If
        ElseIf comment = "bgsin" Then
            If temparray.Length = 1 Then
                ' bgsin, bgcos and bgtan put the single value first, leave the second parameter
                ' empty and fix the third at "100". No count other than one is accepted for these
                ' three.
                BigNumberFunction(temparray(0), "", "100", 16, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "bgsin只接受1个参数"
            End If
        ElseIf comment = "bgsqrt" Then ' 开根号
            If temparray.Length = 1 Then
                ' BgSqrt's second and third parameters are filled differently for each count. One
                ' argument gives ("40","50"), two give ("50", second value), and three give (third
                ' value, second value). So the user's second value always goes to the third
                ' parameter, and the user's third value to the second.
                BgSqrt(temparray(0), "40", "50", name_)
            ElseIf temparray.Length = 2 Then
                BgSqrt(temparray(0), "50", temparray(1), name_)
            ElseIf temparray.Length = 3 Then
                BgSqrt(temparray(0), temparray(2), temparray(1), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "bgsqrt只接受1-3个参数"
            End If
        ElseIf comment = "bgcos" Then '余弦
            If temparray.Length = 1 Then
                BigNumberFunction(temparray(0), "", "100", 17, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "bgcos只接受1个参数"
            End If
        ElseIf comment = "bgtan" Then '正切
            If temparray.Length = 1 Then
                BigNumberFunction(temparray(0), "", "100", 18, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "bgtan只接受1个参数"
            End If
        ElseIf comment = "bglog" Then '对数
            If temparray.Length = 1 Then
                ' bglog and bglog10 share BigNumberLog; the Boolean is True for bglog and False
                ' for bglog10.
                BigNumberLog(temparray(0), name_, True)
            Else
                RichTextBox_math1.Text += vbCrLf + "bglog只接受1个参数"
            End If
        ElseIf comment = "bglog10" Then
            If temparray.Length = 1 Then
                BigNumberLog(temparray(0), name_, False)
            Else
                RichTextBox_math1.Text += vbCrLf + "bglog10只接受1个参数"
            End If
        ElseIf comment = "bg2to10" Then  '将大数2进制转为小数
            If temparray.Length = 1 Then
                ' The base conversions bg2to10, bg10to2, bg10to16 and bg16to10 accept an optional
                ' second value that replaces the "100" default. bg2to16 and bg16to2 take exactly
                ' one value.
                BigNumberFunction(temparray(0), "", "100", 9, name_)
            ElseIf temparray.Length = 2 Then
                BigNumberFunction(temparray(0), "", temparray(1), 9, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "bg2to10只接受1-2个参数"
            End If
        ElseIf comment = "bg2to16" Then  '将大数2进制转为16进制
            If temparray.Length = 1 Then
                BigNumberFunction(temparray(0), "", "100", 10, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "bg2to16只接受1个参数"
            End If
        ElseIf comment = "bg10to2" Then  '将大数10进制转为2进制
            If temparray.Length = 1 Then
                BigNumberFunction(temparray(0), "", "100", 11, name_)
            ElseIf temparray.Length = 2 Then
                BigNumberFunction(temparray(0), "", temparray(1), 11, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "bg10to2只接受1-2个参数"
            End If
        ElseIf comment = "bg10to16" Then  '将大数10进制转为16进制
            If temparray.Length = 1 Then
                BigNumberFunction(temparray(0), "", "100", 12, name_)
            ElseIf temparray.Length = 2 Then
                BigNumberFunction(temparray(0), "", temparray(1), 12, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "bg10to16只接受1-2个参数"
            End If
        ElseIf comment = "bg16to2" Then  '将大数16进制转为2进制
            If temparray.Length = 1 Then
                BigNumberFunction(temparray(0), "", "100", 13, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "bg16to2只接受1个参数"
            End If
        ElseIf comment = "bg16to10" Then  '将大数16进制转为10进制
            If temparray.Length = 1 Then
                BigNumberFunction(temparray(0), "", "100", 14, name_)
            ElseIf temparray.Length = 2 Then
                BigNumberFunction(temparray(0), "", temparray(1), 14, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "bg16to10只接受1-2个参数"
            End If
        ElseIf comment = "bgroot" Then
            If temparray.Length = 1 Then
                ' bgroot passes "0" as the third parameter, where most single-value
                ' BigNumberFunction commands pass "100".
                BigNumberFunction(temparray(0), "", "0", 20, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "bgroot只接受1个参数"
            End If
        ElseIf comment = "dataquan" Then
            If temparray.Length = 1 Then
                ' One-argument dataquan supplies "0.5" as the first parameter and moves the user
                ' value to the second; with two values the user order is kept.
                DataAnalysisQuantile("0.5", temparray(0), name_)
            ElseIf temparray.Length = 2 Then
                DataAnalysisQuantile(temparray(0), temparray(1), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "dataquan只接受1-2个参数"
            End If
        ElseIf comment = "datafeat" Then
            If temparray.Length = 1 Then
                DataAnalysisFeatures(temparray(0), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "datafeat只接受1个参数"
            End If
        ElseIf comment = "datapearson" Then
            If temparray.Length = 1 Then
                ' Because Split never returns an empty array, the Length = 1 test rejects every
                ' count below two. Any other count hands the whole array, with e and pi already
                ' substituted, to DataPearsonOrSpearman. True selects this pearson command and
                ' False the spearman one below.
                RichTextBox_math1.Text += vbCrLf + "datapearson接收的参数个数不得少于2个"
            Else
                DataPearsonOrSpearman(temparray, True, name_)
            End If
        ElseIf comment = "dataspearman" Then
            If temparray.Length = 1 Then
                RichTextBox_math1.Text += vbCrLf + "dataspearman接收的参数个数不得少于2个"
            Else
                DataPearsonOrSpearman(temparray, False, name_)
            End If
        ElseIf comment = "dataplot" Then
            If temparray.Length = 1 Then
                ' dataplot tells DataAnsysPlot the argument count through its third parameter, 1
                ' or 2, with "" in place of the missing second value.
                DataAnsysPlot(temparray(0), "", 1, name_)
            ElseIf temparray.Length = 2 Then
                DataAnsysPlot(temparray(0), temparray(1), 2, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "dataplot只接受1-2个参数"
            End If
        ElseIf comment = "seq" Then
            If temparray.Length = 2 Then
                ' seq fills "10" for a missing third value and passes Nothing as the last
                ' parameter. With four values it passes "1" there but never passes the fourth
                ' value itself, so only whether a fourth value is present affects the call.
                sequence(temparray(0), temparray(1), "10", name_, Nothing)
            ElseIf temparray.Length = 3 Then
                sequence(temparray(0), temparray(1), temparray(2), name_, Nothing)
            ElseIf temparray.Length = 4 Then
                sequence(temparray(0), temparray(1), temparray(2), name_, "1")
            Else
                RichTextBox_math1.Text += vbCrLf + "seq只接受2-4个参数"
            End If
        ElseIf comment = "seqf" Then
            If temparray.Length = 2 Then
                ' seqf swaps its first two values before calling sequence2, so seqf(a,b) calls
                ' sequence2(b,a,"10",name_).
                sequence2(temparray(1), temparray(0), "10", name_)
            ElseIf temparray.Length = 3 Then
                sequence2(temparray(1), temparray(0), temparray(2), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "seqf只接受2-3个参数"
            End If
        ElseIf comment = "transf" Then
            If temparray.Length = 3 Then
                ' transf accepts 3, 5 or 6 values. With three, the user's third value goes to the
                ' fourth parameter, and the third, fifth and sixth parameters are empty strings.
                CoorTransf(temparray(0), temparray(1), "", temparray(2), "", "", name_)
            ElseIf temparray.Length = 5 Then
                CoorTransf(temparray(0), temparray(1), temparray(2), temparray(3), temparray(4), "", name_)
            ElseIf temparray.Length = 6 Then
                CoorTransf(temparray(0), temparray(1), temparray(2), temparray(3), temparray(4), temparray(5), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "transf只接受3、5、6个参数"
            End If
        ElseIf comment = "fdis" Then
            If temparray.Length = 3 Then
                ' fdis and lapdis reorder the values: the user's second and third values become
                ' Beta's first and second parameters, and the user's first value becomes the
                ' third. The trailing integer is 2 for fdis and 3 for lapdis, while three-value
                ' beta passes its values in order with 1.
                Beta(temparray(1), temparray(2), temparray(0), name_, 2)
            Else
                RichTextBox_math1.Text += vbCrLf + "fdis只接受3个参数"
            End If
        ElseIf comment = "geoplspace" Then
            If temparray.Length = 3 Then
                ' geoplspace passes three values in order. geoppspace reuses GeomertyPoint with
                ' Nothing as the third parameter, so the two commands differ only in that
                ' argument.
                GeomertyPoint(temparray(0), temparray(1), temparray(2), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "geoplspace只接受3个参数"
            End If
        ElseIf comment = "geoppspace" Then
            If temparray.Length = 2 Then
                GeomertyPoint(temparray(0), temparray(1), Nothing, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "geoppspace只接受2个参数"
            End If
        ElseIf comment = "geoplot" Then
            If temparray.Length = 2 Then
                ' geoplot does not forward name_. The user's fourth value moves to the third
                ' parameter (default "x"), and the third value to the fourth (default "1").
                GeometryPlot(temparray(0), temparray(1), "x", "1")
            ElseIf temparray.Length = 3 Then
                GeometryPlot(temparray(0), temparray(1), "x", temparray(2))
            ElseIf temparray.Length = 4 Then
                GeometryPlot(temparray(0), temparray(1), temparray(3), temparray(2))
            Else
                RichTextBox_math1.Text += vbCrLf + "geoplot只接受2-4个参数"
            End If
        ElseIf comment = "geolineangle" Then '几何线移动角度
            If temparray.Length = 2 Then
                ' GeometryLine serves three commands through its last integer: 2 here, 1 for
                ' geolineinter and 3 for geolinespace. geolineangle fills missing third and fourth
                ' parameters with Nothing rather than empty strings.
                GeometryLine(temparray(0), temparray(1), Nothing, Nothing, 2, name_)
            ElseIf temparray.Length = 3 Then
                GeometryLine(temparray(0), temparray(1), temparray(2), Nothing, 2, name_)
            ElseIf temparray.Length = 4 Then
                GeometryLine(temparray(0), temparray(1), temparray(2), temparray(3), 2, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "geolineangle只接受2-4个参数"
            End If
        ElseIf comment = "geolineinter" Then '几何线求交点
            If temparray.Length = 4 Then
                GeometryLine(temparray(0), temparray(1), temparray(2), temparray(3), 1, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "geolineinter只接受4个参数"
            End If
        ElseIf comment = "geolinespace" Then '求几何线在某点的切线
            If temparray.Length = 4 Then
                GeometryLine(temparray(0), temparray(1), temparray(2), temparray(3), 3, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "geolinespace只接受4个参数"
            End If
        ElseIf comment = "geolpangle" Then '几何线与平面夹角
            If temparray.Length = 3 Then
                ' geolpangle, geolpinter and geolsinter each pass their three values in order to
                ' GeometryLineInterFace, differing only in the integer 1, 2 or 3.
                GeometryLineInterFace(temparray(0), temparray(1), temparray(2), 1, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "geolpangle只接受3个参数"
                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
            End If
        ElseIf comment = "geolpinter" Then '几何线平面相交
            If temparray.Length = 3 Then
                GeometryLineInterFace(temparray(0), temparray(1), temparray(2), 2, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "geolpinter只接受3个参数"
            End If
        ElseIf comment = "geolsinter" Then '几何线与曲面相交
            If temparray.Length = 3 Then
                GeometryLineInterFace(temparray(0), temparray(1), temparray(2), 3, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "geolsinter只接受3个参数"
            End If
        ElseIf comment = "lapdis" Then
            If temparray.Length = 3 Then
                Beta(temparray(1), temparray(2), temparray(0), name_, 3)
            Else
                RichTextBox_math1.Text += vbCrLf + "Lapdis只接受3个参数"
            End If
        ElseIf comment = "beta" Then
            If temparray.Length = 2 Then
                ' Two-value beta calls a different Beta overload that takes no mode integer; three
                ' values use the five-parameter form with mode 1.
                Beta(temparray(0), temparray(1), name_)
            ElseIf temparray.Length = 3 Then
                Beta(temparray(0), temparray(1), temparray(2), name_, 1)
            Else
                RichTextBox_math1.Text += vbCrLf + "Beta只接受2-3个参数"
            End If
        ElseIf comment = "bessel" Then
            If temparray.Length = 2 Then
                ' bessel swaps its first two user values, and a missing third value becomes "0".
                Bessel(temparray(1), temparray(0), "0", name_)
            ElseIf temparray.Length = 3 Then
                Bessel(temparray(1), temparray(0), temparray(2), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "bessel只接受2-3个参数"
            End If
        ElseIf comment = "fft" Then
            If temparray.Length = 1 Then
                ' fft, ifft, dft and idft all call DFTandIDFT, with modes 3, 4, 1 and 2
                ' respectively. The optional second value defaults to "".
                DFTandIDFT(temparray(0), "", name_, 3)
            ElseIf temparray.Length = 2 Then
                DFTandIDFT(temparray(0), temparray(1), name_, 3)
            Else
                RichTextBox_math1.Text += vbCrLf + "fft只接受1-2个参数"
            End If
        ElseIf comment = "ifft" Then
            If temparray.Length = 1 Then
                DFTandIDFT(temparray(0), "", name_, 4)
            ElseIf temparray.Length = 2 Then
                DFTandIDFT(temparray(0), temparray(1), name_, 4)
            Else
                RichTextBox_math1.Text += vbCrLf + "ifft只接受1-2个参数"
            End If
        ElseIf comment = "dft" Then
            If temparray.Length = 1 Then
                DFTandIDFT(temparray(0), "", name_, 1)
            ElseIf temparray.Length = 2 Then
                DFTandIDFT(temparray(0), temparray(1), name_, 1)
            Else
                RichTextBox_math1.Text += vbCrLf + "dft只接受1-2个参数"
            End If
        ElseIf comment = "idft" Then
            If temparray.Length = 1 Then
                DFTandIDFT(temparray(0), "", name_, 2)
            ElseIf temparray.Length = 2 Then
                DFTandIDFT(temparray(0), temparray(1), name_, 2)
            Else
                RichTextBox_math1.Text += vbCrLf + "idft只接受1-2个参数"
            End If
        ElseIf comment = "die" Then
            If temparray.Length = 1 Then
                ' die receives only its one value; name_ is not forwarded.
                die(temparray(0))
            Else
                RichTextBox_math1.Text += vbCrLf + "die只接受1个参数"
            End If
        ElseIf comment = "diff2" Then '二阶微分
            If temparray.Length = 2 Then
                ' diff2 defaults its fourth parameter to "0.01", where diff uses "0.001" in that
                ' position. Its argument order also differs from diff: the three-value form puts
                ' the user's second value in the second parameter, so diff2(f,x,3) names the
                ' variable second, whereas diff takes the variable fourth.
                Diff2(temparray(0), "x", temparray(1), "0.01", name_)
            ElseIf temparray.Length = 3 Then
                Diff2(temparray(0), temparray(1), temparray(2), "0.01", name_)
            ElseIf temparray.Length = 4 Then
                Diff2(temparray(0), temparray(1), temparray(2), temparray(3), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "diff2只接受2-4个参数"
            End If
        ElseIf comment = "erf" Then '误差函数
            If temparray.Length = 1 Then
                ' erf uses GammaOrErf in mode 2 with Nothing as the second parameter.
                GammaOrErf(temparray(0), Nothing, name_, 2)
            Else
                RichTextBox_math1.Text += vbCrLf + "误差函数erf只接受1个参数."
            End If
        ElseIf comment = "gamma" Then
            If temparray.Length = 1 Then
                ' gamma picks a different routine for each count. One value goes to Gamma, two go
                ' to GammaOrErf in mode 1 with the values swapped, and three go to GammaP in
                ' order. studis and x2dis reuse GammaOrErf with modes 3 and 4 and no swap.
                Gamma(temparray(0), name_)
            ElseIf temparray.Length = 2 Then
                GammaOrErf(temparray(1), temparray(0), name_, 1)
            ElseIf temparray.Length = 3 Then
                GammaP(temparray(0), temparray(1), temparray(2), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "概率统计的特殊函数Gamma只接受1-3个参数"
            End If
        ElseIf comment = "getpi" Then
            If temparray.Length = 1 Then
                ' getpi and gete share GetPiOrE, whose second parameter is the literal "pi" or
                ' "e". An empty context still counts as one element, so it reaches GetPiOrE as an
                ' empty string.
                GetPiOrE(temparray(0), "pi", name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "getpi只接受0-1个参数"
            End If
        ElseIf comment = "gete" Then
            If temparray.Length = 1 Then
                GetPiOrE(temparray(0), "e", name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "gete只接受0-1个参数"
            End If
        ElseIf comment = "2orddiff" Then
            If temparray.Length = 8 Then
                ' 2orddiff needs at least eight values, passed in order. A ninth value replaces
                ' "1000" in the tenth parameter, and a tenth replaces "x" in the ninth, so the
                ' user lists the "1000" slot before the "x" slot.
                OrdDifferential2(temparray(0), temparray(1), temparray(2), temparray(3), temparray(4), temparray(5), temparray(6), temparray(7), "x", "1000", name_)
            ElseIf temparray.Length = 9 Then
                OrdDifferential2(temparray(0), temparray(1), temparray(2), temparray(3), temparray(4), temparray(5), temparray(6), temparray(7), "x", temparray(8), name_)
            ElseIf temparray.Length = 10 Then
                OrdDifferential2(temparray(0), temparray(1), temparray(2), temparray(3), temparray(4), temparray(5), temparray(6), temparray(7), temparray(9), temparray(8), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "2orddiff只接受8-10个参数"
            End If
        ElseIf comment = "orddiff" Then
            If temparray.Length = 4 Then
                ' orddiff and orddiff2 share one argument mapping and differ only in the routine,
                ' DiffEuler or DiffRungeKutta. The user's fourth value goes to the seventh
                ' parameter and the fifth to the sixth (default "500"). The sixth and seventh
                ' values go to the second and third parameters (defaults "x" and "y").
                DiffEuler(temparray(0), "x", "y", temparray(1), temparray(2), "500", temparray(3), name_)
            ElseIf temparray.Length = 5 Then
                DiffEuler(temparray(0), "x", "y", temparray(1), temparray(2), temparray(4), temparray(3), name_)
            ElseIf temparray.Length = 6 Then
                DiffEuler(temparray(0), temparray(5), "y", temparray(1), temparray(2), temparray(4), temparray(3), name_)
            ElseIf temparray.Length = 7 Then
                DiffEuler(temparray(0), temparray(5), temparray(6), temparray(1), temparray(2), temparray(4), temparray(3), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "orddiff只接受4-7个参数"
            End If
        ElseIf comment = "orddiff2" Then
            If temparray.Length = 4 Then
                ' Mapped exactly as orddiff above, so changing only one of the two mappings would
                ' make the two commands read the same argument list differently.
                DiffRungeKutta(temparray(0), "x", "y", temparray(1), temparray(2), "500", temparray(3), name_)
            ElseIf temparray.Length = 5 Then
                DiffRungeKutta(temparray(0), "x", "y", temparray(1), temparray(2), temparray(4), temparray(3), name_)
            ElseIf temparray.Length = 6 Then
                DiffRungeKutta(temparray(0), temparray(5), "y", temparray(1), temparray(2), temparray(4), temparray(3), name_)
            ElseIf temparray.Length = 7 Then
                DiffRungeKutta(temparray(0), temparray(5), temparray(6), temparray(1), temparray(2), temparray(4), temparray(3), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "orddiff2只接受4-7个参数"
            End If
        ElseIf comment = "fit" Then
            If temparray.Length = 3 Then
                ' fit defaults the fifth and sixth parameters to "4" and "0", and a sixth user
                ' value fills the second parameter ("x" otherwise). fit2 puts its "x" default in
                ' the last parameter instead, so fit2(f,a,b,n,v) keeps the user order.
                Fit(temparray(0), "x", temparray(1), temparray(2), "4", "0", name_)
            ElseIf temparray.Length = 4 Then
                Fit(temparray(0), "x", temparray(1), temparray(2), temparray(3), "0", name_)
            ElseIf temparray.Length = 5 Then
                Fit(temparray(0), "x", temparray(1), temparray(2), temparray(3), temparray(4), name_)
            ElseIf temparray.Length = 6 Then
                Fit(temparray(0), temparray(5), temparray(1), temparray(2), temparray(3), temparray(4), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "fit只接受3-6个参数"
            End If
        ElseIf comment = "fit2" Then
            If temparray.Length = 3 Then
                Fit2(temparray(0), temparray(1), temparray(2), "4", "x", name_)
            ElseIf temparray.Length = 4 Then
                Fit2(temparray(0), temparray(1), temparray(2), temparray(3), "x", name_)
            ElseIf temparray.Length = 5 Then
                Fit2(temparray(0), temparray(1), temparray(2), temparray(3), temparray(4), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "fit2只接受3-5个参数"
            End If
        ElseIf comment = "find" Then
            If temparray.Length = 2 Then
                ' Two-value find compares using ">". With three values the middle one fills the
                ' operator slot, so find(a,op,b) calls FindMath(a,b,op,name_).
                FindMath(temparray(0), temparray(1), ">", name_)
            ElseIf temparray.Length = 3 Then
                FindMath(temparray(0), temparray(2), temparray(1), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "find只接受2-4个参数"
            End If
        ElseIf comment = "gausslag" Then
            If temparray.Length = 3 Then
                ' gausslag, gaussint2 and gaussleg accept an optional variable as the second
                ' value: three values use "x", and four shift the following values one place
                ' right. gaussint and gaussche add a fifth slot that defaults to "100" and "10"
                ' respectively.
                Gaussintlaguerre(temparray(0), "x", temparray(1), temparray(2), name_)
            ElseIf temparray.Length = 4 Then
                Gaussintlaguerre(temparray(0), temparray(1), temparray(2), temparray(3), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "gausslag只接受3-4个参数"
            End If
        ElseIf comment = "gaussint" Then
            If temparray.Length = 3 Then
                GaussInt(temparray(0), "x", temparray(1), temparray(2), "100", name_)
            ElseIf temparray.Length = 4 Then
                GaussInt(temparray(0), "x", temparray(1), temparray(2), temparray(3), name_)
            ElseIf temparray.Length = 5 Then
                GaussInt(temparray(0), temparray(1), temparray(2), temparray(3), temparray(4), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "gaussint只接受3-5个参数"
            End If
        ElseIf comment = "gaussint2" Then
            If temparray.Length = 3 Then
                Gaussint2(temparray(0), "x", temparray(1), temparray(2), name_)
            ElseIf temparray.Length = 4 Then
                Gaussint2(temparray(0), temparray(1), temparray(2), temparray(3), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "gaussint2只接受3-4个参数"
            End If
        ElseIf comment = "gaussche" Then
            If temparray.Length = 3 Then
                GaussChebyshev(temparray(0), "x", temparray(1), temparray(2), "10", name_)
            ElseIf temparray.Length = 4 Then
                GaussChebyshev(temparray(0), "x", temparray(1), temparray(2), temparray(3), name_)
            ElseIf temparray.Length = 5 Then
                GaussChebyshev(temparray(0), temparray(1), temparray(2), temparray(3), temparray(4), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "gaussche只接受3-5个参数"
            End If
        ElseIf comment = "gaussleg" Then
            If temparray.Length = 3 Then
                GaussLegender(temparray(0), "x", temparray(1), temparray(2), name_)
            ElseIf temparray.Length = 4 Then
                GaussLegender(temparray(0), temparray(1), temparray(2), temparray(3), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "gaussleg只接受3-4个参数"
            End If
        ElseIf comment = "givens" Then
            If temparray.Length = 1 Then
                ' With one value, givens passes it for both parameters; toeplitz does the same
                ' below.
                Givens(temparray(0), temparray(0), name_)
            ElseIf temparray.Length = 2 Then
                Givens(temparray(0), temparray(1), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "givens只接受1-2个参数"
            End If
        ElseIf comment = "hurwitz" Then
            If temparray.Length = 1 Then
                ' hurwitz, polyeig and the polyroots commands use "x" when no second value is
                ' given.
                Hurwitz(temparray(0), "x", name_)
            ElseIf temparray.Length = 2 Then
                Hurwitz(temparray(0), temparray(1), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "hurwitz只接受1-2个参数"
            End If
        ElseIf comment = "interpl" Then
            If temparray.Length = 3 Then
                LagrangeInterp(temparray(0), temparray(1), temparray(2), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "interpl只接受3个参数"
            End If
        ElseIf comment = "intxy" Then
            If temparray.Length = 5 Then
                ' intxy fills "x", "y" and "50" by default. The user's sixth value replaces "50",
                ' the seventh replaces "x", and the eighth replaces "y", so the variable names
                ' come last in the user's list.
                GaussIntxy(temparray(0), "x", temparray(1), temparray(2), "y", temparray(3), temparray(4), "50", name_)
            ElseIf temparray.Length = 6 Then
                GaussIntxy(temparray(0), "x", temparray(1), temparray(2), "y", temparray(3), temparray(4), temparray(5), name_)
            ElseIf temparray.Length = 7 Then
                GaussIntxy(temparray(0), temparray(6), temparray(1), temparray(2), "y", temparray(3), temparray(4), temparray(5), name_)
            ElseIf temparray.Length = 8 Then
                GaussIntxy(temparray(0), temparray(6), temparray(1), temparray(2), temparray(7), temparray(3), temparray(4), temparray(5), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "intxy2只接受5-8个参数"
            End If
        ElseIf comment = "intxyz" Then
            If temparray.Length = 7 Then
                ' intxyz works the same way: seven values fill "x", "y", "z" and "25". Values
                ' eight to eleven replace "25", "x", "y" and "z" in that order.
                Intxyz(temparray(0), "x", "y", "z", temparray(1), temparray(2), temparray(3), temparray(4), temparray(5), temparray(6), "25", name_)
            ElseIf temparray.Length = 8 Then
                Intxyz(temparray(0), "x", "y", "z", temparray(1), temparray(2), temparray(3), temparray(4), temparray(5), temparray(6), temparray(7), name_)
            ElseIf temparray.Length = 9 Then
                Intxyz(temparray(0), temparray(8), "y", "z", temparray(1), temparray(2), temparray(3), temparray(4), temparray(5), temparray(6), temparray(7), name_)
            ElseIf temparray.Length = 10 Then
                Intxyz(temparray(0), temparray(8), temparray(9), "z", temparray(1), temparray(2), temparray(3), temparray(4), temparray(5), temparray(6), temparray(7), name_)
            ElseIf temparray.Length = 11 Then
                Intxyz(temparray(0), temparray(8), temparray(9), temparray(10), temparray(1), temparray(2), temparray(3), temparray(4), temparray(5), temparray(6), temparray(7), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "intxyz只接受7-10个参数"
            End If
        ElseIf comment = "linprog" Then
            If temparray.Length = 3 Then
                ' In linprog the user's third value always goes to the fifth parameter. The fourth
                ' value goes to the fourth parameter, the fifth to the sixth (default "1"), and
                ' the sixth to the third.
                Linprog(temparray(0), temparray(1), "", "", temparray(2), "1", name_)
            ElseIf temparray.Length = 4 Then
                Linprog(temparray(0), temparray(1), "", temparray(3), temparray(2), "1", name_)
            ElseIf temparray.Length = 5 Then
                Linprog(temparray(0), temparray(1), "", temparray(3), temparray(2), temparray(4), name_)
            ElseIf temparray.Length = 6 Then
                Linprog(temparray(0), temparray(1), temparray(5), temparray(3), temparray(2), temparray(4), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "linprog只接受3-6个参数"
            End If
        ElseIf comment = "matlab" Then
            If temparray.Length = 1 Then
                ' matlab forwards only its value to MatlabONorOFF; name_ is not passed.
                MatlabONorOFF(temparray(0))
            Else
                RichTextBox_math1.Text += vbCrLf + "matlab命令只接受1个参数"
            End If
        ElseIf comment = "meshgrid" Then
            If temparray.Length = 1 Then
                Meshgrid(temparray(0), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "meshgrid只接受1个参数"
            End If
        ElseIf comment = "nordis" Then
            If temparray.Length = 1 Then
                ' nordis fills "0" and "1" into the second and third parameters when those values
                ' are missing.
                NormalDistribution(temparray(0), "0", "1", name_)
            ElseIf temparray.Length = 2 Then
                NormalDistribution(temparray(0), temparray(1), "1", name_)
            ElseIf temparray.Length = 3 Then
                NormalDistribution(temparray(0), temparray(1), temparray(2), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "nordis正态分布函数只接收1-3个参数"
            End If
        ElseIf comment = "polyeig" Then
            If temparray.Length = 1 Then
                ' With one value, polyeig passes "x" as the second parameter.
                Polyeig(temparray(0), "x", name_)
            ElseIf temparray.Length = 2 Then
                Polyeig(temparray(0), temparray(1), name_)
            End If
        ElseIf comment = "plot3" Then
            If temparray.Length = 3 Then
                ' plot3 and contour call the same Plot3, with "2" as the default fourth parameter.
                ' The flag is True for plot3 and False for contour, and neither command forwards
                ' name_.
                Plot3(temparray(0), temparray(1), temparray(2), "2", True)
            ElseIf temparray.Length = 4 Then
                Plot3(temparray(0), temparray(1), temparray(2), temparray(3), True)
            Else
                RichTextBox_math1.Text += vbCrLf + "plot3函数只接收3-4个参数"
            End If
        ElseIf comment = "mechmoi" Then
            If temparray.Length = 2 Then
                Momentofinertia(temparray(0), temparray(1), "", "", name_, 9)
            ElseIf temparray.Length = 4 Then
                Momentofinertia(temparray(0), temparray(1), temparray(2), temparray(3), name_, 9)
            Else
                RichTextBox_math1.Text += vbCrLf + "mechmoi函数只接收2、4个参数"
            End If
        ElseIf comment = "polyvalue" Then
            If temparray.Length = 2 Then
                ' polyvalue swaps its last two user values: polyvalue(p,v,x) calls
                ' PolyValue(p,x,v,name_). The two-value form puts "x" third.
                PolyValue(temparray(0), temparray(1), "x", name_)
            ElseIf temparray.Length = 3 Then
                PolyValue(temparray(0), temparray(2), temparray(1), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "polyvalue函数只接收2-3个参数"
            End If
        ElseIf comment = "contour" Then
            If temparray.Length = 3 Then
                Plot3(temparray(0), temparray(1), temparray(2), "2", False)
            ElseIf temparray.Length = 4 Then
                Plot3(temparray(0), temparray(1), temparray(2), temparray(3), False)
            Else
                RichTextBox_math1.Text += vbCrLf + "plot3函数只接收3-4个参数"
            End If
        ElseIf comment = "gaussher" Then
            If temparray.Length = 1 Then
                ' gaussher decides from the count, not the content, whether the second value is a
                ' variable or a limit. One value uses "x", "-inf" and "inf"; two values supply the
                ' variable; three supply the third and fourth parameters with "x"; four pass all
                ' values in order. The "-inf" and "inf" texts are left to the callee to interpret.
                GaussintHerimite(temparray(0), "x", "-inf", "inf", name_)
            ElseIf temparray.Length = 2 Then
                GaussintHerimite(temparray(0), temparray(1), "-inf", "inf", name_)
            ElseIf temparray.Length = 3 Then
                GaussintHerimite(temparray(0), "x", temparray(1), temparray(2), name_)
            ElseIf temparray.Length = 4 Then
                GaussintHerimite(temparray(0), temparray(1), temparray(2), temparray(3), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "gaussher只接受1-4个参数"
            End If
        ElseIf comment = "help" Then
            If temparray.Length = 1 Then
                ' help hands only its value to HelpCommand.
                HelpCommand(temparray(0))
            Else
                RichTextBox_math1.Text += vbCrLf + "help命令只接受1个参数"
            End If
        ElseIf comment = "int" Then
            If temparray.Length = 3 Then
                ' int fills "x" into the second parameter when given three values, the same as
                ' gausslag.
                Intes(temparray(0), "x", temparray(1), temparray(2), name_)
            ElseIf temparray.Length = 4 Then
                Intes(temparray(0), temparray(1), temparray(2), temparray(3), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "int积分函数只接受3-4个参数"
            End If
        ElseIf comment = "polyadd" Then '多项式加法
            If temparray.Length = 2 Then
                ' polyadd, polysub, polymul, polydiv, polymod and polyfactors all go to PolyRun,
                ' with modes 1 to 6, and need exactly two values.
                PolyRun(temparray(0), temparray(1), 1, name_)
            End If
        ElseIf comment = "polysub" Then '多项式减法
            If temparray.Length = 2 Then
                PolyRun(temparray(0), temparray(1), 2, name_)
            End If
        ElseIf comment = "polymul" Then '多项式乘法
            If temparray.Length = 2 Then
                PolyRun(temparray(0), temparray(1), 3, name_)
            End If
        ElseIf comment = "polydiv" Then '多项式除法
            If temparray.Length = 2 Then
                PolyRun(temparray(0), temparray(1), 4, name_)
            End If
        ElseIf comment = "polymod" Then '多项式取余
            If temparray.Length = 2 Then
                PolyRun(temparray(0), temparray(1), 5, name_)
            End If
        ElseIf comment = "polyfit" Then
            If temparray.Length = 2 Then  '多项式拟合
                ' polyfit defaults its third and fourth parameters to "2" and "0".
                PolyFit_Call(temparray(0), temparray(1), "2", "0", name_)
            ElseIf temparray.Length = 3 Then
                PolyFit_Call(temparray(0), temparray(1), temparray(2), "0", name_)
            ElseIf temparray.Length = 4 Then
                PolyFit_Call(temparray(0), temparray(1), temparray(2), temparray(3), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "polyfit函数只接受2-4个参数"
            End If
        ElseIf comment = "polyfactors" Then '多项式分解
            If temparray.Length = 2 Then
                PolyRun(temparray(0), temparray(1), 6, name_)
            End If
        ElseIf comment = "polysturm" Then '多项式的sturm序列
            If temparray.Length = 2 Then
                ' polysturm fills "x" into the second parameter when given two values; three
                ' values are passed in order.
                PolySturm_(temparray(0), "x", temparray(1), name_)
            ElseIf temparray.Length = 3 Then
                PolySturm_(temparray(0), temparray(1), temparray(2), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "polysturm函数接受2-3个参数"
            End If
        ElseIf comment = "polycreate" Then '创建多项式
            If temparray.Length = 2 Then
                ' With one value, polycreate passes "4" as its second parameter.
                PolyCreate(temparray(0), temparray(1), name_)
            ElseIf temparray.Length = 1 Then
                PolyCreate(temparray(0), "4", name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "polycreate函数接受1-2个参数"
            End If
        ElseIf comment = "polyroots" Then '多项式的根
            If temparray.Length = 1 Then
                ' polyroots and polyroots2 share PolyRoots; the Boolean is False for polyroots and
                ' True for polyroots2.
                PolyRoots(temparray(0), "x", False, name_)
            ElseIf temparray.Length = 2 Then
                PolyRoots(temparray(0), temparray(1), False, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "polyroots函数只接受1-2个参数"
            End If
        ElseIf comment = "polyroots2" Then '求多项式的根(符号)
            If temparray.Length = 1 Then
                PolyRoots(temparray(0), "x", True, name_)
            ElseIf temparray.Length = 2 Then
                PolyRoots(temparray(0), temparray(1), True, name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "polyroots2函数只接受1-2个参数"
            End If
        ElseIf comment = "polymatrix" Then '将多项式化为矩阵
            If temparray.Length = 1 Then
                ' PolySymToMatrix reports success as a Boolean, and on False this branch prints a
                ' message naming the first value.
                If Not PolySymToMatrix(temparray(0), "x", name_) Then RichTextBox_math1.Text += vbCrLf + "非多项式句柄:" + temparray(0)
            ElseIf temparray.Length = 2 Then
                If Not PolySymToMatrix(temparray(0), temparray(1), name_) Then RichTextBox_math1.Text += vbCrLf + "非多项式句柄:" + temparray(0)
            End If
        ElseIf comment = "searchxy" Then '多元函数矩阵中数值的查找
            If temparray.Length = 10 Then
                ' searchxy accepts 10, 8 or 6 values. Eight values leave the last two parameters
                ' empty. Six values also insert "x" and "y" as parameters three and four, which
                ' shifts the user's third to sixth values into parameters five to eight.
                Searchxy(temparray(0), temparray(1), temparray(2), temparray(3), temparray(4), temparray(5), temparray(6), temparray(7), temparray(8), temparray(9), name_)
            ElseIf temparray.Length = 8 Then
                Searchxy(temparray(0), temparray(1), temparray(2), temparray(3), temparray(4), temparray(5), temparray(6), temparray(7), "", "", name_)
            ElseIf temparray.Length = 6 Then
                Searchxy(temparray(0), temparray(1), "x", "y", temparray(2), temparray(3), temparray(4), temparray(5), "", "", name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "searchxy只接受6、8、10个参数"
            End If
        ElseIf comment = "symtomatrix" Then '符号式化为矩阵式
            ' symtomatrix is the only branch that ignores temparray and passes the untouched
            ' context. Commas inside its argument and e or pi tokens therefore arrive as typed,
            ' and no count check is made.
            SymToMatrix(context, name_)
        ElseIf comment = "simpson" Then '离散数据求积分 
            If temparray.Length = 3 Then
                ' simpson fills "x" and "500" by default; with four values the second one is
                ' passed as given.
                Simpson(temparray(0), "x", temparray(1), temparray(2), "500", name_)
            ElseIf temparray.Length = 4 Then
                Simpson(temparray(0), temparray(1), temparray(2), temparray(3), "500", name_)
            ElseIf temparray.Length = 5 Then
                Simpson(temparray(0), temparray(1), temparray(2), temparray(3), temparray(4), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "simpson只接受3-5个参数"
            End If
        ElseIf comment = "roots" Then '非线性方程组求解
            ' roots needs at least three values and passes the whole array to NonLineSolve.
            If temparray.Length < 3 Then
                RichTextBox_math1.Text += vbCrLf + "roots接收的参数个数必须不小于3个"
            Else
                NonLineSolve(temparray, name_)
            End If
        ElseIf comment = "sinint" Then '正弦积分
            If temparray.Length = 1 Then
                ' With one value, sinint and cosint put "0" first, so the single value becomes the
                ' second parameter. expint instead keeps its single value first and passes Nothing
                ' second. The modes are 1, 2 and 3.
                SinIntOrCosInt("0", temparray(0), name_, 1)
            ElseIf temparray.Length = 2 Then
                SinIntOrCosInt(temparray(0), temparray(1), name_, 1)
            Else
                RichTextBox_math1.Text += vbCrLf + "SinInt只接受1-2个参数"
            End If
        ElseIf comment = "studis" Then '分布函数Studis
            If temparray.Length = 2 Then
                GammaOrErf(temparray(0), temparray(1), name_, 3)
            Else
                RichTextBox_math1.Text += vbCrLf + "Studis只接受2个参数"
            End If
        ElseIf comment = "x2dis" Then '卡方分布函数 
            If temparray.Length = 2 Then
                GammaOrErf(temparray(0), temparray(1), name_, 4)
            Else
                RichTextBox_math1.Text += vbCrLf + "x2dis只接受2个参数"
            End If
        ElseIf comment = "cosint" Then '余弦积分
            If temparray.Length = 1 Then
                SinIntOrCosInt("0", temparray(0), name_, 2)
            ElseIf temparray.Length = 2 Then
                SinIntOrCosInt(temparray(0), temparray(1), name_, 2)
            Else
                RichTextBox_math1.Text += vbCrLf + "CosInt只接受1-2个参数"
            End If
        ElseIf comment = "expint" Then '指数积分
            If temparray.Length = 1 Then
                SinIntOrCosInt(temparray(0), Nothing, name_, 3)
            ElseIf temparray.Length = 2 Then
                SinIntOrCosInt(temparray(0), temparray(1), name_, 3)
            Else
                RichTextBox_math1.Text += vbCrLf + "expInt只接受1-2个参数"
            End If
        ElseIf comment = "schur" Then
            If temparray.Length = 1 Then
                ' schur defaults its second and third parameters to "500" and "10".
                Schur(temparray(0), "500", "10", name_)
            ElseIf temparray.Length = 2 Then
                Schur(temparray(0), temparray(1), "10", name_)
            ElseIf temparray.Length = 3 Then
                Schur(temparray(0), temparray(1), temparray(2), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "Schur函数只接受1-3个参数"
            End If
        ElseIf comment = "symvalue" Then '以"x,4"替代符号中的x
            ' With more than two values, the text after the first comma is cut from context and
            ' passed as one string. Later commas survive inside that string, and the e and pi
            ' substitution is not applied to it.
            If temparray.Length > 2 Then
                ' IndexOf is zero-based, so ii_ is the one-based position of the first comma, and
                ' Mid then starts just after it. Example: for "x^2+y,x,3" IndexOf gives 5 and ii_
                ' is 6, so Mid(context,7,3) returns "x,3".
                Dim ii_ As Integer = context.IndexOf(",") + 1
                context = Mid(context, ii_ + 1, context.Length - ii_)
                SymReplaceValue(temparray(0), context, name_)
            ElseIf temparray.Length = 2 Then
                ' With two values, the branch prepends "x," so that symvalue(f,3) passes "x,3",
                ' the same shape as the long form's tail.
                SymReplaceValue(temparray(0), "x," + temparray(1), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "symvalue接收的参数个数必须大于1"
            End If
        ElseIf comment = "sparse" Then '稀疏矩阵数据存储方式
            If temparray.Length = 1 Then
                ' sparse accepts 1, 3, 4 or 5 values and pads the missing ones with ""; two values
                ' are rejected.
                SparseCreate(temparray(0), "", "", "", "", name_)
            ElseIf temparray.Length = 3 Then
                SparseCreate(temparray(0), temparray(1), temparray(2), "", "", name_)
            ElseIf temparray.Length = 4 Then
                SparseCreate(temparray(0), temparray(1), temparray(2), temparray(3), "", name_)
            ElseIf temparray.Length = 5 Then
                SparseCreate(temparray(0), temparray(1), temparray(2), temparray(3), temparray(4), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "ssparse接收的参数个数必须为1、3、4、5"
            End If
        ElseIf comment = "spline" Then '三次样条插值
            If temparray.Length = 5 Then
                ' spline requires exactly five values, passed in order.
                Spline3(temparray(0), temparray(1), temparray(2), temparray(3), temparray(4), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "spline接收的参数个数必须为5"
            End If
        ElseIf comment = "spsolve" Then
            If temparray.Length = 4 Then
                ' spsolve and sprank share SparseMatrixSolve_Or_Rank, with mode 0 and mode 1.
                ' sprank fills "10" into the fourth parameter when it is given only three values.
                SparseMatrixSolve_Or_Rank(temparray(0), temparray(1), temparray(2), temparray(3), name_, 0)
            Else
                RichTextBox_math1.Text += vbCrLf + "spsolve接收的参数个数必须为4"
            End If
        ElseIf comment = "spvarbandw" Then
            If temparray.Length = 3 Then
                ' spvarbandw passes exactly three values in order.
                SparseSolve_variable_bandwidth(temparray(0), temparray(1), temparray(2), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "spsolve2接收的参数个数必须为3"
            End If
        ElseIf comment = "sprank" Then '稀疏矩阵的秩
            If temparray.Length = 3 Then
                SparseMatrixSolve_Or_Rank(temparray(0), temparray(1), temparray(2), "10", name_, 1)
            ElseIf temparray.Length = 4 Then
                SparseMatrixSolve_Or_Rank(temparray(0), temparray(1), temparray(2), temparray(3), name_, 1)
            Else
                RichTextBox_math1.Text += vbCrLf + "sprank接收的参数个数必须为3-4个参数"
            End If
        ElseIf comment = "simple" Then '符号表达式的化简
            If temparray.Length = 1 Then
                ' simple passes its single value to Simple.
                Simple(temparray(0), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "simple只接收一个参数."
            End If
        ElseIf comment = "replace" Then '符号式的更换(由符号式表达)
            ' replace extracts the tail of context the same way symvalue does, but calls
            ' SymReplaceSym. Its two-value form calls SymReplaceValue with "x," prefixed, exactly
            ' as symvalue does.
            If temparray.Length > 2 Then
                Dim ii_ As Integer = context.IndexOf(",") + 1
                context = Mid(context, ii_ + 1, context.Length - ii_)
                SymReplaceSym(temparray(0), context, name_)
            ElseIf temparray.Length = 2 Then
                SymReplaceValue(temparray(0), "x," + temparray(1), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "replace接收的参数个数必须大于1"
            End If
        ElseIf comment = "taylor" Then '泰勒展式
            If temparray.Length = 1 Then
                ' taylor defaults to "x", "0" and "5". A fourth value fills the second parameter,
                ' so the variable is written last.
                Taylor(temparray(0), "x", "0", "5", name_)
            ElseIf temparray.Length = 2 Then
                Taylor(temparray(0), "x", temparray(1), "5", name_)
            ElseIf temparray.Length = 3 Then
                Taylor(temparray(0), "x", temparray(1), temparray(2), name_)
            ElseIf temparray.Length = 4 Then
                Taylor(temparray(0), temparray(3), temparray(1), temparray(2), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "taylor只接受1-4个参数"
            End If
        ElseIf comment = "toeplitz" Then '生成Toeplitz矩阵
            If temparray.Length = 1 Then
                Toeplitz(temparray(0), temparray(0), name_)
            ElseIf temparray.Length = 2 Then
                Toeplitz(temparray(0), temparray(1), name_)
            Else
                RichTextBox_math1.Text += vbCrLf + "Toeplitz只接受2-5个参数"
            End If
        ElseIf Not GetArryData(comment, context, name_) Then
            '获取数据(LoadData命令)
            If Not MathCalculate(comment, context, name_) Then
                '如果以上都不是,则加载数据文件内的命令
                name_ = Application.ExecutablePath     '获取应用程序路径
                ' Builds the path <executable directory>\Calculator_Data\矩阵运算\<comment>.sk. name_ can be
                ' reused as scratch because nothing after this passes it on.
                name_ = My.Computer.FileSystem.GetFileInfo(name_).DirectoryName + "\" + "Calculator_Data\矩阵运算\" + comment + ".sk"
                ' This point is reached only when GetArryData and MathCalculate both return False.
                ' A file named after the command word is taken to mean the command exists, so the
                ' message blames the arguments and points to help; without such a file, the word
                ' is reported as an unknown command or variable.
                If My.Computer.FileSystem.FileExists(name_) Then
                    RichTextBox_math1.Text += vbCrLf + comment + ":命令参数有误.请使用help(" + comment + ")进行详细查询其用法"
                Else
                    RichTextBox_math1.Text += vbCrLf + "错误的命令或错误的变量:" + comment
                End If
            End If
        End If

        ' Assigning Text rebuilds the box contents, so moving SelectionStart to TextLength puts
        ' the caret after the last appended line. This runs on every path, including successful
        ' calls.
        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
    End Sub
End Class
