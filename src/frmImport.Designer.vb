<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImport
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents LantaviaTitolo1 As Dorvalin.LANTAVIATitolo
    Friend WithEvents lTabella As System.Windows.Forms.Label
    Friend WithEvents TI1 As System.Windows.Forms.Timer
    Friend WithEvents cTabella As System.Windows.Forms.Label
    Friend WithEvents PB As System.Windows.Forms.ProgressBar
    Friend WithEvents bTempo As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lTabella = New System.Windows.Forms.Label
        Me.TI1 = New System.Windows.Forms.Timer
        Me.cTabella = New System.Windows.Forms.Label
        Me.PB = New System.Windows.Forms.ProgressBar
        Me.bTempo = New System.Windows.Forms.Label
        Me.LantaviaTitolo1 = New Dorvalin.LANTAVIATitolo
        Me.SuspendLayout()
        '
        'lTabella
        '
        Me.lTabella.Location = New System.Drawing.Point(10, 61)
        Me.lTabella.Name = "lTabella"
        Me.lTabella.Size = New System.Drawing.Size(62, 14)
        Me.lTabella.Text = "Tabella"
        '
        'TI1
        '
        Me.TI1.Interval = 1000
        '
        'cTabella
        '
        Me.cTabella.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cTabella.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cTabella.Location = New System.Drawing.Point(10, 77)
        Me.cTabella.Name = "cTabella"
        Me.cTabella.Size = New System.Drawing.Size(224, 24)
        '
        'PB
        '
        Me.PB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PB.Location = New System.Drawing.Point(10, 118)
        Me.PB.Name = "PB"
        Me.PB.Size = New System.Drawing.Size(224, 26)
        '
        'bTempo
        '
        Me.bTempo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bTempo.Location = New System.Drawing.Point(10, 152)
        Me.bTempo.Name = "bTempo"
        Me.bTempo.Size = New System.Drawing.Size(224, 158)
        '
        'LantaviaTitolo1
        '
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.TabIndex = 5
        Me.LantaviaTitolo1.Titolo = "Importazione dati"
        '
        'frmImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.bTempo)
        Me.Controls.Add(Me.PB)
        Me.Controls.Add(Me.cTabella)
        Me.Controls.Add(Me.lTabella)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmImport"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
