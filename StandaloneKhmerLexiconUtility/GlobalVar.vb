''' <summary>
''' Keeps shared flags and strings visible project-wide; Booleans start False and strings Nothing
''' until assigned.
''' </summary>
Module GlobalVar
    Public sgtype As Boolean
    Public srtype As Boolean
    Public sdif As Boolean
    Public SExample As Boolean
    Public show As String
    Public type As String
    Public typetext As String
    Public CLOPath As String
End Module
