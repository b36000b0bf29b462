Public Class DateCollation
    Public Function collate(ByVal str1 As String, ByVal str2 As String, ByVal format As FORMAT) As Byte

    End Function
End Class
