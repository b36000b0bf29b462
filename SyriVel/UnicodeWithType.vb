''' <summary>
''' Mutable pair of a code point and a type byte. Engine creates one per emitted token, and its type
''' can differ from the dictionary type for that code.
''' </summary>
Public Class UnicodeWithType

    Private c As Integer
    Private t As Byte

    Sub New(ByVal code As Integer, ByVal type As Byte)
        c = code
        t = type
    End Sub

    Public Property code() As Integer
        Get
            Return c
        End Get
        Set(ByVal value As Integer)
            c = value
        End Set
    End Property

    Public Property type() As Byte
        Get
            Return t
        End Get
        Set(ByVal value As Byte)
            t = value
        End Set
    End Property


End Class
