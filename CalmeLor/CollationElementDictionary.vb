' Loads a collation table file into a map from one- or two-character keys to short arrays of
' CollationElement, and serves those arrays to the rule-based collator. As in CHOUNNAT, the file
' must pass checkHeader before it is read again for data. Each data line holds a key followed by
' level1.level2 pairs separated by semicolons, which getSequencesFromString parses. A character
' with no entry gets a single synthesized element, so every character still yields a weight.
Imports System.IO

Public Class CollationElementDictionary

#Region " Declarations "
    ''' <summary>
    ''' Maps key text to a CollationElement array. The file keys S, Z and T are stored under other
    ''' strings (see the constructor).
    ''' </summary>
    Protected collationElements As Hashtable
#End Region

#Region " Constructor "

    Public Sub New(ByVal filename As String)

        collationElements = New Hashtable()
        Dim line As String = ""

        If Not File.Exists(filename) Then
            Throw New Exception("The file <" & filename & "> does not exists." & vbCrLf & " Please recheck the file in the directory of your application")
        End If
        Try

            If checkHeader(filename) Then
                Dim key, strSeq As String
                Dim value() As CollationElement
                Using inputStream As StreamReader = File.OpenText(filename)

                    line = ""

                    Do
                        line = inputStream.ReadLine()
                        ' The Nothing that ReadLine returns at end of file compares equal to ""
                        ' here, so the last pass does nothing before Loop Until stops.
                        If line <> "" Then
                            If line.Substring(0, 1) <> "#" Then
                                line = Trim(line)
                                ' The key is the first KEY_LENGTH (2) characters. If the second is
                                ' a tab, the key is one character and the sequence starts at index
                                ' 2; otherwise it starts at index 3, after one separator. E.g.
                                ' "ab<tab>12.3" gives key "ab" and "a<tab>12.3" gives key "a". A
                                ' line shorter than two characters makes Substring throw.
                                key = line.Substring(0, Constant.KEY_LENGTH)
                                If key.Chars(1) = vbTab Then
                                    strSeq = line.Substring(2, line.Length - 2)
                                    key = key.Substring(0, Constant.KEY_LENGTH - 1)
                                Else
                                    strSeq = line.Substring(3, line.Length - 3)
                                End If
                                value = getSequencesFromString(strSeq)
                                ' These letters in the file stand for a single space, the
                                ' character with code 8205 and a three-space string. Add throws on
                                ' a repeated S, Z or T line, while other repeated keys keep their
                                ' first entry.
                                If (key = "Z" Or key = "S" Or key = "T") Then
                                    If key = "S" Then
                                        collationElements.Add(" ", value)
                                    End If
                                    If key = "Z" Then
                                        collationElements.Add(CStr(ChrW(8205)), value)
                                    End If
                                    If key = "T" Then
                                        collationElements.Add("   ", value)
                                    End If
                                Else
                                    If Not collationElements.ContainsKey(key) Then
                                        collationElements.Add(key, value)
                                    End If
                                End If
                            End If
                        End If
                        value = Nothing
                    Loop Until line Is Nothing
                    inputStream.Close()
                End Using
            Else
                Throw New Exception("NOT TALRITEC FILE : The file < " & filename & "> might have been changed. Please check again!!!")
            End If

        Catch ex As ArgumentException
            Throw (New Exception(ex.Message))
        End Try

    End Sub

#End Region

#Region " Main Methods "

    ''' <summary>
    ''' An unknown key gets one element whose level1 is NON_KHMER_CHARACTER (250) and whose level2
    ''' is the UTF-16 code of the key's first character. Such characters therefore sort among
    ''' themselves by code, and after table entries with a lower level1.
    ''' </summary>
    Public Function getCollationSequences(ByVal key As String) As CollationElement()

        Try

            If exist(key) Then
                Dim value As CollationElement() = collationElements(key)
                Return value
            Else
                Dim rslt(0) As CollationElement
                rslt(0) = New CollationElement(Constant.NON_KHMER_CHARACTER, AscW(key.Chars(0)))
                Return rslt
            End If

        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try

    End Function

    Public Function exist(ByVal key As String) As Boolean
        Try
            ' Hashtable.Contains matches the exact key string, as ContainsKey does.
            Return collationElements.Contains(key)
        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try
    End Function
#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Parses "l1.l2;l1.l2;..." pairs left to right into a buffer of MAX_ELEMENT (4) slots, then
    ''' trims the buffer to the number parsed. E.g. "12.3;0.5" gives (12,3) then (0,5). A fifth pair
    ''' overflows the buffer and throws, and an empty string yields an empty array.
    ''' </summary>
    Private Function getSequencesFromString(ByVal strValue As String) As CollationElement()

        Dim i, posPoint, posSemiColon As Integer
        Dim ind As Integer = 0
        Dim seq As CollationElement()
        Dim level1 As Byte
        Dim level2 As Short
        ReDim seq(Constant.MAX_ELEMENT - 1)
        Try

            Do While i < strValue.Length
                posPoint = strValue.IndexOf(".", i)
                posSemiColon = strValue.IndexOf(";", i)
                If posSemiColon = -1 Then posSemiColon = strValue.Length
                ' CByte limits level1 to 0..255 and CShort limits level2 to -32768..32767.
                ' Non-numeric text, out-of-range values or a missing "." make this throw.
                level1 = CByte(strValue.Substring(i, posPoint - i))
                level2 = CShort(strValue.Substring(posPoint + 1, posSemiColon - posPoint - 1))
                seq(ind) = New CollationElement(level1, level2)
                ind += 1
                i = posSemiColon + 1
            Loop
            ReDim Preserve seq(ind - 1)
            Return seq

        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Applies the same header test as CHOUNNAT.checkHeader: True only when some trimmed line
    ''' equals the author comment.
    ''' </summary>
    Public Function checkHeader(ByVal fileName As String) As Boolean

        Dim line As String = ""

        Try

            Using inputStream As StreamReader = File.OpenText(fileName)

                Do
                    line = inputStream.ReadLine()
                    If line <> Nothing Then
                        If line <> "" Then
                            If line.Trim = "# Author : PAN Localization Cambodia" Then
                                Exit Do
                            End If
                        End If
                    End If
                Loop Until line Is Nothing

                If line <> Nothing Then
                    If line <> "" Then
                        If line.Trim = "# Author : PAN Localization Cambodia" Then
                            Return True
                        End If
                    End If
                End If
                Return False
            End Using

        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try

    End Function

#End Region

End Class
