' Serves as the public entry point: each SortingEngine creates one CollationEngine and hands it to
' whichever sorting module the caller's RULE or FORMAT selects. Text sorts map CHOUNNAT_DICTIONARY
' to ChounnatAndRule, CHOUNNAT_RULE to ChounnatRule and PAN_RULE to GeneralRule, and
' CHOUNNAT_DICTIONARY is the default. Both number formats go to NumberSorting. Arrays are
' reordered in place, and every failure, including an undefined enum value, reaches the caller as
' a plain Exception carrying only the message.
Imports CalmeLor
Public Class SortingEngine

    ''' <summary>
    ''' Created once in the constructor and reused by every sort on this instance. Protected, so
    ''' derived classes use the same engine.
    ''' </summary>
    Protected colEng As CalmeLor.CollationEngine

    ''' <summary>
    ''' If the engine cannot be built, the constructor fails and no SortingEngine is produced.
    ''' </summary>
    Public Sub New()
        Try
            colEng = New CalmeLor.CollationEngine()
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Case Else is reached only when a RULE value outside the three handled members is passed, for
    ''' example an integer cast to RULE.
    ''' </summary>
    Public Sub sort(ByRef strArray() As String, Optional ByVal rule As RULE = RULE.CHOUNNAT_DICTIONARY)
        Try
            Select Case rule

                Case RULE.CHOUNNAT_DICTIONARY

                    ChounnatAndRule.sort(strArray, colEng)

                Case RULE.CHOUNNAT_RULE

                    ChounnatRule.sort(strArray, colEng)

                Case RULE.PAN_RULE

                    GeneralRule.sort(strArray, colEng)
                Case Else

                    Throw New Exception("The rule given to sort is invalid.")
            End Select

        Catch ex As Exception

            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' colNum picks the key column. rowSize and colSize are forwarded unchecked to the chosen
    ''' module.
    ''' </summary>
    Public Sub sortMultiDimensionArray(ByRef strArray(,) As String, ByVal colNum As Integer, ByVal rowSize As Integer, ByVal colSize As Integer, Optional ByVal rule As RULE = RULE.CHOUNNAT_DICTIONARY)
        Try

            Select Case rule

                Case RULE.CHOUNNAT_DICTIONARY

                    ChounnatAndRule.sortMultiDimensionArray(strArray, colNum, rowSize, colSize, colEng)

                Case RULE.CHOUNNAT_RULE

                    ChounnatRule.sortMultiDimensionArray(strArray, colNum, rowSize, colSize, colEng)

                Case RULE.PAN_RULE

                    GeneralRule.sortMultiDimensionArray(strArray, colNum, rowSize, colSize, colEng)

                Case Else

                    Throw New Exception("The rule given to sort is invalid.")
            End Select

        Catch ex As Exception

            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same dispatch as sort, calling each module's normalised-output variant.
    ''' </summary>
    Public Sub sortWithNormalisedOutput(ByRef strArray() As String, Optional ByVal rule As RULE = RULE.CHOUNNAT_DICTIONARY)

        Try
            Select Case rule
                Case RULE.CHOUNNAT_DICTIONARY

                    ChounnatAndRule.sortWithNormalisedOutput(strArray, colEng)

                Case RULE.CHOUNNAT_RULE

                    ChounnatRule.sortWithNormalisedOutput(strArray, colEng)

                Case RULE.PAN_RULE

                    GeneralRule.sortWithNormalisedOutput(strArray, colEng)

                Case Else
                    Throw New Exception("The rule given to sort is invalid.")

            End Select

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same dispatch as sortMultiDimensionArray, calling each module's normalised-output row sort.
    ''' </summary>
    Public Sub sortMultiDimensionArrayWithNormalizedOutput(ByRef strArray(,) As String, ByVal colNum As Integer, ByVal rowSize As Integer, ByVal colSize As Integer, Optional ByVal rule As RULE = RULE.CHOUNNAT_DICTIONARY)

        Try
            Select Case rule
                Case RULE.CHOUNNAT_DICTIONARY

                    ChounnatAndRule.sortMultiDimensionArrayWithNormalizedOutput(strArray, colNum, rowSize, colSize, colEng)


                Case RULE.CHOUNNAT_RULE


                    Call ChounnatRule.sortMultiDimensionArrayWithNormalizedOutput(strArray, colNum, rowSize, colSize, colEng)

                Case RULE.PAN_RULE
                    Call GeneralRule.sortMultiDimensionArrayWithNormalizedOutput(strArray, colNum, rowSize, colSize, colEng)

                Case Else
                    Throw New Exception("The rule given to sort is invalid")
            End Select

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' strArray is ByVal, but arrays are reference types, so NumberSorting still reorders the
    ''' caller's array. Both cases make the same call, and the Select only rejects undefined format
    ''' values before any sorting starts.
    ''' </summary>
    Public Sub sortNumber(ByVal strArray() As String, Optional ByVal format As TelviNix.FORMAT = TelviNix.FORMAT.USSYSTEM)
        Try
            Select Case format
                Case FORMAT.USSYSTEM
                    NumberSorting.sort(strArray, colEng, format)
                Case FORMAT.METRICSYSTEM
                    NumberSorting.sort(strArray, colEng, format)

                Case Else
                    Throw New Exception("Format given is invalide")
            End Select
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Both formats reach the same row sort. A non-number in column colNum aborts it with rows
    ''' partly reordered.
    ''' </summary>
    Public Sub sortNumberMultidimensionArray(ByRef strArray(,) As String, ByVal colNum As Integer, ByVal rowSize As Integer, ByVal colSize As Integer, Optional ByVal format As TelviNix.FORMAT = TelviNix.FORMAT.USSYSTEM)
        Try
            Select Case format
                Case FORMAT.USSYSTEM

                    NumberSorting.sortMultiDimensionArray(strArray, colNum, rowSize, colSize, colEng, format)

                Case FORMAT.METRICSYSTEM

                    NumberSorting.sortMultiDimensionArray(strArray, colNum, rowSize, colSize, colEng, format)

                Case Else

                    Throw New Exception("Number format given is invalid.")

            End Select

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

End Class
