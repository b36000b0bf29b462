Imports CalmeLor
Imports Xunit

Public Class CollationTests
    ' ១២ is 12 and ៩ is 9 in Khmer digits: numbers compare by value, not by their first digit.
    <Fact>
    Public Sub NumberCollationComparesKhmerDigitsByValue()
        Dim numbers As New NumberCollation()
        Assert.Equal(CByte(1), numbers.collate("១២", "៩", CalmeLor.FORMAT.USSYSTEM))
        Assert.Equal(CByte(2), numbers.collate("៩", "១២", CalmeLor.FORMAT.USSYSTEM))
        Assert.Equal(CByte(0), numbers.collate("៩", "៩", CalmeLor.FORMAT.USSYSTEM))
    End Sub
End Class
