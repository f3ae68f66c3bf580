' Computes numerical integrals, roots and element-wise math results. The integrals and roots are
' found by writing Visual Basic source text around a user expression and running it through
' RunCode. The generated Main usually starts by evaluating the expression at two arbitrary points:
' equal values are treated as a constant function and handled by a shortcut. An empty string back
' from RunCode means failure, which ends in an error message or False. Any other string is passed
' with a result name to RunComment3. The three Gauss routines first replace a stored symbol name
' with its expression text; the other generators use f as given.
Imports System.Math
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Integrates f over the whole real line with weight exp(-x^2) removed. The bounds must be
    ''' exactly the texts "-inf" and "inf", in either order; anything else prints an error and
    ''' stops.
    ''' </summary>
    Private Sub GaussintHerimite(ByVal f As String, ByVal x As String, ByVal inf As String, ByVal inf1 As String, ByVal name_ As String)
        Dim sc1 As String
        Dim index_ As Integer
        ' If f names a stored symbolic expression, its text from row 1 of SymsMath replaces the
        ' name, so the generated code contains the formula and not the symbol.
        index_ = GetSymIndex(f)
        If index_ > -1 Then
            f = SymsMath(1, index_)
        End If
        ' index_ is reused as a direction flag: 1 means from inf to -inf, so the result is negated
        ' at the end; 0 means from -inf to inf.
        If inf = "inf" Then
            index_ = 1
        ElseIf inf = "-inf" Then
            index_ = 0
        Else
            RichTextBox_math1.Text += vbCrLf + "错误的参数:" & inf
            Exit Sub
        End If
        If index_ = 1 Then
            If inf1 <> "-inf" Then
                RichTextBox_math1.Text += vbCrLf + "错误的参数:" & inf1
                Exit Sub
            End If
        Else
            If inf1 <> "inf" Then
                RichTextBox_math1.Text += vbCrLf + "错误的参数:" & inf1
                Exit Sub
            End If
        End If
        sc1 = "public function Main() as string"
        sc1 += vbCrLf & "dim " & x & " as double"
        sc1 += vbCrLf & "dim ret_ as double=0"
        sc1 += vbCrLf & "dim temp_ as double"
        ' Probe: equal values at two arbitrary points count as a constant. A zero constant returns
        ' "0"; any other constant returns an empty string, which is reported as an error below
        ' because its integral over the whole line has no finite value.
        sc1 += vbCrLf & x & "=12.36478623"
        sc1 += vbCrLf & "ret_=" & f
        sc1 += vbCrLf & x & "=7.136953214"
        sc1 += vbCrLf & "temp_=" & f
        sc1 += vbCrLf & "if ret_=temp_ then"
        sc1 += vbCrLf & "if ret_=0"
        sc1 += vbCrLf & "return Cstr(0)"
        sc1 += vbCrLf & "else"
        sc1 += vbCrLf & "return """""
        sc1 += vbCrLf & "end if"
        sc1 += vbCrLf & "end if"
        ' ret_ still holds the probe value and must be cleared before summing.
        sc1 += vbCrLf & "ret_=0"
        sc1 += vbCrLf & x & "=2.9306374203"
        ' f is rewritten only after the probe lines, so the probe uses the plain expression.
        ' Multiplying by exp(x*x) cancels the weight exp(-x^2) that the node weights assume, so
        ' the sum approximates the integral of f itself.
        f = "(" & f & ")*exp(" & x & "*" & x & ")"
        ' Eight nodes in four +/- pairs, each pair sharing one weight; both members are evaluated
        ' because f need not be even.
        sc1 += vbCrLf & "temp_=" & f
        sc1 += vbCrLf & "ret_=ret_+temp_*0.0001996040722"
        sc1 += vbCrLf & x & "=-2.9306374203"
        sc1 += vbCrLf & "temp_=" & f
        sc1 += vbCrLf & "ret_=ret_+temp_*0.0001996040722"
        sc1 += vbCrLf & x & "=1.9816567567"
        sc1 += vbCrLf & "temp_=" & f
        sc1 += vbCrLf & "ret_=ret_+temp_*0.0170779301"
        sc1 += vbCrLf & x & "=-1.9816567567"
        sc1 += vbCrLf & "temp_=" & f
        sc1 += vbCrLf & "ret_=ret_+temp_*0.0170779301"
        sc1 += vbCrLf & x & "=1.1571937124"
        sc1 += vbCrLf & "temp_=" & f
        sc1 += vbCrLf & "ret_=ret_+temp_*0.2078023258"
        sc1 += vbCrLf & x & "=-1.1571937124"
        sc1 += vbCrLf & "temp_=" & f
        sc1 += vbCrLf & "ret_=ret_+temp_*0.2078023258"
        sc1 += vbCrLf & x & "=0.3811869902"
        sc1 += vbCrLf & "temp_=" & f
        sc1 += vbCrLf & "ret_=ret_+temp_*0.6611470126"
        sc1 += vbCrLf & x & "=-0.3811869902"
        sc1 += vbCrLf & "temp_=" & f
        sc1 += vbCrLf & "ret_=ret_+temp_*0.6611470126"
        sc1 += vbCrLf & "return ret_.tostring"
        sc1 += vbCrLf & "end function"
        sc1 = RunCode(sc1)
        If sc1 = "" Then
            RichTextBox_math1.Text += vbCrLf & "请检查积分表达式是否正确"
        Else
            ' Reversed bounds flip the sign on the text itself: "1.25" becomes "-1.25" and "-0.5"
            ' becomes "0.5".
            If index_ = 1 Then
                If sc1.StartsWith("-") Then
                    sc1 = Mid(sc1, 2, sc1.Length - 1)
                Else
                    sc1 = "-" & sc1
                End If
            End If
            RunComment3(sc1, name_)
        End If
    End Sub
    ''' <summary>
    ''' Gauss-Chebyshev rule with n nodes on [a,b]. n is the last argument as text, rounded to a whole
    ''' number; a value below 1 is raised to 1.
    ''' </summary>
    Private Sub GaussChebyshev(ByVal f As String, ByVal x As String, ByVal a As String, ByVal b As String, ByVal n1 As String, ByVal name_ As String)
        Dim sc1 As String
        Dim index_, n As Integer
        Try
            ' CInt rounds half to even, so "2.5" gives 2 and "3.6" gives 4; text that is not a
            ' number throws and ends the call with a message.
            n = CInt(n1)
            If n < 1 Then
                n = 1
            End If
        Catch ex As Exception
            RichTextBox_math1.Text += vbCrLf & "函数最后一个参数必须为数字"
            Exit Sub
        End Try
        index_ = GetSymIndex(f)
        If index_ > -1 Then
            f = SymsMath(1, index_)
        End If
        sc1 = "public function Main() as string"
        sc1 += vbCrLf & "dim " & x & " as double"
        sc1 += vbCrLf & "dim A_ as double"
        sc1 += vbCrLf & "dim ret_ as double=0"
        sc1 += vbCrLf & "dim temp_ as double"
        ' A constant function c skips the loop and returns c*(b-a) exactly.
        sc1 += vbCrLf & x & "=12.3654987"
        sc1 += vbCrLf & "A_=" & f
        sc1 += vbCrLf & x & "=1.654329872"
        sc1 += vbCrLf & "temp_=" & f
        sc1 += vbCrLf & "if A_=temp_ then"
        sc1 += vbCrLf & "ret_=temp_*(" & b & "-" & a & ")"
        sc1 += vbCrLf & "Return Cstr(ret_)"
        sc1 += vbCrLf & "End If"
        ' A_ = pi/n is the equal weight shared by every node, and temp_ = pi/(2n). For n=2:
        ' A_=pi/2, temp_=pi/4, and the nodes are cos(pi/4)≈0.7071 and cos(3pi/4)≈-0.7071.
        sc1 += vbCrLf & "A_=pi/" & n
        sc1 += vbCrLf & "temp_=A_/2"
        ' The generated loop runs from 0 to n-1 inclusive, giving exactly n nodes.
        n -= 1
        n1 = n.ToString
        ' Maps a node in [-1,1] to (a+b)/2 + x(b-a)/2 in [a,b]. The whole-word match leaves longer
        ' names containing x untouched. a and b are pasted as text, so they may be expressions;
        ' the added parentheses keep their precedence.
        f = RegReplace(f, "\b" & x & "\b", "((" & a & "+" & b & ")/2+" & x & "*(" & b & "-" & a & ")/2)")
        ' This is appended after the substitution so that this x stays the node variable.
        ' sqrt(1-x^2) cancels the Chebyshev weight 1/sqrt(1-x^2), so it multiplies the whole of f.
        f = "(" & f & ")*sqrt(1-" & x & "*" & x & ")"
        sc1 += vbCrLf & "dim i_ as integer"
        sc1 += vbCrLf & "for i_=0 To " & n1
        sc1 += vbCrLf & x & "=cos((2*i_+1)*temp_)"
        sc1 += vbCrLf & "ret_=ret_+" & f
        sc1 += vbCrLf & "Next"
        ' Scales the sum by the node weight A_ and by (b-a)/2, the length factor of the [-1,1] to
        ' [a,b] mapping.
        sc1 += vbCrLf & "ret_*=A_*(" & b & "-" & a & ")/2"
        sc1 += vbCrLf & "Return ret_.ToString" & vbCrLf & "End Function"
        sc1 = RunCode(sc1)
        If sc1 = "" Then
            RichTextBox_math1.Text += vbCrLf & "请检查积分表达式是否正确"
        Else
            RunComment3(sc1, name_)
        End If
    End Sub
    Private Sub GaussLegender(ByVal f As String, ByVal x As String, ByVal a As String, ByVal b As String, ByVal name_ As String)
        Dim sc1, efunc As String
        Dim index_ As Integer
        index_ = GetSymIndex(f)
        If index_ > -1 Then
            f = SymsMath(1, index_)
        End If
        ' efunc keeps the unmapped expression for the constant probe; the mapped f is written in
        ' terms of the [-1,1] node.
        efunc = f
        ' Same mapping as the Chebyshev rule, written as (a+b+x(b-a))/2.
        f = RegReplace(f, "\b" & x & "\b", "((" & a & "+" & b & "+" & x & "*(" & b & "-" & a & "))/2)")
        sc1 = "public function Main() as string"
        sc1 += vbCrLf & "dim " & x & " as double"
        sc1 += vbCrLf & "dim ret_ as double"
        sc1 += vbCrLf & "dim ret2_ as double"
        sc1 += vbCrLf & x & "=12.45378625"
        sc1 += vbCrLf & "ret2_=" & efunc
        sc1 += vbCrLf & x & "=3.746821354"
        sc1 += vbCrLf & "ret_=" & efunc
        ' For a constant function, ret_ already holds the constant, so multiplying by (b-a) gives
        ' the exact result.
        sc1 += vbCrLf & "if ret_=ret2_ then"
        sc1 += vbCrLf & "ret_*=(" & b & "-" & a & ")"
        sc1 += vbCrLf & "Return Cstr(ret_)"
        sc1 += vbCrLf & "end if"
        ' ret_ still holds a probe value and must be zeroed before accumulating.
        sc1 += vbCrLf & "ret_=0"
        ' Ten nodes in five +/- pairs whose weights sum to about 2. Example: f=x on [0,2] maps to
        ' 1+x; the paired nodes cancel the x term, the weights give about 2, and (2-0)/2 scales
        ' this to 2, the exact integral.
        sc1 += vbCrLf & x & "=0.973906528517167"
        sc1 += vbCrLf & "ret2_=" & f
        sc1 += vbCrLf & "ret2_*=0.0666713443087"
        sc1 += vbCrLf & "ret_+=ret2_"
        sc1 += vbCrLf & x & "=0.865063366688989"
        sc1 += vbCrLf & "ret2_=" & f
        sc1 += vbCrLf & "ret2_*=0.149451349150576"
        sc1 += vbCrLf & "ret_+=ret2_"
        sc1 += vbCrLf & x & "=0.679409568299024"
        sc1 += vbCrLf & "ret2_=" & f
        sc1 += vbCrLf & "ret2_*=0.219086362515982"
        sc1 += vbCrLf & "ret_+=ret2_"
        sc1 += vbCrLf & x & "=0.433395394129247"
        sc1 += vbCrLf & "ret2_=" & f
        sc1 += vbCrLf & "ret2_*=0.269266719309996"
        sc1 += vbCrLf & "ret_+=ret2_"
        sc1 += vbCrLf & x & "=0.148874338981631"
        sc1 += vbCrLf & "ret2_=" & f
        sc1 += vbCrLf & "ret2_*=0.295524224714753"
        sc1 += vbCrLf & "ret_+=ret2_"
        sc1 += vbCrLf & x & "=-0.973906528517167"
        sc1 += vbCrLf & "ret2_=" & f
        sc1 += vbCrLf & "ret2_*=0.0666713443087"
        sc1 += vbCrLf & "ret_+=ret2_"
        sc1 += vbCrLf & x & "=-0.865063366688989"
        sc1 += vbCrLf & "ret2_=" & f
        sc1 += vbCrLf & "ret2_*=0.149451349150576"
        sc1 += vbCrLf & "ret_+=ret2_"
        sc1 += vbCrLf & x & "=-0.679409568299024"
        sc1 += vbCrLf & "ret2_=" & f
        sc1 += vbCrLf & "ret2_*=0.219086362515982"
        sc1 += vbCrLf & "ret_+=ret2_"
        sc1 += vbCrLf & x & "=-0.433395394129247"
        sc1 += vbCrLf & "ret2_=" & f
        sc1 += vbCrLf & "ret2_*=0.269266719309996"
        sc1 += vbCrLf & "ret_+=ret2_"
        sc1 += vbCrLf & x & "=-0.148874338981631"
        sc1 += vbCrLf & "ret2_=" & f
        sc1 += vbCrLf & "ret2_*=0.295524224714753"
        sc1 += vbCrLf & "ret_+=ret2_"
        ' Multiplies by (b-a)/2, the length factor of the mapping.
        sc1 += vbCrLf & "ret_*=(" & b & "-" & a & ")/2"
        sc1 += vbCrLf & "Return ret_.ToString" & vbCrLf & "End Function"
        sc1 = RunCode(sc1)
        If sc1 = "" Then
            RichTextBox_math1.Text += vbCrLf & "请检查积分表达式是否正确"
        Else
            RunComment3(sc1, name_)
        End If
    End Sub
    ''' <summary>
    ''' Composite rule over n equal subintervals of [a,b]; returns False when the generated code
    ''' yields an empty string, otherwise stores the result under retname.
    ''' </summary>
    Private Function Cortez(ByVal f As String, ByVal x As String, ByVal a As String, ByVal b As String, ByVal n As String, ByVal retname As String) As Boolean
        Dim sc1 As String
        sc1 = "Public Function Main() As String" + vbCrLf
        sc1 += "Dim " + x + " As Double" + vbCrLf
        sc1 += "dim ret_ as double=0" + vbCrLf
        ' n is pasted into an integer declaration, so it must be text that Visual Basic accepts as
        ' an integer; a and b may be any double expressions.
        sc1 += "dim n_ as integer=" + n + vbCrLf
        sc1 += "dim h8_ as double" + vbCrLf
        sc1 += "dim a_ as double=" + a + vbCrLf
        sc1 += "dim t_ as double=0" + vbCrLf
        sc1 += "dim temp_ as double" + vbCrLf
        sc1 += "dim h_ as double=" + b + "-" + a + vbCrLf
        ' Probe: a constant function returns temp_*(b-a) directly.
        sc1 += vbCrLf + x + "=12.34578962314"
        sc1 += vbCrLf + "temp_=" + f
        sc1 += vbCrLf + x + "=3.12345895321"
        sc1 += vbCrLf + "h8_=" + f
        sc1 += vbCrLf + "if h8_=temp_ then"
        sc1 += vbCrLf + "ret_=temp_*(" + b + "-" + a + ")"
        sc1 += vbCrLf + "return Cstr(ret_)"
        sc1 += vbCrLf + "end if" + vbCrLf
        ' From here h_ is the width of one subinterval.
        sc1 += "h_/=n_" + vbCrLf
        ' t_ is 0 here, so 1/t_ is Double positive infinity; any sample equal to it is stored as 0
        ' in the loop.
        sc1 += "t_=1/t_" + vbCrLf
        sc1 += "h8_=h_/8" + vbCrLf
        sc1 += "dim i_ as integer=1" + vbCrLf
        sc1 += "dim j_ as integer" + vbCrLf
        sc1 += "dim c1_ as double" + vbCrLf
        sc1 += "dim c2_ as double" + vbCrLf
        sc1 += "dim f_(8) as double" + vbCrLf
        ' Each pass samples nine equally spaced points at step h_/8 across [a_, a_+h_], then moves
        ' a_ to the next subinterval.
        sc1 += "while i_<=n_" + vbCrLf
        sc1 += "for j_=0 to 8" + vbCrLf
        sc1 += x + "=a_+j_*h8_" + vbCrLf
        sc1 += "temp_=" + f + vbCrLf
        sc1 += "if(temp_=t_) then" + vbCrLf
        sc1 += "f_(j_)=0" + vbCrLf
        sc1 += "else" + vbCrLf
        sc1 += "f_(j_)=temp_" + vbCrLf
        sc1 += "end if" + vbCrLf
        sc1 += "next" + vbCrLf
        ' c1 applies Boole's rule with four panels, using only the even samples. c2 applies it
        ' with eight panels, where the middle coefficient 14 comes from two adjoining halves.
        sc1 += "c1_=7*f_(0)+32*f_(2)+12*f_(4)+32*f_(6)+7*f_(8)" + vbCrLf
        sc1 += "c1_*=h_" + vbCrLf
        sc1 += "c2_=7*f_(0)+32*f_(1)+12*f_(2)+32*f_(3)+14*f_(4)+32*f_(5)+12*f_(6)+32*f_(7)+7*f_(8)" + vbCrLf
        ' Coarse = h/90*S1 and fine = h/180*S2. The extrapolation (64*fine - coarse)/63 equals
        ' (32*h*S2 - h*S1)/(90*63), so the common divisor is applied once after the loop.
        sc1 += "c2_=c2_*h_*32" + vbCrLf
        sc1 += "ret_=ret_+c2_-c1_" + vbCrLf
        sc1 += "a_+=h_" + vbCrLf
        sc1 += "i_+=1" + vbCrLf
        sc1 += "end while" + vbCrLf
        sc1 += "ret_=ret_/(90*63)" + vbCrLf
        sc1 += "Return ret_.ToString" + vbCrLf + "End Function"
        sc1 = RunCode(sc1)
        If sc1 = "" Then Return False
        RunComment3(sc1, retname)
        Return True
    End Function
    ''' <summary>
    ''' Runs the generated solver and stores its text result under retname; returns False when the
    ''' run produced an empty string.
    ''' </summary>
    Private Function Aitken(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal ero As String, ByVal n As String, ByVal retname As String) As Boolean
        Dim sc1 As String
        sc1 = Aitken_Call(f, x, x0, ero, n)
        If sc1 = "" Then Return False
        RunComment3(sc1, retname)
        Return True
    End Function
    ''' <summary>
    ''' Returns "estimate residual" separated by a space, or an empty string on failure or for a
    ''' nonzero constant f.
    ''' </summary>
    Private Function Aitken_Call(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal ero As String, ByVal n As String) As String
        Dim sc1 As String
        sc1 = "Public Function Main() As String" + vbCrLf
        sc1 += "Dim " + x + " As Double" + vbCrLf
        sc1 += "Dim n_ As integer=" + n + vbCrLf
        sc1 += "Dim x1_ As Double" + vbCrLf
        sc1 += "Dim x2_ As Double" + vbCrLf
        sc1 += "Dim temp_ As Double" + vbCrLf
        sc1 += "Dim tempx_ As Double" + vbCrLf
        sc1 += "Dim tempy_ As Double" + vbCrLf
        sc1 += "Dim x0_ As Double=" + x0 + vbCrLf
        sc1 += "Dim erro_ As Double=abs(" + ero + ")" + vbCrLf
        ' Probe: a zero constant returns "0"; any other constant returns an empty string, since it
        ' has no root.
        sc1 += x + "=10.23779" + vbCrLf
        sc1 += "temp_=" + f + vbCrLf
        sc1 += x + "=3.542791" + vbCrLf
        sc1 += "x1_=" + f + vbCrLf
        sc1 += "if temp_=x1_ then" + vbCrLf
        sc1 += "if temp_=0 then" + vbCrLf
        sc1 += "return Cstr(0)" + vbCrLf
        sc1 += "else" + vbCrLf
        sc1 += "return """"" + vbCrLf
        sc1 += "end If" + vbCrLf
        sc1 += "end If" + vbCrLf
        ' Iterates g(x)=f(x)+x, whose fixed point is a root of f. The term is appended after the
        ' probe so that the probe uses f alone.
        f += "+" + x
        sc1 += x + "=x0_" + vbCrLf
        sc1 += "x1_=" + f + vbCrLf
        sc1 += x + "=x1_" + vbCrLf
        sc1 += "x2_=" + f + vbCrLf
        ' Aitken's delta-squared extrapolation from x0, x1=g(x0), x2=g(x1). Example: f=2-x*x with
        ' x0=1 gives x1=2 and x2=0, so x2 = 0 - 4/(0-4+1) ≈ 1.3333, a step of 0.3333.
        sc1 += "x2_=x2_-(x2_-x1_)*(x2_-x1_)/(x2_-2*x1_+x0_)" + vbCrLf
        ' tempx_ and tempy_ hold the candidate with the smallest step seen so far.
        sc1 += "tempx_=x2_" + vbCrLf
        sc1 += "temp_=abs(x2_-x0_)" + vbCrLf
        sc1 += "tempy_=temp_" + vbCrLf
        ' n_ is decremented before each extra pass, so at most n passes follow the first step. The
        ' returned x is the one with the smallest step, not necessarily the last one.
        sc1 += "while temp_>erro_" + vbCrLf
        sc1 += "n_-=1" + vbCrLf
        sc1 += "if n_<0 then" + vbCrLf
        sc1 += "Exit While" + vbCrLf
        sc1 += "End if" + vbCrLf
        sc1 += "x0_=x2_" + vbCrLf
        sc1 += x + "=x0_" + vbCrLf
        sc1 += "x1_=" + f + vbCrLf
        sc1 += x + "=x1_" + vbCrLf
        sc1 += "x2_=" + f + vbCrLf
        sc1 += "x2_=x2_-(x2_-x1_)*(x2_-x1_)/(x2_-2*x1_+x0_)" + vbCrLf
        sc1 += "temp_=abs(x2_-x0_)" + vbCrLf
        sc1 += "if temp_<tempy_ then" + vbCrLf
        sc1 += "tempy_=temp_" + vbCrLf
        sc1 += "tempx_=x2_" + vbCrLf
        sc1 += "end if" + vbCrLf
        sc1 += "end while" + vbCrLf
        sc1 += x + "=tempx_" + vbCrLf
        ' f already ends in +x, so subtracting x gives the plain f value at the estimate as the
        ' residual.
        sc1 += "x1_=" + f + "-" + x + vbCrLf
        sc1 += "Return tempx_.tostring+"" ""+x1_.tostring" + vbCrLf + "End function"
        Return RunCode(sc1)
    End Function
    ''' <summary>
    ''' Runs the generated solver and stores its text result under retname; returns False when the
    ''' run produced an empty string.
    ''' </summary>
    Private Function Root(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal erro As String, ByVal n As String, ByVal retname As String) As Boolean
        Dim sc1 As String
        sc1 = Root_Call(f, x, x0, erro, n)
        If sc1 = "" Then Return False
        RunComment3(sc1, retname)
        Return True
    End Function
    ''' <summary>
    ''' Derivative-free iteration on f. Each pass estimates a slope once and takes two Newton-like
    ''' steps with it; the result is "estimate residual" separated by a space.
    ''' </summary>
    Private Function Root_Call(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal erro As String, ByVal n As String) As String
        Dim sc1 As String
        sc1 = "Public Function Main() As String" + vbCrLf
        sc1 += "Dim " + x + " As Double" + vbCrLf
        sc1 += "dim x0_ as double=" + x0 + vbCrLf
        sc1 += "dim x1_ as double" + vbCrLf
        sc1 += "dim y1_ as double" + vbCrLf
        sc1 += "dim fx_ as double" + vbCrLf
        sc1 += "dim yx1_ as double" + vbCrLf
        sc1 += "dim fy_ as double" + vbCrLf
        sc1 += "dim temp_ as double" + vbCrLf
        sc1 += "dim rety_ as double" + vbCrLf
        sc1 += "dim retx_ as double" + vbCrLf
        sc1 += "dim n_ as integer=" + n + vbCrLf
        sc1 += "dim erro_ as double=abs(" + erro + ")" + vbCrLf
        sc1 += x + "=x0_" + vbCrLf
        sc1 += "fx_=" + f + vbCrLf
        ' The slope is estimated as (f(x0+fx)-fx)/fx. Example: f=x*x-2, x0=1.5: fx=0.25,
        ' f(1.75)=1.0625, slope=3.25, y1≈1.423077, fy≈0.025149, x1≈1.415339.
        sc1 += x + "=x0_+fx_" + vbCrLf
        sc1 += "yx1_=" + f + vbCrLf
        sc1 += "yx1_=(yx1_-fx_)/fx_" + vbCrLf
        sc1 += "y1_=x0_-fx_/yx1_" + vbCrLf
        sc1 += x + "=y1_" + vbCrLf
        sc1 += "fy_=" + f + vbCrLf
        ' The second step reuses the same slope without recomputing it.
        sc1 += "x1_=y1_-fy_/yx1_" + vbCrLf
        sc1 += "retx_=x1_" + vbCrLf
        sc1 += "temp_=abs(x1_-x0_)" + vbCrLf
        sc1 += "rety_=temp_" + vbCrLf
        ' Limited to n further passes by n_; retx_ keeps the iterate with the smallest step
        ' |x1-x0|.
        sc1 += "while temp_>erro_" + vbCrLf
        sc1 += "n_-=1" + vbCrLf
        sc1 += "if n_<0 then" + vbCrLf
        sc1 += "exit while" + vbCrLf
        sc1 += "end if" + vbCrLf
        sc1 += "x0_=x1_" + vbCrLf
        sc1 += x + "=x0_" + vbCrLf
        sc1 += "fx_=" + f + vbCrLf
        sc1 += x + "=x0_+fx_" + vbCrLf
        sc1 += "yx1_=" + f + vbCrLf
        sc1 += "yx1_=(yx1_-fx_)/fx_" + vbCrLf
        sc1 += "y1_=x0_-fx_/yx1_" + vbCrLf
        sc1 += x + "=y1_" + vbCrLf
        sc1 += "fy_=" + f + vbCrLf
        sc1 += "x1_=y1_-fy_/yx1_" + vbCrLf
        sc1 += "temp_=abs(x1_-x0_)" + vbCrLf
        sc1 += "if temp_<rety_ then" + vbCrLf
        sc1 += "retx_=x1_" + vbCrLf
        sc1 += "rety_=temp_" + vbCrLf
        sc1 += "end if" + vbCrLf
        sc1 += "end while" + vbCrLf
        ' Evaluates f at the chosen estimate so the caller receives the residual along with it.
        sc1 += x + "=retx_" + vbCrLf
        sc1 += "fy_=" + f + vbCrLf
        sc1 += "return retx_.tostring+"" ""+fy_.tostring" + vbCrLf
        sc1 += "end function"
        Return RunCode(sc1)
    End Function
    ''' <summary>
    ''' Applies the Math function named by comment to every element of operand a. a may be a stored
    ''' matrix, "pi", "e" or a numeric literal. The result is stored and displayed as matrix name_;
    ''' returns False for an unknown function or an unparsable operand.
    ''' </summary>
    Private Function MathCalculate(ByVal comment As String, ByVal a As String, ByVal name_ As String) As Boolean
        Dim index_, i, j As Integer
        ' A scalar operand uses this 1x1 array with one row.
        Dim b(,) As Double = New Double(0, 0) {}
        Dim n As Integer = 1
        index_ = GetMathIndex(a)
        If index_ <> -1 Then
            ' For a matrix operand, the row count comes from m and the values come through GetK.
            n = Math1(index_).m
            Math1(index_).GetK(b)
        Else
            If a = "pi" Then
                b(0, 0) = PI
            ElseIf a = "e" Then
                b(0, 0) = E
            Else
                Try
                    ' Any text that cannot be converted to Double ends the call with False, before
                    ' anything is stored.
                    b(0, 0) = CType(a, Double)
                Catch ex As Exception
                    Return False
                End Try
            End If
        End If
        ' j is the last column index: a 2x3 matrix has Length 6, so j = 6\2-1 = 2. For a scalar, j
        ' = 0.
        j = b.Length \ n - 1
        ' n becomes the last row index for the loops and is restored to the row count before
        ' storing.
        n -= 1
        ' Each branch replaces every element in place with the named function's value; NaN or
        ' infinity from out-of-range input such as sqrt(-1) is kept as it is.
        If comment = "abs" Then
            For index_ = 0 To n
                For i = 0 To j
                    b(index_, i) = Math.Abs(b(index_, i))
                Next
            Next
        ElseIf comment = "acos" Then
            For index_ = 0 To n
                For i = 0 To j
                    b(index_, i) = Math.Acos(b(index_, i))
                Next
            Next
        ElseIf comment = "asin" Then
            For index_ = 0 To n
                For i = 0 To j
                    b(index_, i) = Math.Asin(b(index_, i))
                Next
            Next
        ElseIf comment = "atan" Then
            For index_ = 0 To n
                For i = 0 To j
                    b(index_, i) = Math.Atan(b(index_, i))
                Next
            Next
        ElseIf comment = "ceiling" Then
            For index_ = 0 To n
                For i = 0 To j
                    b(index_, i) = Math.Ceiling(b(index_, i))
                Next
            Next
        ElseIf comment = "cos" Then
            For index_ = 0 To n
                For i = 0 To j
                    b(index_, i) = Math.Cos(b(index_, i))
                Next
            Next
        ElseIf comment = "cosh" Then
            For index_ = 0 To n
                For i = 0 To j
                    b(index_, i) = Math.Cosh(b(index_, i))
                Next
            Next
        ElseIf comment = "exp" Then
            For index_ = 0 To n
                For i = 0 To j
                    b(index_, i) = Math.Exp(b(index_, i))
                Next
            Next
        ElseIf comment = "floor" Then
            For index_ = 0 To n
                For i = 0 To j
                    b(index_, i) = Math.Floor(b(index_, i))
                Next
            Next
        ElseIf comment = "log" Then
            For index_ = 0 To n
                For i = 0 To j
                    b(index_, i) = Math.Log(b(index_, i))
                Next
            Next
        ElseIf comment = "log10" Then
            For index_ = 0 To n
                For i = 0 To j
                    b(index_, i) = Math.Log10(b(index_, i))
                Next
            Next
        ElseIf comment = "round" Then
            For index_ = 0 To n
                For i = 0 To j
                    b(index_, i) = Math.Round(b(index_, i))
                Next
            Next
        ElseIf comment = "sign" Then
            For index_ = 0 To n
                For i = 0 To j
                    b(index_, i) = Math.Sign(b(index_, i))
                Next
            Next
        ElseIf comment = "sin" Then
            For index_ = 0 To n
                For i = 0 To j
                    b(index_, i) = Math.Sin(b(index_, i))
                Next
            Next
        ElseIf comment = "sinh" Then
            For index_ = 0 To n
                For i = 0 To j
                    b(index_, i) = Math.Sinh(b(index_, i))
                Next
            Next
        ElseIf comment = "sqrt" Then
            For index_ = 0 To n
                For i = 0 To j
                    b(index_, i) = Math.Sqrt(b(index_, i))
                Next
            Next
        ElseIf comment = "tan" Then
            For index_ = 0 To n
                For i = 0 To j
                    b(index_, i) = Math.Tan(b(index_, i))
                Next
            Next
        ElseIf comment = "tanh" Then
            For index_ = 0 To n
                For i = 0 To j
                    b(index_, i) = Math.Tanh(b(index_, i))
                Next
            Next
        ElseIf comment = "truncate" Then
            For index_ = 0 To n
                For i = 0 To j
                    b(index_, i) = Math.Truncate(b(index_, i))
                Next
            Next
        Else
            Return False
        End If
        ' The result goes to the entry that MathIndex gives for name_, with its row count and
        ' values replaced.
        index_ = MathIndex(name_)
        n += 1
        Math1(index_).m = n
        Math1(index_).SetK(b)
        显示矩阵(b, n, index_)
        Return True
    End Function
End Class
