Partial Class frmMovMerce
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents LantaviaPulsantiera1 As Dorvalin.LANTAVIAPulsantiera
    Friend WithEvents LantaviaTitolo1 As Dorvalin.LANTAVIATitolo
    Friend WithEvents dgCMM As System.Windows.Forms.DataGrid
    Friend WithEvents CM As System.Windows.Forms.ContextMenu
    Friend WithEvents panelAgenti As System.Windows.Forms.Panel
    Friend WithEvents dgAgenti As System.Windows.Forms.DataGrid
    Friend WithEvents MI1 As System.Windows.Forms.MenuItem
    Friend WithEvents MI2 As System.Windows.Forms.MenuItem
    Friend WithEvents MI3 As System.Windows.Forms.MenuItem
    Friend WithEvents lDesCausaleMM As System.Windows.Forms.Label
    Friend WithEvents panelDocMM As System.Windows.Forms.Panel
    Friend WithEvents dgDocMM As System.Windows.Forms.DataGrid
    Friend WithEvents lblAgenteScambio As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dgCMM = New System.Windows.Forms.DataGrid
        Me.CM = New System.Windows.Forms.ContextMenu
        Me.MI1 = New System.Windows.Forms.MenuItem
        Me.MI2 = New System.Windows.Forms.MenuItem
        Me.MI3 = New System.Windows.Forms.MenuItem
        Me.panelAgenti = New System.Windows.Forms.Panel
        Me.lDesCausaleMM = New System.Windows.Forms.Label
        Me.dgAgenti = New System.Windows.Forms.DataGrid
        Me.panelDocMM = New System.Windows.Forms.Panel
        Me.lblAgenteScambio = New System.Windows.Forms.Label
        Me.dgDocMM = New System.Windows.Forms.DataGrid
        Me.LantaviaPulsantiera1 = New Dorvalin.LANTAVIAPulsantiera
        Me.LantaviaTitolo1 = New Dorvalin.LANTAVIATitolo
        Me.panelAgenti.SuspendLayout()
        Me.panelDocMM.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgCMM
        '
        Me.dgCMM.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgCMM.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.dgCMM.HeaderBackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.dgCMM.Location = New System.Drawing.Point(0, 74)
        Me.dgCMM.Name = "dgCMM"
        Me.dgCMM.Size = New System.Drawing.Size(240, 220)
        Me.dgCMM.TabIndex = 0
        '
        'CM
        '
        Me.CM.MenuItems.Add(Me.MI1)
        Me.CM.MenuItems.Add(Me.MI2)
        Me.CM.MenuItems.Add(Me.MI3)
        '
        'MI1
        '
        Me.MI1.Text = "Nuovo Movimento"
        '
        'MI2
        '
        Me.MI2.Text = "Stampa"
        '
        'MI3
        '
        Me.MI3.Text = "Esci"
        '
        'panelAgenti
        '
        Me.panelAgenti.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.panelAgenti.BackColor = System.Drawing.Color.Ivory
        Me.panelAgenti.Controls.Add(Me.lDesCausaleMM)
        Me.panelAgenti.Controls.Add(Me.dgAgenti)
        Me.panelAgenti.Location = New System.Drawing.Point(0, 74)
        Me.panelAgenti.Name = "panelAgenti"
        Me.panelAgenti.Size = New System.Drawing.Size(240, 238)
        '
        'lDesCausaleMM
        '
        Me.lDesCausaleMM.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lDesCausaleMM.BackColor = System.Drawing.Color.Ivory
        Me.lDesCausaleMM.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lDesCausaleMM.Location = New System.Drawing.Point(0, 222)
        Me.lDesCausaleMM.Name = "lDesCausaleMM"
        Me.lDesCausaleMM.Size = New System.Drawing.Size(240, 16)
        Me.lDesCausaleMM.Text = "Descrizione Causale MM"
        Me.lDesCausaleMM.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'dgAgenti
        '
        Me.dgAgenti.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgAgenti.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.dgAgenti.HeaderBackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.dgAgenti.Location = New System.Drawing.Point(0, 0)
        Me.dgAgenti.Name = "dgAgenti"
        Me.dgAgenti.Size = New System.Drawing.Size(240, 220)
        Me.dgAgenti.TabIndex = 1
        '
        'panelDocMM
        '
        Me.panelDocMM.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.panelDocMM.BackColor = System.Drawing.Color.Ivory
        Me.panelDocMM.Controls.Add(Me.lblAgenteScambio)
        Me.panelDocMM.Controls.Add(Me.dgDocMM)
        Me.panelDocMM.Location = New System.Drawing.Point(0, 69)
        Me.panelDocMM.Name = "panelDocMM"
        Me.panelDocMM.Size = New System.Drawing.Size(240, 246)
        '
        'lblAgenteScambio
        '
        Me.lblAgenteScambio.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblAgenteScambio.BackColor = System.Drawing.Color.Ivory
        Me.lblAgenteScambio.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblAgenteScambio.Location = New System.Drawing.Point(0, 222)
        Me.lblAgenteScambio.Name = "lblAgenteScambio"
        Me.lblAgenteScambio.Size = New System.Drawing.Size(240, 24)
        Me.lblAgenteScambio.Text = "Descrizione Agente Scambio"
        '
        'dgDocMM
        '
        Me.dgDocMM.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgDocMM.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.dgDocMM.Location = New System.Drawing.Point(3, 3)
        Me.dgDocMM.Name = "dgDocMM"
        Me.dgDocMM.Size = New System.Drawing.Size(234, 216)
        Me.dgDocMM.TabIndex = 1
        '
        'LantaviaPulsantiera1
        '
        Me.LantaviaPulsantiera1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaPulsantiera1.Location = New System.Drawing.Point(0, 20)
        Me.LantaviaPulsantiera1.Name = "LantaviaPulsantiera1"
        Me.LantaviaPulsantiera1.Size = New System.Drawing.Size(240, 48)
        Me.LantaviaPulsantiera1.TabIndex = 24
        '
        'LantaviaTitolo1
        '
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.TabIndex = 2
        Me.LantaviaTitolo1.Titolo = "Causale movimento merce"
        '
        'frmMovMerce
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.panelAgenti)
        Me.Controls.Add(Me.LantaviaPulsantiera1)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.dgCMM)
        Me.Controls.Add(Me.panelDocMM)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmMovMerce"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.panelAgenti.ResumeLayout(False)
        Me.panelDocMM.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
