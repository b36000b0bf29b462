' Takes a word typed in the text box, looks it up through a LexiconUser object, renders the hits
' as an HTML table, writes the table to c:\Temp\LexiconResult.html and points the embedded browser
' at that file. btnSearch_Click chooses the renderer from shared GlobalVar settings: ShowBYType,
' ShowRoot, ShowGrammar, or Dictionary, which builds its page through DIC_Sorted and Filtershow.
' Each renderer stores one HTML fragment per distinct word in a Hashtable keyed by that word. It
' sorts the word list with the SortingEngine and joins the fragments in sorted order with
' alternating row colours. The fields forsave and count carry the last page and its word count to
' the save, print and menu handlers.
Imports FennoTro
Imports TelviNix
Public Class Form1

    ''' <summary>
    ''' One sorting engine for the whole form, used only through sortArray.
    ''' </summary>
    Dim sorteng As SortingEngine = New SortingEngine
    ''' <summary>
    ''' HTML of the most recent result page, which mnusave writes out. ShowRoot, ShowGrammar and
    ''' ShowBYType replace it only when they find a word, but Dictionary replaces it on every
    ''' search.
    ''' </summary>
    Dim forsave As String
    ''' <summary>
    ''' Number of distinct words on the last page built. Dictionary reads it after DIC_Sorted has
    ''' set it, to choose between the result page and the not-found page.
    ''' </summary>
    Dim count As Integer
    ''' <summary>
    ''' The font names hold their own double quotes, so face=" &amp; textfont gives face="..." in
    ''' the HTML, which a name with a space needs.
    ''' </summary>
    Dim textfont As String = """Khmer Kep"""
    Dim fancyfont As String = """Khmer Mool"""
    ''' <summary>
    ''' K_enter gates the Enter-key search in txtword_KeyUp. wildcard is set only by the 8 key and
    ''' is never set back to False, so it stays True for the rest of the session.
    ''' </summary>
    Dim K_enter As Boolean = True, wildcard As Boolean = False

    ''' <summary>
    ''' Runs before Main's Application.Run shows the form, so CLOPath is set before any search can
    ''' run.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Application.EnableVisualStyles()

        InitializeComponent()
        ' In VB a String compared with Nothing is also equal when it is empty, so an empty CLOPath
        ' falls back to the current directory as well.
        If GlobalVar.CLOPath = Nothing Then
            GlobalVar.CLOPath = Environment.CurrentDirectory

        End If
        'Add any initialization after the InitializeComponent() call

    End Sub
    ''' <summary>
    ''' Entry point. STAThread is needed because the form hosts the COM web browser control and
    ''' modal dialogs.
    ''' </summary>
    <STAThread()> Shared Sub Main()
        'CODEGEN: This method call is required by the Windows Form Designer
        'Do not modify it using the code editor.
        Application.Run(New Form1)
    End Sub

    ''' <summary>
    ''' Shows each word with its roots. For every entry from GetRoot it joins that entry's non-blank
    ''' root and description pairs into one text, builds a two-cell row, and keys it by word in
    ''' lstresult. The word is also recorded in strroots, which is then sorted and rendered.
    ''' </summary>
    Sub ShowRoot(ByVal word As String)
        ' Only slot cnt of strRootWord is used, and cnt is never assigned, so slot 0 serves as the
        ' per-entry accumulator.
        Dim strRootWord(100), strTitle, newitem, prewords As String
        Dim I, i2, rootcount As Integer
        Dim objlexicon As New LexiconManagement, root As String, rowcolor() As String = {"-", "-"}
        '####################################################################
        '############# Get Root Description From Database ###################
        '#####################################################################

        Dim objuser As New LexiconUser, rootlist As New WordRoots
        Dim i1, j, cnt As Integer, prestr As String = ""
        Dim strroots() As String
        Dim lstresult As Hashtable = New Hashtable


        rootcount = 1
        ' ReDim replaces the two-element initial array with three empty slots, 0 to 2. Only 0 and
        ' 1 are filled and read.
        ReDim rowcolor(2)
        rowcolor(0) = "#f5f5f5"
        rowcolor(1) = "#dcdcdc"

        ' The word is trimmed here as well as by the caller, so the lookup never sees leading or
        ' trailing blanks.
        rootlist = objuser.GetRoot(Trim(word))

        If Not IsNothing(rootlist) Then
            '##########get new array list with new row size#######
            ReDim strroots(rootlist.Count)

            For I = 0 To (rootlist.Count - 1)

                If rootlist.Count > 0 Then


                    For j = 0 To rootlist(I).RootLanguage.Count - 1
                        ' A root is skipped when it equals the text built so far, or when it is
                        ' blank. Roots A and B with descriptions a and b give "A  a; B  b", with
                        ' two spaces inside each pair.
                        If strRootWord(cnt) <> rootlist(I).RootLanguage.Item(j).Root Then
                            If Trim(rootlist(I).RootLanguage.Item(j).Root) <> "" Then
                                strRootWord(cnt) = strRootWord(cnt) & prestr & rootlist(I).RootLanguage.Item(j).Root & "  " & rootlist(I).RootLanguage.Item(j).Description
                                prestr = "; "
                            End If
                        End If
                    Next j
                    ' prewords changes only when a new key is stored, so an entry repeating the
                    ' word just stored adds nothing.
                    If prewords <> rootlist(I).Word Then

                        ' An entry whose roots were all blank gives no row and is not counted.
                        If strRootWord(cnt) <> "" Then

                            ' The fragment has no opening <tr>. The render loop below adds one
                            ' with the row colour.
                            newitem = "<td  height=40>" & "<font size=2 face=" & textfont & ">" & rootlist(I).Word & "<td >" & "<font size=2 face=" & textfont & " color=blue>" & strRootWord(cnt) & "<br>"


                            If Not lstresult.Contains(rootlist(I).Word) Then
                                lstresult.Add(rootlist(I).Word, newitem)
                                strroots(i1) = rootlist(I).Word
                                prewords = rootlist(I).Word
                                i1 = i1 + 1
                            Else
                                ' A word seen earlier but not directly before gets an extra row,
                                ' always in rowcolor(1). It is kept under the same key so sorting
                                ' keeps its rows together.
                                lstresult.Item(rootlist(I).Word) = lstresult.Item(rootlist(I).Word) & "<tr bgcolor=" & rowcolor(rootcount) & ">" & newitem
                            End If
                        End If
                    End If
                Else
                End If
                ' Clears the separator and accumulator so the next entry starts its own list.
                prestr = ""
                strRootWord(cnt) = ""
            Next I
        Else
        End If

        ' Trims strroots to the i1 words actually stored. When none were stored this gives an
        ' empty array, so the loop below adds no rows.
        ReDim Preserve strroots(i1 - 1)
        ' The rows are rendered straight from strroots after this call, so the page follows the
        ' engine's order, not the database's order.
        sortArray(strroots)
        strTitle = "<html><body><table width=100% valign=top><tr><th width=20% bgcolor=#006699><font color=white face=" & fancyfont & ">ពាក្យ</font><th width=80% bgcolor=#006699><font color=white face=" & fancyfont & ">ថ្នាក់ពាក្យ</font>"

        For Each root In strroots

            ' i2 alternates starting at 1. With three words the colours run rowcolor(1),
            ' rowcolor(0), rowcolor(1).
            If i2 = 0 Then
                i2 = 1
            Else
                i2 = 0
            End If

            strTitle = strTitle & "<tr bgcolor=" & rowcolor(i2) & ">" & lstresult.Item(root)
        Next

        ' count is the number of distinct words, not database entries, and it decides which page
        ' is written.
        count = i1
        strTitle = strTitle & "</table></body></html>"
        If Not count = 0 Then
            mnusave.Enabled = True
            forsave = strTitle
            ' The result always goes to the same temp file. btnSearch_Click navigates the browser
            ' to that path after this returns.
            WriteToHTML(forsave, "c:\Temp\LexiconResult.html")
            stwordcount.Text = "ចំនួនពាក្យសរុប : " & count
        Else
            ' forsave is not touched on this branch, so a later save still writes the previous
            ' result.
            WriteToHTML("<html><body><center><font face=" & fancyfont & " color=red>សូមអភ័យទោស! គ្មានពាក្យដែលលោកអ្នកកំពុងស្វែងរកទេ។</font></center></body></html>", "c:\Temp\LexiconResult.html")
            stwordcount.Text = ""

        End If

    End Sub

    ''' <summary>
    ''' Same build and render steps as ShowRoot, but it collects each entry's grammar classes, shown
    ''' in red instead of blue.
    ''' </summary>
    Sub ShowGrammar(ByVal word As String, Optional ByVal Type As String = "")
        Dim strRootWord(100), strTitle, newitem, prewords As String
        Dim I, i2, rootcount As Integer
        Dim objlexicon As New LexiconManagement, root As String, rowcolor() As String = {"-", "-"}
        '####################################################################
        '############# Get Grammar From Database ###################
        '#####################################################################

        Dim objuser As New LexiconUser
        Dim grammarlist As New WordGrammars, grammarword As String
        Dim i1, j As Integer, prestr As String = ""
        Dim strroots() As String
        Dim lstresult As Hashtable = New Hashtable


        rootcount = 1
        ReDim rowcolor(2)
        rowcolor(0) = "#f5f5f5"
        rowcolor(1) = "#dcdcdc"
        Dim objaltspell As New WordAltSpell
        ' Only whether Type is empty matters. Any non-empty value passes the same fixed class
        ' literal to GetGrammar, not Type itself.
        If Not Type = "" Then
            grammarlist = objuser.GetGrammar(Trim(word), "ន.")
        Else
            grammarlist = objuser.GetGrammar(Trim(word))
        End If

        If Not IsNothing(grammarlist) Then
            '##########get new array list with new row size#######
            ReDim strroots(grammarlist.Count)
            For I = 0 To (grammarlist.Count - 1)


                If grammarlist.Count > 0 Then
                    For j = 0 To grammarlist(I).Grammars.Count - 1
                        ' grammarword is the per-entry accumulator of word classes joined with "; ".
                        ' It is reset after each entry.
                        If grammarword <> grammarlist(I).Grammars.Grammar(j) Then
                            If Trim(grammarlist(I).Grammars.Grammar(j)) <> "" Then
                                ' Grammars "A", "" and "B" on one entry give "A; B". A blank class
                                ' adds neither text nor separator.
                                grammarword = grammarword & prestr & grammarlist(I).Grammars.Grammar(j)
                                prestr = "; "
                            End If
                        End If
                    Next j
                    If prewords <> grammarlist(I).Word Then
                        If grammarword <> "" Then

                            ' No opening <tr> here either, because the render loop adds it.
                            newitem = "<td  height=40>" & "<font size=2 face=" & textfont & ">" & grammarlist(I).Word & "<td>" & "<font size=2 face=" & textfont & "" & " color=red>" & grammarword & "<br>"


                            If Not lstresult.Contains(grammarlist(I).Word) Then
                                lstresult.Add(grammarlist(I).Word, newitem)
                                strroots(i1) = (grammarlist(I).Word)
                                prewords = grammarlist(I).Word
                                i1 = i1 + 1
                            Else
                                ' A non-adjacent repeat gets an extra row in rowcolor(1) under the
                                ' same key, so sorting keeps its rows together.
                                lstresult.Item(grammarlist(I).Word) = lstresult.Item(grammarlist(I).Word) & "<tr bgcolor=" & rowcolor(rootcount) & ">" & newitem
                            End If
                        End If
                    End If
                Else
                End If
                prestr = ""
                grammarword = ""

            Next I
        Else
        End If

        ' An empty array results when no word was stored, and the else branch below then writes
        ' the not-found page.
        ReDim Preserve strroots(i1 - 1)
        sortArray(strroots)
        strTitle = "<html><body><table width=100% valign=top><tr><th width=20% bgcolor=#006699><font color=white face=" & fancyfont & ">ពាក្យ</font><th width=80% bgcolor=#006699><font color=white face=" & fancyfont & ">ថ្នាក់ពាក្យ</font>"

        For Each root In strroots
            If i2 = 0 Then
                i2 = 1
            Else
                i2 = 0
            End If
            strTitle = strTitle & "<tr bgcolor=" & rowcolor(i2) & ">" & lstresult.Item(root)
        Next
        count = i1
        strTitle = strTitle & "</table></body></html>"
        If Not count = 0 Then
            mnusave.Enabled = True
            forsave = strTitle
            WriteToHTML(forsave, "c:\Temp\LexiconResult.html")
            stwordcount.Text = "ចំនួនពាក្យសរុប : " & count
        Else
            WriteToHTML("<html><body><center><font face=" & fancyfont & " color=red>សូមអភ័យទោស! គ្មានពាក្យដែលលោកអ្នកកំពុងស្វែងរកទេ។</font></center></body></html>", "c:\Temp\LexiconResult.html")
            stwordcount.Text = ""

        End If

    End Sub

    ''' <summary>
    ''' Lists the words that have a given grammar class or root. type must be "grammar" or "root".
    ''' With any other value no lookup runs, wordroots stays the freshly created Words object, and
    ''' the caption text stays empty. Each row holds only the word, in a single-column table.
    ''' </summary>
    Public Sub ShowBYType(ByVal word As String, ByVal type As String, ByVal Typetext As String)
        Dim strRootWord(100), strTitle, newitem, prewords As String
        Dim I, rootcount As Integer, objlexicon As New LexiconManagement, root As String, rowcolor() As String = {"-", "-"}
        '####################################################################
        '############# Get Words By Type From Database ###################
        '#####################################################################

        Dim objuser As New LexiconUser, wordroots As New Words, typedesp As String
        Dim i1, cnt As Integer, prestr As String = ""
        Dim strroots() As String
        Dim lstresult As Hashtable = New Hashtable


        rootcount = 1
        ReDim rowcolor(2)
        rowcolor(0) = "#f5f5f5"
        rowcolor(1) = "#dcdcdc"

        If type = "grammar" Then
            wordroots = objuser.GetWord(Trim(word), enmType.Grammar, Typetext)
            typedesp = "ថ្នាក់ពាក្យ"
        ElseIf type = "root" Then
            wordroots = objuser.GetWord(Trim(word), enmType.Root, Typetext)
            typedesp = "ប្រភពពាក្យ"
        End If
        If Not IsNothing(wordroots) Then
            '##########get new array list with new row size#######
            ReDim strroots(wordroots.Count)

            For I = 0 To (wordroots.Count - 1)

                If wordroots.Count > 0 Then
                    ' Only a change from the last stored word opens or extends a fragment, so runs
                    ' of the same word collapse to one.
                    If prewords <> wordroots.Word(I) Then
                        ' cnt toggles once per new word and carries into the render loop. With 3
                        ' words it ends at 1, so the first rendered row gets rowcolor(0).
                        If cnt = 0 Then
                            cnt = 1
                        Else

                            cnt = 0
                        End If

                        newitem = "<td height=40>" & "<font size=2 face=" & textfont & ">" & wordroots.Word(I)

                        If Not lstresult.Contains(wordroots.Word(I)) Then
                            lstresult.Add(wordroots.Word(I), newitem)
                            strroots(i1) = wordroots.Word(I)
                            prewords = wordroots.Word(I)
                            i1 = i1 + 1
                        Else
                            ' A word seen earlier but not just before gets another word cell
                            ' appended inside its first fragment, not a new row.
                            lstresult.Item(wordroots.Word(I)) = lstresult.Item(wordroots.Word(I)) & newitem
                        End If

                    End If
                Else
                End If
                prestr = ""
                strRootWord(cnt) = ""
            Next I
        Else
        End If

        ReDim Preserve strroots(i1 - 1)
        sortArray(strroots)
        ' The heading line puts Typetext in parentheses after the chosen caption, above a table
        ' 20% of the page wide.
        strTitle = "<html><body>" & "រាល់ពាក្យដែលមាន " & typedesp & " ជា (" & Typetext & ")" & " <br>" & "<table width=20%>" & "<tr><th bgcolor=#006699><font color=white face=" & fancyfont & ">ពាក្យ</font>"

        For Each root In strroots
            If cnt = 0 Then
                cnt = 1
            Else
                cnt = 0
            End If
            strTitle = strTitle & "<tr bgcolor=" & rowcolor(cnt) & " >" & lstresult.Item(root)
        Next
        count = i1
        strTitle = strTitle & "</table></body></html>"

        If Not count = 0 Then
            mnusave.Enabled = True
            forsave = strTitle
            WriteToHTML(forsave, "c:\Temp\LexiconResult.html")
            stwordcount.Text = "ចំនួនពាក្យសរុប : " & count
        Else
            WriteToHTML("<html><body><center><font face=""Khmer Mool""" & "color=red>សូមអភ័យទោស! គ្មានពាក្យដែលលោកអ្នកកំពុងស្វែងរកទេ។</font></center></body></html>", "c:\Temp\LexiconResult.html")
            stwordcount.Text = ""

        End If
    End Sub

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsearch.Click
        If GlobalVar.show = "showrg" Then
            ' ShowBYType trims the word itself, so the raw text box value is passed here.
            ShowBYType(txtword.Text, GlobalVar.type, GlobalVar.typetext)
            webbrresult.Navigate("c:\Temp\LexiconResult.html")
        ElseIf GlobalVar.show = "showtype" Then
            ' Only the root flag set gives the root view, and only the grammar flag set gives the
            ' grammar view. Every other mix of the four flags goes to Dictionary with those flags.
            If GlobalVar.sgtype = False And GlobalVar.srtype = True And GlobalVar.sdif = False And GlobalVar.SExample = False Then
                ShowRoot(Trim(txtword.Text))
                webbrresult.Navigate("c:\Temp\LexiconResult.html")
            ElseIf GlobalVar.sgtype = True And GlobalVar.srtype = False And GlobalVar.sdif = False And GlobalVar.SExample = False Then

                ShowGrammar(Trim(txtword.Text))
                webbrresult.Navigate("c:\Temp\LexiconResult.html")
            Else
                ' Dictionary navigates the browser itself, so no Navigate call follows here.
                Dictionary(Trim(txtword.Text), GlobalVar.sgtype, GlobalVar.srtype, GlobalVar.sdif, GlobalVar.SExample)
            End If
        Else
            ' When no filter mode is active, the full dictionary view with all four sections is
            ' shown.
            Dictionary(Trim(txtword.Text), True, True, True, True)
        End If

    End Sub

    ''' <summary>
    ''' Looks up word through DIC_Sorted with the four section flags, then writes either the result
    ''' page or a not-found page and shows it. The emptiness check reads the text box, not the word
    ''' argument.
    ''' </summary>
    Sub Dictionary(ByVal word As String, ByVal gtype As Boolean, ByVal rtype As Boolean, ByVal dif As Boolean, ByVal example As Boolean)
        If Not Trim(txtword.Text) = "" Then
            forsave = DIC_Sorted(Trim(word), gtype, rtype, dif, example)

            ' count was set by the DIC_Sorted call just above, so it refers to this search.
            If Not count = 0 Then
                mnusave.Enabled = True
                mnuprint.Enabled = True
                WriteToHTML(forsave, "c:\Temp\LexiconResult.html")
                stwordcount.Text = "ចំនួនពាក្យសរុប : " & count
            Else
                ' With the 8 key pressed at some point in the session and fewer than three
                ' characters typed, an empty result shows a message and returns early. No page is
                ' written and the browser keeps its previous page.
                If wildcard = True And Len(txtword.Text) < 3 Then
                    MsgBox("Please, Type at list 3 characters.", MsgBoxStyle.Exclamation)
                    ' Setting K_enter to False makes txtword_KeyUp ignore the Enter that closes
                    ' the message box, instead of searching again.
                    K_enter = False
                    txtword.Focus()
                    Exit Sub
                Else

                    mnuprint.Enabled = False
                    mnusave.Enabled = False
                    WriteToHTML("<html><body topmargin=0 leftmargin=0><center><font face=" & fancyfont & " color=red>សូមអភ័យទោស! គ្មានពាក្យដែលលោកអ្នកកំពុងស្វែងរកទេ។</font></center></body></html>", "c:\Temp\LexiconResult.html")
                    stwordcount.Text = ""

                End If
            End If
            ' Runs for both the result page and the not-found page, which share one file path.
            webbrresult.Navigate("c:\Temp\LexiconResult.html")
        Else
            MsgBox("Please, Type at list 3 characters.", MsgBoxStyle.Exclamation)
            K_enter = False

        End If

    End Sub

    ''' <summary>
    ''' Overwrites path with content, since append is False. Encoding.Unicode writes UTF-16 with a
    ''' byte-order mark, and that mark is the only sign of the encoding because the pages declare no
    ''' charset.
    ''' </summary>
    Sub WriteToHTML(ByVal content As String, ByVal path As String)
        ' Forward slashes: Mono's path mapping finds no folder named with a drive letter and
        ' backslashes, though it reads and writes files there.
        If Not System.IO.Directory.Exists("c:/Temp") Then
            System.IO.Directory.CreateDirectory("c:/Temp")
        End If
        Dim writer As System.IO.StreamWriter

        ' path may also be a file picked in the save dialog. Only c:/Temp is created here, so any
        ' other folder must already exist.
        writer = New System.IO.StreamWriter(path, False, System.Text.Encoding.Unicode)
        writer.WriteLine(content)
        ' Close flushes the text to disk, which must happen before the browser is pointed at the
        ' file.
        writer.Close()

    End Sub
    ''' <summary>
    ''' Builds the full dictionary page and sets count to the number of distinct words. For each
    ''' entry it joins the roots into pgword and the grammar classes into strgrammarword. It passes
    ''' the sections allowed by the flags to Filtershow, then merges the entry into lstresult by
    ''' word. The merge either appends to the current row, opens a new row under the same key, or
    ''' starts a new key.
    ''' </summary>
    Public Function DIC_Sorted(ByVal word As String, Optional ByVal SGType As Boolean = True, Optional ByVal SRType As Boolean = True, Optional ByVal Difinition As Boolean = True, Optional ByVal Example As Boolean = True)
        Dim strTitle, newitem As String
        Dim I, s2, rootcount As Integer, Diffinitionr As String, rowcolor() As String = {"-", "-"}
        Dim objuser As New LexiconUser, wordDictionary As New FennoTro.Dictionary, root, strgrammarword, altspell As String
        Dim lstresult As Hashtable = New Hashtable
        ReDim rowcolor(2)
        rowcolor(0) = "#f5f5f5"
        rowcolor(1) = "#dcdcdc"

        Dim j, cnt As Integer, prestr As String, grammarseparator As String, preword As String, oldword As String, preword1 As String
        Dim strroots() As String
        '####################################################################
        '############# Get Dictionary From Database ###################
        '#####################################################################

        grammarseparator = ""
        cnt = 0
        ' count is reset before the lookup, so a null result leaves it at 0 for the caller.
        count = 0
        ' rootcount toggles each time a row opens, and the render loop keeps toggling it from
        ' wherever the build loop stopped.
        rootcount = 0

        wordDictionary = objuser.GetDictionary(word)
        Dim pgword As String = ""
        If Not IsNothing(wordDictionary) Then

            '##########get new array list with new row size#######
            ReDim strroots(wordDictionary.Count)
            For I = 0 To (wordDictionary.Count - 1)

                For j = 0 To wordDictionary(I).Roots.Count - 1

                    ' Roots A and B with descriptions a and b give "A a; B b", with one space
                    ' inside each pair.
                    pgword = pgword & prestr & wordDictionary(I).Roots.Item(j).Root & " " & wordDictionary(I).Roots.Item(j).Description
                    prestr = "; "
                Next j
                ' From here prestr stays empty, and grammarseparator, a fixed literal and a space,
                ' goes between classes. Its first value is empty, so the first class has no
                ' prefix.
                prestr = ""
                For s2 = 0 To wordDictionary(I).Grammars.Count - 1
                    strgrammarword = strgrammarword & grammarseparator & prestr & wordDictionary(I).Grammars.Grammar(s2)
                    grammarseparator = "ឬ "
                Next s2

                ' Each branch passes the real text for flags that are True and an empty string for
                ' flags that are False. The only exception is all four False, which shows every
                ' section like all True.
                If SGType = True And SRType = True And Difinition = True And Example = True Then
                    Diffinitionr = Filtershow(strgrammarword, pgword, wordDictionary(I).Definition, wordDictionary(I).Example)
                ElseIf SGType = False And SRType = False And Difinition = False And Example = False Then
                    Diffinitionr = Filtershow(strgrammarword, pgword, wordDictionary(I).Definition, wordDictionary(I).Example)
                ElseIf SGType = True And SRType = True And Difinition = True And Example = False Then
                    Diffinitionr = Filtershow(strgrammarword, pgword, wordDictionary(I).Definition, "")
                ElseIf SGType = True And SRType = True And Difinition = False And Example = True Then
                    Diffinitionr = Filtershow(strgrammarword, pgword, "", wordDictionary(I).Example)
                ElseIf SGType = False And SRType = True And Difinition = True And Example = True Then
                    Diffinitionr = Filtershow("", pgword, wordDictionary(I).Definition, wordDictionary(I).Example)
                ElseIf SGType = True And SRType = True And Difinition = False And Example = False Then
                    Diffinitionr = Filtershow(strgrammarword, pgword, "", "")
                ElseIf SGType = True And SRType = False And Difinition = True And Example = False Then
                    Diffinitionr = Filtershow(strgrammarword, "", wordDictionary(I).Definition, "")
                ElseIf SGType = True And SRType = False And Difinition = False And Example = True Then
                    Diffinitionr = Filtershow(strgrammarword, "", "", wordDictionary(I).Example)
                ElseIf SGType = False And SRType = True And Difinition = True And Example = False Then
                    Diffinitionr = Filtershow("", pgword, wordDictionary(I).Definition, "")
                ElseIf SGType = False And SRType = True And Difinition = False And Example = True Then
                    Diffinitionr = Filtershow("", pgword, "", wordDictionary(I).Example)
                ElseIf SGType = False And SRType = False And Difinition = True And Example = True Then
                    Diffinitionr = Filtershow("", "", wordDictionary(I).Definition, wordDictionary(I).Example)
                ElseIf SGType = True And SRType = False And Difinition = False And Example = False Then
                    Diffinitionr = Filtershow(strgrammarword, "", "", "")

                ElseIf SGType = False And SRType = True And Difinition = False And Example = False Then
                    Diffinitionr = Filtershow("", pgword, "", "")
                ElseIf SGType = False And SRType = False And Difinition = True And Example = False Then
                    Diffinitionr = Filtershow("", "", wordDictionary(I).Definition, "")
                ElseIf SGType = False And SRType = False And Difinition = False And Example = True Then
                    Diffinitionr = Filtershow("", "", "", wordDictionary(I).Example)
                Else : Diffinitionr = ""
                End If


                ' Only the previous entry's word is compared, so a word that returns after other
                ' words comes here and is caught by ContainsKey below.
                If preword <> wordDictionary(I).Word Then
                    ' The slot is written before the duplicate check. When the word is already
                    ' stored, cnt does not advance and the next new word overwrites this slot.
                    strroots(cnt) = wordDictionary(I).Word

                    If rootcount = 0 Then
                        rootcount = 1
                    Else
                        rootcount = 0
                    End If

                    ' The first cell holds the bold word, the alternate spelling from
                    ' checkaltspell and the first sound from checksound. The string ends by
                    ' opening the definition cell that Diffinitionr fills.
                    newitem = "<td valign=top >" & "<font size=2 face=" & textfont & "><b>" & wordDictionary(I).Word & "</b></font>" & "<font color=#006699 size=2 face=" & textfont & "> " & checkaltspell(wordDictionary(I).AltSpell) & "<font color=#996600 size=2 face=" & textfont & "> " & checksound(wordDictionary(I).Sounds.Sound(0)) & "<td >"

                    If Not lstresult.ContainsKey(wordDictionary(I).Word) Then
                        lstresult.Add(wordDictionary(I).Word, newitem & Diffinitionr)
                        cnt = cnt + 1
                        Diffinitionr = ""
                        newitem = ""
                    Else
                        ' A non-adjacent repeat is merged by the same rules as an adjacent one.
                        GoTo n
                    End If
                    ' A newly stored word skips the merge logic below.
                    GoTo n1
                End If

' Reached by an entry whose word equals the previous entry's word, or by one that repeats an
' earlier stored word.
n:


                ' The sound and alternate spelling are checked against the entry just before,
                ' whatever its word. When they match, the new sections go into the current cell,
                ' each ending in Filtershow's <br>. Otherwise a new coloured row is added inside
                ' the same key's fragment.
                If oldword = wordDictionary(I).Sounds.Sound(0) And altspell = wordDictionary(I).AltSpell Then
                    lstresult.Item(wordDictionary(I).Word) = lstresult.Item(wordDictionary(I).Word) & Diffinitionr
                Else
                    If rootcount = 0 Then
                        rootcount = 1
                    Else
                        rootcount = 0
                    End If

                    ' The key keeps all of a word's rows in one fragment, so sorting by word keeps
                    ' them together.
                    newitem = lstresult.Item(wordDictionary(I).Word) & "<tr bgcolor=" & rowcolor(rootcount) & ">" & "<td><font size=2 face=" & textfont & "><b>" & wordDictionary(I).Word & "</b></font>" & "<font color=#006699 size=2 face=" & textfont & "> " & checkaltspell(wordDictionary(I).AltSpell) & "<font color=#996600 size=2 face=" & textfont & "> " & checksound(wordDictionary(I).Sounds.Sound(0)) & "<td valign=top>"
                    lstresult.Item(wordDictionary(I).Word) = newitem & Diffinitionr
                End If
n1:
                ' These hold the previous entry's word, sound and alternate spelling for the
                ' comparisons above.
                preword = wordDictionary(I).Word
                oldword = wordDictionary(I).Sounds.Sound(0)
                preword1 = wordDictionary(I).Word
                altspell = wordDictionary(I).AltSpell

                ' Per-entry accumulators are cleared so the next entry's roots and classes start
                ' empty.
                strgrammarword = ""
                pgword = ""
                grammarseparator = ""
            Next I  ' Lexicon's loop
        End If


        ' Trims to the cnt distinct words. With cnt at 0 this gives an empty array and a page with
        ' only the header.
        ReDim Preserve strroots(cnt - 1)

        sortArray(strroots)

        strTitle = "<html><body  topmargin=0 leftmargin=0><table width=100% valign=top><tr><th width=20% bgcolor=#006699><font color=white face=" & fancyfont & ">ពាក្យ</font><th width=80% bgcolor=#006699><font color=white face=" & fancyfont & ">អត្ថន័យ</font>"

        For Each root In strroots

            If rootcount = 0 Then
                rootcount = 1
            Else
                rootcount = 0
            End If
            strTitle = strTitle & "<tr bgcolor=" & rowcolor(rootcount) & ">" & lstresult.Item(root)
        Next
        strTitle = strTitle & "</table></body></html>"
        ' count is set only after the build loop, so a failure during the build leaves it at 0
        ' from the reset above.
        count = cnt
        wordDictionary = Nothing
        objuser = Nothing
        lstresult = Nothing
        strroots = Nothing
        GC.Collect()

        Return strTitle


    End Function

    ''' <summary>
    ''' Prefixes a fixed literal and a space to a non-empty alternate spelling. For empty input
    ''' nothing is returned, and the Nothing result concatenates as an empty string in the callers.
    ''' </summary>
    Function checkaltspell(ByVal str As String) As String
        If Len(str) <> 0 Then
            Return " ឬ " & str
        Else

        End If
    End Function
    ''' <summary>
    ''' Wraps a non-empty sound in parentheses, so "x" becomes "(x)". Empty input returns Nothing,
    ''' which concatenates as an empty string.
    ''' </summary>
    Function checksound(ByVal str As String) As String
        If Len(str) <> 0 Then
            Return "(" & str & ")"
        Else

        End If
    End Function
    ''' <summary>
    ''' Turns each non-empty section into a font span, in a fixed order: grammar in red, roots in
    ''' blue in parentheses, the definition, then the example after a fixed prefix. It always ends
    ''' with &lt;br&gt;, so merged entries stack inside one cell. With every argument empty only
    ''' "&lt;br&gt;" is returned.
    ''' </summary>
    Function Filtershow(Optional ByVal GType As String = "", Optional ByVal RType As String = "", Optional ByVal difinition As String = "", Optional ByVal Example As String = "")

        Dim newrowdef, newexample, strdefinitionword, newrowgrammaar, newrowroots As String

        If Not GType = "" Then
            newrowgrammaar = "<font color=red size=2 face=" & textfont & "> " & GType & " </font>"
        End If
        If Not RType = "" Then
            newrowroots = "<font color=blue size=2 face=" & textfont & "> " & "(" & RType & ") </font>"
        End If

        If Not difinition = "" Then
            newrowdef = "<font size=2 face=" & textfont & ">" & difinition & "</font>"
        End If
        ' The example alone is also skipped when it is only whitespace. The other sections are
        ' skipped only when exactly "".
        If Not Example = "" And Not Len(Trim(Example)) = 0 Then
            newexample = "<font size=2 face=" & textfont & ">" & " ឧទាហរណ៍: " & Example & "</font>"
        End If
        strdefinitionword = newrowgrammaar & newrowroots & newrowdef & newexample & "<br>"

        Return strdefinitionword
    End Function

    ''' <summary>
    ''' str is passed ByRef, and every caller renders its array right after this call in the order
    ''' the engine leaves.
    ''' </summary>
    Public Sub sortArray(ByRef str() As String)
        sorteng.sort(str, RULE.CHOUNNAT_DICTIONARY)

    End Sub

    Private Sub mnuexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuexit.Click
        Me.Close()

    End Sub

    Private Sub mnusave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnusave.Click

        ' The filter string is "description|pattern", so the dialog lists only .html files.
        SFD.Filter = "HTML File*.html|*.html"
        ' A cancelled dialog still holds the file chosen last time: write only on OK.
        If SFD.ShowDialog() = DialogResult.OK And Len(SFD.FileName) <> 0 Then
            WriteToHTML(forsave, SFD.FileName)
            ' Save stays disabled until a new search, or opening the menu, enables it again.
            mnusave.Enabled = False
        End If


    End Sub

    Private Sub mnuprint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuprint.Click
        ' Prints the page currently shown in the browser with the default print dialog.
        webbrresult.ExecWB(SHDocVw.OLECMDID.OLECMDID_PRINT, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DODEFAULT)
    End Sub

    Private Sub mnuglossary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuglossary.Click
        Dim gloss As New Glossary
        gloss.Show()

    End Sub

    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Same file the renderers write. The forward-slash form matches WriteToHTML's folder path.
        If System.IO.File.Exists("c:/Temp/LexiconResult.html") = True Then
            System.IO.File.Delete("c:/Temp/LexiconResult.html")
        End If

    End Sub

    Private Sub btnGlossary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGlossary.Click
        Dim gloss As New Glossary
        gloss.Show()
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' No page exists yet, so save and print start disabled. mnulexicon_Click and the renderers
        ' enable them later.
        mnusave.Enabled = False
        mnuprint.Enabled = False
        Me.WindowState = FormWindowState.Maximized


    End Sub

    Private Sub TextBox2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        txtword.Focus()
    End Sub

    Private Sub mnufilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnufilter.Click
        Dim frm As New FrmFilter
        frm.Show()

    End Sub

    Private Sub mnulexicon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnulexicon.Click
        ' Each time the menu opens, save and print are enabled exactly when a result page has been
        ' built.
        If Len(forsave) <> 0 Then
            mnuprint.Enabled = True
            mnusave.Enabled = True
        Else

            mnuprint.Enabled = False
            mnusave.Enabled = False
        End If

    End Sub

    Private Sub txtword_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtword.KeyUp

        ' While K_enter is False, one Enter release is ignored and re-arms it. This swallows the
        ' Enter that dismissed the message box in Dictionary.
        If e.KeyCode = Keys.Enter And K_enter = True Then
            btnSearch_Click(sender, e)

        Else
            ' Any press of the 8 key sets wildcard, whether or not Shift is held.
            If e.KeyCode = Keys.D8 Then
                wildcard = True
            End If
            K_enter = True
        End If
    End Sub

    Private Sub Form1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        ' The status label width is reset to 200 on every resize.
        stwordcount.Width = 200

    End Sub


    ''' <summary>
    ''' End stops the program at once, so Form1_Closing does not run on this path and the temp
    ''' result file is left in place.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        End
    End Sub
End Class
