Imports FennoTro
Imports SyriVel
Imports CalmeLor
Imports TelviNix

''' <summary>
''' Uses the four libraries from the working folder, which must hold their data files: builds a
''' lexicon, reads it back, normalises, compares and sorts. With the argument "form" it opens
''' TelviNix's try-out window instead.
''' </summary>
Module Program
    Sub Main(ByVal args() As String)
        ' Any argument equal to "form" switches to the window instead; Application.Run blocks
        ' until that window closes, and then Main returns without running the console part.
        If args.Contains("form") Then
            System.Windows.Forms.Application.Run(New TelviNix.Form1())
            Return
        End If

        Dim lexicon As New LexiconManagement()
        lexicon.InsertWord("កង", "kang", "")
        lexicon.InsertWordInformation("កង", "kang", "", "ន.", "", "", "bracelet", "កងដៃ")
        lexicon.InsertWord("កាល", "kaal", "")
        lexicon.InsertWordInformation("កាល", "kaal", "", "ន.", "បា.", "កាល", "time", "")
        lexicon.InsertWord("ក្បាល", "kbaal", "")
        lexicon.InsertWordInformation("ក្បាល", "kbaal", "", "ន.", "", "", "head", "")
        ' Save writes the rows held in memory to the data file, and the LexiconUser below is given
        ' nothing but a pattern, so it must come after the save to see these words.
        lexicon.Save()
        Console.WriteLine("Lexicon saved to TALRITEC_XMLData.xml")

        Dim entries As Dictionary = New LexiconUser().GetDictionary("ក*")
        For i As Integer = 0 To entries.Count - 1
            Console.WriteLine("  {0} ({1}): {2}", entries(i).Word, entries(i).Sounds(0), entries(i).Definition)
        Next

        Dim typed As String = "ស" & ChrW(&H17D2) & "រ" & ChrW(&H17D2) & "ត" & ChrW(&H17B8)
        Console.WriteLine("Normalize: {0} -> {1}", typed, New NormalizationEngine().Normalize(typed))

        Dim collation As New CollationEngine()
        ' The tests fix the Byte result: 0 when the strings are equal, 2 when the first sorts
        ' first, 1 when it sorts after.
        Console.WriteLine("collateString(កាល, ក្បាល) = {0}", collation.collateString("កាល", "ក្បាល"))
        ' METRICSYSTEM reads the day first, so this compares 2 March with 1 April and gives 2.
        Console.WriteLine("DateCollation.collate(០២/០៣/២០២៦, ០១/០៤/២០២៦, METRICSYSTEM) = {0}", _
                          New DateCollation().collate("០២/០៣/២០២៦", "០១/០៤/២០២៦", CalmeLor.FORMAT.METRICSYSTEM))

        Dim sorting As New SortingEngine()
        For Each rule As RULE In {RULE.CHOUNNAT_DICTIONARY, RULE.CHOUNNAT_RULE, RULE.PAN_RULE}
            ' The array is rebuilt on every pass because sort reorders the caller's array in
            ' place.
            Dim words() As String = {"ក្បាល", "ខ", "កាល", "កង"}
            sorting.sort(words, rule)
            Console.WriteLine("sort {0}: {1}", rule, String.Join(" ", words))
        Next
        Dim table(,) As String = {{"ខ", "២"}, {"កាល", "៣"}, {"កង", "១"}}
        ' Rows move whole, ordered by column 0; 3 and 2 are the row and column counts of table.
        sorting.sortMultiDimensionArray(table, 0, 3, 2)
        Console.WriteLine("table by column 0: {0} {1}, {2} {3}, {4} {5}", table(0, 0), table(0, 1), table(1, 0), table(1, 1), table(2, 0), table(2, 1))
        Dim numbers() As String = {"១២", "៩", "១០០"}
        sorting.sortNumber(numbers)
        Console.WriteLine("sortNumber: {0}", String.Join(" ", numbers))
    End Sub
End Module
