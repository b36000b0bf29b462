Imports TelviNix
Imports Xunit

''' <summary>
''' Tests SortingEngine's word, table and number sorts under each RULE. Results are compared
''' ordinally through Joined where a table is involved.
''' </summary>
Public Class SortingTests
    Private ReadOnly engine As New SortingEngine()
    Private Const KHA As String = "ខ"

    ''' <summary>
    ''' Joins a list's items, or a table's cells row by row, into one string, so that Assert.Equal
    ''' compares them ordinally: Mono's culture comparison takes any two Khmer strings as equal.
    ''' </summary>
    Friend Shared Function Joined(ByVal cells As IEnumerable) As String
        ' Enumerating a two-dimensional array goes row by row, so {{a, b}, {c, d}} joins to "a b c
        ' d". A whole row that moves therefore shows as a pair that moves.
        Return String.Join(" ", cells.Cast(Of Object)())
    End Function

    <Fact>
    Public Sub SortOrdersWordsByEachRule()
        Dim words() As String = {KHA, CollationTests.ROKKHA, CollationTests.KKA, CollationTests.RYY_BAMBOO, CollationTests.KAA}
        ' Each rule sorts its own clone of the same input, so no result depends on an earlier
        ' sort. The three expected orders differ only in where ROKKHA and RYY_BAMBOO fall, and in
        ' whether KKA or KAA comes first.
        Dim dictionary() As String = CType(words.Clone(), String())
        engine.sort(dictionary, RULE.CHOUNNAT_DICTIONARY)
        Assert.Equal({CollationTests.KAA, CollationTests.KKA, KHA, CollationTests.RYY_BAMBOO, CollationTests.ROKKHA}, dictionary)
        Dim chounnat() As String = CType(words.Clone(), String())
        engine.sort(chounnat, RULE.CHOUNNAT_RULE)
        Assert.Equal({CollationTests.KAA, CollationTests.KKA, KHA, CollationTests.ROKKHA, CollationTests.RYY_BAMBOO}, chounnat)
        Dim pan() As String = CType(words.Clone(), String())
        engine.sort(pan, RULE.PAN_RULE)
        Assert.Equal({CollationTests.KKA, CollationTests.KAA, KHA, CollationTests.ROKKHA, CollationTests.RYY_BAMBOO}, pan)
    End Sub

    <Fact>
    Public Sub SortWithNormalisedOutputHandsBackNormalisedWordsInOrder()
        For Each rule As RULE In {RULE.CHOUNNAT_DICTIONARY, RULE.CHOUNNAT_RULE, RULE.PAN_RULE}
            ' The middle word is typed with the vowel before the coeng and must come back
            ' rewritten as ក្សា, placed between ក and ខ.
            Dim words() As String = {KHA, "ក" & ChrW(&H17B6) & ChrW(&H17D2) & "ស", "ក"}
            engine.sortWithNormalisedOutput(words, rule)
            Assert.Equal({"ក", "ក្សា", KHA}, words)
        Next
    End Sub

    <Fact>
    Public Sub TableRowsMoveWholeWhenSortedByEitherColumn()
        For Each rule As RULE In {RULE.CHOUNNAT_DICTIONARY, RULE.CHOUNNAT_RULE, RULE.PAN_RULE}
            Dim table(,) As String = {{KHA, "គ"}, {CollationTests.KAA, "ឃ"}, {"ក", "ក"}}
            ' Column 0 is the sort key, and 3 and 2 match the table's rows and columns. A later
            ' sort on column 1 orders by ក, គ, ឃ and carries each row's first cell along.
            engine.sortMultiDimensionArray(table, 0, 3, 2, rule)
            Assert.Equal(Joined(New String(,) {{"ក", "ក"}, {CollationTests.KAA, "ឃ"}, {KHA, "គ"}}), Joined(table))
            engine.sortMultiDimensionArray(table, 1, 3, 2, rule)
            Assert.Equal(Joined(New String(,) {{"ក", "ក"}, {KHA, "គ"}, {CollationTests.KAA, "ឃ"}}), Joined(table))
            Dim typed(,) As String = {{"ក" & ChrW(&H17B6) & ChrW(&H17D2) & "ស", "x"}, {"ក", "y"}, {KHA, "z"}}
            engine.sortMultiDimensionArrayWithNormalizedOutput(typed, 0, 3, 2, rule)
            Assert.Equal(Joined(New String(,) {{"ក", "y"}, {"ក្សា", "x"}, {KHA, "z"}}), Joined(typed))
        Next
    End Sub

    <Fact>
    Public Sub NumbersSortByValueInEitherFormat()
        Dim numbers() As String = {"១.០០០", "៩", "១២"}
        ' The expected orders show the two formats reading the dot differently. Under USSYSTEM
        ' ១.០០០ counts as 1 and stays ahead of 9 and 12, while under METRICSYSTEM it counts as
        ' 1000 and goes last.
        engine.sortNumber(numbers, TelviNix.FORMAT.USSYSTEM)
        Assert.Equal({"១.០០០", "៩", "១២"}, numbers)
        engine.sortNumber(numbers, TelviNix.FORMAT.METRICSYSTEM)
        Assert.Equal({"៩", "១២", "១.០០០"}, numbers)
        Dim table(,) As String = {{"ក", "១២"}, {"ខ", "៩"}, {"គ", "១.០០០"}}
        engine.sortNumberMultidimensionArray(table, 1, 3, 2, TelviNix.FORMAT.METRICSYSTEM)
        Assert.Equal(Joined(New String(,) {{"ខ", "៩"}, {"ក", "១២"}, {"គ", "១.០០០"}}), Joined(table))
        engine.sortNumberMultidimensionArray(table, 1, 3, 2, TelviNix.FORMAT.USSYSTEM)
        Assert.Equal(Joined(New String(,) {{"គ", "១.០០០"}, {"ខ", "៩"}, {"ក", "១២"}}), Joined(table))
    End Sub

    <Fact>
    Public Sub NonNumberStopsTheNumberSort()
        ' The overload without a format still checks every item; here the non-number sits between
        ' two numbers.
        Dim refused = Assert.Throws(Of Exception)(Sub() engine.sortNumber({"១២", "ក", "៩"}))
        Assert.StartsWith("Number sorting is not possible", refused.Message)
        ' Here the scan from the left meets the non-number after a number, and then the scan from
        ' the right meets it first.
        refused = Assert.Throws(Of Exception)(Sub() engine.sortNumber({"២", "១", "ក", "០"}))
        Assert.StartsWith("Number sorting is not possible", refused.Message)
        ' The non-number is last, where a scan from the right meets it first.
        refused = Assert.Throws(Of Exception)(Sub() engine.sortNumber({"៥", "៩", "ក"}))
        Assert.StartsWith("Number sorting is not possible", refused.Message)
        Dim table(,) As String = {{"r1", "៣"}, {"r2", "ខ"}, {"r3", "១"}}
        ' In a table, only the sort column is checked, and its middle cell is not a number.
        refused = Assert.Throws(Of Exception)(Sub() engine.sortNumberMultidimensionArray(table, 1, 3, 2))
        Assert.StartsWith("Number sorting is not possible", refused.Message)
    End Sub

    <Fact>
    Public Sub InvalidRuleIsRefused()
        Dim words() As String = {KHA, CollationTests.KAA}
        ' 7 is cast to RULE and is none of the three rules used above; both the list sort and the
        ' table sort must throw.
        Assert.Throws(Of Exception)(Sub() engine.sort(words, CType(7, RULE)))
        Assert.Throws(Of Exception)(Sub() engine.sortMultiDimensionArray(New String(,) {{KHA}}, 0, 1, 1, CType(7, RULE)))
    End Sub
End Class
