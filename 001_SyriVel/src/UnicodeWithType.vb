''' <summary>
''' Pairs a character code with its KhmerTypeset type. Engine creates these and NormalizationEngine
''' reads them, and both fields stay writable through the properties.
''' </summary>
Public Class UnicodeWithType
    Dim c As Integer
    Dim t As Byte
    Public Sub New(ByVal code As Integer, ByVal type As Byte)
        c = code
        t = type
    End Sub
    Public Property code() As Integer
        Get
            Return Me.c
        End Get
        Set(ByVal Value As Integer)
            c = Value
        End Set
    End Property
    Public Property type() As Byte
        Get
            Return Me.t
        End Get
        Set(ByVal Value As Byte)
            t = Value
        End Set
    End Property
End Class
