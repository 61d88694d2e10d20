Partial Public Class frmCampagneOmaggiRighe2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents LantaviaPulsantiera1 As LANTAVIAPulsantiera
    Friend WithEvents LantaviaTitolo1 As LANTAVIATitolo
    Friend WithEvents CM As System.Windows.Forms.ContextMenu
    Friend WithEvents MI1 As System.Windows.Forms.MenuItem
    Friend WithEvents MI2 As System.Windows.Forms.MenuItem
    Friend WithEvents MI3 As System.Windows.Forms.MenuItem
    Friend WithEvents MI4 As System.Windows.Forms.MenuItem
    Friend WithEvents cRagioneSociale1 As System.Windows.Forms.Label
    Friend WithEvents lRagioneSociale1 As System.Windows.Forms.Label
    Friend WithEvents cDesCampagnaOmaggio As System.Windows.Forms.Label
    Friend WithEvents dgCampagneOmaggiRighe As System.Windows.Forms.DataGrid

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cDesCampagnaOmaggio = New System.Windows.Forms.Label
        Me.cRagioneSociale1 = New System.Windows.Forms.Label
        Me.lRagioneSociale1 = New System.Windows.Forms.Label
        Me.dgCampagneOmaggiRighe = New System.Windows.Forms.DataGrid
        Me.CM = New System.Windows.Forms.ContextMenu
        Me.MI1 = New System.Windows.Forms.MenuItem
        Me.MI2 = New System.Windows.Forms.MenuItem
        Me.MI3 = New System.Windows.Forms.MenuItem
        Me.MI4 = New System.Windows.Forms.MenuItem
        Me.LantaviaPulsantiera1 = New LANTAVIAPulsantiera
        Me.LantaviaTitolo1 = New LANTAVIATitolo
        Me.SuspendLayout()
        '
        'cDesCampagnaOmaggio
        '
        Me.cDesCampagnaOmaggio.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cDesCampagnaOmaggio.ForeColor = System.Drawing.Color.Blue
        Me.cDesCampagnaOmaggio.Location = New System.Drawing.Point(8, 84)
        Me.cDesCampagnaOmaggio.Name = "cDesCampagnaOmaggio"
        Me.cDesCampagnaOmaggio.Size = New System.Drawing.Size(232, 16)
        '
        'cRagioneSociale1
        '
        Me.cRagioneSociale1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cRagioneSociale1.Location = New System.Drawing.Point(60, 68)
        Me.cRagioneSociale1.Name = "cRagioneSociale1"
        Me.cRagioneSociale1.Size = New System.Drawing.Size(180, 16)
        '
        'lRagioneSociale1
        '
        Me.lRagioneSociale1.Location = New System.Drawing.Point(2, 68)
        Me.lRagioneSociale1.Name = "lRagioneSociale1"
        Me.lRagioneSociale1.Size = New System.Drawing.Size(54, 18)
        Me.lRagioneSociale1.Text = "R.Soc."
        '
        'dgCampagneOmaggiRighe
        '
        Me.dgCampagneOmaggiRighe.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgCampagneOmaggiRighe.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.dgCampagneOmaggiRighe.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.dgCampagneOmaggiRighe.Location = New System.Drawing.Point(0, 103)
        Me.dgCampagneOmaggiRighe.Name = "dgCampagneOmaggiRighe"
        Me.dgCampagneOmaggiRighe.Size = New System.Drawing.Size(240, 217)
        Me.dgCampagneOmaggiRighe.TabIndex = 3
        '
        'CM
        '
        Me.CM.MenuItems.Add(Me.MI1)
        Me.CM.MenuItems.Add(Me.MI2)
        Me.CM.MenuItems.Add(Me.MI3)
        Me.CM.MenuItems.Add(Me.MI4)
        '
        'MI1
        '
        Me.MI1.Text = ""
        '
        'MI2
        '
        Me.MI2.Text = ""
        '
        'MI3
        '
        Me.MI3.Text = ""
        '
        'MI4
        '
        Me.MI4.Text = ""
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
        Me.LantaviaTitolo1.TabIndex = 31
        Me.LantaviaTitolo1.Titolo = "Campagna omaggio"
        '
        'frmCampagneOmaggiRighe2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.LantaviaPulsantiera1)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.cDesCampagnaOmaggio)
        Me.Controls.Add(Me.cRagioneSociale1)
        Me.Controls.Add(Me.lRagioneSociale1)
        Me.Controls.Add(Me.dgCampagneOmaggiRighe)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmCampagneOmaggiRighe2"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

End Class
