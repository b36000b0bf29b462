' Sorts strings in place with a quicksort ordered by a CollationEngine, either for a
' one-dimensional array or for the rows of a two-dimensional array keyed on one column, using
' collateString or collateStringWithNormalizedOutput. Each public entry point passes the full
' range to a recursive driver. The driver repeatedly calls a partition routine, which pivots on
' the first element of the range and reports the pivot's final index through a ByRef argument. The
' driver recurses into the shorter side and loops on the longer one, so recursion depth stays near
' log2 of the length. Row variants move whole rows, keeping each row's cells together.
Friend Partial Module ChounnatAndRule
    ''' <summary>
    ''' Sorts indices 0 to Length-1. An empty or one-element array never enters the driver's loop,
    ''' while a Nothing array fails on Length and arrives as the rethrown exception.
    ''' </summary>
    Public Sub sort(ByRef strArray() As String, ByRef colEng As CalmeLor.CollationEngine)
        Try
            Call quickSort(strArray, 0, strArray.Length - 1, colEng)
        Catch ex As Exception
            ' Only the message is carried over: callers get a plain Exception with a fresh stack
            ' trace, whatever type was first thrown.
            Throw New Exception(ex.Message())
        End Try
    End Sub

    Private Sub quickSort(ByRef strArray() As String, ByVal i As Integer, ByVal j As Integer, ByRef colEng As CalmeLor.CollationEngine)
        Dim pivot As Integer = 0

        Try
            Do While i < j
                place(strArray, i, j, pivot, colEng)

                ' Example: for i = 0, j = 3 and a pivot landing at 2, the right side 3..3 is
                ' shorter, so that call returns at once and j becomes 1 for the next pass.
                If j - pivot > pivot - i Then
                    quickSort(strArray, i, pivot - 1, colEng)
                    i = pivot + 1
                Else
                    quickSort(strArray, pivot + 1, j, colEng)
                    j = pivot - 1
                End If
            Loop
        Catch ex As Exception
            Throw New Exception(ex.Message())
        End Try
    End Sub

    ''' <summary>
    ''' Partitions i..j around strArray(i) and passes the pivot's final index back through k; the
    ''' Function's own return value is never set. Afterwards keys at or below the pivot lie before k
    ''' and those above it lie after k.
    ''' </summary>
    Private Function place(ByRef strArray() As String, ByVal i As Integer, ByVal j As Integer, ByRef k As Integer, ByRef colEng As CalmeLor.CollationEngine)
        Dim l As Integer
        Dim compVal As Byte
        Dim tempStr As String = ""

        Try
            l = i + 1
            k = j

            Do While l <= k
                ' k cannot drop below i: at k = i the pivot is compared with itself, which ends
                ' the scan as long as the engine reports identical strings as equal.
                Do While colEng.collateString(strArray(k), strArray(i)) = CalmeLor.EnumCollation.greater_than
                    k = k - 1
                Loop

                compVal = colEng.collateString(strArray(l), strArray(i))

                ' Equal keys are passed over, so ties with the pivot finish on its left; the If
                ' re-checks the bound so strArray(l) is never read at l = Length.
                Do While (compVal = CalmeLor.EnumCollation.equal OrElse compVal = CalmeLor.EnumCollation.less_than) AndAlso l < strArray.Length()
                    l = l + 1
                    If l < strArray.Length() Then compVal = colEng.collateString(strArray(l), strArray(i))
                Loop

                ' Swap only while the cursors have not crossed; once l passes k, k marks the last
                ' slot holding a key at or below the pivot.
                If l < k Then
                    tempStr = strArray(l)
                    strArray(l) = strArray(k)
                    strArray(k) = tempStr
                    l = l + 1
                    k = k - 1
                End If
            Loop

            ' Move the pivot into k. Trace with plain ordering on {c, a, d, b}, i = 0, j = 3: the
            ' scans stop at l = 2 (d) and k = 3 (b), which swap to give {c, a, b, d}. The cursors
            ' then cross at l = 3, k = 2, and this swap yields {b, a, c, d} with k = 2.
            tempStr = strArray(i)
            strArray(i) = strArray(k)
            strArray(k) = tempStr
        Catch ex As Exception
            Throw New Exception(ex.Message())
        End Try
    End Function

    ''' <summary>
    ''' Same flow as sort, with every comparison made by collateStringWithNormalizedOutput.
    ''' </summary>
    Public Sub sortWithNormalisedOutput(ByRef strArray() As String, ByRef colEng As CalmeLor.CollationEngine)
        Try
            Call quickSortWithNormalisedOutput(strArray, 0, strArray.Length - 1, colEng)
        Catch ex As Exception
            Throw New Exception(ex.Message())
        End Try
    End Sub

    Private Sub quickSortWithNormalisedOutput(ByRef strArray() As String, ByVal i As Integer, ByVal j As Integer, ByRef colEng As CalmeLor.CollationEngine)
        Dim pivot As Integer = 0

        Try
            Do While i < j
                placeWithNormalisedOutput(strArray, i, j, pivot, colEng)

                If j - pivot > pivot - i Then
                    quickSortWithNormalisedOutput(strArray, i, pivot - 1, colEng)
                    i = pivot + 1
                Else
                    quickSortWithNormalisedOutput(strArray, pivot + 1, j, colEng)
                    j = pivot - 1
                End If
            Loop
        Catch ex As Exception
            Throw New Exception(ex.Message())
        End Try
    End Sub

    ''' <summary>
    ''' Matches place in pivot choice, scans and swaps; only the engine method behind each
    ''' comparison changes.
    ''' </summary>
    Private Function placeWithNormalisedOutput(ByRef strArray() As String, ByVal i As Integer, ByVal j As Integer, ByRef k As Integer, ByRef colEng As CalmeLor.CollationEngine)
        Dim l As Integer
        Dim compVal As Byte
        Dim tempStr As String = ""

        Try
            l = i + 1
            k = j

            Do While l <= k
                Do While colEng.collateStringWithNormalizedOutput(strArray(k), strArray(i)) = CalmeLor.EnumCollation.greater_than
                    k = k - 1
                Loop

                compVal = colEng.collateStringWithNormalizedOutput(strArray(l), strArray(i))

                Do While (compVal = CalmeLor.EnumCollation.equal OrElse compVal = CalmeLor.EnumCollation.less_than) AndAlso l < strArray.Length()
                    l = l + 1
                    If l < strArray.Length() Then compVal = colEng.collateStringWithNormalizedOutput(strArray(l), strArray(i))
                Loop

                If l < k Then
                    tempStr = strArray(l)
                    strArray(l) = strArray(k)
                    strArray(k) = tempStr
                    l = l + 1
                    k = k - 1
                End If
            Loop

            tempStr = strArray(i)
            strArray(i) = strArray(k)
            strArray(k) = tempStr
        Catch ex As Exception
            Throw New Exception(ex.Message())
        End Try
    End Function

    ''' <summary>
    ''' Sorts rows 0 to rowSize-1 by their cell in column colNum. Cells in columns at or past
    ''' colSize are not swapped, so they stay put when their row moves.
    ''' </summary>
    Public Sub sortMultiDimensionArray(ByRef strArray(,) As String, ByVal colNum As Integer, ByVal rowSize As Integer, ByVal colSize As Integer, ByRef colEng As CalmeLor.CollationEngine)
        Try
            ' colNum narrows from Integer to Short on this call, so a value outside the Short
            ' range raises an overflow before any row is touched.
            Call quickSortMultiDimensionArray(strArray, 0, rowSize - 1, colNum, rowSize, colSize, colEng)
        Catch ex As Exception
            Throw New Exception(ex.Message())
        End Try
    End Sub

    Private Sub quickSortMultiDimensionArray(ByRef strArray(,) As String, ByVal i As Integer, ByVal j As Integer, ByVal colNum As Short, ByVal rowSize As Integer, ByVal colSize As Integer, ByRef colEng As CalmeLor.CollationEngine)
        Dim pivot As Integer = 0

        Try
            Do While i < j
                placeMultiDimensionArray(strArray, i, j, pivot, colNum, rowSize, colSize, colEng)

                If j - pivot > pivot - i Then
                    quickSortMultiDimensionArray(strArray, i, pivot - 1, colNum, rowSize, colSize, colEng)
                    i = pivot + 1
                Else
                    quickSortMultiDimensionArray(strArray, pivot + 1, j, colNum, rowSize, colSize, colEng)
                    j = pivot - 1
                End If
            Loop
        Catch ex As Exception
            Throw New Exception(ex.Message())
        End Try
    End Sub

    ''' <summary>
    ''' The pivot is row i's key cell; keys are read from column colNum only, and each swap moves
    ''' entire rows through exchangeRow.
    ''' </summary>
    Private Function placeMultiDimensionArray(ByRef strArray(,) As String, ByVal i As Integer, ByVal j As Integer, ByRef k As Integer, ByVal colNum As Integer, ByVal rowSize As Integer, ByVal colSize As Integer, ByRef colEng As CalmeLor.CollationEngine)
        Dim l As Integer

        Try
            l = i + 1
            k = j

            Do While l <= k
                Do While colEng.collateString(strArray(k, colNum), strArray(i, colNum)) = CalmeLor.EnumCollation.greater_than
                    k = k - 1
                Loop

                Dim compVal As Byte = colEng.collateString(strArray(l, colNum), strArray(i, colNum))

                ' This scan is bounded by rowSize, the count of rows being sorted.
                Do While (compVal = CalmeLor.EnumCollation.equal OrElse compVal = CalmeLor.EnumCollation.less_than) AndAlso l < rowSize
                    l = l + 1
                    If l < rowSize Then compVal = colEng.collateString(strArray(l, colNum), strArray(i, colNum))
                Loop

                If l < k Then
                    exchangeRow(strArray, l, k, rowSize, colSize)
                    l = l + 1
                    k = k - 1
                End If
            Loop

            ' Put the pivot row at k; when k equals i the exchange leaves the row unchanged.
            exchangeRow(strArray, i, k, rowSize, colSize)
        Catch ex As Exception
            Throw New Exception(ex.Message())
        End Try
    End Function

    ''' <summary>
    ''' Swaps rows k and l cell by cell over columns 0 to colSize-1; a colSize of 0 swaps nothing.
    ''' </summary>
    Private Function exchangeRow(ByRef strArray(,) As String, ByVal k As Integer, ByVal l As Integer, ByVal rowSize As Integer, ByVal colSize As Integer)
        Dim n As Integer
        Dim tempStr As String

        Try
            For n = 0 To colSize - 1
                tempStr = strArray(k, n)
                strArray(k, n) = strArray(l, n)
                strArray(l, n) = tempStr
            Next n
        Catch ex As Exception
            Throw New Exception(ex.Message())
        End Try
    End Function

    ''' <summary>
    ''' Row sort using collateStringWithNormalizedOutput; colNum, rowSize and colSize follow the
    ''' same rules as in sortMultiDimensionArray.
    ''' </summary>
    Public Sub sortMultiDimensionArrayWithNormalizedOutput(ByRef strArray(,) As String, ByVal colNum As Integer, ByVal rowSize As Integer, ByVal colSize As Integer, ByRef colEng As CalmeLor.CollationEngine)
        Try
            Call quickSortMultiDimensionArrayWithNormalizedOutput(strArray, 0, rowSize - 1, colNum, rowSize, colSize, colEng)
        Catch ex As Exception
            Throw New Exception(ex.Message())
        End Try
    End Sub

    Private Sub quickSortMultiDimensionArrayWithNormalizedOutput(ByRef strArray(,) As String, ByVal i As Integer, ByVal j As Integer, ByVal colNum As Short, ByVal rowSize As Integer, ByVal colSize As Integer, ByRef colEng As CalmeLor.CollationEngine)
        Dim pivot As Integer = 0

        Try
            Do While i < j
                placeMultiDimensionArrayWithNormalizedOutput(strArray, i, j, pivot, colNum, rowSize, colSize, colEng)

                If j - pivot > pivot - i Then
                    quickSortMultiDimensionArrayWithNormalizedOutput(strArray, i, pivot - 1, colNum, rowSize, colSize, colEng)
                    i = pivot + 1
                Else
                    quickSortMultiDimensionArrayWithNormalizedOutput(strArray, pivot + 1, j, colNum, rowSize, colSize, colEng)
                    j = pivot - 1
                End If
            Loop
        Catch ex As Exception
            Throw New Exception(ex.Message())
        End Try
    End Sub

    ''' <summary>
    ''' Same partition as placeMultiDimensionArray; the compared cells come back normalised.
    ''' </summary>
    Private Function placeMultiDimensionArrayWithNormalizedOutput(ByRef strArray(,) As String, ByVal i As Integer, ByVal j As Integer, ByRef k As Integer, ByVal colNum As Integer, ByVal rowSize As Integer, ByVal colSize As Integer, ByRef colEng As CalmeLor.CollationEngine)
        Dim l As Integer

        Try
            l = i + 1
            k = j

            Do While l <= k
                ' k stops at i at the latest, since the pivot cell compared with itself is
                ' expected to come back equal.
                Do While colEng.collateStringWithNormalizedOutput(strArray(k, colNum), strArray(i, colNum)) = CalmeLor.EnumCollation.greater_than
                    k = k - 1
                Loop

                Dim compVal As Byte = colEng.collateStringWithNormalizedOutput(strArray(l, colNum), strArray(i, colNum))

                Do While (compVal = CalmeLor.EnumCollation.equal OrElse compVal = CalmeLor.EnumCollation.less_than) AndAlso l < rowSize
                    l = l + 1
                    If l < rowSize Then compVal = colEng.collateStringWithNormalizedOutput(strArray(l, colNum), strArray(i, colNum))
                Loop

                If l < k Then
                    exchangeRow(strArray, l, k, rowSize, colSize)
                    l = l + 1
                    k = k - 1
                End If
            Loop

            ' Finish by exchanging the pivot row with row k, where the crossed scans left the
            ' boundary.
            exchangeRow(strArray, i, k, rowSize, colSize)
        Catch ex As Exception
            Throw New Exception(ex.Message())
        End Try
    End Function

End Module
