''' <summary>
''' Turns a string into a Collection of UnicodeWithType tokens, one per character or per recognised
''' multi-character sequence, using a ReaderEngine loaded from a type data file to look up each code
''' point's type. convertStrToUniWithType walks the string with one index and hands four special
''' lead characters to the detectCase helpers. Each helper takes the index ByRef, appends exactly
''' one token and moves the index past everything it consumed, so every pass of the loop advances.
''' Every method rethrows any failure as a plain Exception that carries only the original message.
''' </summary>
Public Class Engine

    ''' <summary>
    ''' Shared by all Engine instances; it stays empty until the first instance is built, then holds
    ''' the default path under the current directory.
    ''' </summary>
    Private Shared dataFileName As String = ""
    Private reader As ReaderEngine

    ''' <summary>
    ''' The default path is resolved against the process's current directory when the first instance
    ''' sets it, and a missing or rejected file surfaces here as an Exception.
    ''' </summary>
    Public Sub New()

        Try

            If dataFileName = "" Then
                dataFileName = System.Environment.CurrentDirectory & "\data\dataFile.dat"
            End If

            reader = New ReaderEngine(dataFileName)

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Resets the shared dataFileName to the default path but builds this instance's reader from
    ''' the filename argument.
    ''' </summary>
    Public Sub New(ByVal filename As String)

        Try

            If dataFileName = "" Then
                dataFileName = System.Environment.CurrentDirectory & "\data\dataFile.dat"
            End If

            dataFileName = System.Environment.CurrentDirectory & "\data\dataFile.dat"

            reader = New ReaderEngine(filename)

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub

#Region "  Methods  "

    ''' <summary>
    ''' Builds the token list in input order. Example: for PO, COEUNG, THO and then an ordinary
    ''' character X, the PO branch consumes three characters and emits one QAI token, and X gets its
    ''' type from the lookup, giving two tokens. An empty string returns an empty Collection.
    ''' </summary>
    Function convertStrToUniWithType(ByVal str As String) As Collection
        Dim i As Integer = 0
        Dim uniWithTypeArray As New Collection
        Dim type As Byte

        Try

            Do While i < str.Length

                ' The Case values are Shared fields, so they are compared at run time in order and
                ' the first match wins.
                Select Case AscW(str.Chars(i))

                    Case KhmerCharacterSet.QU
                        Call detectCaseQu(str, i, uniWithTypeArray)

                    Case KhmerCharacterSet.COEUNG
                        Call detectCaseCOEUNG(str, i, uniWithTypeArray)

                    Case KhmerCharacterSet.SIGN_KHAN
                        Call detectCaseLAK(str, i, uniWithTypeArray)

                    Case KhmerCharacterSet.PO
                        Call detectCasePO(str, i, uniWithTypeArray)

                    Case Else

                        ' Code points below &H1780, or with no dictionary entry, come back as
                        ' KhmerTypeset.OTHERS.
                        type = reader.getUnicodeType(AscW(str.Chars(i)))

                        ' A subscript-capable consonant with no COEUNG before it stands alone, so
                        ' its C_* type is reduced to CONSONANT; only detectCaseCOEUNG produces
                        ' subscript types.
                        If type = KhmerTypeset.C_EAST_SUBSCRIPT _
                        OrElse type = KhmerTypeset.C_SOUTH_SUBSCRIPT _
                        OrElse type = KhmerTypeset.C_WEST_SUBSCRIPT Then
                            type = KhmerTypeset.CONSONANT
                        End If

                        uniWithTypeArray.Add(New UnicodeWithType( _
                                                AscW(str.Chars(i)), _
                                                type), Nothing, Nothing, Nothing)

                        i += 1
                End Select
            Loop

            Return uniWithTypeArray

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    Private Sub detectCaseQu(ByVal str As String, ByRef index As Integer, _
                             ByRef UniWithTypeArray As Collection)
        Try
            ' QU+TRIISAP is checked only when a following character exists; a final QU always
            ' yields a single QU token.
            If index < str.Length - 1 Then
                If AscW(str.Chars(index + 1)) = KhmerCharacterSet.TRIISAP Then
                    '**************************
                    ' Force QAK ( when QUK ) 
                    '**************************

                    UniWithTypeArray.Add(New UnicodeWithType( _
                                            KhmerCharacterSet.QUK, _
                                            KhmerTypeset.INDEPENDENT_SCRIPT), _
                                            Nothing, Nothing, Nothing)
                    ' Both characters become one QUK token typed INDEPENDENT_SCRIPT.
                    index += 2

                Else
                    '***************************
                    ' QAK OR QAQ
                    '***************************
                    UniWithTypeArray.Add(New UnicodeWithType( _
                                            KhmerCharacterSet.QU, _
                                            KhmerTypeset.INDEPENDENT_SCRIPT), _
                                            Nothing, Nothing, Nothing)
                    index += 1


                End If
            Else
                '*****************************
                '  Last Char QAK
                UniWithTypeArray.Add(New UnicodeWithType( _
                                        KhmerCharacterSet.QU, _
                                        KhmerTypeset.INDEPENDENT_SCRIPT), _
                                        Nothing, Nothing, Nothing)
                index += 1

            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' SIGN_KHAN either opens the sequence SIGN_KHAN, LO, SIGN_KHAN or stands alone, and in both
    ''' cases its type is fixed at INDEPENDENT_SCRIPT instead of coming from the dictionary.
    ''' </summary>
    Private Sub detectCaseLAK(ByVal str As String, ByRef index As Integer, _
                             ByRef UniWithTypeArray As Collection)
        Try
            ' Needs two following characters. Example: in a string of length 3, SIGN_KHAN at index
            ' 0 passes (0 < 1), while at index 1 the test fails and a lone SIGN_KHAN token is
            ' emitted.
            If index < str.Length - 2 Then

                If AscW(str.Chars(index + 1)) = KhmerCharacterSet.LO _
                AndAlso AscW(str.Chars(index + 2)) = KhmerCharacterSet.SIGN_KHAN Then
                    '**************************
                    ' Force LAK
                    '**************************

                    UniWithTypeArray.Add(New UnicodeWithType( _
                                            KhmerCharacterSet.LAK, _
                                            KhmerTypeset.INDEPENDENT_SCRIPT), _
                                            Nothing, Nothing, Nothing)
                    ' The closing SIGN_KHAN is consumed with the rest, so the main loop never sees
                    ' it again.
                    index += 3

                Else
                    '***************************
                    ' just KHAN
                    '***************************
                    UniWithTypeArray.Add(New UnicodeWithType( _
                                            KhmerCharacterSet.SIGN_KHAN, _
                                            KhmerTypeset.INDEPENDENT_SCRIPT), _
                                            Nothing, Nothing, Nothing)
                    index += 1

                End If
            Else
                '*****************************
                '  Last Char SIGN_KHAN
                UniWithTypeArray.Add(New UnicodeWithType( _
                                        KhmerCharacterSet.SIGN_KHAN, _
                                        KhmerTypeset.INDEPENDENT_SCRIPT), _
                                        Nothing, Nothing, Nothing)
                index += 1

            End If


        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' With COEUNG and THO following, PO becomes one QAI token; otherwise PO is typed CONSONANT
    ''' regardless of the data file.
    ''' </summary>
    Private Sub detectCasePO(ByVal str As String, ByRef index As Integer, _
                             ByRef UniWithTypeArray As Collection)
        Try
            ' The guard keeps index+2 in range, which matters because And, unlike AndAlso,
            ' evaluates both comparisons.
            If index < str.Length - 2 Then
                If AscW(str.Chars(index + 1)) = KhmerCharacterSet.COEUNG _
                And AscW(str.Chars(index + 2)) = KhmerCharacterSet.THO Then
                    '**************************
                    ' Force QAI
                    '**************************

                    UniWithTypeArray.Add(New UnicodeWithType( _
                                            KhmerCharacterSet.QAI, _
                                            KhmerTypeset.INDEPENDENT_SCRIPT), _
                                            Nothing, Nothing, Nothing)
                    ' Consuming all three keeps COEUNG away from detectCaseCOEUNG, so THO is not
                    ' emitted as a subscript.
                    index += 3

                Else
                    '***************************
                    ' PO KHUM
                    '***************************
                    UniWithTypeArray.Add(New UnicodeWithType( _
                                            KhmerCharacterSet.PO, _
                                            KhmerTypeset.CONSONANT), _
                                            Nothing, Nothing, Nothing)
                    index += 1

                End If
            Else
                '*****************************
                '  Last Chars PO 
                UniWithTypeArray.Add(New UnicodeWithType(KhmerCharacterSet.PO, _
                            KhmerTypeset.CONSONANT), Nothing, Nothing, Nothing)
                index += 1

            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' When the next character can be a subscript, COEUNG is dropped and that character is emitted
    ''' with a positional subscript type.
    ''' </summary>
    Private Sub detectCaseCOEUNG(ByVal str As String, ByRef index As Integer, _
                                 ByRef UniWithTypeArray As Collection)

        Try
            If index < str.Length - 1 Then

                Dim subType As Byte
                ' The next character's dictionary type picks the branch: C_WEST, C_EAST and
                ' C_SOUTH (10, 11, 12) map to WEST_SUBSCRIPT, EAST_SUBSCRIPT and SOUTH_SUBSCRIPT
                ' (6, 7, 8).
                subType = reader.getUnicodeType(AscW(str.Chars(index + 1)))

                ' case COEUNG + Subscript
                If subType = KhmerTypeset.C_EAST_SUBSCRIPT Then

                    ' Example: COEUNG followed by a code point stored with type 11 yields the
                    ' single token (that code point, 7), and the index moves by two.
                    UniWithTypeArray.Add(New UnicodeWithType( _
                                                AscW(str.Chars(index + 1)), _
                                                KhmerTypeset.EAST_SUBSCRIPT), _
                                                Nothing, Nothing, Nothing)
                    index += 2

                ElseIf subType = KhmerTypeset.C_SOUTH_SUBSCRIPT Then

                    UniWithTypeArray.Add(New UnicodeWithType( _
                                                AscW(str.Chars(index + 1)), _
                                                KhmerTypeset.SOUTH_SUBSCRIPT), _
                                                Nothing, Nothing, Nothing)
                    index += 2

                ElseIf subType = KhmerTypeset.C_WEST_SUBSCRIPT Then

                    UniWithTypeArray.Add(New UnicodeWithType( _
                                                AscW(str.Chars(index + 1)), _
                                                KhmerTypeset.WEST_SUBSCRIPT), _
                                                Nothing, Nothing, Nothing)
                    index += 2

                Else
                    ' Otherwise COEUNG keeps its dictionary type as its own token, and the main
                    ' loop handles the next character on its next pass.
                    UniWithTypeArray.Add(New UnicodeWithType( _
                                                KhmerCharacterSet.COEUNG, _
                                                reader.getUnicodeType( _
                                                    KhmerCharacterSet.COEUNG)), _
                                                Nothing, Nothing, Nothing)
                    index += 1

                End If
            Else
                'Last char case
                UniWithTypeArray.Add(New UnicodeWithType( _
                                            KhmerCharacterSet.COEUNG, _
                                            reader.getUnicodeType( _
                                                KhmerCharacterSet.COEUNG)), _
                                            Nothing, Nothing, Nothing)
                index += 1

            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub

#End Region

End Class
