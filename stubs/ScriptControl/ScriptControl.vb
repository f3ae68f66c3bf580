' Stand-in for the script control that geoplot (FormNumber.GeometryPlot) gets through
' CreateObject("ScriptControl"); under Mono, CreateObject finds this class by its ProgId in the
' assemblies beside plugin.exe. Eval computes a VBScript arithmetic expression of numbers:
' + - * / ^ (^ before negation, as VBScript does), brackets and the maths functions.
Imports System.Runtime.InteropServices

<ProgId("ScriptControl")>
Public Class ScriptControl
    Public Property Language As String
    Private s As String, i As Integer

    Public Function Eval(ByVal expression As String) As Object
        s = expression.Replace(" ", "").ToLower
        i = 0
        Dim v As Double = Sum()
        If i < s.Length Then Throw New FormatException(expression)
        ' This is always a boxed Double here, whereas VBScript's Eval gives an Integer for a
        ' whole-number result such as 1+2.
        Return v
    End Function

    Private Function Sum() As Double
        Dim v As Double = Product()
        While i < s.Length AndAlso (s(i) = "+"c OrElse s(i) = "-"c)
            i += 1
            v = If(s(i - 1) = "+"c, v + Product(), v - Product())
        End While
        Return v
    End Function

    Private Function Product() As Double
        Dim v As Double = Signed()
        Do
            If i < s.Length AndAlso s(i) = "*"c Then
                i += 1 : v *= Signed()
            ElseIf i < s.Length AndAlso s(i) = "/"c Then
                ' Dividing by zero yields Infinity or NaN here, where VBScript raises a
                ' division-by-zero error.
                i += 1 : v /= Signed()
            Else
                Return v
            End If
        Loop
    End Function

    Private Function Signed() As Double
        If i < s.Length AndAlso s(i) = "-"c Then i += 1 : Return -Signed()
        If i < s.Length AndAlso s(i) = "+"c Then i += 1 : Return Signed()
        Dim v As Double = Atom()
        While i < s.Length AndAlso s(i) = "^"c
            i += 1
            v = If(i < s.Length AndAlso s(i) = "-"c, v ^ -Atom(i + 1), v ^ Atom())
        End While
        Return v
    End Function

    Private Function Atom(Optional ByVal start As Integer = -1) As Double
        If start >= 0 Then i = start
        Dim j As Integer = i
        If s(i) = "("c Then
            i += 1
            Dim v As Double = Sum()
            i += 1
            Return v
        End If
        While j < s.Length AndAlso (Char.IsLetterOrDigit(s(j)) OrElse s(j) = "."c OrElse (s(j) = "e"c AndAlso j > i AndAlso Char.IsDigit(s(j - 1))))
            j += 1
            ' An exponent's sign belongs to the number: 1e-5.
            If j < s.Length AndAlso (s(j) = "-"c OrElse s(j) = "+"c) AndAlso s(j - 1) = "e"c AndAlso Char.IsDigit(s(i)) Then j += 1
        End While
        Dim w As String = s.Substring(i, j - i)
        i = j
        If Char.IsDigit(w(0)) OrElse w(0) = "."c Then Return Double.Parse(w, Globalization.CultureInfo.InvariantCulture)
        Dim a As Double = Atom()
        Select Case w
            Case "sin" : Return Math.Sin(a)
            Case "cos" : Return Math.Cos(a)
            Case "tan" : Return Math.Tan(a)
            Case "atn" : Return Math.Atan(a)
            Case "exp" : Return Math.Exp(a)
            Case "log" : Return Math.Log(a)
            Case "sqr" : Return Math.Sqrt(a)
            Case "abs" : Return Math.Abs(a)
            Case "int" : Return Math.Floor(a)
            Case "fix" : Return Math.Truncate(a)
            Case "sgn" : Return Math.Sign(a)
        End Select
        Throw New FormatException(w)
    End Function
End Class
