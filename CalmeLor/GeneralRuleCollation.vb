''' <summary>
''' Compares two normalised strings by turning each into a flat array of CollationElement weights,
''' then comparing the arrays on two levels. getKey splits the text at each position, trying a
''' two-character dictionary key before a single character, and the dictionary supplies each key's
''' elements, synthesizing one for unknown characters. The comparison walks both arrays together. A
''' level1 difference decides at once, the first level2 difference among equal level1 values is held
''' as a tie-break, and elements whose level1 is 0 are skipped by detectCaseIgnorable while also
''' feeding that tie-break. Returns 0 for equal, 1 when the first string sorts after the second and
''' 2 when it sorts before.
''' </summary>
Public Class GeneralRuleCollation

#Region " Declarations "
    Protected collationDict As CollationElementDictionary
    ''' <summary>
    ''' These values double as results: 0 for equal, 1 when the first sequence sorts after the
    ''' second and 2 when before. NO_IGNORABLE (0) is also the level1 value that marks an element as
    ''' ignorable.
    ''' </summary>
    Private Const NO_IGNORABLE As Byte = 0
    Private Const SEQ1_IGNORABLE As Byte = 1
    Private Const SEQ2_IGNORABLE As Byte = 2
#End Region

#Region " Constructor "
    Public Sub New(ByVal filename As String)
        Try

            collationDict = New CollationElementDictionary(filename)

        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try
    End Sub
#End Region

#Region " Main Methods "
    Public Function collate(ByVal nStr1 As String, ByVal nStr2 As String) As Byte
        Try

            ' seq1 holds nStr2's weights and seq2 holds nStr1's. They are passed swapped below, so
            ' the comparer's first argument is nStr1 and a result of 1 still means nStr1 sorts
            ' after nStr2.
            Dim seq1 As CollationElement() = getCollationSequenceArray(nStr2)
            Dim seq2() As CollationElement

            seq2 = getCollationSequenceArray(nStr1)
            Dim result As Byte = compareTwoCollationSequenceArray(seq2, seq1)

            seq2 = Nothing
            seq1 = Nothing
            Return result
        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try
    End Function

#End Region

#Region " Private Methods "
    ''' <summary>
    ''' Consumes keys left to right and appends each key's elements, so "abc" with a dictionary key
    ''' "ab" gives the elements of "ab" then those of "c". An empty string gives an empty array.
    ''' </summary>
    Private Function getCollationSequenceArray(ByVal nString As String) As CollationElement()
        Dim rcd() As CollationElement = {}
        Dim i As Integer
        Dim key As String
        Dim seq() As CollationElement
        Dim index As Integer = 0
        Try

            Do While i < nString.Length

                key = getKey(nString, i)
                seq = collationDict.getCollationSequences(key)
                index = rcd.Length
                ' ReDim Preserve grows the array by the key's element count, and index, the old
                ' length, is where the new elements start.
                ReDim Preserve rcd(rcd.Length - 1 + seq.Length)
                Dim j As Integer
                For j = 0 To seq.Length - 1
                    rcd(index + j) = seq(j)
                Next
                seq = Nothing
            Loop
            Return rcd
        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' E.g. (5,1) against (5,2): level1 ties, level2 1 &lt; 2 sets same_base_flag to 2, both arrays
    ''' end, and the result is 2. With (0,3),(5,1) against (5,1), the ignorable (0,3) is skipped and
    ''' sets the flag to 1, so the result is 1.
    ''' </summary>
    Private Function compareTwoCollationSequenceArray(ByRef seq1() As CollationElement, ByRef seq2() As CollationElement) As Byte
        Dim seq1_index As Integer = 0
        Dim seq2_index As Integer = 0
        Dim same_base_flag As Byte = NO_IGNORABLE
        Dim result_flag As Byte
        Try
            ' Stops at the first level1 difference or when either array runs out.
            Do While seq1_index < seq1.Length And seq2_index < seq2.Length And result_flag = NO_IGNORABLE
                Call detectCaseIgnorable(seq1, seq2, seq1_index, seq2_index, same_base_flag)
                ' Skipping ignorable elements may have used up an array, so both indexes are
                ' checked again before reading.
                If seq1_index < seq1.Length And seq2_index < seq2.Length Then
                    If seq1(seq1_index).level1 < seq2(seq2_index).level1 Then
                        result_flag = SEQ2_IGNORABLE
                    Else
                        If seq1(seq1_index).level1 > seq2(seq2_index).level1 Then
                            result_flag = SEQ1_IGNORABLE
                        Else
                            ' Only the first level2 difference is kept, and later ones cannot
                            ' override it.
                            If same_base_flag = NO_IGNORABLE Then
                                If seq1(seq1_index).level2 > seq2(seq2_index).level2 Then
                                    same_base_flag = SEQ1_IGNORABLE
                                Else
                                    If seq1(seq1_index).level2 < seq2(seq2_index).level2 Then
                                        same_base_flag = SEQ2_IGNORABLE
                                    End If
                                End If
                            End If
                            seq1_index += 1
                            seq2_index += 1
                        End If
                    End If
                End If
            Loop
            If result_flag <> NO_IGNORABLE Then Return result_flag
            ' When all compared elements tie at level1, an array with elements left, even
            ' ignorable ones, sorts after. Only then does the level2 tie-break apply.
            If seq1_index < seq1.Length Then Return SEQ1_IGNORABLE
            If seq2_index < seq2.Length Then Return SEQ2_IGNORABLE
            If same_base_flag = SEQ1_IGNORABLE Then Return SEQ1_IGNORABLE
            If same_base_flag = SEQ2_IGNORABLE Then Return SEQ2_IGNORABLE
            Return NO_IGNORABLE
        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Recursively skips ignorable elements (level1 0) at both current positions. Two ignorables
    ''' are compared by level2, and a lone ignorable on one side makes that side sort after. Either
    ''' way the flag is set only while it is still 0, and the recursion ends when neither current
    ''' element is ignorable or an array runs out.
    ''' </summary>
    Private Sub detectCaseIgnorable(ByRef seq1 As CollationElement(), ByRef seq2 As CollationElement(), ByRef i1 As Integer, ByRef i2 As Integer, ByRef flag As Byte)
        Try

            If i1 < seq1.Length And i2 < seq2.Length Then
                If seq1(i1).level1 = NO_IGNORABLE Or seq2(i2).level1 = NO_IGNORABLE Then
                    If seq1(i1).level1 = NO_IGNORABLE And seq2(i2).level1 = NO_IGNORABLE Then
                        If flag = NO_IGNORABLE Then
                            If seq1(i1).level2 > seq2(i2).level2 Then
                                flag = SEQ1_IGNORABLE
                            Else
                                If seq1(i1).level2 < seq2(i2).level2 Then
                                    flag = SEQ2_IGNORABLE
                                Else
                                    flag = NO_IGNORABLE
                                End If
                            End If
                        End If
                        i1 += 1
                        i2 += 1
                    Else
                        If seq1(i1).level1 = NO_IGNORABLE Then
                            If flag = NO_IGNORABLE Then flag = SEQ1_IGNORABLE
                            i1 += 1
                        Else
                            If flag = NO_IGNORABLE Then flag = SEQ2_IGNORABLE
                            i2 += 1
                        End If
                    End If
                    Call detectCaseIgnorable(seq1, seq2, i1, i2, flag)
                End If
            End If
        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' At each position it tries the two-character key first and advances index past whichever key
    ''' it returns; at the last character only that character is returned. The one-character
    ''' fallback may itself be missing from the dictionary, which then synthesizes its weight.
    ''' </summary>
    Private Function getKey(ByVal nStr As String, ByRef index As Integer) As String
        Try

            If index < nStr.Length - 1 Then
                Dim key As String = nStr.Substring(index, Constant.KEY_LENGTH)
                If collationDict.exist(key) Then
                    index += Constant.KEY_LENGTH
                    Return key
                Else
                    index += 1
                    Return key.Chars(0)
                End If
            Else
                index += 1
                Return nStr.Chars(index - 1)
            End If
        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try
    End Function
#End Region
End Class
