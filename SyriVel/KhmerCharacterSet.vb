''' <summary>
''' Shared code point values for the Khmer characters that Engine matches in multi-character
''' sequences or emits as combined replacement tokens.
''' </summary>
Public Class KhmerCharacterSet

    Public Shared COEUNG As Integer = &H17D2

    Public Shared THO As Integer = &H1792
    Public Shared PO As Integer = &H1796
    Public Shared QU As Integer = &H17A7
    Public Shared QUK As Integer = &H17A8
    Public Shared QAI As Integer = &H17B0
    Public Shared TRIISAP As Integer = &H17CA
    Public Shared SIGN_KHAN As Integer = &H17D4
    Public Shared LO As Integer = &H179B
    Public Shared LAK As Integer = &H17D8
End Class
