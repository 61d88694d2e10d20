Partial Class frmDocumentiRighe

  Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

  Private components As System.ComponentModel.IContainer

  Friend WithEvents LantaviaPulsantiera1 As LANTAVIAPulsantiera
  Friend WithEvents LantaviaTitolo1 As LANTAVIATitolo
  Friend WithEvents cConsegnatario As System.Windows.Forms.ComboBox
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    MyBase.Dispose(disposing)
  End Sub
  Friend WithEvents lRagioneSociale1 As System.Windows.Forms.Label
  Friend WithEvents dgDocumentiRighe As System.Windows.Forms.DataGrid
  Friend WithEvents lTotaleDocumento As System.Windows.Forms.Label
  Friend WithEvents cRagioneSociale1 As System.Windows.Forms.Label
  Friend WithEvents cTipoDocumento As System.Windows.Forms.Label
  Friend WithEvents CM As System.Windows.Forms.ContextMenu
  Friend WithEvents MI1 As System.Windows.Forms.MenuItem
  Friend WithEvents MI2 As System.Windows.Forms.MenuItem
  Friend WithEvents MI3 As System.Windows.Forms.MenuItem
  Friend WithEvents MI4 As System.Windows.Forms.MenuItem
  Friend WithEvents MI5 As System.Windows.Forms.MenuItem
  Friend WithEvents MI6 As System.Windows.Forms.MenuItem
  Friend WithEvents MI7 As System.Windows.Forms.MenuItem
  Friend WithEvents MI8 As System.Windows.Forms.MenuItem
  Friend WithEvents lLotto As System.Windows.Forms.Label
  Friend WithEvents cLotto As System.Windows.Forms.Label
  Friend WithEvents lMsg As System.Windows.Forms.Label
  Friend WithEvents panelElabora As System.Windows.Forms.Panel
  Friend WithEvents lDataConsegna As System.Windows.Forms.Label
  Friend WithEvents cDataConsegna As System.Windows.Forms.TextBox
  Friend WithEvents lblGiornoConsegna As System.Windows.Forms.Label

  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.lRagioneSociale1 = New System.Windows.Forms.Label
    Me.lTotaleDocumento = New System.Windows.Forms.Label
    Me.dgDocumentiRighe = New System.Windows.Forms.DataGrid
    Me.cRagioneSociale1 = New System.Windows.Forms.Label
    Me.cTipoDocumento = New System.Windows.Forms.Label
    Me.cLotto = New System.Windows.Forms.Label
    Me.lLotto = New System.Windows.Forms.Label
    Me.CM = New System.Windows.Forms.ContextMenu
    Me.panelElabora = New System.Windows.Forms.Panel
    Me.lMsg = New System.Windows.Forms.Label
    Me.lDataConsegna = New System.Windows.Forms.Label
    Me.cDataConsegna = New System.Windows.Forms.TextBox
    Me.lblGiornoConsegna = New System.Windows.Forms.Label
    Me.LantaviaPulsantiera1 = New LANTAVIAPulsantiera
    Me.LantaviaTitolo1 = New LANTAVIATitolo
    Me.cConsegnatario = New System.Windows.Forms.ComboBox
    Me.panelElabora.SuspendLayout()
    Me.SuspendLayout()
    '
    'lRagioneSociale1
    '
    Me.lRagioneSociale1.Location = New System.Drawing.Point(2, 73)
    Me.lRagioneSociale1.Name = "lRagioneSociale1"
    Me.lRagioneSociale1.Size = New System.Drawing.Size(54, 16)
    Me.lRagioneSociale1.Text = "R.Soc."
    '
    'lTotaleDocumento
    '
    Me.lTotaleDocumento.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
          Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lTotaleDocumento.ForeColor = System.Drawing.Color.Maroon
    Me.lTotaleDocumento.Location = New System.Drawing.Point(2, 304)
    Me.lTotaleDocumento.Name = "lTotaleDocumento"
    Me.lTotaleDocumento.Size = New System.Drawing.Size(236, 14)
    Me.lTotaleDocumento.Text = "Totale Documento: € 1999.99"
    Me.lTotaleDocumento.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'dgDocumentiRighe
    '
    Me.dgDocumentiRighe.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
          Or System.Windows.Forms.AnchorStyles.Left) _
          Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.dgDocumentiRighe.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.dgDocumentiRighe.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
    Me.dgDocumentiRighe.Location = New System.Drawing.Point(0, 148)
    Me.dgDocumentiRighe.Name = "dgDocumentiRighe"
    Me.dgDocumentiRighe.Size = New System.Drawing.Size(240, 136)
    Me.dgDocumentiRighe.TabIndex = 9
    '
    'cRagioneSociale1
    '
    Me.cRagioneSociale1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
          Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cRagioneSociale1.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
    Me.cRagioneSociale1.Location = New System.Drawing.Point(60, 73)
    Me.cRagioneSociale1.Name = "cRagioneSociale1"
    Me.cRagioneSociale1.Size = New System.Drawing.Size(178, 30)
    '
    'cTipoDocumento
    '
    Me.cTipoDocumento.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
    Me.cTipoDocumento.ForeColor = System.Drawing.Color.Maroon
    Me.cTipoDocumento.Location = New System.Drawing.Point(5, 103)
    Me.cTipoDocumento.Name = "cTipoDocumento"
    Me.cTipoDocumento.Size = New System.Drawing.Size(234, 16)
    Me.cTipoDocumento.Text = "Descrizione DOCUMENTO"
    '
    'cLotto
    '
    Me.cLotto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
          Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cLotto.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
    Me.cLotto.ForeColor = System.Drawing.Color.Blue
    Me.cLotto.Location = New System.Drawing.Point(40, 286)
    Me.cLotto.Name = "cLotto"
    Me.cLotto.Size = New System.Drawing.Size(198, 14)
    '
    'lLotto
    '
    Me.lLotto.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.lLotto.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
    Me.lLotto.Location = New System.Drawing.Point(2, 286)
    Me.lLotto.Name = "lLotto"
    Me.lLotto.Size = New System.Drawing.Size(34, 14)
    Me.lLotto.Text = "Lotto"
    '
    'panelElabora
    '
    Me.panelElabora.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
          Or System.Windows.Forms.AnchorStyles.Left) _
          Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.panelElabora.BackColor = System.Drawing.Color.Ivory
    Me.panelElabora.Controls.Add(Me.cConsegnatario)
    Me.panelElabora.Controls.Add(Me.lMsg)
    Me.panelElabora.Location = New System.Drawing.Point(0, 0)
    Me.panelElabora.Name = "panelElabora"
    Me.panelElabora.Size = New System.Drawing.Size(240, 344)
    '
    'lMsg
    '
    Me.lMsg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
          Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.0!, System.Drawing.FontStyle.Bold)
    Me.lMsg.Location = New System.Drawing.Point(4, 102)
    Me.lMsg.Name = "lMsg"
    Me.lMsg.Size = New System.Drawing.Size(233, 28)
    Me.lMsg.Text = "Elaborazione in corso..."
    Me.lMsg.TextAlign = System.Drawing.ContentAlignment.TopCenter
    '
    'lDataConsegna
    '
    Me.lDataConsegna.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
    Me.lDataConsegna.Location = New System.Drawing.Point(3, 123)
    Me.lDataConsegna.Name = "lDataConsegna"
    Me.lDataConsegna.Size = New System.Drawing.Size(46, 16)
    Me.lDataConsegna.Text = "Data C."
    Me.lDataConsegna.Visible = False
    '
    'cDataConsegna
    '
    Me.cDataConsegna.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
    Me.cDataConsegna.Location = New System.Drawing.Point(53, 122)
    Me.cDataConsegna.MaxLength = 10
    Me.cDataConsegna.Name = "cDataConsegna"
    Me.cDataConsegna.Size = New System.Drawing.Size(81, 21)
    Me.cDataConsegna.TabIndex = 2
    Me.cDataConsegna.Visible = False
    '
    'lblGiornoConsegna
    '
    Me.lblGiornoConsegna.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
    Me.lblGiornoConsegna.Location = New System.Drawing.Point(167, 103)
    Me.lblGiornoConsegna.Name = "lblGiornoConsegna"
    Me.lblGiornoConsegna.Size = New System.Drawing.Size(72, 16)
    Me.lblGiornoConsegna.TextAlign = System.Drawing.ContentAlignment.TopCenter
    Me.lblGiornoConsegna.Visible = False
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
    Me.LantaviaTitolo1.TabIndex = 1
    Me.LantaviaTitolo1.Titolo = "Righe documento"
    '
    'cConsegnatario
    '
    Me.cConsegnatario.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
          Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cConsegnatario.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
    Me.cConsegnatario.Location = New System.Drawing.Point(139, 122)
    Me.cConsegnatario.Name = "cConsegnatario"
    Me.cConsegnatario.Size = New System.Drawing.Size(95, 20)
    Me.cConsegnatario.TabIndex = 12
    '
    'frmDocumentiRighe
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.BackColor = System.Drawing.Color.Ivory
    Me.ClientSize = New System.Drawing.Size(240, 320)
    Me.ControlBox = False
    Me.Controls.Add(Me.LantaviaPulsantiera1)
    Me.Controls.Add(Me.LantaviaTitolo1)
    Me.Controls.Add(Me.lblGiornoConsegna)
    Me.Controls.Add(Me.lDataConsegna)
    Me.Controls.Add(Me.cDataConsegna)
    Me.Controls.Add(Me.cTipoDocumento)
    Me.Controls.Add(Me.lLotto)
    Me.Controls.Add(Me.cLotto)
    Me.Controls.Add(Me.cRagioneSociale1)
    Me.Controls.Add(Me.lTotaleDocumento)
    Me.Controls.Add(Me.lRagioneSociale1)
    Me.Controls.Add(Me.dgDocumentiRighe)
    Me.Controls.Add(Me.panelElabora)
    Me.Controls.Add(Me.cConsegnatario)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
    Me.KeyPreview = True
    Me.Location = New System.Drawing.Point(0, 0)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmDocumentiRighe"
    Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
    Me.panelElabora.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

#End Region

End Class
