''' <summary>
''' Compares dates written in Khmer digits with '/', '-' or '.' between day, month and year: day
''' first under METRICSYSTEM, month first under USSYSTEM. Returns 0 for the same date, 1 when str1
''' is later, 2 when earlier and 4 when either is not such a date.
''' </summary>
Public Class DateCollation
    Public Function collate(ByVal str1 As String, ByVal str2 As String, ByVal format As FORMAT) As Byte
        Dim date1, date2 As Date
        If Not getDate(str1, format, date1) OrElse Not getDate(str2, format, date2) Then Return 4
        If date1 = date2 Then Return 0
        If date1 > date2 Then Return 1
        Return 2
    End Function

    Private Function getDate(ByVal str As String, ByVal format As FORMAT, ByRef result As Date) As Boolean
        If str Is Nothing Then Return False
        Dim parts() As String = str.Split("/"c, "-"c, "."c)
        If parts.Length <> 3 Then Return False
        Dim numbers(2) As Integer
        For i As Integer = 0 To 2
            If parts(i).Length = 0 OrElse parts(i).Length > 4 Then Return False
            For Each c As Char In parts(i)
                Dim digit As Integer = AscW(c) - KeyConstant.ZERO
                If digit < 0 OrElse digit > KeyConstant.NINE - KeyConstant.ZERO Then Return False
                numbers(i) = numbers(i) * 10 + digit
            Next
        Next
        Dim day As Integer = numbers(0), month As Integer = numbers(1), year As Integer = numbers(2)
        If format = FORMAT.USSYSTEM Then
            day = numbers(1)
            month = numbers(0)
        End If
        If year < 1 OrElse month < 1 OrElse month > 12 OrElse day < 1 OrElse day > Date.DaysInMonth(year, month) Then Return False
        result = New Date(year, month, day)
        Return True
    End Function
End Class
