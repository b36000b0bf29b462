''' <summary>
''' Lets the user choose how lexicon entries are filtered and writes that choice into shared
''' GlobalVar fields. One mode shows entries by grammar or root type, picked from a combo list
''' filled from a data file. The other shows the fields ticked in four check boxes. Load restores
''' the controls from GlobalVar, and checking a mode or type button writes GlobalVar.show or
''' GlobalVar.type at once. OK then saves the check boxes or the chosen type text, while Cancel
''' restores the mode and type saved when the form was created.
''' </summary>
Public Class FrmFilter
    Dim frm As New Form1
    Dim GType As New Collection
    Dim RType As New Collection
    ' The option buttons set the show mode and type at once, so Cancel puts these back.
    Dim oldshow As String = GlobalVar.show, oldtype As String = GlobalVar.type

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The check boxes are seeded here, before Load runs, so they show the saved choices even
        ' in the other mode.
        chgtype.Checked = GlobalVar.sgtype
        chrtype.Checked = GlobalVar.srtype
        chdif.Checked = GlobalVar.sdif
        chex.Checked = GlobalVar.SExample
    End Sub

    Public Sub InitialType()
    End Sub

    Public Sub Readfromfile(ByVal path As String)
        ' Each line of the file becomes one combo item, added after any items already there, so
        ' callers clear the list first. The relative path resolves against the current working
        ' directory.
        Dim ReadReader As New System.IO.StreamReader(path)
        Do While ReadReader.Peek() >= 0
            cbotype.Items.Add(ReadReader.ReadLine())
        Loop
        ReadReader.Close()
    End Sub

    Private Sub btncancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncancel.Click
        GlobalVar.show = oldshow
        GlobalVar.type = oldtype
        Me.Close()
    End Sub

    Public Sub ControlCheckbox(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub btnok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnok.Click
        ' Only the active mode's controls are saved here, because ShowCheck has already written
        ' the mode itself.
        If Rshowtype.Checked Then
            GlobalVar.sgtype = chgtype.Checked()
            GlobalVar.srtype = chrtype.Checked()
            GlobalVar.sdif = chdif.Checked()
            GlobalVar.SExample = chex.Checked()
        ElseIf Rshowrg.Checked Then
            ' The placeholder item added on Load means no type was picked, so the form stays open.
            If cbotype.Text = "--ជ្រើសរើស--" Then
                MsgBox("Please select any type.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
                Exit Sub
            Else
                GlobalVar.typetext = cbotype.Text
            End If
        End If
        Me.Close()
    End Sub

    Public Sub ShowCheck(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rshowrg.CheckedChanged, Rshowtype.CheckedChanged
        ' Unchecking a mode raises this too: only the checked one sets the mode.
        If Not sender.Checked Then Exit Sub
        ' Because sender is a late-bound Object, the branch is chosen by the control's Name
        ' property.
        Select Case sender.name
            Case "Rshowrg"
                cbotype.Enabled = True
                RadioButton1.Enabled = True
                RadioButton2.Enabled = True
                Gshowrg.Enabled = True
                GShowtype.Enabled = False
                GlobalVar.show = "showrg"
            Case "Rshowtype"
                chgtype.Enabled = True
                chrtype.Enabled = True
                chdif.Enabled = True
                chex.Enabled = True
                Gshowrg.Enabled = False
                GShowtype.Enabled = True
                GlobalVar.show = "showtype"
        End Select
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        If Not RadioButton1.Checked Then Exit Sub
        ' Clearing also removes the placeholder, so index 0 becomes the file's first line. On an
        ' empty file, setting index 0 raises an exception.
        cbotype.Items.Clear()
        Readfromfile("LE_Data\Gtype.dat")
        cbotype.SelectedIndex = 0
        GlobalVar.type = "grammar"
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If Not RadioButton2.Checked Then Exit Sub
        cbotype.Items.Clear()
        Readfromfile("LE_Data\Rtype.dat")
        cbotype.SelectedIndex = 0
        GlobalVar.type = "root"
    End Sub

    Private Sub FrmFilter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cbotype.Items.Add("--ជ្រើសរើស--")
        cbotype.SelectedIndex = 0
        ' Setting Checked here raises ShowCheck and the type handlers, which enable the group,
        ' reload cbotype and rewrite GlobalVar.show and type with the same values.
        If GlobalVar.show = "showrg" Then
            Rshowrg.Checked = True
            Rshowtype.Checked = False
            If GlobalVar.type = "grammar" Then
                RadioButton1.Checked = True
            ElseIf GlobalVar.type = "root" Then
                RadioButton2.Checked = True
            Else
                RadioButton1.Checked = False
                RadioButton2.Checked = False
            End If
            ' This is assigned after the type handler has refilled the list, so the saved text can
            ' match one of the file's lines.
            cbotype.SelectedItem = GlobalVar.typetext
        ElseIf GlobalVar.show = "showtype" Then
            Rshowrg.Checked = False
            Rshowtype.Checked = True
        Else
            ' With no saved mode, both groups stay disabled until a mode button is checked.
            Gshowrg.Enabled = False
            GShowtype.Enabled = False
        End If
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' Unchecking the mode buttons makes ShowCheck exit early, so GlobalVar.show keeps its last
        ' value until Cancel restores the saved one.
        cbotype.Text = ""
        Rshowrg.Checked = False
        Rshowtype.Checked = False
        chgtype.Checked = False
        chrtype.Checked = False
        chdif.Checked = False
        chex.Checked = False
        ' Unchecking RadioButton1 or RadioButton2 raises its handler, which leaves cbotype and
        ' GlobalVar.type as they are.
        RadioButton1.Checked = False
        RadioButton2.Checked = False

        ' After the reset, only the mode buttons stay usable, and checking one re-enables its own
        ' group.
        Rshowrg.Enabled = True
        Rshowtype.Enabled = True
        chgtype.Enabled = False
        chrtype.Enabled = False
        chdif.Enabled = False
        chex.Enabled = False
        cbotype.Enabled = False
        RadioButton1.Enabled = False
        RadioButton2.Enabled = False
    End Sub
End Class
