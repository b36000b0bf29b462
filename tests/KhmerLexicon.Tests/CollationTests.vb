Imports CalmeLor
Imports Xunit

Public Class CollationTests
    Private ReadOnly engine As New CollationEngine()

    ' Words whose order the shipped tables and word list fix.
    Friend Const RYY_BAMBOO As String = "ឫស្សី"   ' listed: after រឹង, before រុក្ខ
    Friend Const ROKKHA As String = "រុក្ខ"          ' listed
    Friend Const KAA As String = "កា"               ' KA with a vowel
    Friend Const KKA As String = "ក្ក"              ' KA with a subscript

    <Fact>
    Public Sub CollateStringDecidesByTheWordListThenTheChounnatTable()
        ' The list puts RYY among the RO words; the table alone puts independent vowels last.
        Assert.Equal(CByte(2), engine.collateString(RYY_BAMBOO, ROKKHA))
        Assert.Equal(CByte(1), engine.collateChounnatRule(RYY_BAMBOO, ROKKHA))
        ' Unlisted: a consonant with all its vowels comes before it with a subscript.
        Assert.Equal(CByte(2), engine.collateString(KAA, KKA))
        Assert.Equal(CByte(1), engine.collateString(KKA, KAA))
        Assert.Equal(CByte(0), engine.collateString(KAA, KAA))
    End Sub

    <Fact>
    Public Sub NothingSortsFirst()
        Assert.Equal(CByte(0), engine.collateString(Nothing, Nothing))
        Assert.Equal(CByte(2), engine.collateString(Nothing, KAA))
        Assert.Equal(CByte(1), engine.collateString(KAA, Nothing))
    End Sub

    <Fact>
    Public Sub CharactersOutsideTheTablesOrderByCodePoint()
        ' Fullwidth A and B, whose codes are above the range of a Short.
        Assert.Equal(CByte(2), engine.collateString(ChrW(&HFF21), ChrW(&HFF22)))
        Assert.Equal(CByte(1), engine.collateGeneralRule(ChrW(&HFF22), ChrW(&HFF21)))
    End Sub

    <Fact>
    Public Sub ChounnatAndPanTablesOrderASubscriptDifferently()
        Assert.Equal(CByte(1), engine.collateChounnatRule(KKA, KAA))
        Assert.Equal(CByte(2), engine.collateGeneralRule(KKA, KAA))
    End Sub

    <Fact>
    Public Sub NormalisedOutputFormsHandBackTheNormalisedStrings()
        Dim typed As String = "ក" & ChrW(&H17B6) & ChrW(&H17D2) & "ស"    ' KA, AA, COEUNG SA
        Dim other As String = KKA
        Assert.Equal(CByte(1), engine.collateChounnatRuleWithNormalisedOutput(typed, other))
        Assert.Equal("ក្សា", typed)
        Assert.Equal(KKA, other)
        typed = "ក" & ChrW(&H17B6) & ChrW(&H17D2) & "ស"
        Assert.Equal(CByte(2), engine.collateGeneralRuleWithNormalisedOutput(typed, KAA))
        Assert.Equal("ក្សា", typed)
    End Sub

    <Fact>
    Public Sub CollateNumberReadsThePointByFormat()
        ' ១.០០០ is one thousand in the metric system and one in the US one.
        Assert.Equal(CByte(1), engine.collateNumber("១.០០០", "៩", CalmeLor.FORMAT.METRICSYSTEM))
        Assert.Equal(CByte(2), engine.collateNumber("១.០០០", "៩", CalmeLor.FORMAT.USSYSTEM))
        Assert.Equal(CByte(4), engine.collateNumber("១២", "ក", CalmeLor.FORMAT.USSYSTEM))
        Assert.Equal(CByte(4), engine.collateNumber("12", "១២", CalmeLor.FORMAT.USSYSTEM))
    End Sub

    <Fact>
    Public Sub DateCollationReadsDayOrMonthFirstByFormat()
        Dim dates As New DateCollation()
        ' 02/03/2026 against 01/04/2026.
        Assert.Equal(CByte(2), dates.collate("០២/០៣/២០២៦", "០១-០៤-២០២៦", CalmeLor.FORMAT.METRICSYSTEM))
        Assert.Equal(CByte(1), dates.collate("០២/០៣/២០២៦", "០១-០៤-២០២៦", CalmeLor.FORMAT.USSYSTEM))
        Assert.Equal(CByte(0), dates.collate("១.២.២០២៦", "០១/០២/២០២៦", CalmeLor.FORMAT.USSYSTEM))
        ' Not dates: day 31 of month 2, ASCII digits, two parts.
        Assert.Equal(CByte(4), dates.collate("៣១/០២/២០២៦", "០១/០១/២០២៦", CalmeLor.FORMAT.METRICSYSTEM))
        Assert.Equal(CByte(4), dates.collate("01/01/2026", "០១/០១/២០២៦", CalmeLor.FORMAT.METRICSYSTEM))
        Assert.Equal(CByte(4), dates.collate("០១/០១/២០២៦", "០១/២០២៦", CalmeLor.FORMAT.METRICSYSTEM))
    End Sub

    <Fact>
    Public Sub TableWithoutMarkerLineIsRefused()
        Dim path As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(path, "ក" & vbTab & "10.0" & vbLf)
        Dim refused = Assert.Throws(Of Exception)(Function() New CollationElementDictionary(path))
        Assert.Contains("NOT TALRITEC FILE", refused.Message)
        IO.File.Delete(path)
    End Sub
End Class
