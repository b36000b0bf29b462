<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Glossary
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GLBr As AxSHDocVw.AxWebBrowser

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Glossary))
        Me.GLBr = New AxSHDocVw.AxWebBrowser()
        CType(Me.GLBr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GLBr
        '
        Me.GLBr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GLBr.Enabled = True
        Me.GLBr.Location = New System.Drawing.Point(0, 0)
        Me.GLBr.OcxState = CType(resources.GetObject("GLBr.OcxState"), System.Windows.Forms.AxHost.State)
        Me.GLBr.Size = New System.Drawing.Size(400, 360)
        Me.GLBr.TabIndex = 0
        '
        'Glossary
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(400, 358)
        Me.Controls.Add(Me.GLBr)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Glossary"
        Me.Text = "Glossary"
        CType(Me.GLBr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
