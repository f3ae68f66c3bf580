''' <summary>
''' Complex number: real part and imaginary part.
''' </summary>
Public Class Plural
    Public real As Double
    Public Imag As Double
End Class
