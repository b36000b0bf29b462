Imports System.IO
Imports FennoTro
Imports Xunit

Public Class LexiconStoreTests
    Inherits WorkingFolder

    Friend Const FLOWER As String = "ផ្កា"
    Friend Const DHARMA As String = "ធម៌"
    Friend Const NOUN As String = "ន."
    Friend Const VERB As String = "កិ."
    Friend Const PALI As String = "បា."

    ''' <summary>
    ''' The base class is given the schema's file name; SavedRows and the validation test read that
    ''' schema from the working folder.
    ''' </summary>
    Public Sub New()
        MyBase.New("TALRITEC_XMLSchema.xsd")
    End Sub

    ''' <summary>
    ''' Two words: FLOWER is a noun and a verb sharing one definition; DHARMA a noun from Pali.
    ''' </summary>
    Friend Shared Function WriteLexicon() As LexiconManagement
        ' FLOWER's two information calls repeat its word, sound and spelling and differ only in
        ' grammar, so both land on one word, as the grammar checks below show.
        Dim lexicon As New LexiconManagement()
        lexicon.InsertWord(FLOWER, "phkaa", "ផ្ការ")
        lexicon.InsertWordInformation(FLOWER, "phkaa", "ផ្ការ", NOUN, "", "", "flower", "ផ្កាឈូក")
        lexicon.InsertWordInformation(FLOWER, "phkaa", "ផ្ការ", VERB, "", "", "flower", "ផ្កាឈូក")
        lexicon.InsertWord(DHARMA, "thoa", "")
        lexicon.InsertWordInformation(DHARMA, "thoa", "", NOUN, PALI, "ធម្ម", "dharma", "")
        Assert.True(lexicon.Save())
        Return lexicon
    End Function

    ''' <summary>
    ''' A fresh DataSet loaded from the schema and the data file counts what is on disk, not what a
    ''' LexiconManagement still holds in memory.
    ''' </summary>
    Private Shared Function SavedRows(ByVal table As String) As Integer
        Dim saved As New DataSet()
        saved.ReadXmlSchema("TALRITEC_XMLSchema.xsd")
        saved.ReadXml("TALRITEC_XMLData.xml")
        Return saved.Tables(table).Rows.Count
    End Function

    <Fact>
    Public Sub DictionaryAndDefinitionsReadBack()
        Dim lexicon As LexiconManagement = WriteLexicon()
        ' Two words meaning "to eat", inserted one after the other: their link rows share a DID.
        For Each word As String In {"ញ៉ាំ", "ស៊ី"}
            lexicon.InsertWord(word, "", "")
            lexicon.InsertWordInformation(word, "", "", VERB, PALI, "ធម្ម", "to eat", "")
        Next
        ' A second verb meaning of the first, linked after both.
        lexicon.InsertWordInformation("ញ៉ាំ", "", "", VERB, PALI, "ធម្ម", "to dine", "")
        lexicon.Save()
        Dim user As New LexiconUser()
        ' The pattern "ផ*" matches only FLOWER here; its noun and verb rows come back as one entry
        ' carrying both grammars and the one shared definition.
        Dim entries As Dictionary = user.GetDictionary("ផ*")
        Assert.Equal(1, entries.Count)
        Assert.Equal(FLOWER, entries(0).Word)
        Assert.Equal("ផ្ការ", entries(0).AltSpell)
        Assert.Equal("phkaa", entries(0).Sounds(0))
        Assert.Equal(NOUN & " " & VERB, SortingTests.Joined(entries(0).Grammars))
        Assert.Equal("flower", entries(0).Definition)
        ' Four words give five entries: FLOWER counts once as just shown, and DHARMA and ស៊ី have
        ' one meaning each, so the fifth is ញ៉ាំ's second meaning, "to dine".
        Assert.Equal(5, user.GetDictionary("*").Count)
        Assert.Equal("to eat", user.GetDictionary("ញ៉ាំ")(0).Definition)
        Assert.Equal(PALI, user.GetDictionary(DHARMA)(0).Roots(0).Root)

        Dim definitionExample = user.GetDefinitionExample(FLOWER)
        Assert.Equal(1, definitionExample(0).DefinitionExample.Count)
        Assert.Equal("ផ្កាឈូក", definitionExample(0).DefinitionExample(0).Example)
        ' Filtering by root PALI puts DHARMA first, ahead of the two verbs that were also inserted
        ' with PALI.
        Assert.Equal(DHARMA, user.GetDefinitionExample("*", enmType.Root, PALI)(0).Word)
        Assert.Equal("flower", user.GetDefinition(FLOWER)(0).Definition(0))
        Dim words = Function(found As WordDefinition) String.Join(" ", Enumerable.Range(0, found.Count).Select(Function(i) found(i).Word))
        ' Each matching word appears once, in the order inserted here, although ញ៉ាំ has two verb
        ' meanings.
        Assert.Equal(FLOWER & " ញ៉ាំ ស៊ី", words(user.GetDefinition("*", enmType.Grammar, VERB)))
        Assert.Equal(DHARMA & " ញ៉ាំ ស៊ី", words(user.GetDefinition("*", enmType.Root, PALI)))
        ' All three words were inserted with the description "ធម្ម" as well as root PALI, so both
        ' filters give the same list.
        Assert.Equal(DHARMA & " ញ៉ាំ ស៊ី", words(user.GetDefinition("*", enmType.RootDescripton, "ធម្ម")))
        Assert.Equal("ផ្កាឈូក", user.GetExample(FLOWER)(0).Example(0))
        ' A filter that matches nothing gives an empty result, not an exception.
        Assert.Equal(0, user.GetExample("*", enmType.Root, "none").Count)
    End Sub

    <Fact>
    Public Sub WordsGrammarsRootsSpellingsAndSoundsReadBack()
        WriteLexicon()
        Dim user As New LexiconUser()
        Assert.Equal(FLOWER & " " & DHARMA, SortingTests.Joined(user.GetWord("*", enmType.Grammar, NOUN)))
        Assert.Equal(DHARMA, SortingTests.Joined(user.GetWord("*", enmType.Root, PALI)))
        Assert.Equal("ផ្ការ", user.GetAltSpell(FLOWER)(0).AltSpell(0))
        Assert.Equal(FLOWER, user.GetAltSpell("*", enmType.Grammar, VERB)(0).Word)
        Assert.Equal("phkaa", CType(user.GetSound(FLOWER), WordSounds)(0).Sound(0))
        Assert.Equal(NOUN & " " & VERB, SortingTests.Joined(user.GetGrammar(FLOWER)(0).Grammars))
        ' Here the second argument is a root language; only DHARMA was inserted with PALI, so one
        ' word comes back.
        Dim fromPali = user.GetGrammar("*", PALI)
        Assert.Equal(1, fromPali.Count)
        Assert.Equal(DHARMA, fromPali(0).Word)
        Assert.Equal("ធម្ម", user.GetRoot(DHARMA)(0).RootLanguage(0).Description)
        ' Here the second argument is a grammar; FLOWER is the only verb that WriteLexicon writes.
        Dim verbRoots = user.GetRoot("*", VERB)
        Assert.Equal(1, verbRoots.Count)
        Assert.Equal(FLOWER, verbRoots(0).Word)
    End Sub

    <Fact>
    Public Sub UpdatesChangeWhatLaterQueriesReturn()
        Dim lexicon As LexiconManagement = WriteLexicon()
        ' The sound changes first, so the next call must name DHARMA by its new sound "thoam" to
        ' find its row.
        Assert.True(lexicon.UpdateWord(DHARMA, "thoa", "", Word.Sound, "thoam"))
        Assert.True(lexicon.UpdateWordInformation(DHARMA, "thoam", "", NOUN, PALI, "ធម្ម", "dharma", Information.Definition, "law"))
        ' Only FLOWER's VERB row changes grammar; the NOUN row stays, which gives NOUN then គុ.
        ' below.
        Assert.True(lexicon.UpdateWordInformation(FLOWER, "phkaa", "ផ្ការ", VERB, "", "", "flower", Information.Grammar, "គុ."))
        ' A word that was never inserted cannot be updated, and the call reports False instead of
        ' throwing.
        Assert.False(lexicon.UpdateWordInformation("ទឹក", "", "", NOUN, "", "", "water", Information.Grammar, VERB))
        lexicon.Save()
        Dim user As New LexiconUser()
        Assert.Equal("thoam", CType(user.GetSound(DHARMA), WordSounds)(0).Sound(0))
        Assert.Equal("law", user.GetDefinition(DHARMA)(0).Definition(0))
        Assert.Equal(NOUN & " គុ.", SortingTests.Joined(user.GetGrammar(FLOWER)(0).Grammars))
    End Sub

    <Fact>
    Public Sub DeleteWordDropsOnlyDefinitionsNoOtherRowUses()
        Dim lexicon As LexiconManagement = WriteLexicon()
        ' A third word shares FLOWER's definition.
        lexicon.InsertWord("ផ្កាឈូក", "phkaa chhuuk", "")
        lexicon.InsertWordInformation("ផ្កាឈូក", "phkaa chhuuk", "", NOUN, "", "", "flower", "ផ្កាឈូក")
        Assert.True(lexicon.DeleteWord(FLOWER, "phkaa", "ផ្ការ"))
        Assert.True(lexicon.DeleteWord(DHARMA, "thoa", ""))
        lexicon.Save()
        ' One row of each is left: the word ផ្កាឈូក, its NOUN grammar row and the "flower"
        ' definition it still uses, while DHARMA's "dharma" is gone.
        Assert.Equal(1, SavedRows("tblWords"))
        Assert.Equal(1, SavedRows("tblWordGrammars"))
        Assert.Equal(1, SavedRows("tblDefinitions"))
        Assert.Equal("flower", New LexiconUser().GetDefinition("ផ្កាឈូក")(0).Definition(0))
    End Sub

    <Fact>
    Public Sub SaveAsWritesElsewhereAndCloseWritesThenEmpties()
        Dim lexicon As LexiconManagement = WriteLexicon()
        lexicon.InsertWord("ទឹក", "tɨk", "")
        ' SaveAs writes only to the named file; the default data file still lacks the new word.
        Assert.True(lexicon.SaveAs("copy.xml"))
        Assert.Contains("ទឹក", File.ReadAllText("copy.xml"), StringComparison.Ordinal)
        Assert.DoesNotContain("ទឹក", File.ReadAllText("TALRITEC_XMLData.xml"), StringComparison.Ordinal)
        ' Close writes FLOWER, DHARMA and ទឹក to the data file and then empties the lexicon, so
        ' the Save after it writes no words.
        Assert.True(lexicon.Close())
        Assert.Equal(3, SavedRows("tblWords"))
        lexicon.Save()
        Assert.Equal(0, SavedRows("tblWords"))
    End Sub

    <Fact>
    Public Sub MissingDataFileIsCreatedEmpty()
        ' Constructing the lexicon alone creates the missing data file, and that file holds no
        ' entries.
        Dim lexicon As New LexiconManagement()
        Assert.True(File.Exists("TALRITEC_XMLData.xml"))
        Assert.Equal(0, New LexiconUser().GetDictionary("*").Count)
    End Sub

    <Fact>
    Public Sub InitialFileNameNamesTheLetterFile()
        WriteLexicon()
        File.WriteAllText("CHR1780.xml", "")
        File.WriteAllText("CHR179A.xml", "")
        Dim user As New LexiconUser()
        Assert.Equal("CHR1780.xml", user.InitialFileName("ក"))
        Assert.Equal("CHR179A.xml", user.InitialFileName(ChrW(&H17AB) & "ស្សី"))
        ' No letter file was written for "ខ", so the lookup gives the text "INVALID" instead of a
        ' file name.
        Assert.Equal("INVALID", user.InitialFileName("ខ"))
    End Sub

    <Fact>
    Public Sub FilesAreValidatedAgainstTheLexiconSchema()
        WriteLexicon()
        ' broken.xml is well-formed XML that the schema check rejects, while the saved data file
        ' passes both checks.
        File.WriteAllText("broken.xml", "<TALRITEC><tblWords><WID>one</WID></tblWords></TALRITEC>")
        Dim user As New LexiconUser()
        Assert.True(user.ValidateFile("TALRITEC_XMLData.xml"))
        Assert.True(user.XMLValidateFile("TALRITEC_XMLData.xml"))
        Assert.False(user.XMLValidateFile("broken.xml"))
        ' The validated files are free again: the data file opens for editing, the broken one is rewritten.
        Dim lexicon As New LexiconManagement()
        File.WriteAllText("broken.xml", "")
    End Sub
End Class
