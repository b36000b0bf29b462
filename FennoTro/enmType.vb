' Integer codes 1 to 3 for grammar, root and root-description kinds.
Option Strict On
Option Explicit On 
Public Enum enmType As Integer
    Grammar = 1
    Root = 2
    RootDescripton = 3
End Enum
