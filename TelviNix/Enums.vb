''' <summary>
''' Two byte-backed enumerations; members count up from 0, so PAN_RULE is 2.
''' </summary>
Public Enum FORMAT As Byte
    METRICSYSTEM
    USSYSTEM
End Enum

Public Enum RULE As Byte
    CHOUNNAT_DICTIONARY
    CHOUNNAT_RULE
    PAN_RULE
End Enum
