Partial Public Class frmConfermaDocumento
    Inherits System.Windows.Forms.Form

#Region " Codice generato da Progettazione Windows Form "

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)

    End Sub

    'Richiesto da Progettazione Windows Form
    Friend WithEvents lbRiepRighe As System.Windows.Forms.Label
    Friend WithEvents lEuro As System.Windows.Forms.Label
    Friend WithEvents cImporto As System.Windows.Forms.TextBox
    Friend WithEvents cbIncasso As System.Windows.Forms.CheckBox
    Friend WithEvents LantaviaTastierino1 As LANTAVIATastierino
    Friend WithEvents LantaviaTitolo1 As LANTAVIATitolo
    Friend WithEvents cbTicket As System.Windows.Forms.CheckBox
    Friend WithEvents lEuroTicket As System.Windows.Forms.Label
    Friend WithEvents cImportoTicket As System.Windows.Forms.TextBox

    Friend WithEvents cmdAnnulla As System.Windows.Forms.Button
    Friend WithEvents cmdRielabora As System.Windows.Forms.Button
    Friend WithEvents cmdConferma As System.Windows.Forms.Button
    Friend WithEvents CM As System.Windows.Forms.ContextMenu
    Friend WithEvents MI1 As System.Windows.Forms.MenuItem
    Friend WithEvents MI2 As System.Windows.Forms.MenuItem
    Friend WithEvents MI3 As System.Windows.Forms.MenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lTipoDoc As System.Windows.Forms.Label
    Friend WithEvents lNumDoc As System.Windows.Forms.Label
    Friend WithEvents lData As System.Windows.Forms.Label
    Friend WithEvents lRagioneSociale1 As System.Windows.Forms.Label
    Friend WithEvents lTotDocumento As System.Windows.Forms.Label
    Friend WithEvents lIncassato As System.Windows.Forms.Label
    Friend WithEvents lFixTot As System.Windows.Forms.Label
    Friend WithEvents lFixInc As System.Windows.Forms.Label
    Friend WithEvents lFixPag As System.Windows.Forms.Label
    Friend WithEvents lTipoPag As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdConferma = New System.Windows.Forms.Button
        Me.lRagioneSociale1 = New System.Windows.Forms.Label
        Me.cmdAnnulla = New System.Windows.Forms.Button
        Me.lTipoDoc = New System.Windows.Forms.Label
        Me.lNumDoc = New System.Windows.Forms.Label
        Me.lTotDocumento = New System.Windows.Forms.Label
        Me.lIncassato = New System.Windows.Forms.Label
        Me.cmdRielabora = New System.Windows.Forms.Button
        Me.CM = New System.Windows.Forms.ContextMenu
        Me.MI1 = New System.Windows.Forms.MenuItem
        Me.MI2 = New System.Windows.Forms.MenuItem
        Me.MI3 = New System.Windows.Forms.MenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.lData = New System.Windows.Forms.Label
        Me.lFixTot = New System.Windows.Forms.Label
        Me.lFixInc = New System.Windows.Forms.Label
        Me.lFixPag = New System.Windows.Forms.Label
        Me.lTipoPag = New System.Windows.Forms.Label
        Me.lbRiepRighe = New System.Windows.Forms.Label
        Me.lEuro = New System.Windows.Forms.Label
        Me.cImporto = New System.Windows.Forms.TextBox
        Me.cbIncasso = New System.Windows.Forms.CheckBox
        Me.LantaviaTastierino1 = New LANTAVIATastierino
        Me.LantaviaTitolo1 = New LANTAVIATitolo
        Me.cbTicket = New System.Windows.Forms.CheckBox
        Me.lEuroTicket = New System.Windows.Forms.Label
        Me.cImportoTicket = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'cmdConferma
        '
        Me.cmdConferma.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdConferma.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.cmdConferma.Location = New System.Drawing.Point(131, 216)
        Me.cmdConferma.Name = "cmdConferma"
        Me.cmdConferma.Size = New System.Drawing.Size(106, 28)
        Me.cmdConferma.TabIndex = 0
        Me.cmdConferma.Text = "1-Conferma"
        '
        'lRagioneSociale1
        '
        Me.lRagioneSociale1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lRagioneSociale1.Location = New System.Drawing.Point(60, 39)
        Me.lRagioneSociale1.Name = "lRagioneSociale1"
        Me.lRagioneSociale1.Size = New System.Drawing.Size(178, 16)
        '
        'cmdAnnulla
        '
        Me.cmdAnnulla.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAnnulla.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.cmdAnnulla.Location = New System.Drawing.Point(131, 251)
        Me.cmdAnnulla.Name = "cmdAnnulla"
        Me.cmdAnnulla.Size = New System.Drawing.Size(106, 28)
        Me.cmdAnnulla.TabIndex = 1
        Me.cmdAnnulla.Text = "2-Annulla"
        '
        'lTipoDoc
        '
        Me.lTipoDoc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lTipoDoc.Location = New System.Drawing.Point(0, 23)
        Me.lTipoDoc.Name = "lTipoDoc"
        Me.lTipoDoc.Size = New System.Drawing.Size(110, 16)
        '
        'lNumDoc
        '
        Me.lNumDoc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lNumDoc.Location = New System.Drawing.Point(116, 23)
        Me.lNumDoc.Name = "lNumDoc"
        Me.lNumDoc.Size = New System.Drawing.Size(56, 16)
        '
        'lTotDocumento
        '
        Me.lTotDocumento.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.lTotDocumento.ForeColor = System.Drawing.Color.Black
        Me.lTotDocumento.Location = New System.Drawing.Point(116, 79)
        Me.lTotDocumento.Name = "lTotDocumento"
        Me.lTotDocumento.Size = New System.Drawing.Size(91, 20)
        Me.lTotDocumento.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lIncassato
        '
        Me.lIncassato.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.lIncassato.ForeColor = System.Drawing.Color.Black
        Me.lIncassato.Location = New System.Drawing.Point(116, 102)
        Me.lIncassato.Name = "lIncassato"
        Me.lIncassato.Size = New System.Drawing.Size(92, 20)
        Me.lIncassato.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmdRielabora
        '
        Me.cmdRielabora.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRielabora.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.cmdRielabora.Location = New System.Drawing.Point(130, 286)
        Me.cmdRielabora.Name = "cmdRielabora"
        Me.cmdRielabora.Size = New System.Drawing.Size(106, 28)
        Me.cmdRielabora.TabIndex = 2
        Me.cmdRielabora.Text = "3-Rielabora"
        '
        'CM
        '
        Me.CM.MenuItems.Add(Me.MI1)
        Me.CM.MenuItems.Add(Me.MI2)
        Me.CM.MenuItems.Add(Me.MI3)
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
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(2, 39)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 16)
        Me.Label1.Text = "Cliente"
        '
        'lData
        '
        Me.lData.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lData.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold)
        Me.lData.Location = New System.Drawing.Point(174, 23)
        Me.lData.Name = "lData"
        Me.lData.Size = New System.Drawing.Size(65, 16)
        Me.lData.Text = "23/12/2006"
        Me.lData.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lFixTot
        '
        Me.lFixTot.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me.lFixTot.ForeColor = System.Drawing.Color.Black
        Me.lFixTot.Location = New System.Drawing.Point(0, 79)
        Me.lFixTot.Name = "lFixTot"
        Me.lFixTot.Size = New System.Drawing.Size(115, 16)
        Me.lFixTot.Text = "Tot. Documento:  "
        '
        'lFixInc
        '
        Me.lFixInc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold)
        Me.lFixInc.ForeColor = System.Drawing.Color.Black
        Me.lFixInc.Location = New System.Drawing.Point(1, 102)
        Me.lFixInc.Name = "lFixInc"
        Me.lFixInc.Size = New System.Drawing.Size(114, 16)
        Me.lFixInc.Text = "Sosp. Incassati:"
        '
        'lFixPag
        '
        Me.lFixPag.Location = New System.Drawing.Point(1, 59)
        Me.lFixPag.Name = "lFixPag"
        Me.lFixPag.Size = New System.Drawing.Size(76, 16)
        Me.lFixPag.Text = "Pagamento"
        '
        'lTipoPag
        '
        Me.lTipoPag.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lTipoPag.Location = New System.Drawing.Point(77, 59)
        Me.lTipoPag.Name = "lTipoPag"
        Me.lTipoPag.Size = New System.Drawing.Size(141, 16)
        Me.lTipoPag.Text = "Tipo PAGAMENTO"
        '
        'lbRiepRighe
        '
        Me.lbRiepRighe.Location = New System.Drawing.Point(4, 173)
        Me.lbRiepRighe.Name = "lbRiepRighe"
        Me.lbRiepRighe.Size = New System.Drawing.Size(100, 61)
        Me.lbRiepRighe.Text = "Righe documenti"
        '
        'lEuro
        '
        Me.lEuro.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lEuro.Location = New System.Drawing.Point(109, 124)
        Me.lEuro.Name = "lEuro"
        Me.lEuro.Size = New System.Drawing.Size(21, 22)
        Me.lEuro.Text = "€"
        '
        'cImporto
        '
        Me.cImporto.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.cImporto.Location = New System.Drawing.Point(130, 122)
        Me.cImporto.MaxLength = 8
        Me.cImporto.Name = "cImporto"
        Me.cImporto.Size = New System.Drawing.Size(79, 24)
        Me.cImporto.TabIndex = 16
        Me.cImporto.Text = "0,00"
        '
        'cbIncasso
        '
        Me.cbIncasso.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.cbIncasso.Location = New System.Drawing.Point(3, 124)
        Me.cbIncasso.Name = "cbIncasso"
        Me.cbIncasso.Size = New System.Drawing.Size(107, 20)
        Me.cbIncasso.TabIndex = 19
        Me.cbIncasso.Text = "INCASSO"
        '
        'LantaviaTastierino1
        '
        Me.LantaviaTastierino1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular)
        Me.LantaviaTastierino1.Location = New System.Drawing.Point(3, 175)
        Me.LantaviaTastierino1.Name = "LantaviaTastierino1"
        Me.LantaviaTastierino1.Size = New System.Drawing.Size(150, 150)
        Me.LantaviaTastierino1.TabIndex = 40
        Me.LantaviaTastierino1.Visible = False
        '
        'LantaviaTitolo1
        '
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular)
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.TabIndex = 55
        Me.LantaviaTitolo1.Titolo = "Riepilogo documento"
        '
        'cbTicket
        '
        Me.cbTicket.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.cbTicket.Location = New System.Drawing.Point(3, 149)
        Me.cbTicket.Name = "cbTicket"
        Me.cbTicket.Size = New System.Drawing.Size(107, 20)
        Me.cbTicket.TabIndex = 69
        Me.cbTicket.Text = "TICKET"
        '
        'lEuroTicket
        '
        Me.lEuroTicket.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lEuroTicket.Location = New System.Drawing.Point(108, 148)
        Me.lEuroTicket.Name = "lEuroTicket"
        Me.lEuroTicket.Size = New System.Drawing.Size(21, 22)
        Me.lEuroTicket.Text = "€"
        '
        'cImportoTicket
        '
        Me.cImportoTicket.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.cImportoTicket.Location = New System.Drawing.Point(130, 148)
        Me.cImportoTicket.MaxLength = 8
        Me.cImportoTicket.Name = "cImportoTicket"
        Me.cImportoTicket.Size = New System.Drawing.Size(79, 24)
        Me.cImportoTicket.TabIndex = 72
        Me.cImportoTicket.Text = "0,00"
        '
        'frmConfermaDocumento
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.cImportoTicket)
        Me.Controls.Add(Me.lEuroTicket)
        Me.Controls.Add(Me.cbTicket)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.LantaviaTastierino1)
        Me.Controls.Add(Me.cbIncasso)
        Me.Controls.Add(Me.lEuro)
        Me.Controls.Add(Me.cImporto)
        Me.Controls.Add(Me.lbRiepRighe)
        Me.Controls.Add(Me.lTipoPag)
        Me.Controls.Add(Me.lFixPag)
        Me.Controls.Add(Me.lFixInc)
        Me.Controls.Add(Me.lFixTot)
        Me.Controls.Add(Me.lData)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdRielabora)
        Me.Controls.Add(Me.lIncassato)
        Me.Controls.Add(Me.lTotDocumento)
        Me.Controls.Add(Me.lNumDoc)
        Me.Controls.Add(Me.lTipoDoc)
        Me.Controls.Add(Me.cmdAnnulla)
        Me.Controls.Add(Me.lRagioneSociale1)
        Me.Controls.Add(Me.cmdConferma)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfermaDocumento"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
