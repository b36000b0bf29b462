<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFilter
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Rshowtype As System.Windows.Forms.RadioButton
    Friend WithEvents Rshowrg As System.Windows.Forms.RadioButton
    Friend WithEvents btncancel As System.Windows.Forms.Button
    Friend WithEvents GShowtype As System.Windows.Forms.GroupBox
    Friend WithEvents chex As System.Windows.Forms.CheckBox
    Friend WithEvents chdif As System.Windows.Forms.CheckBox
    Friend WithEvents chrtype As System.Windows.Forms.CheckBox
    Friend WithEvents chgtype As System.Windows.Forms.CheckBox
    Friend WithEvents btnok As System.Windows.Forms.Button
    Friend WithEvents Gshowrg As System.Windows.Forms.GroupBox
    Friend WithEvents cbotype As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmFilter))
Dim appRead As New System.Configuration.AppSettingsReader
        Me.Rshowtype = New System.Windows.Forms.RadioButton
        Me.Rshowrg = New System.Windows.Forms.RadioButton
        Me.btncancel = New System.Windows.Forms.Button
        Me.GShowtype = New System.Windows.Forms.GroupBox
        Me.chex = New System.Windows.Forms.CheckBox
        Me.chdif = New System.Windows.Forms.CheckBox
        Me.chrtype = New System.Windows.Forms.CheckBox
        Me.chgtype = New System.Windows.Forms.CheckBox
        Me.btnok = New System.Windows.Forms.Button
        Me.Gshowrg = New System.Windows.Forms.GroupBox
        Me.cbotype = New System.Windows.Forms.ComboBox
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.btnClear = New System.Windows.Forms.Button
        Me.GShowtype.SuspendLayout()
        Me.Gshowrg.SuspendLayout()
        Me.SuspendLayout()
        '
        'Rshowtype
        '
        Me.Rshowtype.BackColor = System.Drawing.SystemColors.Control
        Me.Rshowtype.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Rshowtype.Font = New System.Drawing.Font("Khmer Kep", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Rshowtype.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Rshowtype.Location = New System.Drawing.Point(272, 12)
        Me.Rshowtype.Name = "Rshowtype"
        Me.Rshowtype.Size = New System.Drawing.Size(80, 27)
        Me.Rshowtype.TabIndex = 19
        Me.Rshowtype.Text = "បង្ហាញ"
        '
        'Rshowrg
        '
        Me.Rshowrg.BackColor = System.Drawing.SystemColors.Control
        Me.Rshowrg.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Rshowrg.Font = New System.Drawing.Font("Khmer Kep", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Rshowrg.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Rshowrg.Location = New System.Drawing.Point(19, 9)
        Me.Rshowrg.Name = "Rshowrg"
        Me.Rshowrg.Size = New System.Drawing.Size(213, 32)
        Me.Rshowrg.TabIndex = 17
        Me.Rshowrg.Text = "បង្ហាញពាក្យដែលមានប្រភេទជា"
        '
        'btncancel
        '
        Me.btncancel.BackColor = System.Drawing.SystemColors.Control
        Me.btncancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btncancel.Font = New System.Drawing.Font("Khmer Kep", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btncancel.Image = CType(resources.GetObject("btncancel.Image"), System.Drawing.Image)
        Me.btncancel.Location = New System.Drawing.Point(384, 149)
        Me.btncancel.Name = "btncancel"
        Me.btncancel.Size = New System.Drawing.Size(96, 33)
        Me.btncancel.TabIndex = 16
        Me.btncancel.Text = "ចាកចេញ"
        '
        'GShowtype
        '
        Me.GShowtype.BackColor = System.Drawing.SystemColors.Control
        Me.GShowtype.Controls.Add(Me.chex)
        Me.GShowtype.Controls.Add(Me.chdif)
        Me.GShowtype.Controls.Add(Me.chrtype)
        Me.GShowtype.Controls.Add(Me.chgtype)
        Me.GShowtype.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GShowtype.Location = New System.Drawing.Point(259, 17)
        Me.GShowtype.Name = "GShowtype"
        Me.GShowtype.Size = New System.Drawing.Size(220, 120)
        Me.GShowtype.TabIndex = 18
        Me.GShowtype.TabStop = False
        '
        'chex
        '
        Me.chex.BackColor = System.Drawing.SystemColors.Control
        Me.chex.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chex.Font = New System.Drawing.Font("Khmer Kep", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chex.Location = New System.Drawing.Point(116, 73)
        Me.chex.Name = "chex"
        Me.chex.Size = New System.Drawing.Size(100, 30)
        Me.chex.TabIndex = 3
        Me.chex.Text = "ឧទាហរណ៍"
        '
        'chdif
        '
        Me.chdif.BackColor = System.Drawing.SystemColors.Control
        Me.chdif.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chdif.Font = New System.Drawing.Font("Khmer Kep", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chdif.Image = CType(resources.GetObject("chdif.Image"), System.Drawing.Image)
        Me.chdif.Location = New System.Drawing.Point(116, 32)
        Me.chdif.Name = "chdif"
        Me.chdif.Size = New System.Drawing.Size(100, 30)
        Me.chdif.TabIndex = 2
        Me.chdif.Text = "អត្ថន័យ"
        '
        'chrtype
        '
        Me.chrtype.BackColor = System.Drawing.SystemColors.Control
        Me.chrtype.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chrtype.Font = New System.Drawing.Font("Khmer Kep", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chrtype.Image = CType(resources.GetObject("chrtype.Image"), System.Drawing.Image)
        Me.chrtype.Location = New System.Drawing.Point(12, 73)
        Me.chrtype.Name = "chrtype"
        Me.chrtype.Size = New System.Drawing.Size(120, 30)
        Me.chrtype.TabIndex = 1
        Me.chrtype.Text = "ប្រភពពាក្យ"
        '
        'chgtype
        '
        Me.chgtype.BackColor = System.Drawing.SystemColors.Control
        Me.chgtype.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chgtype.Font = New System.Drawing.Font("Khmer Kep", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chgtype.Image = CType(resources.GetObject("chgtype.Image"), System.Drawing.Image)
        Me.chgtype.Location = New System.Drawing.Point(12, 32)
        Me.chgtype.Name = "chgtype"
        Me.chgtype.Size = New System.Drawing.Size(112, 30)
        Me.chgtype.TabIndex = 0
        Me.chgtype.Text = "ថ្នាក់ពាក្យ"
        '
        'btnok
        '
        Me.btnok.BackColor = System.Drawing.SystemColors.Control
        Me.btnok.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnok.Font = New System.Drawing.Font("Khmer Kep", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnok.Image = CType(resources.GetObject("btnok.Image"), System.Drawing.Image)
        Me.btnok.Location = New System.Drawing.Point(176, 149)
        Me.btnok.Name = "btnok"
        Me.btnok.Size = New System.Drawing.Size(96, 33)
        Me.btnok.TabIndex = 15
        Me.btnok.Text = "យល់ព្រម"
        '
        'Gshowrg
        '
        Me.Gshowrg.BackColor = System.Drawing.SystemColors.Control
        Me.Gshowrg.Controls.Add(Me.cbotype)
        Me.Gshowrg.Controls.Add(Me.RadioButton2)
        Me.Gshowrg.Controls.Add(Me.RadioButton1)
        Me.Gshowrg.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Gshowrg.Location = New System.Drawing.Point(11, 17)
        Me.Gshowrg.Name = "Gshowrg"
        Me.Gshowrg.Size = New System.Drawing.Size(240, 120)
        Me.Gshowrg.TabIndex = 14
        Me.Gshowrg.TabStop = False
        '
        'cbotype
        '
        Me.cbotype.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.cbotype.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbotype.Font = New System.Drawing.Font("Khmer Kep", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbotype.Location = New System.Drawing.Point(104, 48)
        Me.cbotype.Name = "cbotype"
        Me.cbotype.Size = New System.Drawing.Size(121, 31)
        Me.cbotype.TabIndex = 2
        Me.cbotype.Tag = "--ជ្រើសរើស--"
        '
        'RadioButton2
        '
        Me.RadioButton2.BackColor = System.Drawing.SystemColors.Control
        Me.RadioButton2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton2.Font = New System.Drawing.Font("Khmer Kep", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton2.Image = CType(resources.GetObject("RadioButton2.Image"), System.Drawing.Image)
        Me.RadioButton2.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.RadioButton2.Location = New System.Drawing.Point(8, 76)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(120, 30)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "ប្រភពពាក្យ"
        '
        'RadioButton1
        '
        Me.RadioButton1.BackColor = System.Drawing.SystemColors.Control
        Me.RadioButton1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton1.Font = New System.Drawing.Font("Khmer Kep", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton1.Image = CType(resources.GetObject("RadioButton1.Image"), System.Drawing.Image)
        Me.RadioButton1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.RadioButton1.Location = New System.Drawing.Point(8, 40)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(112, 30)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.Text = "ថ្នាក់ពាក្យ"
        '
        'btnClear
        '
        Me.btnClear.BackColor = System.Drawing.SystemColors.Control
        Me.btnClear.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClear.Font = New System.Drawing.Font("Khmer Kep", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClear.Image = CType(resources.GetObject("btnClear.Image"), System.Drawing.Image)
        Me.btnClear.Location = New System.Drawing.Point(280, 149)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(96, 33)
        Me.btnClear.TabIndex = 15
        Me.btnClear.Text = "មិនជ្រើសរើស"
        '
        'FrmFilter
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(491, 192)
        Me.Controls.Add(Me.Rshowtype)
        Me.Controls.Add(Me.Rshowrg)
        Me.Controls.Add(Me.btncancel)
        Me.Controls.Add(Me.GShowtype)
        Me.Controls.Add(Me.btnok)
        Me.Controls.Add(Me.Gshowrg)
        Me.Controls.Add(Me.btnClear)
Me.Enabled = CType(appRead.GetValue("FrmFilter.Enabled", GetType(System.Boolean)), Boolean)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmFilter"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Example Lab - Filter Beta version"
        Me.GShowtype.ResumeLayout(False)
        Me.Gshowrg.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
