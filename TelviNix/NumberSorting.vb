' Sorts string arrays and table rows in place by comparing them through collateNumber, with the
' FORMAT value passed straight through to the engine. The quicksort layout matches the
' general-rule sorter: a driver recurses into the smaller side, and a partition function pivots on
' the first element and returns the pivot index through ByRef k. Every comparison result is also
' checked for non_number_present. The flat-array path throws at once, while the table path has the
' partition return False and its driver throw. In both cases the sort stops mid-way, with any
' swaps already made left in the array.
Imports CalmeLor

Module NumberSorting

    ''' <summary>
    ''' An empty array passes j = -1, so nothing is compared and no non-number check happens.
    ''' </summary>
    Public Sub sort(ByRef strArray() As String, ByRef colEng As CalmeLor.CollationEngine, ByVal format As FORMAT)
        Try
            quickSort(strArray, 0, strArray.Length - 1, colEng, format)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Private Sub quickSort(ByRef strArray() As String, ByVal i As Integer, ByVal j As Integer, ByRef colEng As CalmeLor.CollationEngine, ByVal format As FORMAT)
        Dim pivot As Integer = 0

        Try
            While (i < j)
                place(strArray, i, j, pivot, colEng, format)

                If (j - pivot) > (pivot - i) Then
                    quickSort(strArray, i, pivot - 1, colEng, format)
                    i = pivot + 1
                Else
                    quickSort(strArray, pivot + 1, j, colEng, format)
                    j = pivot - 1
                End If
            End While

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Example, assuming collateNumber ranks "1" &lt; "2" &lt; "3": {"3","1","2"} with i = 0, j = 2
    ''' uses pivot "3". k stays at 2 because "2" is not greater. L runs up to 3, the array length,
    ''' because "1" and "2" are both less. With no swap, the pivot trades places with index 2,
    ''' giving {"2","1","3"} and k = 2. The driver then sorts 0..1 to reach {"1","2","3"}.
    ''' </summary>
    Private Function place(ByRef strArray() As String, ByVal i As Integer, ByVal j As Integer, ByRef k As Integer, ByRef colEng As CalmeLor.CollationEngine, ByVal format As FORMAT)

        Dim L As Integer = 0
        Dim comVal As Byte
        Dim temp As String = ""

        Try
            L = i + 1
            k = j

            While (L <= k)

                ' comVal is recomputed after each step so the value the scan stops on is the one
                ' tested below. A non-number at k yields non_number_present rather than
                ' greater_than, so it also stops the scan and is caught.
                comVal = colEng.collateNumber(strArray(k), strArray(i), format)
                While (comVal = CalmeLor.EnumCollation.greater_than)
                    k -= 1
                    comVal = colEng.collateNumber(strArray(k), strArray(i), format)
                End While
                If (comVal = CalmeLor.EnumCollation.non_number_present) Then
                    Throw New Exception("Number sorting is not possible. There are some non-number elements.")
                End If

                comVal = colEng.collateNumber(strArray(L), strArray(i), format)

                ' Where either scan stops, and at each step from L, a non-number is tested for. The
                ' exception stops the whole sort and keeps the swaps already made, so the array may
                ' come back partly reordered.
                If (comVal = CalmeLor.EnumCollation.non_number_present) Then
                    Throw New Exception("Number sorting is not possible. There are some non-number elements.")
                Else

                    ' When L reaches strArray.Length, the inner If skips the comparison, and this
                    ' bound ends the loop.
                    While ((comVal = CalmeLor.EnumCollation.less_than _
                            OrElse comVal = CalmeLor.EnumCollation.equal) _
                            AndAlso L < strArray.Length)
                        L += 1

                        If (L < strArray.Length) Then
                            comVal = colEng.collateNumber(strArray(L), strArray(i), format)
                            If (comVal = CalmeLor.EnumCollation.non_number_present) Then
                                Throw New Exception("Number sorting is not possible. There are some non-number elements.")
                            End If
                        End If
                    End While
                End If

                'Toggle
                If (L < k) Then
                    temp = strArray(L)
                    strArray(L) = strArray(k)
                    strArray(k) = temp
                    L += 1
                    k -= 1
                End If
            End While

            ' The pivot lands at k, which the driver uses to split the range.
            temp = strArray(i)
            strArray(i) = strArray(k)
            strArray(k) = temp

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' rowSize and colSize are taken as given and not checked against the table. Rows at or beyond
    ''' rowSize stay unsorted.
    ''' </summary>
    Public Sub sortMultiDimensionArray(ByRef strArray(,) As String, ByVal colNum As Integer, ByVal rowSize As Integer, ByVal colSize As Integer, ByRef colEng As CalmeLor.CollationEngine, ByVal format As FORMAT)
        Try
            'Con vert colNum to Int16
            quickSortMultiDimensionArray(strArray, 0, rowSize - 1, colNum, rowSize, colSize, colEng, format)
        Catch ex As Exception

            Throw New Exception(ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' The partition signals a non-number by returning False rather than throwing. This driver
    ''' turns that into the exception, which stops the whole sort with earlier row swaps kept.
    ''' </summary>
    Private Sub quickSortMultiDimensionArray(ByRef strArray(,) As String, ByVal i As Integer, ByVal j As Integer, ByVal colNum As Int16, ByVal rowSize As Integer, ByVal colSize As Integer, ByRef colEng As CalmeLor.CollationEngine, ByVal format As FORMAT)
        Dim pivot As Integer = 0

        Try
            While (i < j)
                If Not placeMultiDimensionArray(strArray, i, j, pivot, colNum, rowSize, colSize, colEng, format) Then
                    Throw New Exception("Number sorting is not possible. There are some non-number elements.")
                End If
                If (j - pivot) > (pivot - i) Then
                    quickSortMultiDimensionArray(strArray, i, pivot - 1, colNum, rowSize, colSize, colEng, format)
                    i = pivot + 1
                Else
                    quickSortMultiDimensionArray(strArray, pivot + 1, j, colNum, rowSize, colSize, colEng, format)
                    j = pivot - 1
                End If
            End While
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns False as soon as any comparison in either scan reports non_number_present. Otherwise
    ''' it returns True after moving the pivot row to k. All comparisons read column colNum only,
    ''' while exchangeRow moves whole rows.
    ''' </summary>
    Private Function placeMultiDimensionArray(ByRef strArray(,) As String, ByVal i As Integer, ByVal j As Integer, ByRef k As Integer, ByVal colNum As Integer, ByVal rowSize As Integer, ByVal colSize As Integer, ByRef colEng As CalmeLor.CollationEngine, ByVal format As FORMAT) As Boolean

        Dim L As Integer
        Dim comVal, ValToBeCompared As Byte

        Try
            L = i + 1
            k = j

            While (L <= k)
                ValToBeCompared = colEng.collateNumber(strArray(k, colNum), strArray(i, colNum), format)
                ' non_number_present is part of the loop condition so that it enters the body and
                ' returns False, instead of ending the scan like any other non-greater result.
                While (ValToBeCompared = CalmeLor.EnumCollation.greater_than OrElse ValToBeCompared = CalmeLor.EnumCollation.non_number_present)

                    If (ValToBeCompared = CalmeLor.EnumCollation.non_number_present) Then
                        Return False
                    Else
                        k -= 1
                        ValToBeCompared = colEng.collateNumber(strArray(k, colNum), strArray(i, colNum), format)
                    End If
                End While

                comVal = colEng.collateNumber(strArray(L, colNum), strArray(i, colNum), format)

                If (comVal = CalmeLor.EnumCollation.non_number_present) Then
                    Return False
                End If

                ' The upward scan is bounded by rowSize. At L = rowSize the comparison is skipped
                ' and the loop ends.
                While ((comVal = CalmeLor.EnumCollation.less_than OrElse comVal = CalmeLor.EnumCollation.equal) AndAlso L < rowSize)
                    L += 1

                    If (L < rowSize) Then
                        comVal = colEng.collateNumber(strArray(L, colNum), strArray(i, colNum), format)

                        If (comVal = CalmeLor.EnumCollation.non_number_present) Then
                            Return False
                        End If
                    End If
                End While
                'Toggle
                If (L < k) Then
                    exchangeRow(strArray, L, k, rowSize, colSize)
                    L += 1
                    k -= 1
                End If
            End While
            exchangeRow(strArray, i, k, rowSize, colSize)
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Swaps rows k and l over columns 0..colSize-1. Columns beyond colSize are not moved.
    ''' </summary>
    Private Function exchangeRow(ByRef strArray(,) As String, ByVal k As Integer, ByVal l As Integer, ByVal rowSize As Integer, ByVal colSize As Integer)
        Dim m As Integer
        Dim temp As String

        Try
            For m = 0 To colSize - 1
                temp = strArray(k, m)
                strArray(k, m) = strArray(l, m)
                strArray(l, m) = temp
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message)

        End Try

    End Function

End Module
