Partial Class frmCampagneOmaggiTeste
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents LantaviaPulsantiera1 As Dorvalin.LANTAVIAPulsantiera
    Friend WithEvents LantaviaTitolo1 As Dorvalin.LANTAVIATitolo

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cRagCliente = New System.Windows.Forms.Label()
        Me.dgCampagneOmaggiTeste = New System.Windows.Forms.DataGrid()
        Me.lRagioneSociale1 = New System.Windows.Forms.Label()
        Me.CM = New System.Windows.Forms.ContextMenu()
        Me.MI1 = New System.Windows.Forms.MenuItem()
        Me.MI2 = New System.Windows.Forms.MenuItem()
        Me.LantaviaPulsantiera1 = New Dorvalin.LANTAVIAPulsantiera()
        Me.LantaviaTitolo1 = New Dorvalin.LANTAVIATitolo()
        Me.SuspendLayout()
        '
        'cRagCliente
        '
        Me.cRagCliente.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cRagCliente.Location = New System.Drawing.Point(63, 71)
        Me.cRagCliente.Name = "cRagCliente"
        Me.cRagCliente.Size = New System.Drawing.Size(177, 26)
        '
        'dgCampagneOmaggiTeste
        '
        Me.dgCampagneOmaggiTeste.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgCampagneOmaggiTeste.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.dgCampagneOmaggiTeste.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.dgCampagneOmaggiTeste.Location = New System.Drawing.Point(0, 100)
        Me.dgCampagneOmaggiTeste.Name = "dgCampagneOmaggiTeste"
        Me.dgCampagneOmaggiTeste.Size = New System.Drawing.Size(240, 216)
        Me.dgCampagneOmaggiTeste.TabIndex = 1
        '
        'lRagioneSociale1
        '
        Me.lRagioneSociale1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular)
        Me.lRagioneSociale1.Location = New System.Drawing.Point(1, 73)
        Me.lRagioneSociale1.Name = "lRagioneSociale1"
        Me.lRagioneSociale1.Size = New System.Drawing.Size(63, 18)
        Me.lRagioneSociale1.Text = "R.Sociale"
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
        Me.LantaviaTitolo1.Titolo = "Campagne omaggi"
        '
        'frmCampagneOmaggiTeste
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.LantaviaPulsantiera1)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.cRagCliente)
        Me.Controls.Add(Me.dgCampagneOmaggiTeste)
        Me.Controls.Add(Me.lRagioneSociale1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmCampagneOmaggiTeste"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgCampagneOmaggiTeste As System.Windows.Forms.DataGrid
    Friend WithEvents lRagioneSociale1 As System.Windows.Forms.Label
    Friend WithEvents CM As System.Windows.Forms.ContextMenu
    Friend WithEvents MI1 As System.Windows.Forms.MenuItem
    Friend WithEvents MI2 As System.Windows.Forms.MenuItem
    Friend WithEvents cRagCliente As System.Windows.Forms.Label
End Class
