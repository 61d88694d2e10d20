<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCampagneOmaggiRighe
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents LantaviaPulsantiera1 As LANTAVIAPulsantiera

    Friend WithEvents LantaviaTitolo1 As LANTAVIATitolo

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents CM As System.Windows.Forms.ContextMenu
    Friend WithEvents MI1 As System.Windows.Forms.MenuItem
    Friend WithEvents MI2 As System.Windows.Forms.MenuItem
    Friend WithEvents lDescrizione As System.Windows.Forms.Label
    Friend WithEvents dgCampagneOmaggiRighe As System.Windows.Forms.DataGrid
    Friend WithEvents cDesCampagna As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.dgCampagneOmaggiRighe = New System.Windows.Forms.DataGrid
        Me.CM = New System.Windows.Forms.ContextMenu
        Me.MI1 = New System.Windows.Forms.MenuItem
        Me.MI2 = New System.Windows.Forms.MenuItem
        Me.cDesCampagna = New System.Windows.Forms.Label
        Me.lDescrizione = New System.Windows.Forms.Label
        Me.LantaviaPulsantiera1 = New LANTAVIAPulsantiera
        Me.LantaviaTitolo1 = New LANTAVIATitolo
        Me.SuspendLayout()
        '
        'dgCampagneOmaggiRighe
        '
        Me.dgCampagneOmaggiRighe.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgCampagneOmaggiRighe.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.dgCampagneOmaggiRighe.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.dgCampagneOmaggiRighe.Location = New System.Drawing.Point(0, 93)
        Me.dgCampagneOmaggiRighe.Name = "dgCampagneOmaggiRighe"
        Me.dgCampagneOmaggiRighe.Size = New System.Drawing.Size(240, 219)
        Me.dgCampagneOmaggiRighe.TabIndex = 2
        '
        'CM
        '
        Me.CM.MenuItems.Add(Me.MI1)
        Me.CM.MenuItems.Add(Me.MI2)
        '
        'MI1
        '
        Me.MI1.Text = ""
        '
        'MI2
        '
        Me.MI2.Text = ""
        '
        'cDesCampagna
        '
        Me.cDesCampagna.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cDesCampagna.Location = New System.Drawing.Point(64, 72)
        Me.cDesCampagna.Name = "cDesCampagna"
        Me.cDesCampagna.Size = New System.Drawing.Size(171, 18)
        '
        'lDescrizione
        '
        Me.lDescrizione.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular)
        Me.lDescrizione.Location = New System.Drawing.Point(0, 72)
        Me.lDescrizione.Name = "lDescrizione"
        Me.lDescrizione.Size = New System.Drawing.Size(56, 18)
        Me.lDescrizione.Text = "Campagna"
        '
        'LantaviaPulsantiera1
        '
        Me.LantaviaPulsantiera1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaPulsantiera1.Location = New System.Drawing.Point(0, 20)
        Me.LantaviaPulsantiera1.Name = "LantaviaPulsantiera1"
        Me.LantaviaPulsantiera1.Size = New System.Drawing.Size(240, 48)
        Me.LantaviaPulsantiera1.TabIndex = 26
        '
        'LantaviaTitolo1
        '
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.TabIndex = 30
        Me.LantaviaTitolo1.Titolo = "Articoli campagna"
        '
        'frmCampagneOmaggiRighe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.LantaviaPulsantiera1)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.cDesCampagna)
        Me.Controls.Add(Me.lDescrizione)
        Me.Controls.Add(Me.dgCampagneOmaggiRighe)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmCampagneOmaggiRighe"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
