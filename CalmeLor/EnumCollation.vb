''' <summary>
''' The results of the collate functions: 0 equal, 1 the first sorts after, 2 before, 4 not a
''' number.
''' </summary>
Public Enum EnumCollation As Byte
    equal = 0
    greater_than = 1
    less_than = 2
    non_number_present = 4
End Enum
