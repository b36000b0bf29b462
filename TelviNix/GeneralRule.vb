''' <summary>
''' Sorts string arrays in place by the collation engine's general-rule comparison, either flat
''' arrays or two-dimensional tables whose rows are ordered by one key column. Each public entry
''' point hands the full index range to a quicksort driver. The driver repeatedly calls a partition
''' function that takes the first element of the range as pivot and reports the pivot's final index
''' through its ByRef k argument. The "normalised output" twins differ only in calling
''' collateGeneralRuleWithNormalisedOutput instead of collateGeneralRule, so a change to one path
''' normally has to be mirrored in its twin.
''' </summary>
Module GeneralRule

    '///////////////////General Array/////////////////////
    Public Sub sort(ByRef strArray() As String, ByRef colEng As CalmeLor.CollationEngine)
        ' The array is reordered in place. An empty array gives j = -1, so the driver's loop never
        ' runs. A Nothing array fails on .Length. Like every other failure here, it is rethrown as
        ' a plain Exception carrying only the message, without the caught exception's type or
        ' stack trace.
        Try
            quickSort(strArray, 0, strArray.Length - 1, colEng)
        Catch ex As Exception

            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Quicksort over the inclusive range i..j. It recurses only into the shorter side of the pivot
    ''' and continues with the longer side by moving i or j inside the While loop, which keeps the
    ''' recursion depth logarithmic in the range length.
    ''' </summary>
    Private Sub quickSort(ByRef strArray() As String, ByVal i As Integer, ByVal j As Integer, ByRef colEng As CalmeLor.CollationEngine)
        Dim pivot As Integer = 0

        Try
            While (i < j)
                place(strArray, i, j, pivot, colEng)

                ' Example: with i = 0, j = 9 and pivot = 3, the right side 4..9 holds 6 elements
                ' and the left side 0..2 holds 3. Since 6 > 3, the call recurses on 0..2 and the
                ' loop continues with i = 4.
                If (j - pivot) > (pivot - i) Then
                    quickSort(strArray, i, pivot - 1, colEng)

                    i = pivot + 1
                Else
                    quickSort(strArray, pivot + 1, j, colEng)

                    j = pivot - 1
                End If
            End While
        Catch ex As Exception

            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Partitions around the pivot strArray(i). k moves down from j past items that collate greater
    ''' than the pivot, and L moves up from i + 1 past items that collate less than or equal to it.
    ''' Pairs found out of place are swapped until the two indices cross, and then the pivot is
    ''' swapped into index k. The caller reads k as the pivot position.
    ''' </summary>
    Private Function place(ByRef strArray() As String, ByVal i As Integer, ByVal j As Integer, ByRef k As Integer, ByRef colEng As CalmeLor.CollationEngine)
        Dim L As Integer = 0
        Dim comVal As Byte
        Dim temp As String = ""

        Try
            L = i + 1
            k = j

            While (L <= k)

                ' This downward scan has no lower bound test of its own. It relies on stopping no
                ' later than k = i, where the pivot is compared with itself and, if the engine
                ' reports that as equal, the result is not greater_than.
                While (colEng.collateGeneralRule(strArray(k), strArray(i)) = CalmeLor.EnumCollation.greater_than)
                    k -= 1
                End While

                ' The first comparison for L is made before the loop so that its condition can
                ' test comVal straight away.
                comVal = colEng.collateGeneralRule(strArray(L), strArray(i))

                ' The upward scan is limited by strArray.Length, not by j. When L reaches the
                ' length, the inner If skips the comparison and this condition ends the loop.
                While ((comVal = CalmeLor.EnumCollation.less_than _
                        OrElse comVal = CalmeLor.EnumCollation.equal) _
                        AndAlso L < strArray.Length)

                    L += 1

                    If (L < strArray.Length) Then
                        comVal = colEng.collateGeneralRule(strArray(L), strArray(i))
                    End If
                End While

                ' A swap only happens while the scans have not crossed. Both indices then step
                ' inward past the pair just fixed.
                If (L < k) Then

                    temp = strArray(L)
                    strArray(L) = strArray(k)
                    strArray(k) = temp
                    L += 1
                    k -= 1

                End If

            End While

            ' Putting the pivot at k leaves items not greater than it at or before k and greater
            ' items after it.
            temp = strArray(i)
            strArray(i) = strArray(k)
            strArray(k) = temp

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Takes the same quicksort path as sort, but every comparison goes through
    ''' collateGeneralRuleWithNormalisedOutput.
    ''' </summary>
    Public Sub sortWithNormalisedOutput(ByRef strArray() As String, ByRef colEng As CalmeLor.CollationEngine)
        Try
            quickSortWithNormalisedOutput(strArray, 0, strArray.Length - 1, colEng)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same smaller-side recursion as quickSort, driven by placeWithNormalisedOutput.
    ''' </summary>
    Private Sub quickSortWithNormalisedOutput(ByRef strArray() As String, ByVal i As Integer, ByVal j As Integer, ByRef colEng As CalmeLor.CollationEngine)
        Dim pivot As Integer = 0

        Try
            While (i < j)
                placeWithNormalisedOutput(strArray, i, j, pivot, colEng)

                If (j - pivot) > (pivot - i) Then
                    quickSortWithNormalisedOutput(strArray, i, pivot - 1, colEng)

                    i = pivot + 1
                Else
                    quickSortWithNormalisedOutput(strArray, pivot + 1, j, colEng)

                    j = pivot - 1
                End If
            End While

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same partition steps as place, only with the normalised comparison.
    ''' </summary>
    Private Function placeWithNormalisedOutput(ByRef strArray() As String, ByVal i As Integer, ByVal j As Integer, ByRef k As Integer, ByRef colEng As CalmeLor.CollationEngine)
        Dim l As Integer = 0
        Dim comVal As Byte
        Dim temp As String = ""

        Try
            l = i + 1
            k = j

            While (l <= k)

                While (colEng.collateGeneralRuleWithNormalisedOutput(strArray(k), strArray(i)) = CalmeLor.EnumCollation.greater_than)
                    k -= 1
                End While

                comVal = colEng.collateGeneralRuleWithNormalisedOutput(strArray(l), strArray(i))

                While ((comVal = CalmeLor.EnumCollation.less_than OrElse comVal = CalmeLor.EnumCollation.equal) AndAlso l < strArray.Length)
                    l += 1

                    If (l < strArray.Length) Then
                        comVal = colEng.collateGeneralRuleWithNormalisedOutput(strArray(l), strArray(i))
                    End If
                End While

                'Toggle
                If (l < k) Then

                    temp = strArray(l)
                    strArray(l) = strArray(k)
                    strArray(k) = temp
                    l += 1
                    k -= 1

                End If

            End While

            temp = strArray(i)
            strArray(i) = strArray(k)
            strArray(k) = temp

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function


    '/////////////////////////////////////GENeral rule/////////////////////////////

    Public Sub sortMultiDimensionArray(ByRef strArray(,) As String, ByVal colNum As Integer, ByVal rowSize As Integer, ByVal colSize As Integer, ByRef colEng As CalmeLor.CollationEngine)
        ' Orders rows 0..rowSize-1 by the text in column colNum. rowSize and colSize come from the
        ' caller rather than the array bounds. Rows at or beyond rowSize are left where they are,
        ' and values larger than the table raise an index error.
        Try
            'Con vert colNum to Int16
            quickSortMultiDimensionArray(strArray, 0, rowSize - 1, colNum, rowSize, colSize, colEng)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' colNum arrives as Short because the caller's Integer is narrowed implicitly.
    ''' </summary>
    Private Sub quickSortMultiDimensionArray(ByRef strArray(,) As String, ByVal i As Integer, ByVal j As Integer, ByVal colNum As Short, ByVal rowSize As Integer, ByVal colSize As Integer, ByRef colEng As CalmeLor.CollationEngine)
        Dim pivot As Integer = 0

        Try
            While (i < j)
                placeMultiDimensionArray(strArray, i, j, pivot, colNum, rowSize, colSize, colEng)
                If (j - pivot) > (pivot - i) Then
                    quickSortMultiDimensionArray(strArray, i, pivot - 1, colNum, rowSize, colSize, colEng)
                    i = pivot + 1
                Else
                    quickSortMultiDimensionArray(strArray, pivot + 1, j, colNum, rowSize, colSize, colEng)
                    j = pivot - 1
                End If
            End While
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Partitions rows like place, with comparisons reading only column colNum. Every swap moves
    ''' whole rows through exchangeRow, so each row's other cells stay with their key. The upward
    ''' scan stops at rowSize.
    ''' </summary>
    Private Function placeMultiDimensionArray(ByRef strArray(,) As String, ByVal i As Integer, ByVal j As Integer, ByRef k As Integer, ByVal colNum As Integer, ByVal rowSize As Integer, ByVal colSize As Integer, ByRef colEng As CalmeLor.CollationEngine)

        Dim L As Integer
        Dim comVal As Byte

        Try
            L = i + 1
            k = j

            While (L <= k)
                While (colEng.collateGeneralRule(strArray(k, colNum), strArray(i, colNum)) = CalmeLor.EnumCollation.greater_than)
                    k -= 1

                End While

                comVal = colEng.collateGeneralRule(strArray(L, colNum), strArray(i, colNum))

                While ((comVal = CalmeLor.EnumCollation.less_than OrElse comVal = CalmeLor.EnumCollation.equal) AndAlso L < rowSize)
                    L += 1

                    If (L < rowSize) Then
                        comVal = colEng.collateGeneralRule(strArray(L, colNum), strArray(i, colNum))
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
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Swaps rows k and l cell by cell over columns 0..colSize-1. Columns at or beyond colSize are
    ''' not moved, so rows stay intact only if colSize covers the full table width.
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

    ''' <summary>
    ''' Row-sorting twin of sortMultiDimensionArray that compares through
    ''' collateGeneralRuleWithNormalisedOutput.
    ''' </summary>
    Public Sub sortMultiDimensionArrayWithNormalizedOutput(ByRef strArray(,) As String, ByVal colNum As Integer, ByVal rowSize As Integer, ByVal colSize As Integer, ByRef colEng As CalmeLor.CollationEngine)
        Try
            quickSortMultiDimensionArrayWithNormalizedOutput(strArray, 0, rowSize - 1, colNum, rowSize, colSize, colEng)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub

    Private Sub quickSortMultiDimensionArrayWithNormalizedOutput(ByRef strArray(,) As String, ByVal i As Integer, ByVal j As Integer, ByVal colNum As Short, ByVal rowSize As Integer, ByVal colSize As Integer, ByRef colEng As CalmeLor.CollationEngine)
        Dim pivot As Integer = 0

        Try
            While (i < j)
                placeMultiDimensionArrayWithNormalizedOutput(strArray, i, j, pivot, colNum, rowSize, colSize, colEng)
                If (j - pivot) > (pivot - i) Then
                    quickSortMultiDimensionArrayWithNormalizedOutput(strArray, i, pivot - 1, colNum, rowSize, colSize, colEng)
                    i = pivot + 1
                Else
                    quickSortMultiDimensionArrayWithNormalizedOutput(strArray, pivot + 1, j, colNum, rowSize, colSize, colEng)
                    j = pivot - 1
                End If
            End While
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same row partition as placeMultiDimensionArray, using the normalised comparison in both
    ''' scans.
    ''' </summary>
    Private Function placeMultiDimensionArrayWithNormalizedOutput(ByRef strArray(,) As String, ByVal i As Integer, ByVal j As Integer, ByRef k As Integer, ByVal colNum As Integer, ByVal rowSize As Integer, ByVal colSize As Integer, ByRef colEng As CalmeLor.CollationEngine)

        Dim L As Integer
        Dim comVal As Byte

        Try
            L = i + 1
            k = j

            While (L <= k)
                While (colEng.collateGeneralRuleWithNormalisedOutput(strArray(k, colNum), strArray(i, colNum)) = CalmeLor.EnumCollation.greater_than)
                    k -= 1

                End While

                comVal = colEng.collateGeneralRuleWithNormalisedOutput(strArray(L, colNum), strArray(i, colNum))

                While ((comVal = CalmeLor.EnumCollation.less_than OrElse comVal = CalmeLor.EnumCollation.equal) AndAlso L < rowSize)
                    L += 1

                    If (L < rowSize) Then
                        comVal = colEng.collateGeneralRuleWithNormalisedOutput(strArray(L, colNum), strArray(i, colNum))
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

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

End Module
