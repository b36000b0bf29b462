Imports System.IO
Imports System.Windows.Forms
Imports FennoTro
Imports Standalone_Khmer_Lexicon_Utility
Imports Xunit

''' <summary>
''' The program's window, on a lexicon of a few words written in the test's working folder.
''' </summary>
Public Class ProgramTests
    Inherits WorkingFolder

    ''' <summary>
    ''' The tests read this fixed path as the window's result page after each search, and the last
    ''' test expects closing the window to remove it.
    ''' </summary>
    Private Const RESULT As String = "c:/Temp/LexiconResult.html"
    ''' <summary>
    ''' The status text is this prefix followed by the number of words found, so the count checks
    ''' compare against COUNT_LABEL &amp; "n".
    ''' </summary>
    Private Const COUNT_LABEL As String = "ចំនួនពាក្យសរុប : "

    Public Sub New()
        ' The named data files and folders are copied into this test's working folder.
        ' GlobalVar.show and GlobalVar.CLOPath are cleared before any window is made, because
        ' shared fields would otherwise keep what an earlier test left.
        MyBase.New("data", "generalRuleFile", "chounnatfiles", "LE_Data", "TALRITEC_XMLSchema.xsd", "LE_Glossary.html")
        GlobalVar.show = Nothing
        GlobalVar.CLOPath = Nothing
        ' The three words are added to the lexicon from LexiconStoreTests and saved before any
        ' window opens, so the window's search reads them together with the words already stored.
        Dim lexicon As LexiconManagement = LexiconStoreTests.WriteLexicon()
        ' Inserted out of dictionary order: head, time, bracelet.
        For Each word As String In {"ក្បាល", "កាល", "កង"}
            lexicon.InsertWord(word, "", "")
            lexicon.InsertWordInformation(word, "", "", LexiconStoreTests.NOUN, "", "", "meaning of " & word, "")
        Next
        lexicon.Save()
    End Sub

    Public Overrides Sub Dispose()
        ' Application.OpenForms changes as forms close, so it is copied with ToList before the
        ' loop. Forms are closed before MyBase.Dispose deletes the working folder.
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            form.Close()
        Next
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Opens the window as Main does, types word and clicks the search button.
    ''' </summary>
    Private Shared Function Search(ByVal word As String) As Form1
        ' The search runs on a shown window with the button's click, so the same handler runs as
        ' for a user. The window is returned for further searches and checks.
        Dim window As New Form1()
        window.Show()
        window.txtword.Text = word
        window.btnsearch.PerformClick()
        Return window
    End Function

    Private Shared Function ResultPage() As String
        Return File.ReadAllText(RESULT)
    End Function

    Private Shared Sub AssertInOrder(ByVal page As String, ByVal ParamArray words() As String)
        ' Each word is looked up wrapped in its bold tags, so a word that is part of a longer one
        ' (កាល inside ក្បាល without tags) is not matched by mistake.
        Dim positions = words.Select(Function(w) page.IndexOf("<b>" & w & "</b>", StringComparison.Ordinal)).ToArray()
        Assert.DoesNotContain(-1, positions)
        ' The first positions must already be ascending. For example, {40, 90, 150} equals its
        ' sorted copy, while {90, 40, 150} fails.
        Assert.Equal(positions.OrderBy(Function(p) p), positions)
    End Sub

    <Fact>
    Public Sub SearchShowsTheMatchingWordsInDictionaryOrder()
        Dim window As Form1 = Search("ក*")
        ' The words were inserted as ក្បាល, កាល, កង, yet the page must list them as កង, កាល,
        ' ក្បាល, so the order comes from the sort and not from insertion.
        AssertInOrder(ResultPage(), "កង", "កាល", "ក្បាល")
        Assert.Equal(COUNT_LABEL & "3", window.stwordcount.Text)
        Assert.Contains("meaning of កាល", window.webbrresult.Text, StringComparison.Ordinal)

        ' A second search in the same window must replace the first result: the count goes back to
        ' 1.
        window.txtword.Text = LexiconStoreTests.FLOWER
        window.btnsearch.PerformClick()
        Assert.Equal(COUNT_LABEL & "1", window.stwordcount.Text)
        Assert.Contains("flower", ResultPage(), StringComparison.Ordinal)
    End Sub

    <Fact>
    Public Sub SearchWithoutMatchShowsTheApology()
        Dim window As Form1 = Search("ឃ*")
        Assert.Contains("សូមអភ័យទោស", ResultPage(), StringComparison.Ordinal)
        ' With no match the count label is left empty rather than showing zero.
        Assert.Equal("", window.stwordcount.Text)
    End Sub

    ''' <summary>
    ''' Chooses the fields in the filter window, as Lexicon › Filter does, and presses OK.
    ''' </summary>
    Private Shared Sub FilterFields(ByVal grammar As Boolean, ByVal root As Boolean, ByVal definition As Boolean, ByVal example As Boolean)
        Dim filter As New FrmFilter()
        filter.Show()
        ' Rshowtype selects the mode in which the check boxes choose which fields are shown.
        filter.Rshowtype.Checked = True
        filter.chgtype.Checked = grammar
        filter.chrtype.Checked = root
        filter.chdif.Checked = definition
        filter.chex.Checked = example
        filter.btnok.PerformClick()
    End Sub

    <Fact>
    Public Sub FilterShowsTheChosenFields()
        ' With only the root field chosen, searching everything is expected to count a single
        ' word, whose root is shown as PALI followed by two spaces and ធម្ម.
        FilterFields(False, True, False, False)
        Dim window As Form1 = Search("*")
        Assert.Equal(COUNT_LABEL & "1", window.stwordcount.Text)
        Assert.Contains(LexiconStoreTests.PALI & "  ធម្ម", ResultPage(), StringComparison.Ordinal)

        FilterFields(True, False, False, False)
        window.btnsearch.PerformClick()
        ' With only grammar chosen all five words count, and a word with two types shows them
        ' joined by "; ".
        Assert.Equal(COUNT_LABEL & "5", window.stwordcount.Text)
        Assert.Contains(LexiconStoreTests.NOUN & "; " & LexiconStoreTests.VERB, ResultPage(), StringComparison.Ordinal)

        FilterFields(True, False, True, False)
        window.txtword.Text = LexiconStoreTests.FLOWER
        window.btnsearch.PerformClick()
        Dim page As String = ResultPage()
        Assert.Contains("flower", page, StringComparison.Ordinal)
        Assert.Contains(LexiconStoreTests.VERB, page, StringComparison.Ordinal)
        ' The example heading must be absent because the example box was left unchecked.
        Assert.DoesNotContain("ឧទាហរណ៍", page, StringComparison.Ordinal)
    End Sub

    <Fact>
    Public Sub FilterListsTheWordsOfOneType()
        Dim filter As New FrmFilter()
        filter.Show()
        filter.Rshowrg.Checked = True
        filter.RadioButton1.Checked = True
        ' Cancel must leave the result unfiltered, so the definition of កាល still shows.
        filter.btncancel.PerformClick()
        Dim window As Form1 = Search("*")
        Assert.Contains("meaning of កាល", ResultPage(), StringComparison.Ordinal)

        filter = New FrmFilter()
        filter.Show()
        filter.Rshowrg.Checked = True
        filter.RadioButton1.Checked = True
        ' Choosing RadioButton1 fills cbotype with NOUN before anything is selected.
        Assert.Equal(LexiconStoreTests.NOUN, filter.cbotype.Text)
        filter.btnok.PerformClick()
        window.btnsearch.PerformClick()
        Assert.Equal(COUNT_LABEL & "5", window.stwordcount.Text)

        ' Reopened, the filter shows the type chosen last.
        filter = New FrmFilter()
        filter.Show()
        ' The chosen type must survive closing the filter, and RadioButton2 switches the list to
        ' PALI.
        filter.cbotype.SelectedItem = LexiconStoreTests.VERB
        filter.btnok.PerformClick()
        filter = New FrmFilter()
        filter.Show()
        Assert.Equal(LexiconStoreTests.VERB, filter.cbotype.Text)
        filter.RadioButton2.Checked = True
        Assert.Equal(LexiconStoreTests.PALI, filter.cbotype.Text)
        filter.btnok.PerformClick()
        window.btnsearch.PerformClick()
        Assert.Equal(COUNT_LABEL & "1", window.stwordcount.Text)
        Assert.Contains(LexiconStoreTests.DHARMA, ResultPage(), StringComparison.Ordinal)
    End Sub

    <Fact>
    Public Sub ResultIsWrittenToAChosenPath()
        Dim window As Form1 = Search("ក*")
        ' A relative path is used, so the file lands in the test's working folder.
        window.WriteToHTML(ResultPage(), "saved.html")
        AssertInOrder(File.ReadAllText("saved.html"), "កង", "កាល", "ក្បាល")

        ' Save Result again after another search, and cancel the dialog, which still names the file.
        window.SFD.FileName = "saved.html"
        window.txtword.Text = "ក្ប*"
        window.btnsearch.PerformClick()
        ' The save dialog is modal and blocks PerformClick. This Windows Forms timer ticks through
        ' the dialog's message loop, and after 200 ms it cancels the last open form, which is the
        ' dialog. It stops itself first so it fires only once.
        Dim cancel As New Timer() With {.Interval = 200}
        AddHandler cancel.Tick, Sub()
                                    cancel.Stop()
                                    Application.OpenForms.Cast(Of Form)().Last().DialogResult = DialogResult.Cancel
                                End Sub
        cancel.Start()
        window.mnusave.PerformClick()
        ' After cancelling, saved.html must still hold the three words from the first search, not
        ' the narrowed ក្ប* result, so cancel writes nothing.
        AssertInOrder(File.ReadAllText("saved.html"), "កង", "កាល", "ក្បាល")
    End Sub

    <Fact>
    Public Sub PrintShowsThePrintedPage()
        Dim window As Form1 = Search("ក*")
        window.mnuprint.PerformClick()
        Dim preview As Form = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Text = "Print preview")
        Dim page As Drawing.Bitmap = preview.Controls.OfType(Of PictureBox)().Single().Image
        Dim inked As Boolean = False
        ' Only every fourth row is scanned to cut down on GetPixel calls. One non-white pixel
        ' anywhere is enough to show that something was drawn.
        For y As Integer = 0 To page.Height - 1 Step 4
            For x As Integer = 0 To page.Width - 1
                inked = inked Or page.GetPixel(x, y).ToArgb() <> Drawing.Color.White.ToArgb()
            Next
        Next
        Assert.True(inked)
    End Sub

    <Fact>
    Public Sub GlossaryShowsTheGlossaryPage()
        Dim window As Form1 = Search("ក*")
        window.btnGlossary.PerformClick()
        Dim glossary As Glossary = Application.OpenForms.OfType(Of Glossary)().Single()
        Assert.Contains("noun", glossary.GLBr.Text, StringComparison.Ordinal)
    End Sub

    <Fact>
    Public Sub ClosingTheWindowDeletesTheResultFile()
        Dim window As Form1 = Search("ក*")
        Assert.True(File.Exists(RESULT))
        window.Close()
        ' Closing the window must delete the result file it wrote.
        Assert.False(File.Exists(RESULT))
    End Sub
End Class
