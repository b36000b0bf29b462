' Answers dictionary queries over a DataSet that the constructor fills once from
' TALRITEC_XMLData.xml and its schema. Each query matches tblWords rows against a Like pattern,
' follows their WID into tblWordGrammars and, where definitions or examples are needed, follows
' each grammar row's DID into tblDefinitions. Results are grouped by word text, and repeated
' values are dropped by scanning the lists built so far. Overloads taking an enmType hand the work
' to private variants that keep only grammar rows whose GType, RType or RDescription equals a
' given value. Separate helpers derive a per-character data file name and check XML files against
' the schema, caching passes.
Imports System.Xml
Imports system.Xml.Schema

''' <summary>
''' Ds is assigned only in the constructor, so every query on one instance reads the same loaded
''' tables; a new instance is needed to pick up changed data files.
''' </summary>
Public Class LexiconUser
    ''' <summary>
    ''' Maps a path string to the Boolean outcome of its last XMLValidateFile run. It belongs to the
    ''' instance, so each new LexiconUser starts with an empty cache.
    ''' </summary>
    Private Checked As New Hashtable()
    ''' <summary>
    ''' Holds tblWords (Word, WID, ALTSpell, Sound), tblWordGrammars (WID, DID, GType, RType,
    ''' RDescription) and tblDefinitions (DID, Definition, Example). The constructor sets it to
    ''' Nothing when loading yields no tables. Most queries then return Nothing, CheckGrammar and
    ''' CheckRoot return an empty list, and CheckRootDes, GetSound, GetGrammar and GetRoot use it
    ''' with no check, so the exception reaches their caller.
    ''' </summary>
    Private Ds As New DataSet
    ''' <summary>
    ''' Shared by all instances. The first constructor that finds it empty sets it to the current
    ''' directory, and later instances reuse that value even after the current directory changes.
    ''' </summary>
    Shared EXISTPath As String

    ''' <summary>
    ''' Builds one Dictionary entry for each run of consecutive tblWordGrammars rows sharing a WID
    ''' and DID, for each tblWords row whose text matches the Like pattern. An entry carries the
    ''' word, its ALTSpell, its sound, the distinct grammar types and root pairs gathered over the
    ''' run, and one Definition and Example taken from a tblDefinitions row with that DID. Returns
    ''' Nothing when Ds is Nothing or any step throws.
    ''' </summary>
    Public Function GetDictionary(ByVal word As String) As Dictionary
        Dim WordRow As DataRow
        Dim DefinitionRow As DataRow
        Dim DefRow As DataRow
        ' SubGrammars, SubRoots and SubSound are created once and reused. They are cleared between
        ' runs and words instead of being recreated, and each NewDictionary.Add below receives
        ' these same list objects.
        Dim SubGrammars As New Grammars
        Dim SubRoots As New Roots
        Dim SubSound As New Sounds
        Dim NewWordDictionary As New WordDictionary
        Dim NewDictionary As New Dictionary
        Dim SID As String
        Dim i, index As Integer
        ' Both flags are set back to False right after each check, so the next row starts with no
        ' duplicate found.
        Dim SkipGrammar, SkipRoot As Boolean

        Dim WID As Integer
        Dim DID As Integer
        Dim GType As String 'Grammar Type
        Dim RType As String
        Dim ModifiedWord As String
        Dim RTypeDescription As String
        Dim Def As String
        Dim Expl As String
        Dim WordText As String
        Dim SoundText As String


        Try
            ' Exit Try skips the Return, so with no data the caller gets Nothing rather than an
            ' empty Dictionary.
            If IsNothing(Ds) Then
                Exit Try
            End If

            For Each WordRow In Ds.Tables("tblWords").Rows
                ' Like treats the argument as a pattern: ? matches one character, * any run of
                ' characters, # one digit and [ ] a character list. A plain word matches itself,
                ' and a pattern can match many rows. The comparison follows the Option Compare
                ' setting in effect.
                If CType(WordRow("Word"), String) Like word Then
                    ' The sound list holds the sound of the current word row only. Clearing it
                    ' here keeps the previous word's sound out of this word's entries.
                    SubSound.Clear()
                    'Getting Extra Information
                    WID = CType(WordRow("WID"), Integer)
                    ' DataTable column lookup by name ignores case when no column matches exactly,
                    ' so "word" and "sound" reach the Word and Sound columns. A DBNull in ALTSpell
                    ' or Sound makes CType throw InvalidCastException, and the Catch then ends the
                    ' whole query.
                    WordText = CType(WordRow("word"), String)
                    ModifiedWord = CType(WordRow("ALTSpell"), String)
                    SoundText = CType(WordRow("sound"), String)
                    SubSound.Add(SoundText)

                    ' An index loop is needed because each row is compared with the row after it
                    ' to learn whether the current definition run continues.
                    For index = 0 To Ds.Tables("tblWordGrammars").Rows.Count - 1 'Fill Subscriptions
                        DefinitionRow = Ds.Tables("tblWordGrammars").Rows(index)
                        ' Rows of other words are passed over but still sit in the table order. A
                        ' run ends when the next row has another WID, so two rows of one DID
                        ' separated by another word's row give two separate entries.
                        If DefinitionRow("WID") = WID Then
                            DID = CType(DefinitionRow("DID"), Integer)
                            GType = CType(DefinitionRow("GType"), String)
                            RType = CType(DefinitionRow("RType"), String)
                            RTypeDescription = CType(DefinitionRow("RDescription"), String)

                            ' The last row has no successor, so when it belongs to this word it
                            ' closes its run in the final Else branch. Example: WID 5 has
                            ' consecutive rows (DID 1, noun), (DID 1, verb), (DID 2, noun) at the
                            ' end of the table. The first adds noun and waits. The second adds
                            ' verb, sees DID 2 next, writes DID 1 with grammars noun and verb,
                            ' then clears. The third is the last row, so it adds noun and writes
                            ' DID 2 with noun alone.
                            If index < Ds.Tables("tblWordGrammars").Rows.Count - 1 Then 'If it went not out of range
                                ' When the next row has the same DID and WID, this row only adds
                                ' to the lists and nothing is written yet. Another DID or another
                                ' WID ends the run.
                                If DID = Ds.Tables("tblWordGrammars").Rows(index + 1).Item("DID") And WID = Ds.Tables("tblWordGrammars").Rows(index + 1).Item("WID") Then 'if the next row belongs to same Definition then fill lists else fill subscruptions
                                    'Checking Grammar
                                    For i = 0 To SubGrammars.Count - 1
                                        ' Linear scan over the grammar types gathered so far in
                                        ' this run. The first equal value stops the scan and marks
                                        ' this type as present. Equality follows Option Compare.
                                        If GType = SubGrammars(i) Then
                                            SkipGrammar = True
                                            Exit For
                                        End If
                                    Next


                                    'Adding Grammar it is not Exsit
                                    If SkipGrammar = False Then
                                        ' Blank or whitespace-only grammar types are not stored,
                                        ' so a run made only of blank types writes entries with an
                                        ' empty grammar list.
                                        If Trim(GType) <> "" Then
                                            SubGrammars.Add(GType)
                                        End If
                                    End If
                                    ' One flag serves all three branches, so it is cleared here,
                                    ' or the next row's grammar would be skipped.
                                    SkipGrammar = False

                                    'Checking Roots and RootDescriptions
                                    For i = 0 To SubRoots.Count - 1
                                        With SubRoots.Item(i)
                                            ' A root counts as a repeat only when both the root
                                            ' type and its description match. The same root with a
                                            ' different description is kept as a second pair.
                                            If RType = .Root And RTypeDescription = .Description Then
                                                SkipRoot = True
                                                Exit For
                                            End If
                                        End With
                                    Next
                                    'Adding Root and their Descriptions if it is not exist

                                    If SkipRoot = False Then
                                        ' A pair is kept when either part is non-blank, so a root
                                        ' with an empty description, or a description with no
                                        ' root, still appears.
                                        If Trim(RType) <> "" Or Trim(RTypeDescription) <> "" Then
                                            SubRoots.Add(RType, RTypeDescription)
                                        End If
                                    End If
                                    SkipRoot = False
                                Else 'Seperate Grammars and Roots
                                    'Checking Grammar
                                    For i = 0 To SubGrammars.Count - 1
                                        If GType = SubGrammars(i) Then
                                            SkipGrammar = True
                                            Exit For
                                        End If
                                    Next


                                    If SkipGrammar = False Then
                                        If Trim(GType) <> "" Then
                                            SubGrammars.Add(GType)
                                        End If
                                    End If
                                    SkipGrammar = False

                                    'Checking Roots and RootDescription
                                    For i = 0 To SubRoots.Count - 1
                                        With SubRoots.Item(i)
                                            If RType = .Root And RTypeDescription = .Description Then
                                                SkipRoot = True
                                                Exit For
                                            End If
                                        End With
                                    Next

                                    If SkipRoot = False Then
                                        If Trim(RType) <> "" Or Trim(RTypeDescription) <> "" Then
                                            SubRoots.Add(RType, RTypeDescription)
                                        End If
                                    End If
                                    SkipRoot = False


                                    ' Each tblDefinitions row with this DID becomes its own entry,
                                    ' sharing the run's word, spelling, sound, grammars and roots,
                                    ' in definitions-table order. A DID with no definition rows
                                    ' writes nothing, and the gathered values are cleared below
                                    ' all the same.
                                    For Each DefRow In Ds.Tables("tblDefinitions").Rows
                                        If DefRow("DID") = DID Then
                                            Def = CType(DefRow("Definition"), String)
                                            Expl = CType(DefRow("Example"), String)
                                            NewDictionary.Add(WordText, ModifiedWord, SubSound, SubGrammars, SubRoots, Def, Expl)
                                        End If
                                    Next
                                    ' These are the list objects just passed to Add. Clearing them
                                    ' starts the next run empty.
                                    SubGrammars.Clear()
                                    SubRoots.Clear()
                                End If 'Done with this definition Row
                            Else 'Definition Rows Ends Here
                                'Checking Grammar
                                For i = 0 To SubGrammars.Count - 1
                                    ' Same merge as the other two branches. This branch runs for
                                    ' the table's last row and always writes that row's run
                                    ' afterwards.
                                    If GType = SubGrammars(i) Then
                                        SkipGrammar = True
                                        Exit For
                                    End If
                                Next

                                If SkipGrammar = False Then
                                    If Trim(GType) <> "" Then
                                        SubGrammars.Add(GType)
                                    End If
                                End If
                                SkipGrammar = False

                                'Checking Roots and RootDescription
                                For i = 0 To SubRoots.Count - 1
                                    With SubRoots.Item(i)
                                        If RType = .Root And RTypeDescription = .Description Then
                                            SkipRoot = True
                                            Exit For
                                        End If
                                    End With
                                Next

                                If SkipRoot = False Then
                                    If Trim(RType) <> "" Or Trim(RTypeDescription) <> "" Then
                                        SubRoots.Add(RType, RTypeDescription)
                                    End If
                                End If
                                SkipRoot = False

                                ' Same output step as the middle branch: one entry for each
                                ' definition row of the closing DID.
                                For Each DefRow In Ds.Tables("tblDefinitions").Rows
                                    If DefRow("DID") = DID Then
                                        Def = CType(DefRow("Definition"), String)
                                        Expl = CType(DefRow("Example"), String)
                                        NewDictionary.Add(WordText, ModifiedWord, SubSound, SubGrammars, SubRoots, Def, Expl)
                                    End If
                                Next
                                SubGrammars.Clear()
                                SubRoots.Clear()
                            End If 'Done with this definition Row
                        End If

                        SID = CType(DefinitionRow("DID"), String)
                    Next
                    SID = Nothing
                End If

            Next

            ' A pattern that matches no word, or matched words with no grammar rows, leaves the
            ' Dictionary empty rather than Nothing.
            Return NewDictionary
        Catch ex As Exception
                ' After the message, control falls to End Function, so the caller gets Nothing and
                ' any entries already built are lost.
                MsgBox(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Get Def And Exmp for a word
    ''' </summary>
    ''' <param name="pWord">Word Requested</param>
    ''' <returns>WordDefinitionExample </returns>
    ''' <remarks></remarks>
    Public Function GetDefinitionExample(ByVal pWord As String) As WordDefinitionExample
        ' The declarations sit inside the Try as well, so every failure, including a missing
        ' table, shows its message and returns Nothing.
        Try
            Dim WordRow, DefRow, GrammarRow As DataRow
            Dim DefID As String
            Dim i As Integer
            Dim WordDefEx As New WordDefinitionExample
            Dim EachWordDefEx As New STDefEx
            Dim NewWDE As New WDE

            Dim SkipDefEx, SkipWord As Boolean
            Dim WID As String

            ' No data: Exit Try passes over the Return, and the function yields Nothing.
            If IsNothing(Ds) Then
                Exit Try
            End If

            ' Three nested scans: matching tblWords rows, that word's tblWordGrammars rows by WID,
            ' then the tblDefinitions rows for each grammar row's DID. Each matched word rescans
            ' the whole grammar and definition tables.
            For Each WordRow In Ds.Tables("tblWords").Rows
                If CType(WordRow("Word"), String) Like pWord Then
                    ' WID is kept as a String, and the comparison with the cell below is
                    ' late-bound, so a numeric WID column still compares with its text form.
                    WID = CType(WordRow("WID"), String)
                    For Each GrammarRow In Ds.Tables("tblWordGrammars").Rows
                        If GrammarRow("WID") = WID Then
                            ' Several grammar rows of one WID can name the same DID, so the same
                            ' definition rows can be reached more than once. The pair check below
                            ' keeps such repeats out of the result.
                            DefID = CType(GrammarRow("DID"), String)
                            For Each DefRow In Ds.Tables("tblDefinitions").Rows
                                If DefRow("DID") = DefID Then
                                    ' Entries are matched by word text, so two tblWords rows with
                                    ' one spelling but different WIDs share a single entry. The
                                    ' scan does not stop at a match; the flags only record it.
                                    For i = 0 To WordDefEx.Count - 1 'See if that word is in the WDE list
                                        If WordRow("Word") = WordDefEx.Item(i).Word Then
                                            For x = 0 To WordDefEx.Item(i).DefinitionExample.Count - 1
                                                ' A pair is a repeat only when both Definition and
                                                ' Example equal an existing pair of this word.
                                                If DefRow("Definition") = WordDefEx.Item(i).DefinitionExample(x).Definition And DefRow("Example") = WordDefEx.Item(i).DefinitionExample(x).Example Then
                                                    SkipDefEx = True
                                                End If
                                            Next
                                            If SkipDefEx = False Then
                                                ' A new object is made here because the previous one
                                                ' is already held by the list.
                                                EachWordDefEx = New STDefEx
                                                EachWordDefEx.Definition = CType(DefRow("Definition"), String)
                                                EachWordDefEx.Example = CType(DefRow("Example"), String)
                                                WordDefEx.Item(i).DefinitionExample.Add(EachWordDefEx)
                                                EachWordDefEx = Nothing
                                            End If
                                            ' Records that this word already has an entry, so none
                                            ' is created below. The flag stays set until the next
                                            ' tblWords row begins.
                                            SkipWord = True
                                        End If
                                        SkipDefEx = False
                                    Next
                                    ' Example: rows 'a' with WID 1 and 'a' with WID 2 whose
                                    ' definitions both give the pair (d1, e1). The first row
                                    ' creates an entry 'a' holding (d1, e1). The second finds that
                                    ' entry and the same pair, and adds nothing, leaving one entry
                                    ' with one pair.
                                    If SkipWord = False Then 'Word is not in the WDE List, so add it
                                        NewWDE = New WDE 'new item for wde
                                        EachWordDefEx = New STDefEx

                                        NewWDE.Word = CType(WordRow("Word"), String)
                                        EachWordDefEx.Definition = CType(DefRow("Definition"), String)
                                        EachWordDefEx.Example = CType(DefRow("Example"), String)
                                        NewWDE.DefinitionExample.Add(EachWordDefEx)
                                        WordDefEx.Add(NewWDE)
                                        EachWordDefEx = Nothing
                                        NewWDE = Nothing
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
                ' Cleared for every tblWords row, matched or not.
                SkipWord = False
            Next
            ' An empty result means no match, and Nothing means no data or an error.
            Return WordDefEx
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Chooses the filtered variant by pField. Any other enmType value reaches End Function with no
    ''' Return, so the caller gets Nothing. There is no Try here, and each variant catches its own
    ''' errors.
    ''' </summary>
    Public Function GetDefinitionExample(ByVal pWord As String, ByVal pField As enmType, ByVal pValue As String) As WordDefinitionExample
        If pField = enmType.Grammar Then
            Return GDefExGrammar(pWord, pValue)
        ElseIf pField = enmType.Root Then
            Return GDefExRoot(pWord, pValue)
        ElseIf pField = enmType.RootDescripton Then
            Return GDefExRootDes(pWord, pValue)
        Else

        End If

    End Function
    ''' <summary>
    ''' Getting Definition and Example by Grammar
    ''' </summary>
    ''' <param name="pWord">Word </param>
    ''' <param name="pValue">Grammar</param>
    ''' <returns>Word, Definition, Example</returns>
    ''' <remarks></remarks>
    Private Function GDefExGrammar(ByVal pWord As String, ByVal pValue As String) As WordDefinitionExample
        ' Same traversal and merging as GetDefinitionExample(pWord), with one extra test: a
        ' grammar row counts only when its GType equals pValue.
        Try
            Dim WordRow, DefRow, GrammarRow As DataRow
            Dim DefID As String
            Dim i As Integer
            Dim WordDefEx As New WordDefinitionExample
            Dim EachWordDefEx As New STDefEx
            Dim NewWDE As New WDE

            Dim SkipDefEx, SkipWord As Boolean
            Dim WID As String

            If IsNothing(Ds) Then
                Exit Try
            End If

            For Each WordRow In Ds.Tables("tblWords").Rows
                If CType(WordRow("Word"), String) Like pWord Then
                    WID = CType(WordRow("WID"), String)
                    For Each GrammarRow In Ds.Tables("tblWordGrammars").Rows
                        If GrammarRow("WID") = WID Then
                            ' Example: WID 3 has rows (DID 7, noun) and (DID 8, verb). With pValue
                            ' noun, only DID 7's definition and example pairs are gathered. A word
                            ' with no noun row contributes nothing and gets no entry.
                            If GrammarRow("GType") = pValue Then
                                DefID = CType(GrammarRow("DID"), String)
                                For Each DefRow In Ds.Tables("tblDefinitions").Rows
                                    If DefRow("DID") = DefID Then
                                        ' Merging by word text and by pair equality works as in
                                        ' the unfiltered method.
                                        For i = 0 To WordDefEx.Count - 1
                                            If WordRow("Word") = WordDefEx.Item(i).Word Then
                                                For x = 0 To WordDefEx.Item(i).DefinitionExample.Count - 1
                                                    If DefRow("Definition") = WordDefEx.Item(i).DefinitionExample(x).Definition And DefRow("Example") = WordDefEx.Item(i).DefinitionExample(x).Example Then
                                                        SkipDefEx = True
                                                    End If
                                                Next
                                                If SkipDefEx = False Then
                                                    EachWordDefEx = New STDefEx
                                                    EachWordDefEx.Definition = CType(DefRow("Definition"), String)
                                                    EachWordDefEx.Example = CType(DefRow("Example"), String)
                                                    WordDefEx.Item(i).DefinitionExample.Add(EachWordDefEx)
                                                    EachWordDefEx = Nothing
                                                End If
                                                SkipWord = True
                                            End If
                                            SkipDefEx = False
                                        Next
                                        If SkipWord = False Then
                                            NewWDE = New WDE
                                            EachWordDefEx = New STDefEx
                                            NewWDE.Word = CType(WordRow("Word"), String)
                                            EachWordDefEx.Definition = CType(DefRow("Definition"), String)
                                            EachWordDefEx.Example = CType(DefRow("Example"), String)
                                            NewWDE.DefinitionExample.Add(EachWordDefEx)
                                            WordDefEx.Add(NewWDE)
                                            EachWordDefEx = Nothing
                                            NewWDE = Nothing
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
                SkipWord = False
            Next
            ' Empty when no matched word has a grammar row of that type.
            Return WordDefEx
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Getting Defintion and Example by Root
    ''' </summary>
    ''' <param name="pWord">Word Request</param>
    ''' <param name="pValue">Root</param>
    ''' <returns>Word, Definition, Example</returns>
    ''' <remarks></remarks>
    Private Function GDefExRoot(ByVal pWord As String, ByVal pValue As String) As WordDefinitionExample
        ' Mirrors GDefExGrammar but filters grammar rows on RType. The root description plays no
        ' part in the match.
        Try
            Dim WordRow, DefRow, GrammarRow As DataRow
            Dim DefID As String
            Dim i As Integer
            Dim WordDefEx As New WordDefinitionExample
            Dim EachWordDefEx As New STDefEx
            Dim NewWDE As New WDE

            Dim SkipDefEx, SkipWord As Boolean
            Dim WID As String

            If IsNothing(Ds) Then
                Exit Try
            End If

            For Each WordRow In Ds.Tables("tblWords").Rows
                If CType(WordRow("Word"), String) Like pWord Then
                    WID = CType(WordRow("WID"), String)
                    For Each GrammarRow In Ds.Tables("tblWordGrammars").Rows
                        If GrammarRow("WID") = WID Then
                            ' Rows that share an RType but differ in RDescription all pass, so the
                            ' pairs of their DIDs are merged under one word.
                            If GrammarRow("RType") = pValue Then
                                DefID = CType(GrammarRow("DID"), String)
                                For Each DefRow In Ds.Tables("tblDefinitions").Rows
                                    If DefRow("DID") = DefID Then
                                        For i = 0 To WordDefEx.Count - 1
                                            If WordRow("Word") = WordDefEx.Item(i).Word Then
                                                For x = 0 To WordDefEx.Item(i).DefinitionExample.Count - 1
                                                    If DefRow("Definition") = WordDefEx.Item(i).DefinitionExample(x).Definition And DefRow("Example") = WordDefEx.Item(i).DefinitionExample(x).Example Then
                                                        SkipDefEx = True
                                                    End If
                                                Next
                                                If SkipDefEx = False Then
                                                    EachWordDefEx = New STDefEx
                                                    EachWordDefEx.Definition = CType(DefRow("Definition"), String)
                                                    EachWordDefEx.Example = CType(DefRow("Example"), String)
                                                    WordDefEx.Item(i).DefinitionExample.Add(EachWordDefEx)
                                                    EachWordDefEx = Nothing
                                                End If
                                                SkipWord = True
                                            End If
                                            SkipDefEx = False
                                        Next
                                        If SkipWord = False Then
                                            NewWDE = New WDE
                                            EachWordDefEx = New STDefEx
                                            NewWDE.Word = CType(WordRow("Word"), String)
                                            EachWordDefEx.Definition = CType(DefRow("Definition"), String)
                                            EachWordDefEx.Example = CType(DefRow("Example"), String)
                                            NewWDE.DefinitionExample.Add(EachWordDefEx)
                                            WordDefEx.Add(NewWDE)
                                            EachWordDefEx = Nothing
                                            NewWDE = Nothing
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
                SkipWord = False
            Next
            ' Empty when no matched word has a row with that root type, and Nothing after an
            ' error.
            Return WordDefEx
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Getting Defintion and Example by Root description
    ''' </summary>
    ''' <param name="pWord">Word Request</param>
    ''' <param name="pValue">Root Description</param>
    ''' <returns>Word, Definition, Example</returns>
    ''' <remarks></remarks>
    Private Function GDefExRootDes(ByVal pWord As String, ByVal pValue As String) As WordDefinitionExample
        ' Mirrors GDefExRoot but tests RDescription. Rows with a matching description pass
        ' whatever their RType.
        Try
            Dim WordRow, DefRow, GrammarRow As DataRow
            Dim DefID As String
            Dim i As Integer
            Dim WordDefEx As New WordDefinitionExample
            Dim EachWordDefEx As New STDefEx
            Dim NewWDE As New WDE

            Dim SkipDefEx, SkipWord As Boolean
            Dim WID As String

            If IsNothing(Ds) Then
                Exit Try
            End If

            For Each WordRow In Ds.Tables("tblWords").Rows
                If CType(WordRow("Word"), String) Like pWord Then
                    WID = CType(WordRow("WID"), String)
                    For Each GrammarRow In Ds.Tables("tblWordGrammars").Rows
                        If GrammarRow("WID") = WID Then
                            ' Example: rows (DID 2, root R1, description D) and (DID 3, root R2,
                            ' description D) both pass for pValue D, so the pairs of DIDs 2 and 3
                            ' join one entry per word.
                            If GrammarRow("RDescription") = pValue Then
                                DefID = CType(GrammarRow("DID"), String)
                                For Each DefRow In Ds.Tables("tblDefinitions").Rows
                                    If DefRow("DID") = DefID Then
                                        For i = 0 To WordDefEx.Count - 1
                                            If WordRow("Word") = WordDefEx.Item(i).Word Then
                                                For x = 0 To WordDefEx.Item(i).DefinitionExample.Count - 1
                                                    If DefRow("Definition") = WordDefEx.Item(i).DefinitionExample(x).Definition And DefRow("Example") = WordDefEx.Item(i).DefinitionExample(x).Example Then
                                                        SkipDefEx = True
                                                    End If
                                                Next
                                                If SkipDefEx = False Then
                                                    EachWordDefEx = New STDefEx
                                                    EachWordDefEx.Definition = CType(DefRow("Definition"), String)
                                                    EachWordDefEx.Example = CType(DefRow("Example"), String)
                                                    WordDefEx.Item(i).DefinitionExample.Add(EachWordDefEx)
                                                    EachWordDefEx = Nothing
                                                End If
                                                SkipWord = True
                                            End If
                                            SkipDefEx = False
                                        Next
                                        If SkipWord = False Then
                                            NewWDE = New WDE
                                            EachWordDefEx = New STDefEx
                                            NewWDE.Word = CType(WordRow("Word"), String)
                                            EachWordDefEx.Definition = CType(DefRow("Definition"), String)
                                            EachWordDefEx.Example = CType(DefRow("Example"), String)
                                            NewWDE.DefinitionExample.Add(EachWordDefEx)
                                            WordDefEx.Add(NewWDE)
                                            EachWordDefEx = Nothing
                                            NewWDE = Nothing
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
                SkipWord = False
            Next
            Return WordDefEx
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' getting word Defition by Grammar, Root, Root description
    ''' </summary>
    ''' <param name="pWord">Word request</param>
    ''' <param name="pField">Grammar/Root/Root description</param>
    ''' <returns>Word, Definition</returns>
    ''' <remarks></remarks>
    Public Function GetDefinition(ByVal pWord As String, ByVal pField As enmType, ByVal pValue As String) As WordDefinition
        ' Chooses the filtered variant by pField. An unlisted pField reaches End Function and
        ' yields Nothing. This overload has its own Try, while the GetDefinitionExample dispatcher
        ' has none.
        Try
            If pField = enmType.Grammar Then
                Return GDEFGrammar(pWord, pValue)
            ElseIf pField = enmType.Root Then
                Return GDEFRoot(pWord, pValue)
            ElseIf pField = enmType.RootDescripton Then
                Return GDEFRootDes(pWord, pValue)
            Else

            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Collects, per matched word text, the distinct Definition strings of DIDs reached through
    ''' grammar rows whose RDescription equals pValue. Examples are ignored, so two definitions that
    ''' differ only by example become one.
    ''' </summary>
    Private Function GDEFRootDes(ByVal pWord As String, ByVal pValue As String) As WordDefinition
        Try
            Dim WordRow, DefRow, GrammarRow As DataRow
            ' DefID and WID are Integers here, unlike the String copies in the example methods. A
            ' cell that cannot convert makes CType throw, and the Catch returns Nothing.
            Dim DefID As Integer
            Dim i As Integer
            Dim WordDef As New WordDefinition
            Dim EachWordDef As New WD
            Dim SkipDef, SkipWord As Boolean
            Dim WID As Integer

            If IsNothing(Ds) Then
                Exit Try
            End If

            For Each WordRow In Ds.Tables("tblWords").Rows
                If CType(WordRow("Word"), String) Like pWord Then
                    WID = CType(WordRow("WID"), Integer)
                    For Each GrammarRow In Ds.Tables("tblWordGrammars").Rows
                        If GrammarRow("WID") = WID Then
                            If GrammarRow("RDescription") = pValue Then
                                DefID = CType(GrammarRow("DID"), Integer)
                                For Each DefRow In Ds.Tables("tblDefinitions").Rows
                                    If DefRow("DID") = DefID Then
                                        For i = 0 To WordDef.Count - 1
                                            ' Entries are matched by word text. A found entry gets
                                            ' the definition appended unless an equal string is
                                            ' already in its list.
                                            If WordRow("Word") = WordDef.Item(i).Word Then
                                                For x = 0 To WordDef.Item(i).Definition.Count - 1
                                                    If DefRow("Definition") = WordDef.Item(i).Definition(x) Then
                                                        SkipDef = True
                                                    End If
                                                Next
                                                If SkipDef = False Then
                                                    WordDef.Item(i).Definition.Add(CType(DefRow("Definition"), String))
                                                End If
                                                SkipWord = True
                                            End If
                                            SkipDef = False
                                        Next
                                        If SkipWord = False Then
                                            EachWordDef = New WD
                                            EachWordDef.Word = CType(WordRow("Word"), String)
                                            EachWordDef.Definition.Add(DefRow("Definition"))
                                            WordDef.Add(EachWordDef)
                                            EachWordDef = Nothing 'Reset for the next definition
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
                SkipWord = False
            Next
            ' Empty when nothing matches the description, and Nothing when Ds is Nothing or an
            ' error occurs.
            Return WordDef
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same as GDEFRootDes with the filter on RType instead of RDescription.
    ''' </summary>
    Private Function GDEFRoot(ByVal pWord As String, ByVal pValue As String) As WordDefinition
        Try

            Dim WordRow, DefRow, GrammarRow As DataRow
            Dim DefID As Integer
            Dim i As Integer
            Dim WordDef As New WordDefinition
            Dim EachWordDef As New WD
            Dim SkipDef, SkipWord As Boolean
            Dim WID As Integer

            If IsNothing(Ds) Then
                Exit Try
            End If

            For Each WordRow In Ds.Tables("tblWords").Rows
                If CType(WordRow("Word"), String) Like pWord Then
                    WID = CType(WordRow("WID"), Integer)
                    For Each GrammarRow In Ds.Tables("tblWordGrammars").Rows
                        If GrammarRow("WID") = WID Then
                            ' Example: 'run' with WID 4 has rows (DID 1, root R) and (DID 2, root
                            ' Q). With pValue R, only DID 1's definitions are listed under 'run'.
                            If GrammarRow("RType") = pValue Then
                                DefID = CType(GrammarRow("DID"), Integer)
                                For Each DefRow In Ds.Tables("tblDefinitions").Rows
                                    If DefRow("DID") = DefID Then
                                        For i = 0 To WordDef.Count - 1
                                            If WordRow("Word") = WordDef.Item(i).Word Then
                                                For x = 0 To WordDef.Item(i).Definition.Count - 1
                                                    If DefRow("Definition") = WordDef.Item(i).Definition(x) Then
                                                        SkipDef = True
                                                    End If
                                                Next
                                                If SkipDef = False Then
                                                    WordDef.Item(i).Definition.Add(CType(DefRow("Definition"), String))
                                                End If
                                                SkipWord = True
                                            End If
                                            SkipDef = False
                                        Next
                                        If SkipWord = False Then
                                            EachWordDef = New WD
                                            EachWordDef.Word = CType(WordRow("Word"), String)
                                            EachWordDef.Definition.Add(DefRow("Definition"))
                                            WordDef.Add(EachWordDef)
                                            EachWordDef = Nothing 'Reset for the next definition
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
                SkipWord = False
            Next
            Return WordDef
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Getting Word Defintion By grammar
    ''' </summary>
    ''' <param name="pWord">Word Request</param>
    ''' <param name="pValue">Grammar</param>
    ''' <returns>Arreary Word, Definition</returns>
    ''' <remarks></remarks>
    Private Function GDEFGrammar(ByVal pWord As String, ByVal pValue As String) As WordDefinition
        ' Same as GDEFRoot with the filter on GType.
        Try
            Dim WordRow, DefRow, GrammarRow As DataRow
            Dim DefID As Integer
            Dim i As Integer
            Dim WordDef As New WordDefinition
            Dim EachWordDef As New WD
            Dim SkipDef, SkipWord As Boolean
            Dim WID As Integer

            If IsNothing(Ds) Then
                Exit Try
            End If

            For Each WordRow In Ds.Tables("tblWords").Rows
                If CType(WordRow("Word"), String) Like pWord Then
                    WID = CType(WordRow("WID"), Integer)
                    For Each GrammarRow In Ds.Tables("tblWordGrammars").Rows
                        If GrammarRow("WID") = WID Then
                            ' A word with rows for several grammar types contributes only the
                            ' definitions whose DID sits on a row of the requested type.
                            If GrammarRow("GType") = pValue Then
                                DefID = CType(GrammarRow("DID"), Integer)
                                For Each DefRow In Ds.Tables("tblDefinitions").Rows
                                    If DefRow("DID") = DefID Then
                                        For i = 0 To WordDef.Count - 1
                                            If WordRow("Word") = WordDef.Item(i).Word Then
                                                For x = 0 To WordDef.Item(i).Definition.Count - 1
                                                    If DefRow("Definition") = WordDef.Item(i).Definition(x) Then
                                                        SkipDef = True
                                                    End If
                                                Next
                                                If SkipDef = False Then
                                                    WordDef.Item(i).Definition.Add(CType(DefRow("Definition"), String))
                                                End If
                                                SkipWord = True
                                            End If
                                            SkipDef = False
                                        Next
                                        If SkipWord = False Then
                                            EachWordDef = New WD
                                            EachWordDef.Word = CType(WordRow("Word"), String)
                                            EachWordDef.Definition.Add(DefRow("Definition"))
                                            WordDef.Add(EachWordDef)
                                            EachWordDef = Nothing 'Reset for the next definition
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
                SkipWord = False
            Next
            Return WordDef
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Getting word Defition
    ''' </summary>
    ''' <param name="pWord">Word request</param>
    ''' <returns>Word, definition</returns>
    ''' <remarks></remarks>
    Public Function GetDefinition(ByVal pWord As String) As WordDefinition
        ' Collects the definitions of all DIDs linked to each matched word, without filtering the
        ' grammar rows, storing each definition string once per word text.
        Try

            Dim WordRow, DefRow, GrammarRow As DataRow
            Dim DefID As String
            Dim i As Integer
            Dim WordDef As New WordDefinition
            Dim EachWordDef As New WD
            Dim SkipDef, SkipWord As Boolean
            Dim WID As String

            If IsNothing(Ds) Then
                Exit Try
            End If
            For Each WordRow In Ds.Tables("tblWords").Rows
                If CType(WordRow("Word"), String) Like pWord Then
                    WID = CType(WordRow("WID"), String)
                    For Each GrammarRow In Ds.Tables("tblWordGrammars").Rows
                        ' Example: 'run' with WID 4 linked to DIDs 1 and 2, whose single
                        ' definitions are d1 and d2, gives one entry 'run' holding d1 then d2. The
                        ' order follows tblWordGrammars rows and then tblDefinitions rows.
                        If GrammarRow("WID") = WID Then
                            DefID = CType(GrammarRow("DID"), String)
                            For Each DefRow In Ds.Tables("tblDefinitions").Rows
                                If DefRow("DID") = DefID Then
                                    For i = 0 To WordDef.Count - 1
                                        If WordRow("Word") = WordDef.Item(i).Word Then
                                            For x = 0 To WordDef.Item(i).Definition.Count - 1
                                                ' The x loop does not stop at a match; it only sets
                                                ' the flag that blocks the append below.
                                                If DefRow("Definition") = WordDef.Item(i).Definition(x) Then
                                                    SkipDef = True
                                                End If
                                            Next
                                            If SkipDef = False Then
                                                WordDef.Item(i).Definition.Add(CType(DefRow("Definition"), String))
                                            End If
                                            SkipWord = True
                                        End If
                                        SkipDef = False
                                    Next
                                    If SkipWord = False Then
                                        EachWordDef = New WD
                                        EachWordDef.Word = CType(WordRow("Word"), String)
                                        EachWordDef.Definition.Add(DefRow("Definition"))
                                        WordDef.Add(EachWordDef)
                                        EachWordDef = Nothing 'Reset for the next definition
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
                SkipWord = False
            Next
            ' An empty list means no matched word reached any definition.
            Return WordDef
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Getting words by Grammar, Root, Root description
    ''' </summary>
    ''' <param name="pWord">Word request</param>
    ''' <param name="pField">Grammar/Root/Root description</param>
    ''' <returns>List of Words</returns>
    ''' <remarks></remarks>
    Public Function GetWord(ByVal pWord As String, ByVal pField As enmType, ByVal pValue As String) As Words
        ' Dispatches on pField, and other values return Nothing. There is no Try, and CheckRootDes
        ' has none of its own, so errors from that branch reach the caller.
        If pField = enmType.Grammar Then
            Return CheckGrammar(pWord, pValue)
        ElseIf pField = enmType.Root Then
            Return CheckRoot(pWord, pValue)
        ElseIf pField = enmType.RootDescripton Then
            Return CheckRootDes(pWord, pValue)
        End If
    End Function

    ''' <summary>
    ''' Getting words which have the grammar
    ''' </summary>
    ''' <param name="pWord">Word Request</param>
    ''' <returns>List of Words</returns>
    ''' <remarks></remarks>
    Public Function CheckGrammar(ByVal pWord As String, ByVal pGrammar As String) As Words
        ' Lists each distinct word text that matches pWord and has at least one grammar row with
        ' GType equal to pGrammar.
        Dim Row, WordRow As DataRow
        Dim WordList As New Words
        Dim Found As Boolean
        Try
            ' When Ds is Nothing this returns an empty list, unlike the definition queries, which
            ' return Nothing.
            If Not IsNothing(Ds) Then
                For Each WordRow In Ds.Tables("tblWords").Rows
                    If CType(WordRow("Word"), String) Like pWord Then
                        ' The row's WID is converted to String before the comparison below, so
                        ' WIDs are compared as text.
                        Dim WID = CType(WordRow("WID"), String)
                        For Each Row In Ds.Tables("tblWordGrammars").Rows
                            If CType(Row("WID"), String) = WID Then
                                If Row("GType") = pGrammar Then
                                    ' The scan over words already listed stops at the first equal
                                    ' one. Found is cleared at the end of every tblWords row.
                                    For Each Item In WordList
                                        If CType(Item, String) = WordRow("Word") Then
                                            Found = True
                                            Exit For
                                        End If
                                    Next
                                    ' Example: 'set' with two noun rows under one WID, plus a
                                    ' second 'set' row whose WID also has a noun row, appears once
                                    ' in the list.
                                    If Found = False Then WordList.Add(CType(WordRow("Word"), String))
                                End If
                            End If
                        Next
                    End If
                    Found = False
                Next
            End If
            Return WordList
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Getting word which has the same root
    ''' </summary>
    ''' <param name="pWord">Word request</param>
    ''' <returns>List of Words</returns>
    ''' <remarks></remarks>
    Public Function CheckRoot(ByVal pWord As String, ByVal pRoot As String) As Words
        ' Same as CheckGrammar with the test on RType. RDescription is not compared.
        Dim Row, WordRow As DataRow
        Dim WordList As New Words
        Dim Found As Boolean
        Try
            If Not IsNothing(Ds) Then
                For Each WordRow In Ds.Tables("tblWords").Rows
                    If CType(WordRow("Word"), String) Like pWord Then
                        Dim WID = CType(WordRow("WID"), String)
                        For Each Row In Ds.Tables("tblWordGrammars").Rows
                            If CType(Row("WID"), String) = WID Then
                                If Row("RType") = pRoot Then
                                    For Each Item In WordList
                                        If CType(Item, String) = WordRow("Word") Then
                                            Found = True
                                            Exit For
                                        End If
                                    Next
                                    If Found = False Then WordList.Add(CType(WordRow("Word"), String))
                                End If
                            End If
                        Next
                    End If
                    Found = False
                Next
            End If
            ' An empty list for no data, no match or no row with that root; Nothing only after an
            ' error.
            Return WordList
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same listing, tested on RDescription. With no Try and no Ds check here, a Nothing Ds, a
    ''' missing table or a failed conversion raises its exception to the caller instead of showing a
    ''' message.
    ''' </summary>
    Private Function CheckRootDes(ByVal pWord As String, ByVal pValue As String) As Words
        Dim DefRow, WordRow As DataRow
        Dim WordList As New Words
        Dim Found As Boolean
        Dim WID, Str As String

        For Each WordRow In Ds.Tables("tblWords").Rows
            If CType(WordRow("Word"), String) Like pWord Then
                WID = CType(WordRow("WID"), String)
                For Each DefRow In Ds.Tables("tblWordGrammars").Rows
                    If WID = DefRow("WID") Then
                        If DefRow("RDescription") = pValue Then
                            ' Str is the loop variable over the words already listed.
                            For Each Str In WordList
                                If Str = WordRow("Word") Then
                                    Found = True
                                    Exit For
                                End If
                            Next
                            ' A word is listed once, however many of its rows carry the
                            ' description.
                            If Found = False Then WordList.Add(CType(WordRow("Word"), String))
                        End If
                    End If
                Next

            End If
            Found = False
        Next
        Return WordList
    End Function

    ''' <summary>
    ''' Getting alternative spellings for a word
    ''' </summary>
    ''' <param name="pWord">Word request</param>
    ''' <returns>Word, Alternative spellings</returns>
    ''' <remarks></remarks>
    Public Function GetAltSpell(ByVal pWord As String) As WordAltSpell
        ' A failure shows its message and returns Nothing.
        Try
            Dim Found As Boolean
            Dim i As Integer
            Dim WordRow As DataRow
            Dim AltSpellList As New WordAltSpell
            ' EachAltSpell is replaced by a new object for every tblWords row, matched or not. It
            ' joins the list only when its word has no entry yet.
            Dim EachAltSpell As New WA

            If IsNothing(Ds) Then
                Exit Try
            End If

            For Each WordRow In Ds.Tables("tblWords").Rows
                EachAltSpell = New WA
                If CType(WordRow("Word"), String) Like pWord Then
                    ' Rows that share a word text pour their spellings into one entry. There is no
                    ' repeat check here, so two rows with the same word and ALTSpell list that
                    ' spelling twice, unlike the filtered variants.
                    For i = 0 To AltSpellList.Count - 1
                        If AltSpellList(i).Word = WordRow("Word") Then
                            ' A DBNull ALTSpell makes CType throw, and the Catch returns Nothing
                            ' for the whole query.
                            AltSpellList(i).AltSpell.Add(CType(WordRow("ALTSpell"), String))
                            Found = True
                        End If
                    Next
                    ' Example: rows ('grey', 'gray') and ('grey', 'greye') give one entry 'grey'
                    ' with spellings gray then greye.
                    If Found = False Then
                        EachAltSpell.AltSpell.Add(CType(WordRow("ALTSpell"), String))
                        EachAltSpell.Word = CType(WordRow("Word"), String)
                        AltSpellList.Add(EachAltSpell)
                    End If
                End If
                Found = False
            Next
            Return AltSpellList
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Getting alternative spellings by Grammar, Root, Root description
    ''' </summary>
    ''' <param name="pWord">Word request</param>
    ''' <param name="pField">Grammar/Root/Root description</param>
    ''' <returns>Word, Alternative spellings</returns>
    ''' <remarks></remarks>
    Public Function GetAltSpell(ByVal pWord As String, ByVal pField As enmType, ByVal pValue As String) As WordAltSpell
        ' Chooses the filtered variant by pField. Other values fall through and return Nothing.
        Try
            If pField = enmType.Grammar Then
                Return GASGrammar(pWord, pValue)
            ElseIf pField = enmType.Root Then
                Return GASRoot(pWord, pValue)
            ElseIf pField = enmType.RootDescripton Then
                Return GASRootDescription(pWord, pValue)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Per matched word text, gathers the distinct ALTSpell values of tblWords rows whose WID has
    ''' at least one grammar row with RDescription equal to pValue. The spelling comes from the word
    ''' row; the grammar row only decides whether it counts.
    ''' </summary>
    Private Function GASRootDescription(ByVal pWord As String, ByVal pValue As String) As WordAltSpell
        Try
            Dim Found As Boolean
            Dim SkipAltSpell As Boolean
            Dim i, x As Integer
            Dim GrammarRow, WordRow As DataRow
            Dim AltSpellList As New WordAltSpell
            Dim EachAltSpell As New WA
            Dim WID As String

            If IsNothing(Ds) Then
                Exit Try
            End If

            For Each WordRow In Ds.Tables("tblWords").Rows
                If CType(WordRow("Word"), String) Like pWord Then
                    ' One new object for each matched word row. The first qualifying grammar row
                    ' adds it, and later qualifying rows find it already in the list.
                    EachAltSpell = New WA
                    WID = CType(WordRow("WID"), String)
                    For Each GrammarRow In Ds.Tables("tblWordGrammars").Rows
                        If GrammarRow("WID") = WID Then
                            If GrammarRow("RDescription") = pValue Then
                                For i = 0 To AltSpellList.Count - 1
                                    If AltSpellList(i).Word = WordRow("Word") Then
                                        For x = 0 To AltSpellList(i).AltSpell.Count - 1
                                            If AltSpellList(i).AltSpell(x) = WordRow("ALTSpell") Then
                                                SkipAltSpell = True
                                            End If
                                        Next
                                        If SkipAltSpell = False Then
                                            AltSpellList(i).AltSpell.Add(CType(WordRow("ALTSpell"), String))
                                        End If
                                        ' Found stays True for this word row's remaining grammar
                                        ' rows and is cleared when the next tblWords row begins.
                                        Found = True
                                    End If
                                    SkipAltSpell = False
                                Next
                                ' Example: WID 2 ('b', ALTSpell 'bb') with three rows of the
                                ' wanted description. The first adds an entry 'b' holding 'bb';
                                ' the other two find the entry, see 'bb' present and add nothing.
                                If Found = False Then
                                    EachAltSpell.AltSpell.Add(CType(WordRow("ALTSpell"), String))
                                    EachAltSpell.Word = CType(WordRow("Word"), String)
                                    AltSpellList.Add(EachAltSpell)
                                End If
                            End If
                        End If
                    Next
                End If
                Found = False
            Next
            ' Empty when no matched word has a row with that description.
            Return AltSpellList
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same as GASRootDescription with the filter on RType.
    ''' </summary>
    Private Function GASRoot(ByVal pWord As String, ByVal pValue As String) As WordAltSpell
        Try
            Dim Found As Boolean
            Dim SkipAltSpell As Boolean
            Dim i, x As Integer
            Dim GrammarRow, WordRow As DataRow
            Dim AltSpellList As New WordAltSpell
            Dim EachAltSpell As New WA
            Dim WID As String

            If IsNothing(Ds) Then
                Exit Try
            End If

            For Each WordRow In Ds.Tables("tblWords").Rows
                If CType(WordRow("Word"), String) Like pWord Then
                    EachAltSpell = New WA
                    WID = CType(WordRow("WID"), String)
                    For Each GrammarRow In Ds.Tables("tblWordGrammars").Rows
                        If GrammarRow("WID") = WID Then
                            ' Example: rows 'c' (WID 6, ALTSpell 'cc') and 'c' (WID 7, ALTSpell
                            ' 'ccc'), both WIDs having a row with root R. With pValue R, one entry
                            ' 'c' holds cc then ccc.
                            If GrammarRow("RType") = pValue Then
                                For i = 0 To AltSpellList.Count - 1
                                    If AltSpellList(i).Word = WordRow("Word") Then
                                        For x = 0 To AltSpellList(i).AltSpell.Count - 1
                                            If AltSpellList(i).AltSpell(x) = WordRow("ALTSpell") Then
                                                SkipAltSpell = True
                                            End If
                                        Next
                                        If SkipAltSpell = False Then
                                            AltSpellList(i).AltSpell.Add(CType(WordRow("ALTSpell"), String))
                                        End If
                                        Found = True
                                    End If
                                    SkipAltSpell = False
                                Next
                                If Found = False Then
                                    EachAltSpell.AltSpell.Add(CType(WordRow("ALTSpell"), String))
                                    EachAltSpell.Word = CType(WordRow("Word"), String)
                                    AltSpellList.Add(EachAltSpell)
                                End If
                            End If
                        End If
                    Next
                End If
                Found = False
            Next
            Return AltSpellList
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same as GASRootDescription with the filter on GType.
    ''' </summary>
    Private Function GASGrammar(ByVal pWord As String, ByVal pValue As String) As WordAltSpell
        Try
            Dim Found As Boolean
            Dim SkipAltSpell As Boolean
            Dim i, x As Integer
            Dim GrammarRow, WordRow As DataRow
            Dim AltSpellList As New WordAltSpell
            Dim EachAltSpell As New WA
            Dim WID As String

            If IsNothing(Ds) Then
                Exit Try
            End If

            For Each WordRow In Ds.Tables("tblWords").Rows
                If CType(WordRow("Word"), String) Like pWord Then
                    EachAltSpell = New WA
                    WID = CType(WordRow("WID"), String)
                    For Each GrammarRow In Ds.Tables("tblWordGrammars").Rows
                        If GrammarRow("WID") = WID Then
                            ' A word row whose WID has no row of the requested grammar adds
                            ' nothing, even if other rows with the same word text qualify.
                            If GrammarRow("GType") = pValue Then
                                For i = 0 To AltSpellList.Count - 1
                                    If AltSpellList(i).Word = WordRow("Word") Then
                                        For x = 0 To AltSpellList(i).AltSpell.Count - 1
                                            If AltSpellList(i).AltSpell(x) = WordRow("ALTSpell") Then
                                                SkipAltSpell = True
                                            End If
                                        Next
                                        If SkipAltSpell = False Then
                                            AltSpellList(i).AltSpell.Add(CType(WordRow("ALTSpell"), String))
                                        End If
                                        Found = True
                                    End If
                                    SkipAltSpell = False
                                Next
                                If Found = False Then
                                    EachAltSpell.AltSpell.Add(CType(WordRow("ALTSpell"), String))
                                    EachAltSpell.Word = CType(WordRow("Word"), String)
                                    AltSpellList.Add(EachAltSpell)
                                End If
                            End If
                        End If
                    Next
                End If
                Found = False
            Next
            Return AltSpellList
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Getting examples for a word
    ''' </summary>
    ''' <param name="pWord">Word request</param>
    ''' <returns>Word, Examples</returns>
    ''' <remarks></remarks>
    Public Function GetExample(ByVal pWord As String) As WordExample
        ' Per matched word text, gathers the distinct Example strings of every definition linked
        ' through the word's grammar rows, without filtering them.
        Try
            Dim SkipEx, SkipWord As Boolean
            Dim DefID As String
            Dim i, x As Integer
            Dim DefRow, GrammarRow, WordRow As DataRow
            Dim WordEx As New WordExample
            Dim EachWordEx As New WE
            Dim WID As String

            If IsNothing(Ds) Then
                Exit Try
            End If

            For Each WordRow In Ds.Tables("tblWords").Rows
                If CType(WordRow("Word"), String) Like pWord Then
                    WID = CType(WordRow("WID"), String)
                    For Each GrammarRow In Ds.Tables("tblWordGrammars").Rows
                        If GrammarRow("WID") = WID Then
                            DefID = CType(GrammarRow("DID"), String)
                            For Each DefRow In Ds.Tables("tblDefinitions").Rows
                                ' A new object for every definition row scanned, whether or not
                                ' its DID matches. It joins the list only when the word has no
                                ' entry yet.
                                EachWordEx = New WE
                                If DefRow("DID") = DefID Then
                                    For i = 0 To WordEx.Count - 1
                                        If WordRow("Word") = WordEx(i).Word Then
                                            For x = 0 To WordEx(i).Example.Count - 1
                                                ' Examples are compared as strings alone, so one
                                                ' example shared by two definitions appears once.
                                                If DefRow("Example") = WordEx(i).Example(x) Then
                                                    SkipEx = True
                                                End If
                                            Next
                                            If SkipEx = False Then
                                                WordEx(i).Example.Add(CType(DefRow("Example"), String))
                                            End If
                                            SkipWord = True
                                        End If
                                        SkipEx = False
                                    Next
                                    ' Example: 'go' linked to DIDs 1 and 2 whose examples are e1
                                    ' and e1 gives one entry 'go' holding e1 once.
                                    If SkipWord = False Then
                                        EachWordEx.Word = CType(WordRow("Word"), String)
                                        EachWordEx.Example.Add(CType(DefRow("Example"), String))
                                        WordEx.Add(EachWordEx)
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
                SkipWord = False
            Next
            ' Empty when nothing matched, and Nothing when Ds is Nothing or an error occurs.
            Return WordEx
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Getting examples by Grammar, Root, Root description
    ''' </summary>
    ''' <param name="pWord">Word request</param>
    ''' <param name="pField">Grammar/Root/Root description</param>
    ''' <returns>Word, Examples</returns>
    ''' <remarks></remarks>
    Public Function GetExample(ByVal pWord As String, ByVal pField As enmType, ByVal pValue As String) As WordExample
        ' Chooses the filtered variant by pField. Other values fall through the Try and return
        ' Nothing.
        Try
            If pField = enmType.Grammar Then
                Return GEXGrammar(pWord, pValue)
            ElseIf pField = enmType.Root Then
                Return GEXRoot(pWord, pValue)
            ElseIf pField = enmType.RootDescripton Then
                Return GEXRootDescription(pWord, pValue)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same as GetExample(pWord), keeping only grammar rows whose GType equals pValue.
    ''' </summary>
    Private Function GEXGrammar(ByVal pWord As String, ByVal pValue As String) As WordExample
        Try
            Dim SkipEx, SkipWord As Boolean
            Dim DefID As String
            Dim i, x As Integer
            Dim DefRow, GrammarRow, WordRow As DataRow
            Dim WordEx As New WordExample
            Dim EachWordEx As New WE
            Dim WID As String

            If IsNothing(Ds) Then
                Exit Try
            End If

            For Each WordRow In Ds.Tables("tblWords").Rows
                If CType(WordRow("Word"), String) Like pWord Then
                    WID = CType(WordRow("WID"), String)
                    For Each GrammarRow In Ds.Tables("tblWordGrammars").Rows
                        If GrammarRow("WID") = WID Then
                            ' Example: WID 8 with rows (DID 1, noun) and (DID 2, verb) and pValue
                            ' verb gathers only DID 2's examples.
                            If GrammarRow("GType") = pValue Then
                                DefID = CType(GrammarRow("DID"), String)
                                For Each DefRow In Ds.Tables("tblDefinitions").Rows
                                    EachWordEx = New WE
                                    If DefRow("DID") = DefID Then
                                        For i = 0 To WordEx.Count - 1
                                            If WordRow("Word") = WordEx(i).Word Then
                                                For x = 0 To WordEx(i).Example.Count - 1
                                                    If DefRow("Example") = WordEx(i).Example(x) Then
                                                        SkipEx = True
                                                    End If
                                                Next
                                                If SkipEx = False Then
                                                    WordEx(i).Example.Add(CType(DefRow("Example"), String))
                                                End If
                                                SkipWord = True
                                            End If
                                            SkipEx = False
                                        Next
                                        If SkipWord = False Then
                                            EachWordEx.Word = CType(WordRow("Word"), String)
                                            EachWordEx.Example.Add(CType(DefRow("Example"), String))
                                            WordEx.Add(EachWordEx)
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
                SkipWord = False
            Next
            Return WordEx
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same as GEXGrammar with the filter on RType.
    ''' </summary>
    Private Function GEXRoot(ByVal pWord As String, ByVal pValue As String) As WordExample
        Try
            Dim SkipEx, SkipWord As Boolean
            Dim DefID As String
            Dim i, x As Integer
            Dim DefRow, GrammarRow, WordRow As DataRow
            Dim WordEx As New WordExample
            Dim EachWordEx As New WE
            Dim WID As String

            If IsNothing(Ds) Then
                Exit Try
            End If

            For Each WordRow In Ds.Tables("tblWords").Rows
                If CType(WordRow("Word"), String) Like pWord Then
                    WID = CType(WordRow("WID"), String)
                    For Each GrammarRow In Ds.Tables("tblWordGrammars").Rows
                        If GrammarRow("WID") = WID Then
                            ' The description column is not tested, so rows with one root type and
                            ' different descriptions all pass.
                            If GrammarRow("RType") = pValue Then
                                DefID = CType(GrammarRow("DID"), String)
                                For Each DefRow In Ds.Tables("tblDefinitions").Rows
                                    EachWordEx = New WE
                                    If DefRow("DID") = DefID Then
                                        For i = 0 To WordEx.Count - 1
                                            If WordRow("Word") = WordEx(i).Word Then
                                                For x = 0 To WordEx(i).Example.Count - 1
                                                    If DefRow("Example") = WordEx(i).Example(x) Then
                                                        SkipEx = True
                                                    End If
                                                Next
                                                If SkipEx = False Then
                                                    WordEx(i).Example.Add(CType(DefRow("Example"), String))
                                                End If
                                                SkipWord = True
                                            End If
                                            SkipEx = False
                                        Next
                                        If SkipWord = False Then
                                            EachWordEx.Word = CType(WordRow("Word"), String)
                                            EachWordEx.Example.Add(CType(DefRow("Example"), String))
                                            WordEx.Add(EachWordEx)
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
                SkipWord = False
            Next
            Return WordEx
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same as GEXGrammar with the filter on RDescription.
    ''' </summary>
    Private Function GEXRootDescription(ByVal pWord As String, ByVal pValue As String) As WordExample
        Try
            Dim SkipEx, SkipWord As Boolean
            Dim DefID As String
            Dim i, x As Integer
            Dim DefRow, GrammarRow, WordRow As DataRow
            Dim WordEx As New WordExample
            Dim EachWordEx As New WE
            Dim WID As String

            If IsNothing(Ds) Then
                Exit Try
            End If

            For Each WordRow In Ds.Tables("tblWords").Rows
                If CType(WordRow("Word"), String) Like pWord Then
                    WID = CType(WordRow("WID"), String)
                    For Each GrammarRow In Ds.Tables("tblWordGrammars").Rows
                        If GrammarRow("WID") = WID Then
                            ' Rows with a matching description pass whatever their RType or GType.
                            If GrammarRow("RDescription") = pValue Then
                                DefID = CType(GrammarRow("DID"), String)
                                For Each DefRow In Ds.Tables("tblDefinitions").Rows
                                    EachWordEx = New WE
                                    If DefRow("DID") = DefID Then
                                        For i = 0 To WordEx.Count - 1
                                            If WordRow("Word") = WordEx(i).Word Then
                                                For x = 0 To WordEx(i).Example.Count - 1
                                                    If DefRow("Example") = WordEx(i).Example(x) Then
                                                        SkipEx = True
                                                    End If
                                                Next
                                                If SkipEx = False Then
                                                    WordEx(i).Example.Add(CType(DefRow("Example"), String))
                                                End If
                                                SkipWord = True
                                            End If
                                            SkipEx = False
                                        Next
                                        If SkipWord = False Then
                                            EachWordEx.Word = CType(WordRow("Word"), String)
                                            EachWordEx.Example.Add(CType(DefRow("Example"), String))
                                            WordEx.Add(EachWordEx)
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
                SkipWord = False
            Next
            Return WordEx
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function


#Region "XML Validation"
    ''' <summary>
    ''' Builds the data file name for a word from the hexadecimal code of its first character.
    ''' Substring(0) is the whole word, AscW reads its first character, and Hex gives uppercase
    ''' digits without leading zeros. Three groups of codes share the file named after each group's
    ''' first code, and any other code gets CHR plus its own hex. An empty word makes AscW throw,
    ''' and nothing here catches it.
    ''' </summary>
    Function InitialFileName(ByVal StrWord As String) As String
        Dim HexCode As String = Hex(AscW(StrWord.Substring(0)))

        ' 17AB and 17AC map to the 179A file; the next two groups work the same way.
        If HexCode = "179A" Or HexCode = "17AB" Or HexCode = "17AC" Then
            InitialFileName = "CHR179A.xml"
        ElseIf HexCode = "179B" Or HexCode = "17AD" Or HexCode = "17AE" Then
            InitialFileName = "CHR179B.xml"
        ElseIf HexCode = "17A2" Or HexCode = "17A5" Or HexCode = "17A6" Or HexCode = "17A7" Or HexCode = "17A8" Or HexCode = "17A9" Or HexCode = "17AA" Or HexCode = "17AF" Or HexCode = "17B0" Or HexCode = "17B1" Or HexCode = "17B2" Or HexCode = "17B3" Then
            InitialFileName = "CHR17A2.xml"
        Else
            ' Example: a word starting with A, code 65, gives hex 41 and the name CHR41.xml.
            InitialFileName = "CHR" & HexCode & ".xml"
        End If
        ' The name is a relative path, so it is checked in the current directory, not EXISTPath.
        ' File.Exists returns False rather than throwing for a missing, unreadable or invalid
        ' path, and the function then returns INVALID.
        If System.IO.File.Exists(InitialFileName) Then
            Return InitialFileName
        Else
            Return "INVALID"
        End If
    End Function

    ''' <summary>
    ''' Reports whether the schema and then the file at Path load into a scratch DataSet without an
    ''' exception; the DataSet is discarded either way. The schema is read relative to the current
    ''' directory. On failure the full exception text, stack trace included, is shown before False
    ''' is returned.
    ''' </summary>
    Function ValidateFile(ByVal Path As String) As Boolean
        Dim DataSet1 As New System.Data.DataSet
        Try
            DataSet1.ReadXmlSchema("TALRITEC_XMLSchema.xsd")
            DataSet1.ReadXml(Path)
            Return True

        Catch e As Exception
            MsgBox(e.ToString)
            Return False

        End Try
    End Function
    ''' <summary>
    ''' Validates a file against TALRITEC_XMLSchema.xsd and caches the outcome by path in Checked. Only a
    ''' cached True is returned without reading the file again. A cached False is validated again on
    ''' every call, so a corrected file can pass later. The key is the path string as given, so two
    ''' spellings of one path are cached apart.
    ''' </summary>
    Function XMLValidateFile(ByVal Path As String) As Boolean
        Dim Valid As Boolean

        If Checked.Contains(Path) Then
            If CBool(Checked(Path)) Then
                Valid = True
            Else
                Valid = False
            End If
        Else
            Valid = False
        End If

        If Valid = True Then
            Return True
        Else
            Try
                ' XmlReaderSettings rather than XmlValidatingReader, which under Mono checks no
                ' XSD schema at all.
                Dim settings As New XmlReaderSettings
                ' Using closes the schema's and the file's readers whether the file passes or not.
                ' Also read from the current directory, not EXISTPath.
                Using SchemaReader As New XmlTextReader("TALRITEC_XMLSchema.xsd"), FileReader As New XmlTextReader(Path)
                    ' Passing Nothing as the namespace takes the target namespace from the schema
                    ' document itself.
                    settings.Schemas.Add(Nothing, SchemaReader)
                    settings.ValidationType = _
                        ValidationType.Schema
                    ' With no resolver, the validating reader resolves no external references that
                    ' the file makes.
                    settings.XmlResolver = Nothing
                    ' No ValidationEventHandler is attached, so the first schema error is thrown
                    ' as XmlSchemaValidationException, and malformed XML throws XmlException. Both
                    ' land in the Catch and cache False.
                    Dim reader As XmlReader = XmlReader.Create(FileReader, settings)
                    ' Reading to the end is what drives validation, so an empty loop body is
                    ' enough.
                    While reader.Read()
                    End While
                End Using
                ' The Hashtable indexer adds the key or overwrites its earlier False.
                Checked(Path) = True
                Return True

            Catch e As Exception
                ' Any exception, including a missing schema or data file, caches False for this
                ' path string.
                Checked(Path) = False
                Return False
            End Try
        End If
    End Function
#End Region

    ''' <summary>
    ''' Loads the lexicon from EXISTPath. When a file is missing or loading fails, a message is
    ''' shown and Ds keeps the DataSet created with the field, so the query guards see data and fail
    ''' later on the missing tblWords table, which their Catch reports.
    ''' </summary>
    Public Sub New()

        'Put any initialization here.
        If EXISTPath = Nothing Then
            ' Comparing a String with Nothing is also True for an empty string, so an empty
            ' EXISTPath is replaced too.
            EXISTPath = Environment.CurrentDirectory
        End If
        ' Paths are joined with a backslash. The data file is checked before the schema, so when
        ' both are missing only the data-file message appears.
        If System.IO.File.Exists(EXISTPath & "\TALRITEC_XMLData.xml") Then
            If System.IO.File.Exists(EXISTPath & "\TALRITEC_XMLSchema.xsd") Then
                Try
                    ' Reading the schema first makes ReadXml fill the tables and column types it
                    ' defines instead of inferring them from the data.
                    Ds.ReadXmlSchema(EXISTPath & "\TALRITEC_XMLSchema.xsd")
                    Ds.ReadXml(EXISTPath & "\TALRITEC_XMLData.xml")
                    ' A load that yields no tables turns Ds into Nothing, which the guarded
                    ' queries treat as having no data.
                    If Ds.Tables.Count = 0 Then Ds = Nothing
                Catch ex As Exception
                    ' Ds keeps whatever was read before the exception, and the exception's own
                    ' text is not shown.
                    MsgBox("Error data file.", MsgBoxStyle.Critical)
                End Try
            Else
                MsgBox("No Schema file." & vbNewLine & "Please Reinstall.", MsgBoxStyle.Critical)
            End If
        Else
            MsgBox("No data file." & vbNewLine & "Please Reinstall", MsgBoxStyle.Critical)
        End If
    End Sub


    ''' <summary>
    ''' Declared without As, so it returns Object, here a WordSounds. It gathers (Word, WID) pairs
    ''' for matching rows, then for each pair lists the Sound of every tblWords row whose text
    ''' equals that word, not only the row with the pair's WID. With no Try and no Ds check, errors
    ''' reach the caller.
    ''' </summary>
    Public Function GetSound(ByVal Word As String)
        Dim Row As DataRow
        Dim WS As New WordSounds
        Dim WodSound As WordSound
        Dim WID As New WordIDs
        Dim WordRow As WordWID

        For Each Row In Ds.Tables("tblWords").Rows
            If CType(Row("Word"), String) Like Word Then
                WID.Add(Row("Word"), Row("WID"))
            End If
        Next

        For Each WordRow In WID
            WodSound = New WordSound
            WodSound.Word = WordRow.Word
            ' Example: rows ('x', WID 1, sound s1) and ('x', WID 2, sound s2) both match, and each
            ' gathered pair's entry lists s1 then s2.
            For Each Row In Ds.Tables("tblWords").Rows
                If WodSound.Word = Row("Word") Then
                    WodSound.Sound.Add(Row("Sound"))
                End If
            Next
            WS.add(WodSound)
        Next
        Return WS
    End Function

    ''' <summary>
    ''' For each (Word, WID) gathered, lists the distinct GType values of that WID's grammar rows.
    ''' Blank types are kept, unlike in GetDictionary, and a WID with no grammar rows still yields
    ''' an entry with an empty list. Errors reach the caller.
    ''' </summary>
    Public Function GetGrammar(ByVal Word As String) As WordGrammars
        Dim Row As DataRow
        Dim WodIDs As New WordIDs
        Dim WodGrammars As New WordGrammars
        Dim WObj As New WordGrammar
        Dim Found As Boolean
        Dim Temp As String

        For Each Row In Ds.Tables("tblWords").Rows
            If CType(Row("Word"), String) Like Word Then
                WodIDs.Add(Row("Word"), Row("WID"))
            End If
        Next

        For Each WID As WordWID In WodIDs
            WObj = New WordGrammar
            wobj.word = WID.Word

            For Each Row In Ds.Tables("tblWordGrammars").Rows
                If Row("WID") = WID.WID Then
                    ' Cleared for each grammar row, so every row gets its own scan of the grammar
                    ' types already listed.
                    Found = False
                    For Each Temp In WObj.Grammars
                        If Temp = Row("GType") Then
                            Found = True
                            Exit For
                        End If
                    Next
                    If Found = False Then
                        WObj.Grammars.Add(Row("GType"))
                    End If
                End If
            Next
            WodGrammars.Add(WObj)
        Next

        Return WodGrammars
    End Function
    ''' <summary>
    ''' Keeps the gathered WIDs that have at least one grammar row whose RType equals Root, then
    ''' lists every distinct GType of each kept WID, not only those on rows with that root.
    ''' </summary>
    Public Function GetGrammar(ByVal Word As String, ByVal Root As String) As WordGrammars
        Dim Row As DataRow
        Dim WodIDs As New WordIDs
        Dim WodGrammars As New WordGrammars
        Dim WObj As New WordGrammar
        Dim RootIDs As New WordIDs
        Dim Temp As String
        Dim Found As Boolean

        'Selected Right Words
        For Each Row In Ds.Tables("tblWords").Rows
            If CType(Row("Word"), String) Like Word Then
                WodIDs.Add(Row("Word"), Row("WID"))
            End If
        Next

        'Remove Any wrong root
        For Each WID As WordWID In WodIDs
            Found = False
            For Each Row In Ds.Tables("tblWordGrammars").Rows
                ' One matching row is enough to keep the WID, so the scan stops at the first hit.
                If Row("WID") = WID.WID And Row("RType") = Root Then
                    Found = True
                    Exit For
                End If
            Next
            If Found = True Then RootIDs.Add(WID.Word, WID.WID)
        Next

        ' Example: WID 9 has rows (noun, root R) and (verb, root S). With Root R it is kept and
        ' lists noun and verb.
        For Each WID As WordWID In RootIDs
            WObj = New WordGrammar
            wobj.word = WID.Word

            For Each Row In Ds.Tables("tblWordGrammars").Rows
                If Row("WID") = WID.WID Then
                    Found = False
                    For Each Temp In WObj.Grammars
                        If Temp = Row("GType") Then
                            Found = True
                            Exit For
                        End If
                    Next
                    If Found = False Then
                        WObj.Grammars.Add(Row("GType"))
                    End If
                End If
            Next
            WodGrammars.Add(WObj)
        Next
        Return WodGrammars
    End Function

    ''' <summary>
    ''' For each gathered WID, lists the distinct (RType, RDescription) pairs of its grammar rows in
    ''' table order. Blank pairs are kept, unlike in GetDictionary. Errors reach the caller.
    ''' </summary>
    Public Function GetRoot(ByVal Word As String) As WordRoots
        Dim Row As DataRow
        Dim WodIDs As New WordIDs
        Dim WodRoots As New WordRoots
        Dim WObj As WordRoot
        Dim RObj As RootBody
        Dim Found As Boolean

        'Find  WID
        For Each Row In Ds.Tables("tblWords").Rows
            If CType(Row("Word"), String) Like Word Then
                WodIDs.Add(Row("Word"), Row("WID"))
            End If
        Next

        'Finding Roots
        For Each WID As WordWID In WodIDs
            WObj = New WordRoot
            WObj.Word = WID.Word

            For Each Row In Ds.Tables("tblWordGrammars").Rows
                If WID.WID = Row("WID") Then
                    Found = False
                    For Each RObj In WObj.RootLanguage 'Check if it duplicated
                        ' And evaluates both comparisons, so a pair is a repeat only when root and
                        ' description both match; pairs that differ in either part are both kept.
                        If Row("RDescription") = RObj.Description And Row("RType") = RObj.Root Then
                            Found = True
                            Exit For
                        End If
                    Next
                    If Found = False Then
                        ' Root first and description second, the same order GetDictionary passes
                        ' to Roots.Add.
                        WObj.RootLanguage.add(Row("RType"), Row("RDescription"))
                    End If
                End If

            Next
            WodRoots.add(WObj)
        Next
        Return WodRoots
    End Function

    ''' <summary>
    ''' Like GetRoot(Word), but first keeps only WIDs with at least one grammar row whose GType
    ''' equals Grammar. Roots then come from all of a kept WID's rows, whatever their grammar.
    ''' </summary>
    Public Function GetRoot(ByVal Word As String, ByVal Grammar As String) As WordRoots
        Dim Row As DataRow
        Dim WodIDs As New WordIDs
        Dim GrammarIDs As New WordIDs
        Dim WodRoots As New WordRoots
        Dim WObj As WordRoot
        Dim RObj As RootBody
        Dim WordID As WordWID
        Dim Found As Boolean

        'Fetching Right WIDs
        For Each Row In Ds.Tables("tblWords").Rows
            If CType(Row("Word"), String) Like Word Then
                WodIDs.Add(Row("Word"), Row("WID"))
            End If
        Next

        'Rmoving Any WIDs that does not have the grammar
        For Each WordID In WodIDs
            Found = False
            For Each Row In Ds.Tables("tblWordGrammars").Rows
                ' Example: WID 4 with rows (noun, R1, d1) and (verb, R2, d2) passes for Grammar
                ' verb, and its entry then lists both R1 with d1 and R2 with d2.
                If WordID.WID = Row("WID") And Row("GType") = Grammar Then
                    Found = True
                    Exit For
                End If
            Next
            ' A WID joins GrammarIDs once, however many of its rows carry the grammar.
            If Found = True Then GrammarIDs.Add(WordID.Word, WordID.WID)
        Next

        'Finding Roots
        For Each WID As WordWID In GrammarIDs
            WObj = New WordRoot
            WObj.Word = WID.Word

            For Each Row In Ds.Tables("tblWordGrammars").Rows
                If WID.WID = Row("WID") Then
                    Found = False
                    For Each RObj In WObj.RootLanguage 'Check if it duplicated
                        If Row("RDescription") = RObj.Description And Row("RType") = RObj.Root Then
                            Found = True
                            Exit For
                        End If
                    Next
                    If Found = False Then
                        WObj.RootLanguage.add(Row("RType"), Row("RDescription"))
                    End If
                End If

            Next
            WodRoots.add(WObj)
        Next
        ' Empty when no matched word has a row of that grammar.
        Return WodRoots
    End Function

End Class
