''' <summary>
''' Khmer digits are contiguous, so a code minus ZERO gives 0 to 9.
''' </summary>
Public Class KeyConstant
    Public Shared ZERO As Integer = 6112 ' Unicode of Khmer ZERO
    Public Shared NINE As Integer = 6121 ' Unicode of Khmer NINE
End Class
