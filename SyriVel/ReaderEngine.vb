' Loads a map from code point to type byte out of a text file and answers Engine's type lookups.
' The constructor first calls checkHeader, which scans the whole file for a fixed author line at
' any position. Only then does it reopen the file and parse each non-comment line into the
' DictData; the header line begins with "#", so the parser skips it.
Imports System.IO

Public Class ReaderEngine

    Protected dico As DictData

    Sub New(ByVal fileName As String)
        Dim strLine As String = ""

        Dim unicode As Integer
        Dim sr As System.IO.StreamReader
        Dim type As Byte = 0

        dico = New DictData

        Try
            If checkHeader(fileName) Then

                sr = File.OpenText(fileName)

                strLine = ""
                ' read file
                Do
                    strLine = sr.ReadLine
                    ' Blank and "#" lines are skipped, also when indented.
                    If Trim(strLine) <> "" Then
                        If Trim(strLine).Substring(0, 1) <> "#" Then
                            strLine = Trim(strLine)
                            ' Fields are read by position: the first four characters are a hex
                            ' code point and the sixth is a one-digit hex type, so "1796 0" stores
                            ' key &H1796 with type 0 and types can only run from 0 to 15. A
                            ' shorter line throws from Substring, and a repeated code point throws
                            ' from Add.
                            unicode = CInt("&H" & strLine.Substring(0, 4))
                            type = CByte("&H" & strLine.Substring(5, 1))

                            ' add unicode and BYTE_VALUE to dictionary
                            dico.Add(unicode, type)

                        End If
                    End If
                Loop Until strLine Is Nothing
                sr.Close()
            Else
                Throw New Exception("NOT TALRITEC FILE : The file < " & _
                                    fileName & _
                                    "> might have been changed. Please check again!!!")
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            If sr IsNot Nothing Then sr.Close()
        End Try

    End Sub

    ' check graphemeCode and retrun type of syllable (BYTE)
    Public Function getUnicodeType(ByVal index As Integer) As Byte

        ' Code points below &H1780, and any code point with no entry, give OTHERS (20), a value a
        ' one-digit hex type in the file cannot hold.
        Try
            'check first char khmer only
            If index >= &H1780 Then

                'check if key is obtainable
                If dico.Contains(index) Then
                    Return dico(index)

                Else
                    Return KhmerTypeset.OTHERS
                End If

            Else
                Return KhmerTypeset.OTHERS
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)

        End Try

    End Function

    ' check Header in my source file
    Public Function checkHeader(ByVal fileName As String) As Boolean
        Dim strLine As String = ""

        Try
            Dim sr As System.IO.StreamReader

            sr = File.OpenText(fileName)

            ' read file
            Do

                strLine = sr.ReadLine
                If strLine <> Nothing AndAlso strLine <> "" Then

                    If strLine.Trim = "# Author : TordeTec Cambodia" Then
                        Exit Do
                    End If

                End If
            Loop Until strLine Is Nothing

            sr.Close()

            ' strLine still holds the header only if Exit Do was taken; at end of file it is
            ' Nothing and the function returns False.
            If strLine <> Nothing AndAlso strLine <> "" Then

                If strLine.Trim = "# Author : TordeTec Cambodia" Then
                    ' it's my file.
                    Return True
                End If

            End If

            Return False

        Catch ex As Exception
            Throw New Exception(ex.Message)

        End Try

    End Function

End Class
