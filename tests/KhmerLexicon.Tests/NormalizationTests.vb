Imports SyriVel
Imports Xunit

Public Class NormalizationTests
    Private ReadOnly engine As New NormalizationEngine()

    Private Shared Function Khmer(ByVal ParamArray codes() As Integer) As String
        Return String.Concat(codes.Select(Function(c) ChrW(c)))
    End Function

    <Fact>
    Public Sub ClusterComesBackConsonantSubscriptShifterVowelSign()
        ' KA, NIKAHIT, I, MUUSIKATOAN, COEUNG TA  ->  KA, COEUNG TA, MUUSIKATOAN, I, NIKAHIT
        Dim typed As String = Khmer(&H1780, &H17C6, &H17B7, &H17C9, &H17D2, &H178F)
        Assert.Equal(Khmer(&H1780, &H17D2, &H178F, &H17C9, &H17B7, &H17C6), engine.Normalize(typed))
        ' KA, AA, COEUNG SA  ->  KA, COEUNG SA, AA; and the next consonant starts a new cluster.
        Assert.Equal(Khmer(&H1780, &H17D2, &H179F, &H17B6, &H1780), engine.Normalize(Khmer(&H1780, &H17B6, &H17D2, &H179F, &H1780)))
    End Sub

    <Fact>
    Public Sub SubscriptRoComesAfterTheOtherSubscript()
        ' SA, COEUNG RO, COEUNG TA, II  ->  SA, COEUNG TA, COEUNG RO, II
        Dim typed As String = Khmer(&H179F, &H17D2, &H179A, &H17D2, &H178F, &H17B8)
        Assert.Equal(Khmer(&H179F, &H17D2, &H178F, &H17D2, &H179A, &H17B8), engine.Normalize(typed))
    End Sub

    <Fact>
    Public Sub LegacySpellingsAreFolded()
        Assert.Equal(Khmer(&H17A8), engine.Normalize(Khmer(&H17A7, &H17CA)))
        Assert.Equal(Khmer(&H17D8), engine.Normalize(Khmer(&H17D4, &H179B, &H17D4)))
        Assert.Equal(Khmer(&H17B0), engine.Normalize(Khmer(&H1796, &H17D2, &H1792)))
        ' Without the full sequence nothing is folded.
        Assert.Equal(Khmer(&H1796, &H17D2, &H1793), engine.Normalize(Khmer(&H1796, &H17D2, &H1793)))
    End Sub

    <Fact>
    Public Sub TextWithoutKhmerIsUnchanged()
        Assert.Equal("Lexicon 2026, ok.", engine.Normalize("Lexicon 2026, ok."))
    End Sub

    <Fact>
    Public Sub DataFileLineOfSpacesIsSkipped()
        Dim path As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(path, "# Author : TordeTec Cambodia" & vbLf & "   " & vbLf & "1780 C" & vbLf)
        Assert.Equal(KhmerTypeset.C_SOUTH_SUBSCRIPT, New ReaderEngine(path).getUnicodeType(&H1780))
        IO.File.Delete(path)
    End Sub

    <Fact>
    Public Sub DataFileWithoutMarkerLineIsRefused()
        Dim path As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(path, "1780 C" & vbLf)
        Dim refused = Assert.Throws(Of Exception)(Function() New Engine(path))
        Assert.Contains("NOT TALRITEC FILE", refused.Message)
        IO.File.Delete(path)
    End Sub
End Class
