''' <summary>
''' Selects number separators and date field order for number and date collation.
''' </summary>
Public Enum FORMAT As Byte
    METRICSYSTEM
    USSYSTEM
End Enum
