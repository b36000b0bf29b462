Option Strict Off
Option Explicit On 
Imports System.IO
Imports System.Xml

''' <summary>
''' Each value is taken from Information, so Grammar is 3, Root 4 and RootDescription 5, and
''' renumbering Information changes these too.
''' </summary>
Public Enum Type As Byte
    Grammar = Information.Grammar
    Root = Information.Root
    RootDescription = Information.RootDescription
End Enum

''' <summary>
''' UpdateWordInformation picks its target by these values: Definition and Example change
''' tblDefinitions, and the other three change tblWordGrammars.
''' </summary>
Public Enum Information As Byte
    Grammar = 3
    Root = 4
    RootDescription = 5
    Definition = 6
    Example = 7
End Enum

Public Enum WordDim As Byte
    Sound = 1
    ALTSpell = 2
End Enum

''' <summary>
''' Word.Word is 0 and the rest match WordDim; UpdateWord uses these values to pick the tblWords
''' column to change.
''' </summary>
Public Enum Word As Byte
    Word = 0
    Sound = 1
    ALTSpell = 2
End Enum

Public Structure STDefEx
    Public Definition As String
    Public Example As String
End Structure

Partial Public Class LexiconManagement
    Inherits Lexicon

#Region "Class Constructor"

#End Region

#Region "File Managment"
    ''' <summary>
    ''' Writes the whole dataset over XMLPath &amp; XMLData, replacing any existing file; any
    ''' exception shows a message box and returns False instead of throwing.
    ''' </summary>
    Public Function Save() As Boolean
        Try
            Using fs As New FileStream(XMLPath & XMLData, FileMode.Create)                 ' creates a new xml file
                Dim xw As New XmlTextWriter(fs, System.Text.Encoding.UTF8)
                myDataSet.WriteXml(xw)                                   ' Writs the xml data to the xml file  
                ' The writer is closed first so its buffered XML reaches the stream;
                ' XmlTextWriter.Close also closes the stream under it.
                xw.Close()
                fs.Close()
            End Using
            GC.Collect()
            Return True
        Catch e As System.Exception
            MsgBox("Error Fucntion : Save" & vbCrLf & e.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' XMLPath and XMLData are left unchanged, so a later Save or Close still writes the old file,
    ''' not FileName.
    ''' </summary>
    Public Function SaveAs(ByVal FileName As String) As Boolean
        Try
            Using fs As New FileStream(FileName, FileMode.Create)                 ' creates a new xml file
                Dim xw As New XmlTextWriter(fs, System.Text.Encoding.UTF8)
                myDataSet.WriteXml(xw)                                   ' Writs the xml data to the xml file  
                xw.Close()
                fs.Close()
            End Using
            GC.Collect()
            Return True
        Catch e As System.Exception
            MsgBox("Error Fucntion : SaveAs" & vbCrLf & e.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Clear runs only after the write succeeds, so a failed write keeps the data loaded and
    ''' returns False.
    ''' </summary>
    Public Function Close() As Boolean
        Try
            Using fs As New FileStream(XMLPath & XMLData, FileMode.Create)                 ' creates a new xml file
                Dim xw As New XmlTextWriter(fs, System.Text.Encoding.UTF8)
                myDataSet.WriteXml(xw)                                   ' Writs the xml data to the xml file  
                xw.Close()
                fs.Close()
            End Using
            myDataSet.Clear()
            GC.Collect()
            Return True
        Catch e As System.Exception
            MsgBox("Error Fucntion : Close" & vbCrLf & e.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
            Return False
        End Try
    End Function
#End Region

#Region "Device Function"
    ''' <summary>
    ''' Removes the word matched on all three fields and its tblWordGrammars rows, and passes a
    ''' definition on for deletion only when no other row uses it. Errors return False with no
    ''' message.
    ''' </summary>
    Public Function DeleteWord(ByVal Word As String, ByVal Sound As String, ByVal ALTSpell As String) As Boolean
        Dim myGrams As New Gram_s ' stands for Grammar Struct which contain definition, grammartype, definitiondescription etc...
        Dim GID As Integer ' Grammar Occurance
        Try
            Dim DeleteWID As Long = -1
            Dim dr As DataRow, drGrammar As DataRow, drDelete As DataRow
            ' Declare to hold the DeleteWID and to be deleted datarow
            For Each dr In myDataSet.Tables("tblWords").Rows 'grammar rows

                ' A word is identified by Word, Sound and ALTSpell together, and only the first
                ' matching row is taken.
                If (dr.Item("Word") = Word) And (dr.Item("Sound") = Sound) And (dr.Item("ALTSpell") = ALTSpell) Then
                    DeleteWID = CType(dr.Item("WID"), Long)
                    drDelete = dr
                    Exit For
                End If
            Next
            'to store all grams assigned to this word
            If DeleteWID <> -1 Then
                ' GID and DID pairs are collected before anything is removed, so the removals
                ' below never change a table while it is being looped over.
                For Each dr In myDataSet.Tables("tblWordGrammars").Rows 'grammar rows
                    If dr.Item("WID") = DeleteWID Then
                        myGrams.Add(CType(dr.Item("GID"), Long), CType(dr.Item("DID"), Long))  ' add the GID and the DID to the Struct Gram_s
                    End If
                Next
            End If

            ' process of deleting the word by checking all its gramms and see if it has only one grammar then delete the definetion too,  if more than one grammaer then dont delete definitions
            For Each wordGram As Gram In myGrams
                ' GID is reused as a counter of tblWordGrammars rows that share this DID, counted
                ' before this gram's own row is removed.
                GID = 0
                ' find the GID
                For Each dr In myDataSet.Tables("tblWordGrammars").Rows
                    If dr.Item("DID") = wordGram.DID Then
                        GID += 1
                    End If
                Next
                ' Example: two grams of this word sharing DID 7 give a count of 2 on the first
                ' pass, which keeps the definition, and 1 on the second, which deletes it.
                Select Case GID
                    Case 1
                        ' Assume a word have only one gramaer then no need to keep this definition for this grammar so DELETE IT
                        'NTI: NO NEED TO DELETE DEFINITION FROM tblDefinitions table since it can have a word appears AS AN EXAMPLE to it
                        'So here we remain the definition and just delete the word CID (WordGrammarID)
                        'but we have to keep track of the WID (WordID) that the deleted grammar is NOT used as an example for it
                        'So that we can delete it with the deletion of the most inclusive WID
                        For Each drGrammar In myDataSet.Tables("tblWordGrammars").Rows
                            ' Exit For leaves drGrammar on the row with this GID, so it can be
                            ' removed after the loop.
                            If drGrammar.Item("GID") = wordGram.GID Then Exit For
                        Next
                        myDataSet.Tables("tblWordGrammars").Rows.Remove(drGrammar) ' delete the gamar from tblWordGrammar
                        ' Here we deleted one grammar from tblWordGrammar whether or not tblDefinations has that definition for that grammar
                        DeleteDefinition(wordGram.DID) ' if tblDefination has definition in tblDefination 

                    ' Other rows still point to this DID, so only this row goes and the definition
                    ' is kept.
                    Case Is > 1
                        'Multipe grammar so just delete the word grammar from tblWordGrammar
                        For Each drGrammar In myDataSet.Tables("tblWordGrammars").Rows
                            If drGrammar.Item("GID") = wordGram.GID Then Exit For
                        Next
                        myDataSet.Tables("tblWordGrammars").Rows.Remove(drGrammar) ' delete the gamar from tblWordGrammar
                    Case Else
                        ' case 0 so we dont worry about it

                End Select
            Next   'gram
            ' The word row is removed last, after all of its grammar rows.
            myDataSet.Tables("tblWords").Rows.Remove(drDelete)
            Return True
        Catch e As System.Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds the word only when WordExist returns 0; an existing word also returns True, so the
    ''' result does not tell an insert from a duplicate.
    ''' </summary>
    Public Function InsertWord(ByVal Word As String, ByVal Sound As String, ByVal ALTSpell As String) As Boolean
        Try
            Dim Status As Integer = WordExist(Word, Sound, ALTSpell)
            If Status = 0 Then
                'If the word is not exist then insert the word
                Dim dr As DataRow
                dr = myDataSet.Tables("tblWords").NewRow()
                dr.Item("Word") = Word
                dr.Item("Sound") = Sound
                dr.Item("ALTSpell") = ALTSpell
                myDataSet.Tables("tblWords").Rows.Add(dr)
            End If
            Return True
        Catch e As System.Exception
            MsgBox("Error Fucntion : InsertWord" & vbCrLf & e.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Requires the word to exist already. It reuses a matching definition and example row or adds
    ''' one, then links the word to it through a tblWordGrammars row.
    ''' </summary>
    Public Function InsertWordInformation(ByVal Word As String, ByVal Sound As String, ByVal ALTSpell As String, ByVal Grammar As String, ByVal Root As String, ByVal RootDescription As String, ByVal Definition As String, ByVal Example As String) As Boolean
        Try
            Dim Status As Integer, DID As Long
            'Check the prsence of Word and return the id
            Dim WID As Long = GetWID(Word, Sound, ALTSpell)
            If WID > 0 Then
                'If the word has been inserted in tblWord We can add Word information
                'Check for the Definition and Example
                DID = GetDID(Definition, Example)
                ' A matching definition and example pair is shared by its DID rather than stored
                ' twice.
                If DID > 0 Then
                    'If the definition and exaple is exist then we can caltulate the status of the information which is consists of
                    'WID (Word ID since the user woun't define any word that is not in our database) GrammarType, RootType and RootDescription
                    ' and the DID which is the id of the definition and example
                    Status = InformationExist(WID, Grammar, Root, RootDescription, DID)
                    'If the information (WID,Grammar, Root,RootDescription and DID) Are not exist then let's insert to tblWordGrammars
                    If Status = 0 Then
                        Dim dr As DataRow
                        dr = myDataSet.Tables("tblWordGrammars").NewRow()
                        dr.Item("WID") = WID
                        dr.Item("GType") = Grammar
                        dr.Item("RType") = Root
                        dr.Item("RDescription") = RootDescription
                        dr.Item("DID") = DID
                        myDataSet.Tables("tblWordGrammars").Rows.Add(dr)
                    End If

                Else

                    'If the definition and example is not exist thenadd it to tblDefinitions
                    Dim dr As DataRow
                    dr = myDataSet.Tables("tblDefinitions").NewRow()
                    dr.Item("Definition") = Definition
                    dr.Item("Example") = Example
                    myDataSet.Tables("tblDefinitions").Rows.Add(dr)
                    ' Store the DID of the definition and example
                    DID = GetDID(Definition, Example)
                    'Insert the word information which is consists of
                    'WID (Word ID since the user woun't define any word that is not in our database) GrammarType, RootType and RootDescription
                    'and the DID which is the id of the definition and example
                    dr = myDataSet.Tables("tblWordGrammars").NewRow()
                    dr.Item("WID") = WID
                    dr.Item("GType") = Grammar
                    dr.Item("RType") = Root
                    dr.Item("RDescription") = RootDescription
                    dr.Item("DID") = DID
                    myDataSet.Tables("tblWordGrammars").Rows.Add(dr)
                End If

            Else
                MsgBox("Word [" & Word & ", " & Sound & "] does not exist in database.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
                Return False
            End If
            Return True
        Catch e As System.Exception
            MsgBox("Error Fucntion : InsertWordInformation" & vbCrLf & e.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Changes the column chosen by UpdateField on every row that matches all three fields, and
    ''' returns True even when no row matched.
    ''' </summary>
    Public Function UpdateWord(ByVal Word As String, ByVal Sound As String, ByVal ALTSpell As String, ByVal UpdateField As FennoTro.Word, ByVal UpdateValue As String) As Boolean
        Try
            Dim dr As DataRow
            For Each dr In myDataSet.Tables("tblWords").Rows
                ' searching for the given word to update 
                If (dr.Item("Word") = Word) And (dr.Item("Sound") = Sound) And (dr.Item("ALTSpell") = ALTSpell) Then
                    Select Case UpdateField
                        Case FennoTro.Word.ALTSpell
                            dr.Item("ALTSpell") = UpdateValue
                        Case FennoTro.Word.Sound
                            dr.Item("Sound") = UpdateValue
                        Case FennoTro.Word.Word
                            dr.Item("Word") = UpdateValue
                    End Select
                End If
            Next
            Return True
        Catch e As System.Exception
            MsgBox("Error Fucntion : UpdateWord" & vbCrLf & e.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
            Return False
        End Try
    End Function

    Public Function UpdateWordInformation(ByVal Word As String, ByVal Sound As String, ByVal ALTSpell As String, ByVal Grammar As String, ByVal Root As String, ByVal RootDescription As String, ByVal Definition As String, ByVal UpdateField As FennoTro.Information, ByVal Value As String) As Boolean
        Try
            Dim dr As DataRow
            Dim DID As Long = -1
            Dim WID As Long = GetWID(Word, Sound, ALTSpell)
            ' Only a WID above 0 means the word was found: GetWID gives 0 when none matches.
            If WID <= 0 Then Return False
            Select Case UpdateField
                Case Information.Definition, Information.Example
                    ' THERE IS A PROBLEM HERE WE CAN HAVE MULTIPILE RECORDS WITH THE SAME INFORMATION BUT WITH DIFFERENT WID
                    ' WE CAN SOLVE IT IF WE FORCE THE USER TO PROVIDE ALL INFORMATION TO  DELETE AND UPDATE ARE PIOINTED TO UCNIQUE 
                    ' INFORMATION WHICH IS (ITS GID Information SINCE IT HASK WID )
                    For Each dr In myDataSet.Tables("tblWordGrammars").Rows
                        ' search for the DID
                        If (dr.Item("WID") = WID) And (dr.Item("GType") = Grammar) And (dr.Item("RType") = Root) And (dr.Item("RDescription") = RootDescription) Then
                            ' Only the first matching link row's DID is used. That definition row
                            ' may be shared, so the change shows for every word linked to it.
                            DID = CType(dr.Item("DID"), Long)
                            Exit For
                        End If
                    Next
                    ' No link row matched, so nothing is changed.
                    If DID = -1 Then
                        Return False
                    End If
                    For Each dr In myDataSet.Tables("tblDefinitions").Rows
                        'search the of the Word
                        If dr.Item("DID") = DID Then
                            Select Case UpdateField
                                Case Information.Definition
                                    dr.Item("Definition") = Value
                                Case Information.Example
                                    dr.Item("Example") = Value
                            End Select
                        End If
                    Next
                Case Information.Grammar, Information.Root, Information.RootDescription
                    ' Unlike the Definition case, this changes every matching link row, not only
                    ' the first.
                    For Each dr In myDataSet.Tables("tblWordGrammars").Rows
                        ' search for the DID
                        If (dr.Item("WID") = WID) And (dr.Item("GType") = Grammar) And (dr.Item("RType") = Root) And (dr.Item("RDescription") = RootDescription) Then
                            Select Case UpdateField
                                Case Information.Grammar
                                    dr.Item("GType") = Value
                                Case Information.Root
                                    dr.Item("RType") = Value
                                Case Information.RootDescription
                                    dr.Item("RDescription") = Value
                            End Select
                        End If
                    Next
            End Select
            ' An UpdateField outside 3 to 7 changes nothing and still returns True.
            Return True
        Catch e As System.Exception
            MsgBox("Error Fucntion : UpdateWordInformation" & vbCrLf & e.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
            Return False
        End Try
    End Function
#End Region
End Class
