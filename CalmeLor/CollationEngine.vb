' Normalises input strings and sends them to one of three collators: the CHOUNNAT word-rank list,
' or one of two GeneralRuleCollation tables loaded from CollationSequenceChounnat.dat and
' CollationSequence.dat under generalRuleFile. Each string method first settles Nothing or empty
' arguments, then normalises both strings through a per-instance cache, then collates.
' collateString tries the word list first and falls back to the Chounnat rule table only when the
' word list returns 3. The WithNormalised variants take ByRef arguments and leave the normalised
' text in the caller's variables, while collateNumber skips normalisation and parses numbers
' instead.
Imports SyriVel

''' <summary>
''' All collate methods return 0 for equal, 1 when str1 sorts after str2 and 2 when before; two
''' arguments that are Nothing or empty return 0.
''' </summary>
Public Class CollationEngine

#Region " Declarations "
    Protected chounnat As CHOUNNAT
    Protected norEngine As NormalizationEngine
    Protected chounnatRule As GeneralRuleCollation
    Protected generalRule As GeneralRuleCollation
    ''' <summary>
    ''' Caches NormalizationEngine results for this instance. Nothing here ever removes entries, so
    ''' the cache grows with each distinct string passed in.
    ''' </summary>
    Private normalisedStrings As Hashtable
    ''' <summary>
    ''' These paths are Shared and assigned only while empty, so the paths set by the first engine
    ''' built in the process apply to every later one.
    ''' </summary>
    Private Shared chounnatfile As String = ""
    Private Shared generalRulefile As String = ""

#End Region

#Region " Constructor "

    Public Sub New()
        Try
            ' Construction reads CHOUNNAT's word list and both rule tables. Any failure is
            ' rethrown as a plain Exception that carries the original message.
            chounnat = New CHOUNNAT()
            norEngine = New NormalizationEngine()

            If chounnatfile = "" Then chounnatfile = Environment.CurrentDirectory & "\generalRuleFile\CollationSequenceChounnat.dat"
            If generalRulefile = "" Then generalRulefile = Environment.CurrentDirectory & "\generalRuleFile\CollationSequence.dat"

            chounnatRule = New GeneralRuleCollation(chounnatfile)
            generalRule = New GeneralRuleCollation(generalRulefile)
            normalisedStrings = New Hashtable()

        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try
    End Sub
#End Region

#Region " Main Methods "
    ''' <summary>
    ''' Returns 4 from NumberCollation when either string contains a character that is not a Khmer
    ''' digit, sign or separator. No normalisation or caching applies here.
    ''' </summary>
    Public Function collateNumber(ByVal str1 As String, ByVal str2 As String, ByVal format As FORMAT) As Byte
        Try
            Dim numberCollation As NumberCollation = New NumberCollation()
            ' The = tests below also match an empty string, so an empty str1 returns 2 when str2
            ' holds text.
            If (str1 = Nothing) And (str2 = Nothing) Then Return 0
            If str1 = Nothing Then Return 2
            If str2 = Nothing Then Return 1
            Dim result As Byte = numberCollation.collate(str1, str2, format)
            numberCollation = Nothing
            Return result
        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try
    End Function

    Public Function collateString(ByVal str1 As String, ByVal str2 As String) As Byte
        Try

            ' Under VB's =, Nothing and "" compare equal, so both count as missing: two missing
            ' arguments give 0, a missing str1 sorts first (2) and a missing str2 sorts last (1).
            If (str1 = Nothing) And (str2 = Nothing) Then Return 0
            If str1 = Nothing Then Return 2
            If str2 = Nothing Then Return 1

            Dim nStr1 As String = getNormalisedString(str1)
            Dim nstr2 As String = getNormalisedString(str2)

            ' A result of 3 means at least one normalised string is not a listed word. Both
            ' strings are then compared by the Chounnat rule table, even if one of them is listed.
            Dim result As Byte = chounnat.collate(nStr1, nstr2)
            If result <> 3 Then
                Return result
            Else
                result = chounnatRule.collate(nStr1, nstr2)
                Return result
            End If
        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Decides the same way as collateString, but str1 and str2 are first replaced by their
    ''' normalised forms, so the caller's variables change even when the result is 0.
    ''' </summary>
    Public Function collateStringWithNormalizedOutput(ByRef str1 As String, ByRef str2 As String) As Byte
        Try

            If (str1 = Nothing) And (str2 = Nothing) Then Return 0
            If str1 = Nothing Then Return 2
            If str2 = Nothing Then Return 1

            getNormalisedStringWithNormalise(str1)
            getNormalisedStringWithNormalise(str2)

            Dim result As Byte = chounnat.collate(str1, str2)
            If result <> 3 Then
                Return result
            Else
                result = chounnatRule.collate(str1, str2)
                Return result
            End If

        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Skips the word list and uses only the Chounnat rule table.
    ''' </summary>
    Public Function collateChounnatRule(ByVal str1 As String, ByVal str2 As String) As Byte

        Try

            If (str1 = Nothing) And (str2 = Nothing) Then Return 0
            If str1 = Nothing Then Return 2
            If str2 = Nothing Then Return 1

            Dim nStr1 As String = getNormalisedString(str1)
            Dim nstr2 As String = getNormalisedString(str2)

            Dim result As Byte

            result = chounnatRule.collate(nStr1, nstr2)
            Return result

        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Uses only the general rule table loaded from CollationSequence.dat.
    ''' </summary>
    Public Function collateGeneralRule(ByVal str1 As String, ByVal str2 As String) As Byte

        Try

            If (str1 = Nothing) And (str2 = Nothing) Then Return 0
            If str1 = Nothing Then Return 2
            If str2 = Nothing Then Return 1

            Dim nStr1 As String = getNormalisedString(str1)
            Dim nstr2 As String = getNormalisedString(str2)


            Dim result As Byte

            result = generalRule.collate(nStr1, nstr2)
            Return result

        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try

    End Function

    Public Function collateChounnatRuleWithNormalisedOutput(ByRef str1 As String, ByRef str2 As String) As Byte

        Try

            If (str1 = Nothing) And (str2 = Nothing) Then Return 0
            If str1 = Nothing Then Return 2
            If str2 = Nothing Then Return 1

            getNormalisedStringWithNormalise(str1)
            getNormalisedStringWithNormalise(str2)

            Dim result As Byte

            result = chounnatRule.collate(str1, str2)
            Return result

        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try

    End Function

    Public Function collateGeneralRuleWithNormalisedOutput(ByRef str1 As String, ByRef str2 As String) As Byte

        Try

            If (str1 = Nothing) And (str2 = Nothing) Then Return 0
            If str1 = Nothing Then Return 2
            If str2 = Nothing Then Return 1

            getNormalisedStringWithNormalise(str1)
            getNormalisedStringWithNormalise(str2)

            Dim result As Byte

            result = generalRule.collate(str1, str2)
            Return result

        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try

    End Function

#End Region

#Region " Cache Collation "
    ''' <summary>
    ''' Looks up the cache by the incoming text. On a miss it normalises the text, stores the result
    ''' under the normalised text and returns it through str; a hit returns whatever is cached under
    ''' that text.
    ''' </summary>
    Private Sub getNormalisedStringWithNormalise(ByRef str As String)
        Try
            If normalisedStrings(str) = Nothing Then
                str = norEngine.Normalize(str)
                normalisedStrings(str) = str
            Else
                str = CStr(normalisedStrings(str))
            End If
        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Caches under the original text, so a repeated argument skips Normalize. Both helpers share
    ''' one table, so entries written by one are read by the other.
    ''' </summary>
    Private Function getNormalisedString(ByVal str As String) As String
        Try
            If normalisedStrings(str) = Nothing Then
                normalisedStrings(str) = norEngine.Normalize(str)
            End If
            Return CType(normalisedStrings(str), String)
        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try
    End Function
#End Region
End Class
