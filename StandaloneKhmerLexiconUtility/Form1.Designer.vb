Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents mnu As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.

    Friend WithEvents AxWebBrowser1 As AxSHDocVw.AxWebBrowser
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents txtword As System.Windows.Forms.TextBox
    Friend WithEvents btnsearch As System.Windows.Forms.Button
    Friend WithEvents btnGlossary As System.Windows.Forms.Button
    Friend WithEvents SFD As System.Windows.Forms.SaveFileDialog
    Friend WithEvents webbrresult As AxSHDocVw.AxWebBrowser
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents stwordcount As System.Windows.Forms.StatusBar
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.mnu = New System.Windows.Forms.MainMenu()
        Me.mnulexicon = New System.Windows.Forms.MenuItem()
        Me.mnusave = New System.Windows.Forms.MenuItem()
        Me.mnuprint = New System.Windows.Forms.MenuItem()
        Me.mnufilter = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.mnuexit = New System.Windows.Forms.MenuItem()
        Me.mnuhelp = New System.Windows.Forms.MenuItem()
        Me.mnuglossary = New System.Windows.Forms.MenuItem()
        Me.txtword = New System.Windows.Forms.TextBox()
        Me.btnsearch = New System.Windows.Forms.Button()
        Me.btnGlossary = New System.Windows.Forms.Button()
        Me.SFD = New System.Windows.Forms.SaveFileDialog()
        Me.webbrresult = New AxSHDocVw.AxWebBrowser()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.stwordcount = New System.Windows.Forms.StatusBar()
        CType(Me.webbrresult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mnu
        '
        Me.mnu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnulexicon, Me.mnuhelp})
        '
        'mnulexicon
        '
        Me.mnulexicon.Index = 0
        Me.mnulexicon.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnusave, Me.mnuprint, Me.mnufilter, Me.MenuItem5, Me.mnuexit})
        Me.mnulexicon.Text = "Lexicon"
        '
        'mnusave
        '
        Me.mnusave.Index = 0
        Me.mnusave.Text = "&Save Result"
        '
        'mnuprint
        '
        Me.mnuprint.Index = 1
        Me.mnuprint.Text = "&Print"
        '
        'mnufilter
        '
        Me.mnufilter.Index = 2
        Me.mnufilter.Text = "&Filter"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 3
        Me.MenuItem5.Text = "-"
        '
        'mnuexit
        '
        Me.mnuexit.Index = 4
        Me.mnuexit.Text = "E&xit"
        '
        'mnuhelp
        '
        Me.mnuhelp.Index = 1
        Me.mnuhelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuglossary})
        Me.mnuhelp.Text = "Help"
        '
        'mnuglossary
        '
        Me.mnuglossary.Index = 0
        Me.mnuglossary.Text = "Glossary"
        '
        'txtword
        '
        Me.txtword.Font = New System.Drawing.Font("Khmer Kep", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtword.Location = New System.Drawing.Point(16, 7)
        Me.txtword.Name = "txtword"
        Me.txtword.Size = New System.Drawing.Size(264, 41)
        Me.txtword.TabIndex = 1
        Me.txtword.Text = ""
        '
        'btnsearch
        '
        Me.btnsearch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnsearch.Font = New System.Drawing.Font("Khmer Kep", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnsearch.Location = New System.Drawing.Point(288, 10)
        Me.btnsearch.Name = "btnsearch"
        Me.btnsearch.Size = New System.Drawing.Size(94, 34)
        Me.btnsearch.TabIndex = 2
        Me.btnsearch.Text = "ស្វែងរក"
        '
        'btnGlossary
        '
        Me.btnGlossary.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnGlossary.Font = New System.Drawing.Font("Khmer Kep", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGlossary.Location = New System.Drawing.Point(396, 10)
        Me.btnGlossary.Name = "btnGlossary"
        Me.btnGlossary.Size = New System.Drawing.Size(98, 34)
        Me.btnGlossary.TabIndex = 3
        Me.btnGlossary.Text = "ពាក្យសង្ខេប"
        '
        'webbrresult
        '
        Me.webbrresult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.webbrresult.Enabled = True
        Me.webbrresult.Location = New System.Drawing.Point(16, 60)
        Me.webbrresult.OcxState = CType(resources.GetObject("webbrresult.OcxState"), System.Windows.Forms.AxHost.State)
        Me.webbrresult.Size = New System.Drawing.Size(826, 364)
        Me.webbrresult.TabIndex = 8
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnExit.Font = New System.Drawing.Font("Khmer Kep", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.Location = New System.Drawing.Point(743, 10)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(98, 34)
        Me.btnExit.TabIndex = 3
        Me.btnExit.Text = "ចាកចេញ"
        '
        'stwordcount
        '
        Me.stwordcount.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.stwordcount.Dock = System.Windows.Forms.DockStyle.None
        Me.stwordcount.Location = New System.Drawing.Point(19, 434)
        Me.stwordcount.Name = "stwordcount"
        Me.stwordcount.Size = New System.Drawing.Size(821, 29)
        Me.stwordcount.TabIndex = 9
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 27)
        Me.ClientSize = New System.Drawing.Size(858, 470)
        Me.Controls.Add(Me.stwordcount)
        Me.Controls.Add(Me.webbrresult)
        Me.Controls.Add(Me.txtword)
        Me.Controls.Add(Me.btnsearch)
        Me.Controls.Add(Me.btnGlossary)
        Me.Controls.Add(Me.btnExit)
        Me.Font = New System.Drawing.Font("Khmer Kep", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnu
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sample Language Project - Lexicon Beta version"
        CType(Me.webbrresult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mnuglossary As System.Windows.Forms.MenuItem
    Friend WithEvents mnuhelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuexit As System.Windows.Forms.MenuItem
    Friend WithEvents mnufilter As System.Windows.Forms.MenuItem
    Friend WithEvents mnuprint As System.Windows.Forms.MenuItem
    Friend WithEvents mnusave As System.Windows.Forms.MenuItem
    Friend WithEvents mnulexicon As System.Windows.Forms.MenuItem
End Class
