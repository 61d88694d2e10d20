<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCreateDatabase
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lTabella As System.Windows.Forms.Label
    Friend WithEvents TI1 As System.Windows.Forms.Timer
    Friend WithEvents LantaviaTitolo1 As Dorvalin.LANTAVIATitolo
    Friend WithEvents lbMessaggio As System.Windows.Forms.Label
    Friend WithEvents cTabella As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lTabella = New System.Windows.Forms.Label()
        Me.TI1 = New System.Windows.Forms.Timer()
        Me.cTabella = New System.Windows.Forms.Label()
        Me.LantaviaTitolo1 = New Dorvalin.LANTAVIATitolo()
        Me.lbMessaggio = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lTabella
        '
        Me.lTabella.Location = New System.Drawing.Point(10, 67)
        Me.lTabella.Name = "lTabella"
        Me.lTabella.Size = New System.Drawing.Size(72, 18)
        Me.lTabella.Text = "Tabella"
        '
        'TI1
        '
        Me.TI1.Interval = 200
        '
        'cTabella
        '
        Me.cTabella.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cTabella.Location = New System.Drawing.Point(86, 66)
        Me.cTabella.Name = "cTabella"
        Me.cTabella.Size = New System.Drawing.Size(146, 20)
        '
        'LantaviaTitolo1
        '
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.TabIndex = 4
        Me.LantaviaTitolo1.Titolo = "Creazione database"
        '
        'lbMessaggio
        '
        Me.lbMessaggio.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbMessaggio.Location = New System.Drawing.Point(3, 254)
        Me.lbMessaggio.Name = "lbMessaggio"
        Me.lbMessaggio.Size = New System.Drawing.Size(234, 20)
        Me.lbMessaggio.Text = "Label2"
        Me.lbMessaggio.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmCreateDatabase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.lbMessaggio)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.cTabella)
        Me.Controls.Add(Me.lTabella)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmCreateDatabase"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
End Class
