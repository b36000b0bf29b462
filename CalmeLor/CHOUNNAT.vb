' Loads a word list from chounnatfiles\chounnatwordlist.dat under the current directory into a
' table that maps each word to an integer rank, then compares two whole strings by those ranks.
' The constructor first runs checkHeader over the file and rejects it unless some line matches the
' expected author comment, then reads the file a second time for data. collate returns 0, 1 or 2
' like the other collators, and 3 when either string is not a listed word, so the caller can fall
' back to rule-based collation.
Imports System.IO

Public Class CHOUNNAT

#Region " Declarations "
    ''' <summary>
    ''' Maps each word to its rank. Keys are unique but ranks may repeat, and collate treats words
    ''' with equal ranks as equal.
    ''' </summary>
    Protected wordList As Hashtable
    Private filename As String
#End Region

#Region " Constructor "

    Public Sub New()

        wordList = New Hashtable()
        filename = Directory.GetCurrentDirectory() + "\chounnatfiles\chounnatwordlist.dat"

        Dim line As String = ""
        Dim index1 As Integer
        Dim index2 As Integer
        Dim columnName As String = ""

        If Not File.Exists(filename) Then
            Throw New Exception("The file <" & filename & "> does not exists." & vbCrLf & " Please recheck the file in the directory of your application")
        End If

        Try

            If checkHeader(filename) Then
                Dim value As Integer
                Using inputStream As StreamReader = File.OpenText(filename)
                    line = ""
                    ' At end of stream ReadLine returns Nothing, which VB's <> treats as equal to
                    ' an empty string, so the body is skipped and Loop Until exits.
                    Do
                        line = inputStream.ReadLine()
                        If line <> "" Then
                            ' Lines starting with # are comments. The test runs before Trim, so
                            ' only a # in the first column counts.
                            If line.Substring(0, 1) <> "#" Then

                                line = Trim(line)
                                ' A data line is rank, tab, word, optionally followed by another
                                ' tab and more text; e.g. "12<tab>abc<tab>x" gives rank 12 for
                                ' "abc". A line without a tab makes Substring(0, -1) throw.
                                index1 = line.IndexOf(vbTab, 0)
                                value = CInt(line.Substring(0, index1))
                                index1 = index1 + 1
                                index2 = line.IndexOf(vbTab, index1)

                                ' With no second tab, the word runs to the end of the line.
                                If index2 = -1 Then index2 = line.Length
                                columnName = line.Substring(index1, index2 - index1)
                                ' On a duplicate word the first rank is kept, a message box shows
                                ' both ranks, and loading continues.
                                If Not wordList.ContainsKey(columnName) Then
                                    wordList.Add(columnName, value)
                                Else
                                    MsgBox("Key collision " & wordList(columnName) & "\\" & value, MsgBoxStyle.Information, "Northwind Labs...")
                                End If

                            End If
                        End If

                    Loop Until line Is Nothing
                    inputStream.Close()
                End Using
            Else
                Throw New Exception("NOT TALRITEC FILE : The file < " & filename & "> might have been changed. Please check again!!!")
            End If

        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try

    End Sub

#End Region

#Region " Main Methods "

    ''' <summary>
    ''' Looks up whole strings exactly; e.g. with ranks x=10 and y=4, collate("x","y") gives 1 and
    ''' collate("y","x") gives 2.
    ''' </summary>
    Public Function collate(ByVal nStr1 As String, ByVal nStr2 As String) As Byte

        ' Or evaluates both lookups. A miss on either gives 3, which CollationEngine uses as its
        ' signal to fall back to its rule table.
        If Not wordList.ContainsKey(nStr1) Or Not wordList.ContainsKey(nStr2) Then
            Return 3
        End If

        Dim nOrder1 As Integer = CInt(wordList(nStr1))
        Dim nOrder2 As Integer = CInt(wordList(nStr2))

        If nOrder1 = nOrder2 Then
            Return 0
        Else
            If nOrder1 > nOrder2 Then
                Return 1
            Else
                If nOrder1 < nOrder2 Then
                    Return 2
                End If
            End If
        End If

    End Function

#End Region

#Region " Util Methods "

    ''' <summary>
    ''' Returns True only when a trimmed line equals the author comment. The scan stops at that
    ''' line, so the comment may follow other lines.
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

                ' After the loop, line holds either the matching line or Nothing at end of file,
                ' and this test tells the two apart.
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
