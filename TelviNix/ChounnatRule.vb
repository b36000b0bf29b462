' Sorts strings in place by the CollationEngine's collateChounnatRule comparison or its normalised
' form, for a one-dimensional array or for rows of a two-dimensional array keyed on one column. A
' public entry point passes the whole range to a recursive driver. The driver calls a partition
' routine that pivots on the first element and returns the pivot index through a ByRef parameter,
' then recurses on the shorter side and loops on the longer. Errors reach the caller as a plain
' Exception holding the original message.
Friend Partial Module ChounnatRule
    ''' <summary>
    ''' A Nothing array fails on Length and reaches the caller as a plain Exception; an empty array
    ''' gives the range 0..-1, which sorts nothing.
    ''' </summary>
    Public Sub sort(ByRef strArray() As String, ByRef colEng As CalmeLor.CollationEngine)
        Try
            Call quickSort(strArray, 0, strArray.Length - 1, colEng)
        Catch ex As Exception
            ' Rewrapping keeps the text only; the original exception type and stack trace are
            ' dropped.
            Throw New Exception(ex.Message())
        End Try
    End Sub

    ''' <summary>
    ''' i and j are ByVal working bounds: each pass shrinks them past the fixed pivot, so the
    ''' caller's values stay untouched.
    ''' </summary>
    Private Sub quickSort(ByRef strArray() As String, ByVal i As Integer, ByVal j As Integer, ByRef colEng As CalmeLor.CollationEngine)
        Dim pivot As Integer = 0

        Try
            ' A range of zero or one element is already sorted, which ends the loop.
            Do While i < j
                place(strArray, i, j, pivot, colEng)

                ' Handling the shorter side by recursion and the longer by iteration caps stack
                ' depth: each recursive call covers at most half the current range, so 1,000
                ' elements need no more than about 10 nested calls.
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
    ''' Hoare-style partition of i..j on pivot strArray(i); the pivot's final index is written to
    ''' the ByRef k, the only result callers use.
    ''' </summary>
    Private Function place(ByRef strArray() As String, ByVal i As Integer, ByVal j As Integer, ByRef k As Integer, ByRef colEng As CalmeLor.CollationEngine)
        Dim l As Integer = 0
        Dim compVal As Byte
        Dim tempStr As String = ""

        Try
            l = i + 1
            k = j

            Do While l <= k
                ' Skip from the right over elements the rule ranks above the pivot; the pivot
                ' itself stops the scan at i if it compares equal to itself.
                Do While colEng.collateChounnatRule(strArray(k), strArray(i)) = CalmeLor.EnumCollation.greater_than
                    k = k - 1
                Loop

                ' The first comparison for l is made here so the loop below can test it before
                ' advancing.
                compVal = colEng.collateChounnatRule(strArray(l), strArray(i))

                ' Advance l over elements ranked equal or below; l < Length keeps the follow-up
                ' read in bounds, and ties stay left of the pivot.
                Do While (compVal = CalmeLor.EnumCollation.equal OrElse compVal = CalmeLor.EnumCollation.less_than) AndAlso l < strArray.Length()
                    l = l + 1
                    If l < strArray.Length() Then compVal = colEng.collateChounnatRule(strArray(l), strArray(i))
                Loop

                ' This is a true out-of-place pair: strArray(l) ranks above the pivot and
                ' strArray(k) does not, so swapping them fixes both.
                If l < k Then
                    tempStr = strArray(l)
                    strArray(l) = strArray(k)
                    strArray(k) = tempStr
                    l = l + 1
                    k = k - 1
                End If
            Loop

            ' Small trace with plain ordering on {b, a}, i = 0, j = 1: k stays at 1 because a is
            ' not above b, and l runs to 2. The outer loop then ends, and this swap gives {a, b}
            ' with k = 1.
            tempStr = strArray(i)
            strArray(i) = strArray(k)
            strArray(k) = tempStr
        Catch ex As Exception
            Throw New Exception(ex.Message())
        End Try
    End Function

    ''' <summary>
    ''' Entry point for the normalised form of the rule comparison; range and empty-array behaviour
    ''' match sort.
    ''' </summary>
    Public Sub sortWithNormalisedOutput(ByRef strArray() As String, ByRef colEng As CalmeLor.CollationEngine)
        Try
            Call quickSortWithNormalisedOutput(strArray, 0, strArray.Length - 1, colEng)
        Catch ex As Exception
            Throw New Exception(ex.Message())
        End Try
    End Sub

    ''' <summary>
    ''' Identical driver to quickSort apart from the partition it calls.
    ''' </summary>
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
    ''' Partition identical to place, comparing through collateChounnatRuleWithNormalisedOutput.
    ''' </summary>
    Private Function placeWithNormalisedOutput(ByRef strArray() As String, ByVal i As Integer, ByVal j As Integer, ByRef k As Integer, ByRef colEng As CalmeLor.CollationEngine)
        Dim l As Integer = 0
        Dim compVal As Byte
        Dim tempStr As String = ""

        Try
            l = i + 1
            k = j

            Do While l <= k
                Do While colEng.collateChounnatRuleWithNormalisedOutput(strArray(k), strArray(i)) = CalmeLor.EnumCollation.greater_than
                    k = k - 1
                Loop

                compVal = colEng.collateChounnatRuleWithNormalisedOutput(strArray(l), strArray(i))

                Do While (compVal = CalmeLor.EnumCollation.equal OrElse compVal = CalmeLor.EnumCollation.less_than) AndAlso l < strArray.Length()
                    l = l + 1
                    If l < strArray.Length() Then compVal = colEng.collateChounnatRuleWithNormalisedOutput(strArray(l), strArray(i))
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
    ''' Orders rows 0 to rowSize-1 by column colNum under the rule. Only columns 0 to colSize-1
    ''' travel with a moved row, and colNum narrows to Short on the driver call, so it must fit that
    ''' range.
    ''' </summary>
    Public Sub sortMultiDimensionArray(ByRef strArray(,) As String, ByVal colNum As Integer, ByVal rowSize As Integer, ByVal colSize As Integer, ByRef colEng As CalmeLor.CollationEngine)
        Try
            Call quickSortMultiDimensionArray(strArray, 0, rowSize - 1, colNum, rowSize, colSize, colEng)
        Catch ex As Exception
            Throw New Exception(ex.Message())
        End Try
    End Sub

    Private Sub quickSortMultiDimensionArray(ByRef strArray(,) As String, ByVal i As Integer, ByVal j As Integer, ByVal colNum As Short, ByVal rowSize As Integer, ByVal colSize As Integer, ByRef colEng As CalmeLor.CollationEngine)
        Dim pivot As Integer = 0

        Try
            ' Same shorter-side recursion as quickSort, applied to row indices.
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
    ''' Partitions rows i..j on the key in column colNum of row i; rows move as wholes so each key
    ''' keeps its own cells.
    ''' </summary>
    Private Function placeMultiDimensionArray(ByRef strArray(,) As String, ByVal i As Integer, ByVal j As Integer, ByRef k As Integer, ByVal colNum As Integer, ByVal rowSize As Integer, ByVal colSize As Integer, ByRef colEng As CalmeLor.CollationEngine)
        Dim l As Integer

        Try
            l = i + 1
            k = j

            Do While l <= k
                Do While colEng.collateChounnatRule(strArray(k, colNum), strArray(i, colNum)) = CalmeLor.EnumCollation.greater_than
                    k = k - 1
                Loop

                Dim compVal As Byte = colEng.collateChounnatRule(strArray(l, colNum), strArray(i, colNum))

                ' rowSize bounds this scan, so l can reach rowSize but no row at or beyond it is
                ' read.
                Do While (compVal = CalmeLor.EnumCollation.equal OrElse compVal = CalmeLor.EnumCollation.less_than) AndAlso l < rowSize
                    l = l + 1
                    If l < rowSize Then compVal = colEng.collateChounnatRule(strArray(l, colNum), strArray(i, colNum))
                Loop

                ' Exchange whole rows, not just key cells, so the other columns follow their key.
                If l < k Then
                    exchangeRow(strArray, l, k, rowSize, colSize)
                    l = l + 1
                    k = k - 1
                End If
            Loop

            exchangeRow(strArray, i, k, rowSize, colSize)
        Catch ex As Exception
            Throw New Exception(ex.Message())
        End Try
    End Function

    ''' <summary>
    ''' Per-column swap of rows k and l for columns 0 to colSize-1; with k equal to l it changes
    ''' nothing.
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
    ''' Entry point for the normalised row sort; arguments mean the same as in
    ''' sortMultiDimensionArray.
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
            ' The loop ends when fewer than two rows remain in the range.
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
                ' Scan k leftward past rows whose key the normalised rule ranks above the pivot
                ' key.
                Do While colEng.collateChounnatRuleWithNormalisedOutput(strArray(k, colNum), strArray(i, colNum)) = CalmeLor.EnumCollation.greater_than
                    k = k - 1
                Loop

                Dim compVal As Byte = colEng.collateChounnatRuleWithNormalisedOutput(strArray(l, colNum), strArray(i, colNum))

                ' Rows whose key ties the pivot's are passed over and end up before it.
                Do While (compVal = CalmeLor.EnumCollation.equal OrElse compVal = CalmeLor.EnumCollation.less_than) AndAlso l < rowSize
                    l = l + 1
                    If l < rowSize Then compVal = colEng.collateChounnatRuleWithNormalisedOutput(strArray(l, colNum), strArray(i, colNum))
                Loop

                If l < k Then
                    exchangeRow(strArray, l, k, rowSize, colSize)
                    l = l + 1
                    k = k - 1
                End If
            Loop

            ' Place the pivot row at k, completing the partition of rows i..j.
            exchangeRow(strArray, i, k, rowSize, colSize)
        Catch ex As Exception
            Throw New Exception(ex.Message())
        End Try
    End Function

End Module
