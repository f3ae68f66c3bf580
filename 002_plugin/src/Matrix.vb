''' <summary>
''' Holds a named two-dimensional Double grid. Its row count m must be set before SetK or GetK,
''' since both take the column count as the total element count divided by m.
''' </summary>
Public Class Matrix
    Private Name1 As String
    Private m1 As Short
    Private K1(,) As Double
    Public Property Name() As String
        Get
            Return Name1
        End Get
        Set(ByVal value As String)
            Name1 = value
        End Set
    End Property
    Public Property m() As Short '行数
        Get
            Return m1
        End Get
        Set(ByVal value As Short)
            m1 = value
        End Set
    End Property
    '获得值,至少使用时必须初始化变量
    Public Function GetK(ByRef k(,) As Double) As Boolean
        Dim M As Integer = m1
        ' The column count comes from the stored element count, so GetK returns the shape that
        ' SetK last gave.
        Dim N As Integer = K1.Length \ m1
        M -= 1
        N -= 1
        ReDim k(M, N)
        Dim I, J As Integer
        For I = 0 To m1 - 1
            For J = 0 To N
                k(I, J) = K1(I, J)
            Next
        Next
        Return True
    End Function
    '设置值
    Public Function SetK(ByVal k(,) As Double) As Boolean
        Dim M As Integer = m1
        ' For example, with m=3 and a 3×2 input, Length 6 \ 3 gives 2 columns, so K1 becomes
        ' (2,1). With m=0 this division throws.
        Dim N As Integer = k.Length \ m1
        M -= 1
        N -= 1
        ReDim K1(M, N)
        Dim I, J As Integer
        For I = 0 To m1 - 1
            For J = 0 To N
                K1(I, J) = k(I, J)
            Next
        Next
        Return True
    End Function
    Public Sub New()
        ReDim K1(0, 0) '这个值是必须的
        Name1 = "" '这个值是必须的
        m1 = 0 '这个值是必须的
        K1(0, 0) = 0 '初始化变量的值
    End Sub
End Class
