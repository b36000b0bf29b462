' Loads a word lexicon from an XML schema file and an XML data file in the current directory into
' one DataSet. Derived classes then use protected helpers to check for, look up and delete rows in
' its tblWords, tblDefinitions and tblWordGrammars tables. The constructor has to fill myDataSet
' first, because every other method scans its tables row by row. Most checks return 1 on the first
' match, 0 when nothing matches and -1 when an exception is caught and shown in a message box. The
' ID getters return the matching ID, or 0 when nothing matches, or -1 on error.
Imports System.IO, System.Text, System.Xml

Public MustInherit Class Lexicon
    Protected XMLPath As String
    Protected XMLSchema As String
    Protected XMLData As String

    ''' <summary>
    ''' The single in-memory store shared by all methods. Changes made here, such as deletions, are
    ''' not written back to the XML file by this class.
    ''' </summary>
    Protected myDataSet As New DataSet

    Sub New()
        ' CurDir() is the process's working directory at construction time, so both files are
        ' resolved relative to wherever the program was started from.
        XMLPath = CurDir() + "\"
        XMLSchema = "TALRITEC_XMLSchema.xsd"
        XMLData = "TALRITEC_XMLData.xml"

        ' The schema is read before any data so the tables and column types exist when ReadXml
        ' fills them. Without it the data set has no tables, and every later Tables(...) lookup
        ' fails into the -1 error path.
        If File.Exists(XMLPath + XMLSchema) = True Then
            myDataSet.ReadXmlSchema(XMLPath + XMLSchema)

            ' When the data file is missing, an empty file is created by writing the schema-only
            ' data set and then reading it back. This leaves a valid data file on disk for later
            ' runs.
            If File.Exists(XMLPath + XMLData) Then
                Using myFileStream As New System.IO.FileStream(XMLPath + XMLData, FileMode.Open)
                    myDataSet.ReadXml(myFileStream)
                    myFileStream.Close()
                End Using
            Else
                Using myFileStream As New System.IO.FileStream(XMLPath + XMLData, FileMode.Create)
                    Dim myXMLTextWriter As New XmlTextWriter(myFileStream, Encoding.UTF8)
                    myDataSet.WriteXml(myXMLTextWriter)
                    myXMLTextWriter.Close()
                    myFileStream.Close()
                End Using
                Using myFileStream As New System.IO.FileStream(XMLPath + XMLData, FileMode.Open)
                    myDataSet.ReadXml(myFileStream)
                    myFileStream.Close()
                End Using
            End If
        Else
            ' Construction still succeeds here, but myDataSet stays without tables.
            MsgBox("XML Schema not exist in the system.")
        End If
    End Sub

#Region "Validation"
    ''' <summary>
    ''' Despite its name, this only reports whether any tblWordGrammars row has this DID. Exit For
    ''' stops at the first hit, so three rows with DID 5 still give 1, not 3.
    ''' </summary>
    Protected Function CountDID(ByVal DID As Long) As Integer
        Try
            CountDID = 0

            For Each DRow As DataRow In myDataSet.Tables("tblWordGrammars").Rows
                ' The column value is an Object, so this comparison is late-bound and converts the
                ' cell to compare it with the Long argument.
                If DRow("DID") = DID Then
                    CountDID += 1
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox( _
                "Error Fucntion : CountDID" + vbCrLf + _
                "XMLFile : " + XMLPath + XMLData + vbCrLf + _
                ex.Message, _
                MsgBoxStyle.Exclamation)
            CountDID = -1
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as CountDID on the WID column. The result is 0 or 1, or -1 if the table lookup
    ''' or a comparison throws.
    ''' </summary>
    Protected Function CountWID(ByVal WID As Long) As Integer
        Try
            CountWID = 0

            For Each DRow As DataRow In myDataSet.Tables("tblWordGrammars").Rows
                If DRow("WID") = WID Then
                    CountWID += 1
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox( _
                "Error Fucntion : CountWID" + vbCrLf + _
                "XMLFile : " + XMLPath + XMLData + vbCrLf + _
                ex.Message, _
                MsgBoxStyle.Exclamation)
            CountWID = -1
        End Try
    End Function

    ''' <summary>
    ''' Exact match on the Definition text. Returns 1 on the first matching row and 0 if none match.
    ''' </summary>
    Protected Function DefinitionExist(ByVal Definition As String) As Integer
        Try
            DefinitionExist = 0

            For Each DRow As DataRow In myDataSet.Tables("tblDefinitions").Rows
                If DRow("Definition") = Definition Then
                    DefinitionExist += 1
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox( _
                "Error Fucntion : DefinitionExist" + vbCrLf + _
                "XMLFile : " + XMLPath + XMLData + vbCrLf + _
                ex.Message, _
                MsgBoxStyle.Exclamation)
            DefinitionExist = -1
        End Try
    End Function

    ''' <summary>
    ''' Both Definition and Example must match on the same row. Because VB's And does not
    ''' short-circuit, both columns are compared on every row.
    ''' </summary>
    Protected Function DefinitionExist(ByVal Definition As String, ByVal Example As String) As Integer
        Try
            DefinitionExist = 0

            For Each DRow As DataRow In myDataSet.Tables("tblDefinitions").Rows
                If DRow("Definition") = Definition And DRow("Example") = Example Then
                    DefinitionExist += 1
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox( _
                "Error Fucntion : DefinitionExist" + vbCrLf + _
                "XMLFile : " + XMLPath + XMLData + vbCrLf + _
                ex.Message, _
                MsgBoxStyle.Exclamation)
            DefinitionExist = -1
        End Try
    End Function

    ''' <summary>
    ''' Returns the DID of the first row whose Definition matches. If no row matches, the function's
    ''' return variable is never assigned and keeps its Long default of 0, so 0 means not found and
    ''' -1 means error.
    ''' </summary>
    Protected Function GetDID(ByVal Definition As String) As Long
        Try
            For Each DRow As DataRow In myDataSet.Tables("tblDefinitions").Rows
                If DRow("Definition") = Definition Then
                    GetDID = DRow("DID")
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox( _
                "Error Fucntion : GetDID" + vbCrLf + _
                "XMLFile : " + XMLPath + XMLData + vbCrLf + _
                ex.Message, _
                MsgBoxStyle.Exclamation)
            GetDID = -1
        End Try
    End Function

    ''' <summary>
    ''' Like the single-argument GetDID, but both Definition and Example must match. No match yields
    ''' 0.
    ''' </summary>
    Protected Function GetDID(ByVal Definition As String, ByVal Example As String) As Long
        Try
            For Each DRow As DataRow In myDataSet.Tables("tblDefinitions").Rows
                If DRow("Definition") = Definition And DRow("Example") = Example Then
                    GetDID = DRow("DID")
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox( _
                "Error Fucntion : GetDID" + vbCrLf + _
                "XMLFile : " + XMLPath + XMLData + vbCrLf + _
                ex.Message, _
                MsgBoxStyle.Exclamation)
            GetDID = -1
        End Try
    End Function

    ''' <summary>
    ''' Returns the WID of the first tblWords row with this exact Word. When the same word appears
    ''' with different Sound or ALTSpell values, only the first row's WID is returned.
    ''' </summary>
    Protected Function GetWID(ByVal Word As String) As Long
        Try
            For Each DRow As DataRow In myDataSet.Tables("tblWords").Rows
                If DRow("Word") = Word Then
                    GetWID = DRow("WID")
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox( _
                "Error Fucntion : GetWID" + vbCrLf + _
                "XMLFile : " + XMLPath + XMLData + vbCrLf + _
                ex.Message, _
                MsgBoxStyle.Exclamation)
            GetWID = -1
        End Try
    End Function

    ''' <summary>
    ''' Narrows the word match by one extra column chosen by Field. For example, a word with two
    ''' rows of ALTSpell "x" and "y" returns the second row's WID when ValueOfDim is "y".
    ''' </summary>
    Protected Function GetWID(ByVal Word As String, ByVal Field As WordDim, ByVal ValueOfDim As String) As Long
        Try
            For Each DRow As DataRow In myDataSet.Tables("tblWords").Rows
                If DRow("Word") = Word Then
                    ' Only ALTSpell and Sound are handled. Any other WordDim value matches no row,
                    ' so the result is 0. Exit For inside the Select leaves the whole row loop.
                    Select Case Field
                        Case WordDim.ALTSpell
                            If DRow("ALTSpell") = ValueOfDim Then
                                GetWID = DRow("WID")
                                Exit For
                            End If

                        Case WordDim.Sound
                            If DRow("Sound") = ValueOfDim Then
                                GetWID = DRow("WID")
                                Exit For
                            End If
                    End Select
                End If
            Next
        Catch ex As Exception
            MsgBox( _
                "Error Fucntion : GetWID" + vbCrLf + _
                "XMLFile : " + XMLPath + XMLData + vbCrLf + _
                ex.Message, _
                MsgBoxStyle.Exclamation)
            GetWID = -1
        End Try
    End Function

    ''' <summary>
    ''' All three columns must match on one row. This identifies a specific spelling and sound
    ''' variant of the word.
    ''' </summary>
    Protected Function GetWID(ByVal Word As String, ByVal Sound As String, ByVal ALTSpell As String) As Long
        Try
            For Each DRow As DataRow In myDataSet.Tables("tblWords").Rows
                If DRow("Word") = Word And DRow("Sound") = Sound And DRow("ALTSpell") = ALTSpell Then
                    GetWID = DRow("WID")
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox( _
                "Error Fucntion : GetWID" + vbCrLf + _
                "XMLFile : " + XMLPath + XMLData + vbCrLf + _
                ex.Message, _
                MsgBoxStyle.Exclamation)
            GetWID = -1
        End Try
    End Function

    ''' <summary>
    ''' Checks whether the word with this WID already has a grammar type GType equal to Grammar.
    ''' Returns 1 on the first hit.
    ''' </summary>
    Protected Function GrammarExist(ByVal WID As Long, ByVal Grammar As String) As Integer
        Try
            GrammarExist = 0

            For Each DRow As DataRow In myDataSet.Tables("tblWordGrammars").Rows
                If DRow("WID") = WID And DRow("GType") = Grammar Then
                    GrammarExist += 1
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox( _
                "Error Fucntion : GrammarExist" + vbCrLf + _
                "XMLFile : " + XMLPath + XMLData + vbCrLf + _
                ex.Message, _
                MsgBoxStyle.Exclamation)
            GrammarExist = -1
        End Try
    End Function

    ''' <summary>
    ''' Matches on WID and root type RType only, ignoring RDescription.
    ''' </summary>
    Protected Function RootTypeExist(ByVal WID As Long, ByVal Root As String) As Integer
        Try
            RootTypeExist = 0

            For Each DRow As DataRow In myDataSet.Tables("tblWordGrammars").Rows
                If DRow("WID") = WID And DRow("RType") = Root Then
                    RootTypeExist += 1
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox( _
                "Error Fucntion : RootTypeExist" + vbCrLf + _
                "XMLFile : " + XMLPath + XMLData + vbCrLf + _
                ex.Message, _
                MsgBoxStyle.Exclamation)
            RootTypeExist = -1
        End Try
    End Function

    ''' <summary>
    ''' Adds RDescription to the match, so the same WID and RType with a different description
    ''' returns 0.
    ''' </summary>
    Protected Function RootTypeExist(ByVal WID As Long, ByVal Root As String, ByVal RootDescription As String) As Integer
        Try
            RootTypeExist = 0

            For Each DRow As DataRow In myDataSet.Tables("tblWordGrammars").Rows
                If DRow("WID") = WID And DRow("RType") = Root And DRow("RDescription") = RootDescription Then
                    RootTypeExist += 1
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox( _
                "Error Fucntion : RootTypeExist" + vbCrLf + _
                "XMLFile : " + XMLPath + XMLData + vbCrLf + _
                ex.Message, _
                MsgBoxStyle.Exclamation)
            RootTypeExist = -1
        End Try
    End Function

    ''' <summary>
    ''' Returns 1 if any tblWords row has this Word, whatever its Sound or ALTSpell.
    ''' </summary>
    Protected Function WordExist(ByVal Word As String) As Integer
        Try
            WordExist = 0

            For Each DRow As DataRow In myDataSet.Tables("tblWords").Rows
                If DRow("Word") = Word Then
                    WordExist += 1
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox( _
                "Error Fucntion : WordExist" + vbCrLf + _
                "XMLFile : " + XMLPath + XMLData + vbCrLf + _
                ex.Message, _
                MsgBoxStyle.Exclamation)
            WordExist = -1
        End Try
    End Function

    ''' <summary>
    ''' Existence counterpart of the WordDim overload of GetWID, with the same column choice. A
    ''' Field other than ALTSpell or Sound always gives 0.
    ''' </summary>
    Protected Function WordExist(ByVal Word As String, ByVal Field As WordDim, ByVal ValueOfDim As String) As Integer
        Try
            WordExist = 0

            For Each DRow As DataRow In myDataSet.Tables("tblWords").Rows
                If DRow("Word") = Word Then
                    Select Case Field
                        Case WordDim.ALTSpell
                            If DRow("ALTSpell") = ValueOfDim Then
                                WordExist += 1
                                Exit For
                            End If

                        Case WordDim.Sound
                            If DRow("Sound") = ValueOfDim Then
                                WordExist += 1
                                Exit For
                            End If
                    End Select
                End If
            Next
        Catch ex As Exception
            MsgBox( _
                "Error Fucntion : WordExist" + vbCrLf + _
                "XMLFile : " + XMLPath + XMLData + vbCrLf + _
                ex.Message, _
                MsgBoxStyle.Exclamation)
            WordExist = -1
        End Try
    End Function

    ''' <summary>
    ''' Existence counterpart of the three-argument GetWID. The match requires Word, Sound and
    ''' ALTSpell to agree on one row.
    ''' </summary>
    Protected Function WordExist(ByVal Word As String, ByVal Sound As String, ByVal ALTSpell As String) As Integer
        Try
            WordExist = 0

            For Each DRow As DataRow In myDataSet.Tables("tblWords").Rows
                If DRow("Word") = Word And DRow("Sound") = Sound And DRow("ALTSpell") = ALTSpell Then
                    WordExist += 1
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox( _
                "Error Fucntion : WordExist" + vbCrLf + _
                "XMLFile : " + XMLPath + XMLData + vbCrLf + _
                ex.Message, _
                MsgBoxStyle.Exclamation)
            WordExist = -1
        End Try
    End Function

#End Region

#Region "Delete"
    ''' <summary>
    ''' Returns True once the first row with this DID is removed from tblDefinitions, or False after
    ''' showing any exception. Related tblWordGrammars rows that refer to the DID are not touched
    ''' here.
    ''' </summary>
    Protected Function DeleteDefinition(ByVal DID As Long) As Boolean
        Dim DRow, ForDeleteRow As DataRow

        Try
            ' The matching row is only remembered inside the loop. Removing it while the For Each
            ' is still enumerating Rows would change the collection during iteration.
            For Each DRow In myDataSet.Tables("tblDefinitions").Rows
                If DRow("DID") = DID Then
                    ForDeleteRow = DRow
                    Exit For
                End If
            Next

            ' Rows.Remove takes the row out of the table entirely rather than marking it deleted,
            ' so it will not appear in a later WriteXml of this data set.
            myDataSet.Tables("tblDefinitions").Rows.Remove(ForDeleteRow)
            DeleteDefinition = True
        Catch ex As Exception
            MsgBox( _
                "Error Fucntion : DeleteDefinition" + vbCrLf + _
                "XMLFile : " + XMLPath + XMLData + vbCrLf + _
                ex.Message, _
                MsgBoxStyle.Exclamation)
            DeleteDefinition = False
        End Try
    End Function

#End Region

#Region "Get"
    ''' <summary>
    ''' Unlike the other checks, this has no Exit For, so it returns the true number of
    ''' tblWordGrammars rows matching all five fields. Two identical rows give 2, none give 0, and
    ''' an error gives -1.
    ''' </summary>
    Protected Function InformationExist(ByVal WID As Long, ByVal Grammar As String, ByVal Root As String, _
                                ByVal RootDescription As String, ByVal DID As Long) As Integer
        Try
            InformationExist = 0

            ' Each row is compared on all five columns with non-short-circuiting And. A comparison
            ' that throws on any column sends the whole call to the error path.
            For Each DRow As DataRow In myDataSet.Tables("tblWordGrammars").Rows
                If DRow("WID") = WID And DRow("GType") = Grammar And DRow("RType") = Root And _
                    DRow("RDescription") = RootDescription And DRow("DID") = DID Then
                    InformationExist += 1
                End If
            Next
        Catch ex As Exception
            MsgBox( _
                "Error Fucntion : InformationExist" + vbCrLf + _
                "XMLFile : " + XMLPath + XMLData + vbCrLf + _
                ex.Message, _
                MsgBoxStyle.Exclamation)

            ' -1 cannot be confused with a count, because a successful scan never goes below 0.
            InformationExist = -1
        End Try
    End Function

#End Region

End Class
