''' <summary>
''' Rewrites a string into a canonical character order, one cluster at a time, using the character
''' categories of KhmerTypeset. The constructor loads a Boolean matrix from a data file, which says
''' which category may follow which inside one cluster, and then fills a table from character type
''' to matrix index. Normalize gets typed characters from Engine and calls DetectCombination
''' repeatedly. DetectCombination drops characters into fixed buffer slots through the fill
''' functions until a slot is taken or isTerminator says the next character starts a new cluster.
''' reformCombination then writes the slots out in a fixed order, and every failure reaches the
''' caller as a plain Exception carrying only the original message.
''' </summary>
Public Class NormalizationEngine
    ''' <summary>
    ''' Row is the category of the current character and column the category of the next; True means
    ''' the next one joins the current cluster. Cells with no data row stay False, which ends the
    ''' cluster.
    ''' </summary>
    Dim terminatorGraph(TerminatorGraphInfo.SIZE - 1, TerminatorGraphInfo.SIZE - 1) As Boolean
    ''' <summary>
    ''' Shared by all instances, so the path is built from the current directory only on the first
    ''' construction and reused afterwards.
    ''' </summary>
    Private Shared terminatorFile As String = ""
    Private eng As Engine

    Public Sub New()
        Try
            ' The graph must be loaded before any Normalize call, because isTerminator reads it
            ' directly.
            If terminatorFile = "" Then
                terminatorFile = Environment.CurrentDirectory & "\data\terminatorGraph.dat"
            End If
            initialTerminatorGraph(terminatorFile)
            eng = New Engine
            ' typeMap must be filled before isTerminator runs. Types left unmapped read as index
            ' 0.
            initializeTypeMapping()
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the result cluster by cluster; the Collection returned by Engine is 1-based, so index
    ''' runs from 1 to Count.
    ''' </summary>
    Public Function Normalize(ByVal str As String) As String
        Dim normStr As String = ""
        Dim unicodeTypes As Collection
        Dim totalLength As Integer
        Dim index As Integer = 1
        Dim buffer(CollationBufferInfo.SIZE - 1) As UnicodeWithType

        Try
            unicodeTypes = eng.convertStrToUniWithType(str)
            totalLength = unicodeTypes.Count

            ' DetectCombination moves index forward by reference. Its first character always lands
            ' in the empty buffer, so each pass advances at least one position and the loop ends.
            While index <= totalLength
                ' Only a character left alone at the very end takes the Else branch; earlier
                ' characters, including a final one absorbed into a cluster, go through the
                ' buffer.
                If index <> totalLength Then
                    buffer = DetectCombination(unicodeTypes, index, terminatorGraph)
                    normStr = normStr & reformCombination(buffer)
                Else
                    ' A lone trailing subscript is written as COEUNG followed by its code,
                    ' matching how reformCombination writes subscript slots.
                    Select Case DirectCast(unicodeTypes.Item(index), UnicodeWithType).type
                        Case KhmerTypeset.EAST_SUBSCRIPT, KhmerTypeset.SOUTH_SUBSCRIPT, KhmerTypeset.WEST_SUBSCRIPT
                            normStr = normStr & ChrW(KhmerCharacterSet.COEUNG)
                    End Select

                    normStr = normStr & ChrW(DirectCast(unicodeTypes.Item(index), UnicodeWithType).code)
                    index = index + 1
                End If
            End While

            unicodeTypes = Nothing
            Return normStr
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns a fresh buffer holding one cluster and leaves index on the first character not used.
    ''' Example: consonant, vowel, consonant with graph(C, vowel category) True: the consonant and
    ''' vowel are taken, then isTerminator ends the cluster at the vowel and index points at the
    ''' second consonant.
    ''' </summary>
    Private Function DetectCombination(ByVal unicodeTypes As Collection, ByRef index As Integer, ByVal terminatorGraph(,) As Boolean) As UnicodeWithType()
        Dim isCont As Boolean = True
        Dim buffer(CollationBufferInfo.SIZE - 1) As UnicodeWithType
        Dim currentUniWithType As UnicodeWithType
        Dim totalLength As Integer = unicodeTypes.Count

        Try
            Do
                currentUniWithType = DirectCast(unicodeTypes.Item(index), UnicodeWithType)
                ' At the last element there is no next character to test, so the cluster ends
                ' whether or not the character fit.
                If index = totalLength Then
                    If fillBuffer(currentUniWithType, buffer) Then
                        index = index + 1
                    End If
                    isCont = False
                Else
                    ' When the slot for this character's kind is already taken, index is not
                    ' advanced, so the character opens the next cluster instead.
                    If fillBuffer(currentUniWithType, buffer) Then
                        If isTerminator(terminatorGraph, currentUniWithType, DirectCast(unicodeTypes.Item(index + 1), UnicodeWithType)) Then
                            isCont = False
                        Else
                            isCont = True
                        End If
                        index = index + 1
                    Else
                        isCont = False
                    End If
                End If
            Loop While Not (index > totalLength Or Not isCont)

            Return buffer
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Emits slots in a fixed order whatever order they were typed in: consonant, subscript 1,
    ''' subscript 2, shifter, vowel, signs, others. Example: consonant, vowel, shifter in the input
    ''' comes out as consonant, shifter, vowel.
    ''' </summary>
    Private Function reformCombination(ByVal buffer() As UnicodeWithType) As String
        Dim normStr As String

        Try

            ' normStr stays Nothing when there is no consonant; the concatenations below treat it
            ' as an empty string.
            If buffer(CollationBufferInfo.CONSONANT) IsNot Nothing Then
                normStr = ChrW(buffer(CollationBufferInfo.CONSONANT).code)
            End If
            ' Each subscript slot is written as COEUNG plus its code, so a subscript appears as
            ' the pair in the output.
            If buffer(CollationBufferInfo.SUB_SCRIPT1) IsNot Nothing Then
                normStr = normStr & ChrW(KhmerCharacterSet.COEUNG) & ChrW(buffer(CollationBufferInfo.SUB_SCRIPT1).code)
            End If
            If buffer(CollationBufferInfo.SUB_SCRIPT2) IsNot Nothing Then
                normStr = normStr & ChrW(KhmerCharacterSet.COEUNG) & ChrW(buffer(CollationBufferInfo.SUB_SCRIPT2).code)
            End If
            If buffer(CollationBufferInfo.CONSONANT_SHIFTER) IsNot Nothing Then
                normStr = normStr & ChrW(buffer(CollationBufferInfo.CONSONANT_SHIFTER).code)
            End If
            If buffer(CollationBufferInfo.VOWEL) IsNot Nothing Then
                normStr = normStr & ChrW(buffer(CollationBufferInfo.VOWEL).code)
            End If
            If buffer(CollationBufferInfo.VARIOUS_SIGN_1) IsNot Nothing Then
                normStr = normStr & ChrW(buffer(CollationBufferInfo.VARIOUS_SIGN_1).code)
                ' The second sign is only looked at under the first; fillVariousSign always fills
                ' slot 1 before slot 2, so slot 2 is never set alone.
                If buffer(CollationBufferInfo.VARIOUS_SIGN_2) IsNot Nothing Then
                    normStr = normStr & ChrW(buffer(CollationBufferInfo.VARIOUS_SIGN_2).code)
                End If
            End If
            If buffer(CollationBufferInfo.OTHERS) IsNot Nothing Then
                normStr = normStr & ChrW(buffer(CollationBufferInfo.OTHERS).code)
            End If

            Return normStr
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Routes a character to the fill function for its category; False means its slot is full and
    ''' the cluster must end before it.
    ''' </summary>
    Private Function fillBuffer(ByVal uniType As UnicodeWithType, ByVal buffer() As UnicodeWithType) As Boolean
        Try

            Select Case uniType.type
                Case KhmerTypeset.CONSONANT
                    Return fillConsonant(buffer, uniType)
                Case KhmerTypeset.CONSONANT_SHIFTER
                    Return fillConsonantShifter(buffer, uniType)
                ' All four vowel positions share one VOWEL slot, so a second vowel of any position
                ' ends the cluster.
                Case KhmerTypeset.WEST_VOWEL, KhmerTypeset.EAST_VOWEL, KhmerTypeset.NORTH_VOWEL, KhmerTypeset.SOUTH_VOWEL
                    Return fillVowel(buffer, uniType)
                Case KhmerTypeset.EAST_SUBSCRIPT
                    Return fillEastSubscript(buffer, uniType)
                Case KhmerTypeset.SOUTH_SUBSCRIPT
                    Return fillSouthSubscript(buffer, uniType)
                Case KhmerTypeset.WEST_SUBSCRIPT
                    Return fillWestSubscript(buffer, uniType)
                Case KhmerTypeset.VARIOUS_SIGN
                    Return fillVariousSign(buffer, uniType)
                Case Else
                    Return fillOthers(buffer, uniType)
            End Select
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sized KhmerTypeset.OTHERS + 1, so any type value above OTHERS makes typeMapping throw an
    ''' index error.
    ''' </summary>
    Dim typeMap(KhmerTypeset.OTHERS) As Byte
    Private Function typeMapping(ByVal type As Byte) As Byte
        Try
            Return typeMap(type)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' INDEPENDENT_SCRIPT and OTHERS both map to TERM, which isTerminator treats as a cluster
    ''' boundary without consulting the graph.
    ''' </summary>
    Private Sub initializeTypeMapping()
        Try
            typeMap(KhmerTypeset.CONSONANT) = TerminatorGraphInfo.C
            typeMap(KhmerTypeset.CONSONANT_SHIFTER) = TerminatorGraphInfo.CS
            typeMap(KhmerTypeset.EAST_SUBSCRIPT) = TerminatorGraphInfo.ESS
            typeMap(KhmerTypeset.SOUTH_SUBSCRIPT) = TerminatorGraphInfo.SSS
            typeMap(KhmerTypeset.WEST_SUBSCRIPT) = TerminatorGraphInfo.WSS
            typeMap(KhmerTypeset.NORTH_VOWEL) = TerminatorGraphInfo.NV
            typeMap(KhmerTypeset.SOUTH_VOWEL) = TerminatorGraphInfo.SV
            typeMap(KhmerTypeset.EAST_VOWEL) = TerminatorGraphInfo.EV
            typeMap(KhmerTypeset.WEST_VOWEL) = TerminatorGraphInfo.WV
            typeMap(KhmerTypeset.VARIOUS_SIGN) = TerminatorGraphInfo.VS
            typeMap(KhmerTypeset.INDEPENDENT_SCRIPT) = TerminatorGraphInfo.TERM
            typeMap(KhmerTypeset.OTHERS) = TerminatorGraphInfo.TERM
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when nextChar must start a new cluster. Either side mapping to TERM forces
    ''' True; otherwise a True graph cell lets the characters stay together.
    ''' </summary>
    Private Function isTerminator(ByVal terminatorGraph(,) As Boolean, ByVal currentState As UnicodeWithType, ByVal nextChar As UnicodeWithType) As Boolean
        Dim currentTermState As Byte
        Dim nextTermState As Byte

        Try
            currentTermState = typeMapping(currentState.type)
            nextTermState = typeMapping(nextChar.type)

            If currentTermState = TerminatorGraphInfo.TERM OrElse nextTermState = TerminatorGraphInfo.TERM Then
                Return True
            Else
                ' Example: graph(C, NV) True means a north vowel after a consonant joins the
                ' consonant's cluster.
                If terminatorGraph(currentTermState, nextTermState) Then
                    Return False
                Else
                    Return True
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Each fill function writes into the caller's array and returns True only when the target slot
    ''' was empty.
    ''' </summary>
    Private Function fillConsonant(ByRef buffer() As UnicodeWithType, ByVal unitype As UnicodeWithType) As Boolean
        Try
            If buffer(CollationBufferInfo.CONSONANT) Is Nothing Then
                buffer(CollationBufferInfo.CONSONANT) = unitype
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Private Function fillConsonantShifter(ByRef buffer() As UnicodeWithType, ByVal unitype As UnicodeWithType) As Boolean
        Try
            If buffer(CollationBufferInfo.CONSONANT_SHIFTER) Is Nothing Then
                buffer(CollationBufferInfo.CONSONANT_SHIFTER) = unitype
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Private Function fillVowel(ByRef buffer() As UnicodeWithType, ByVal unitype As UnicodeWithType) As Boolean
        Try
            If buffer(CollationBufferInfo.VOWEL) Is Nothing Then
                buffer(CollationBufferInfo.VOWEL) = unitype
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Private Function fillOthers(ByRef buffer() As UnicodeWithType, ByVal unitype As UnicodeWithType) As Boolean
        Try
            If buffer(CollationBufferInfo.OTHERS) Is Nothing Then
                buffer(CollationBufferInfo.OTHERS) = unitype
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Takes up to two signs, filling VARIOUS_SIGN_1 first, so that reformCombination keeps the
    ''' order in which they were typed.
    ''' </summary>
    Private Function fillVariousSign(ByRef buffer() As UnicodeWithType, ByVal unitype As UnicodeWithType) As Boolean
        Try
            If buffer(CollationBufferInfo.VARIOUS_SIGN_1) IsNot Nothing And buffer(CollationBufferInfo.VARIOUS_SIGN_2) IsNot Nothing Then
                Return False
            Else
                If buffer(CollationBufferInfo.VARIOUS_SIGN_1) Is Nothing Then
                    buffer(CollationBufferInfo.VARIOUS_SIGN_1) = unitype
                Else
                    buffer(CollationBufferInfo.VARIOUS_SIGN_2) = unitype
                End If
                Return True
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' An east subscript takes whichever subscript slot is free, first slot 1 and then slot 2; it
    ''' is refused only when both are filled.
    ''' </summary>
    Private Function fillEastSubscript(ByRef buffer() As UnicodeWithType, ByVal unitype As UnicodeWithType) As Boolean
        Try
            If buffer(CollationBufferInfo.SUB_SCRIPT1) IsNot Nothing And buffer(CollationBufferInfo.SUB_SCRIPT2) IsNot Nothing Then
                Return False
            Else
                If buffer(CollationBufferInfo.SUB_SCRIPT1) Is Nothing Then
                    buffer(CollationBufferInfo.SUB_SCRIPT1) = unitype
                Else
                    buffer(CollationBufferInfo.SUB_SCRIPT2) = unitype
                End If
                Return True
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' A south subscript may only occupy slot 1. So if an east subscript came first, a south one
    ''' ends the cluster.
    ''' </summary>
    Private Function fillSouthSubscript(ByRef buffer() As UnicodeWithType, ByVal unitype As UnicodeWithType) As Boolean
        Try
            If buffer(CollationBufferInfo.SUB_SCRIPT1) Is Nothing Then
                buffer(CollationBufferInfo.SUB_SCRIPT1) = unitype
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' A west subscript may only occupy slot 2, so it is written after any slot 1 subscript even
    ''' when it was typed first.
    ''' </summary>
    Private Function fillWestSubscript(ByRef buffer() As UnicodeWithType, ByVal unitype As UnicodeWithType) As Boolean
        Try
            If buffer(CollationBufferInfo.SUB_SCRIPT2) Is Nothing Then
                buffer(CollationBufferInfo.SUB_SCRIPT2) = unitype
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Refuses any file in which checkHeader finds no marker line, and then reads every other
    ''' non-comment line as one matrix row, numbered from 0 in file order.
    ''' </summary>
    Private Sub initialTerminatorGraph(ByVal filename As String)
        Dim line As String
        Dim lineCnt As Integer = 0
        Dim c As Integer = 0
        Dim fin As IO.StreamReader
        Dim state As Boolean

        Try
            If checkHeader(filename) Then
                fin = IO.File.OpenText(filename)
                line = ""

                Do
                    line = fin.ReadLine
                    ' A blank line is skipped, also one of spaces. So is the Nothing returned at end
                    ' of file, because VB compares Nothing equal to "".
                    If Trim(line) <> "" Then
                        ' Lines starting with '#', the marker line among them, are skipped, so
                        ' they never count as rows.
                        If Trim(line).Substring(0, 1) <> "#" Then
                            line = Trim(line)
                            ' Each cell is read from one character at an even offset, so cells are
                            ' separated by one character, as in "1 0 1". CBool turns "1" into True
                            ' and "0" into False. A row shorter than 2 * SIZE - 1 characters, or
                            ' more than SIZE rows, throws.
                            For c = 0 To TerminatorGraphInfo.SIZE - 1
                                state = CBool(line.Substring(c * 2, 1))
                                terminatorGraph(lineCnt, c) = state
                            Next
                            lineCnt = lineCnt + 1
                        End If
                    End If
                Loop While line IsNot Nothing

                fin.Close()
            Else
                Throw New Exception("NOT TALRITEC FILE : The file < " & filename & "> might have been changed. Please check again!!!")
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            If fin IsNot Nothing Then fin.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Scans the whole file, not just its first line, for a line whose trimmed text equals a fixed
    ''' marker comment, and returns True only if such a line exists.
    ''' </summary>
    Public Function checkHeader(ByVal fileName As String) As Boolean
        Dim line As String = ""
        Dim fin As IO.StreamReader

        Try
            fin = IO.File.OpenText(fileName)

            Do
                line = fin.ReadLine
                ' On a match, the loop exits with line still holding the marker; when nothing
                ' matches, line is Nothing at the end of the file.
                If line <> Nothing AndAlso line <> "" Then
                    If line.Trim = "# Author : ElreRio" Then
                        Exit Do
                    End If
                End If
            Loop While line IsNot Nothing

            fin.Close()

            ' The test is repeated here because line alone tells whether the loop stopped on the
            ' marker or ran to the end of the file.
            If line <> Nothing AndAlso line <> "" Then
                If line.Trim = "# Author : ElreRio" Then
                    Return True
                End If
            End If

            Return False
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
End Class
