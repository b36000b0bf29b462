Public Class CollationElement
    Public level1 As Byte
    ' An Integer, since characters outside the tables take their UTF-16 code, up to 65535.
    Public level2 As Integer
    Public Sub New(ByVal l1 As Byte, ByVal l2 As Integer)
        level1 = l1
        level2 = l2
    End Sub

    ''' <summary>
    ''' Returns 1 when this element sorts after ele, 2 before, 0 equal; level2 only breaks level1
    ''' ties.
    ''' </summary>
    Public Function compare(ByVal ele As CollationElement) As Byte
        Try

            If level1 > ele.level1 Then Return 1
            If level1 < ele.level1 Then Return 2
            If level2 > ele.level2 Then Return 1
            If level2 < ele.level2 Then Return 2
            Return 0

        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try
    End Function

End Class
