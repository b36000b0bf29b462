''' <summary>
''' Shared byte constants numbered 0 through 10, the last named TERM, with SIZE set to 10.
''' </summary>
Public Class TerminatorGraphInfo
    Public Shared SIZE As Byte = 10
    Public Shared C As Byte = 0
    Public Shared CS As Byte = 1
    Public Shared WV As Byte = 2
    Public Shared NV As Byte = 3
    Public Shared SV As Byte = 4
    Public Shared EV As Byte = 5
    Public Shared WSS As Byte = 6
    Public Shared ESS As Byte = 7
    Public Shared SSS As Byte = 8
    Public Shared VS As Byte = 9
    Public Shared TERM As Byte = 10


End Class
