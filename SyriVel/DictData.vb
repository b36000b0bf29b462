''' <summary>
''' Typed wrapper over DictionaryBase that maps a code point (Integer) to a type byte.
''' </summary>
Public Class DictData
    Inherits System.Collections.DictionaryBase

    Public Sub New()
        ' Do Nothing
    End Sub

    Public Sub Add(ByVal key As Integer, ByVal value As Byte)
        Dictionary.Add(key, value)
    End Sub

    Default Public Property Item(ByVal key As Integer) As Byte
        Get
            ' A missing key reads as Nothing, which converts to 0 (CONSONANT), so call Contains
            ' first.
            Return CType(Dictionary.Item(key), Byte)
        End Get
        Set(ByVal Value As Byte)
            Dictionary.Item(key) = Value
        End Set
    End Property

    Public Sub Remove(ByVal key As Integer)
        Dictionary.Remove(key)
    End Sub

    Public ReadOnly Property Keys() As System.Collections.ICollection
        Get
            Return Dictionary.Keys
        End Get
    End Property

    Public ReadOnly Property Values() As System.Collections.ICollection

        Get
            Return Dictionary.Values
        End Get
    End Property

    ' Determines whether the dic contains a specific key
    ' Parameters
    '    key -The key to locate in the Dictionary 
    ' Return true if the specified key exists in the dic
    Public Function Contains(ByVal key As Integer) As Boolean
        Return Dictionary.Contains(key)
    End Function

End Class
