Partial Class frmCausaliMancataVisita
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents LantaviaPulsantiera1 As Dorvalin.LANTAVIAPulsantiera
    Friend WithEvents LantaviaTitolo1 As Dorvalin.LANTAVIATitolo

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents dgCausaliMancataVisita As System.Windows.Forms.DataGrid
    Friend WithEvents lRagioneSociale1 As System.Windows.Forms.Label
    Friend WithEvents lCodice As System.Windows.Forms.Label
    Friend WithEvents lCodiceVal As System.Windows.Forms.Label
    Friend WithEvents lRagioneSociale1Val As System.Windows.Forms.Label
    Friend WithEvents CM As System.Windows.Forms.ContextMenu
    Friend WithEvents MI1 As System.Windows.Forms.MenuItem
    Friend WithEvents MI2 As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lRagioneSociale1 = New System.Windows.Forms.Label
        Me.lCodice = New System.Windows.Forms.Label
        Me.dgCausaliMancataVisita = New System.Windows.Forms.DataGrid
        Me.lCodiceVal = New System.Windows.Forms.Label
        Me.lRagioneSociale1Val = New System.Windows.Forms.Label
        Me.CM = New System.Windows.Forms.ContextMenu
        Me.MI1 = New System.Windows.Forms.MenuItem
        Me.MI2 = New System.Windows.Forms.MenuItem
        Me.LantaviaPulsantiera1 = New Dorvalin.LANTAVIAPulsantiera
        Me.LantaviaTitolo1 = New Dorvalin.LANTAVIATitolo
        Me.SuspendLayout()
        'lRagioneSociale1
        Me.lRagioneSociale1.Location = New System.Drawing.Point(2, 94)
        Me.lRagioneSociale1.Name = "lRagioneSociale1"
        Me.lRagioneSociale1.Size = New System.Drawing.Size(62, 16)
        Me.lRagioneSociale1.Text = "R.Sociale"
        'lCodice
        Me.lCodice.Location = New System.Drawing.Point(2, 72)
        Me.lCodice.Name = "lCodice"
        Me.lCodice.Size = New System.Drawing.Size(54, 16)
        Me.lCodice.Text = "Codice"
        'dgCausaliMancataVisita
        Me.dgCausaliMancataVisita.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgCausaliMancataVisita.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.dgCausaliMancataVisita.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.dgCausaliMancataVisita.HeaderBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.dgCausaliMancataVisita.Location = New System.Drawing.Point(0, 128)
        Me.dgCausaliMancataVisita.Name = "dgCausaliMancataVisita"
        Me.dgCausaliMancataVisita.Size = New System.Drawing.Size(240, 194)
        Me.dgCausaliMancataVisita.TabIndex = 2
        'lCodiceVal
        Me.lCodiceVal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lCodiceVal.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lCodiceVal.Location = New System.Drawing.Point(60, 72)
        Me.lCodiceVal.Name = "lCodiceVal"
        Me.lCodiceVal.Size = New System.Drawing.Size(178, 17)
        'lRagioneSociale1Val
        Me.lRagioneSociale1Val.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lRagioneSociale1Val.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lRagioneSociale1Val.Location = New System.Drawing.Point(60, 94)
        Me.lRagioneSociale1Val.Name = "lRagioneSociale1Val"
        Me.lRagioneSociale1Val.Size = New System.Drawing.Size(178, 32)
        'CM
        Me.CM.MenuItems.Add(Me.MI1)
        Me.CM.MenuItems.Add(Me.MI2)
        'MI1
        Me.MI1.Text = "Seleziona Causale"
        'MI2
        Me.MI2.Text = "Esci"
        'LantaviaPulsantiera1
        Me.LantaviaPulsantiera1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaPulsantiera1.Location = New System.Drawing.Point(0, 20)
        Me.LantaviaPulsantiera1.Name = "LantaviaPulsantiera1"
        Me.LantaviaPulsantiera1.Size = New System.Drawing.Size(240, 48)
        Me.LantaviaPulsantiera1.TabIndex = 24
        'LantaviaTitolo1
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.TabIndex = 30
        Me.LantaviaTitolo1.Titolo = "Causali mancata visita"
        'frmCausaliMancataVisita
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.LantaviaPulsantiera1)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.lRagioneSociale1Val)
        Me.Controls.Add(Me.lCodiceVal)
        Me.Controls.Add(Me.dgCausaliMancataVisita)
        Me.Controls.Add(Me.lRagioneSociale1)
        Me.Controls.Add(Me.lCodice)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmCausaliMancataVisita"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
End Class
