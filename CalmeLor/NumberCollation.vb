''' <summary>
''' Compares two numbers written in Khmer digits by numeric value. getNumberString maps each Khmer
''' digit to its ASCII digit, keeps + and -, and converts separators by format; collate then parses
''' both results with CDbl and compares them. Returns 0, 1 or 2 like the other collators, and 4 when
''' either string holds any other character or is empty.
''' </summary>
Public Class NumberCollation
    Private numberSet() As Char = {"0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c}
    Private Const POINT As Char = "."c
    Private Const VIRGULE As Char = ","c
    Private Const SUBSTRACT As Char = "-"c
    Private Const ADDITION As Char = "+"c

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Under METRICSYSTEM, "." and "," are swapped, so a decimal comma becomes "."; e.g. Khmer 1,
    ''' comma, Khmer 5 becomes "1.5". USSYSTEM keeps both separators unchanged.
    ''' </summary>
    Private Function getNumberString(ByVal str As String, ByVal format As FORMAT) As String
        Dim i, x As Integer
        Dim result As String = ""
        Try
            For i = 0 To str.Length - 1
                Select Case str.Chars(i)
                    Case POINT
                        If format = FORMAT.METRICSYSTEM Then result = result & VIRGULE Else result = result & POINT
                    Case VIRGULE
                        If format = FORMAT.METRICSYSTEM Then result = result & POINT Else result = result & VIRGULE
                    Case SUBSTRACT
                        result = result & SUBSTRACT
                    Case ADDITION
                        result = result & ADDITION
                    Case Else
                        x = AscW(str.Chars(i)) - KeyConstant.ZERO
                        If (x >= 0) And (x <= (KeyConstant.NINE - KeyConstant.ZERO)) Then
                            result = result & numberSet(x)
                        Else
                            Return ""
                        End If
                End Select
            Next
            Return result
        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try
    End Function
    Public Function collate(ByVal str1 As String, ByVal str2 As String, ByVal format As FORMAT) As Byte
        Try

            Dim nStr1 As String = getNumberString(str1, format)
            If nStr1 = "" Then Return 4
            Dim nStr2 As String = getNumberString(str2, format)
            If nStr2 = "" Then Return 4
            ' CDbl parses with the current culture's separators. Text that passes the character
            ' filter but is not a number, such as "1-2", makes it throw.
            Dim number1 As Double = CDbl(nStr1)
            Dim number2 As Double = CDbl(nStr2)
            ' The comparison is numeric, so Khmer 12 sorts after Khmer 9 (result 1).
            If number1 = number2 Then Return 0
            If number1 > number2 Then Return 1
            If number1 < number2 Then Return 2
        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try
    End Function
End Class
