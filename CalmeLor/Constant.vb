Public Class Constant
    Public Shared KEY_LENGTH As Byte = 2 'length of key is 2 characters

    Public Shared NON_KHMER_CHARACTER As Byte = 250
    Public Shared NUMBER_OF_KEY = 38

    ''' <summary>
    ''' A table line may hold at most this many level pairs.
    ''' </summary>
    Public Shared MAX_ELEMENT As Byte = 4

End Class
