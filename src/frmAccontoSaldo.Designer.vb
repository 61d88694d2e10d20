<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAccontoSaldo
#Region " Windows Form Designer generated code "

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form.
    Private components As System.ComponentModel.IContainer
    Friend WithEvents LantaviaTastierino1 As LANTAVIATastierino
    Friend WithEvents LantaviaTitolo1 As LANTAVIATitolo
    Friend WithEvents cImportoTicket As System.Windows.Forms.TextBox
    Friend WithEvents lEuroTicket As System.Windows.Forms.Label
    Friend WithEvents cbTicket As System.Windows.Forms.CheckBox
    Friend WithEvents cbIncasso As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdConferma As System.Windows.Forms.Button
    Friend WithEvents cTotSospeso As System.Windows.Forms.Label
    Friend WithEvents lTotSospeso As System.Windows.Forms.Label
    Friend WithEvents cRagioneSociale1 As System.Windows.Forms.Label
    Friend WithEvents lRagioneSociale1 As System.Windows.Forms.Label
    Friend WithEvents lImpMinimo As System.Windows.Forms.Label
    Friend WithEvents cImpMinimo As System.Windows.Forms.Label
    Friend WithEvents cRifSospeso As System.Windows.Forms.Label
    Friend WithEvents lRifSospeso As System.Windows.Forms.Label
    Friend WithEvents lTipoIncasso As System.Windows.Forms.Label
    Friend WithEvents pnlTipoIncasso As System.Windows.Forms.Panel
    Friend WithEvents rbSaldo As System.Windows.Forms.RadioButton
    Friend WithEvents rbAcconto As System.Windows.Forms.RadioButton
    Friend WithEvents lEuro As System.Windows.Forms.Label
    Friend WithEvents cImporto As System.Windows.Forms.TextBox
    Friend WithEvents lImporto As System.Windows.Forms.Label
    Friend WithEvents CM As System.Windows.Forms.ContextMenu
    Friend WithEvents MI1 As System.Windows.Forms.MenuItem
    Friend WithEvents MI2 As System.Windows.Forms.MenuItem
    Friend WithEvents MI3 As System.Windows.Forms.MenuItem

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdConferma = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cTotSospeso = New System.Windows.Forms.Label
        Me.lTotSospeso = New System.Windows.Forms.Label
        Me.cRagioneSociale1 = New System.Windows.Forms.Label
        Me.lRagioneSociale1 = New System.Windows.Forms.Label
        Me.lImpMinimo = New System.Windows.Forms.Label
        Me.cImpMinimo = New System.Windows.Forms.Label
        Me.cRifSospeso = New System.Windows.Forms.Label
        Me.lRifSospeso = New System.Windows.Forms.Label
        Me.lTipoIncasso = New System.Windows.Forms.Label
        Me.pnlTipoIncasso = New System.Windows.Forms.Panel
        Me.rbAcconto = New System.Windows.Forms.RadioButton
        Me.rbSaldo = New System.Windows.Forms.RadioButton
        Me.lEuro = New System.Windows.Forms.Label
        Me.cImporto = New System.Windows.Forms.TextBox
        Me.lImporto = New System.Windows.Forms.Label
        Me.CM = New System.Windows.Forms.ContextMenu
        Me.MI1 = New System.Windows.Forms.MenuItem
        Me.MI2 = New System.Windows.Forms.MenuItem
        Me.MI3 = New System.Windows.Forms.MenuItem
        Me.LantaviaTastierino1 = New LANTAVIATastierino
        Me.LantaviaTitolo1 = New LANTAVIATitolo
        Me.cImportoTicket = New System.Windows.Forms.TextBox
        Me.lEuroTicket = New System.Windows.Forms.Label
        Me.cbTicket = New System.Windows.Forms.CheckBox
        Me.cbIncasso = New System.Windows.Forms.CheckBox
        Me.pnlTipoIncasso.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdConferma
        '
        Me.cmdConferma.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdConferma.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdConferma.Location = New System.Drawing.Point(153, 289)
        Me.cmdConferma.Name = "cmdConferma"
        Me.cmdConferma.Size = New System.Drawing.Size(84, 28)
        Me.cmdConferma.TabIndex = 15
        Me.cmdConferma.Text = "Conferma"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdCancel.Location = New System.Drawing.Point(153, 255)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(84, 28)
        Me.cmdCancel.TabIndex = 14
        Me.cmdCancel.Text = "Annulla"
        '
        'cTotSospeso
        '
        Me.cTotSospeso.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.cTotSospeso.ForeColor = System.Drawing.Color.Maroon
        Me.cTotSospeso.Location = New System.Drawing.Point(88, 64)
        Me.cTotSospeso.Name = "cTotSospeso"
        Me.cTotSospeso.Size = New System.Drawing.Size(144, 18)
        Me.cTotSospeso.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lTotSospeso
        '
        Me.lTotSospeso.Location = New System.Drawing.Point(0, 64)
        Me.lTotSospeso.Name = "lTotSospeso"
        Me.lTotSospeso.Size = New System.Drawing.Size(64, 16)
        Me.lTotSospeso.Text = "Tot. Sosp."
        '
        'cRagioneSociale1
        '
        Me.cRagioneSociale1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cRagioneSociale1.ForeColor = System.Drawing.Color.Maroon
        Me.cRagioneSociale1.Location = New System.Drawing.Point(72, 22)
        Me.cRagioneSociale1.Name = "cRagioneSociale1"
        Me.cRagioneSociale1.Size = New System.Drawing.Size(168, 19)
        '
        'lRagioneSociale1
        '
        Me.lRagioneSociale1.Location = New System.Drawing.Point(0, 24)
        Me.lRagioneSociale1.Name = "lRagioneSociale1"
        Me.lRagioneSociale1.Size = New System.Drawing.Size(70, 16)
        Me.lRagioneSociale1.Text = "R.Sociale"
        '
        'lImpMinimo
        '
        Me.lImpMinimo.Location = New System.Drawing.Point(0, 82)
        Me.lImpMinimo.Name = "lImpMinimo"
        Me.lImpMinimo.Size = New System.Drawing.Size(70, 16)
        Me.lImpMinimo.Text = "Imp. min."
        '
        'cImpMinimo
        '
        Me.cImpMinimo.Font = New System.Drawing.Font("Tahoma", 9.5!, System.Drawing.FontStyle.Regular)
        Me.cImpMinimo.ForeColor = System.Drawing.Color.Maroon
        Me.cImpMinimo.Location = New System.Drawing.Point(88, 82)
        Me.cImpMinimo.Name = "cImpMinimo"
        Me.cImpMinimo.Size = New System.Drawing.Size(144, 16)
        Me.cImpMinimo.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cRifSospeso
        '
        Me.cRifSospeso.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cRifSospeso.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.cRifSospeso.ForeColor = System.Drawing.Color.Maroon
        Me.cRifSospeso.Location = New System.Drawing.Point(29, 44)
        Me.cRifSospeso.Name = "cRifSospeso"
        Me.cRifSospeso.Size = New System.Drawing.Size(208, 18)
        '
        'lRifSospeso
        '
        Me.lRifSospeso.Location = New System.Drawing.Point(0, 46)
        Me.lRifSospeso.Name = "lRifSospeso"
        Me.lRifSospeso.Size = New System.Drawing.Size(33, 16)
        Me.lRifSospeso.Text = "Rif."
        '
        'lTipoIncasso
        '
        Me.lTipoIncasso.Location = New System.Drawing.Point(0, 103)
        Me.lTipoIncasso.Name = "lTipoIncasso"
        Me.lTipoIncasso.Size = New System.Drawing.Size(86, 16)
        Me.lTipoIncasso.Text = "Tipo Incasso"
        '
        'pnlTipoIncasso
        '
        Me.pnlTipoIncasso.Controls.Add(Me.rbAcconto)
        Me.pnlTipoIncasso.Controls.Add(Me.rbSaldo)
        Me.pnlTipoIncasso.Location = New System.Drawing.Point(88, 98)
        Me.pnlTipoIncasso.Name = "pnlTipoIncasso"
        Me.pnlTipoIncasso.Size = New System.Drawing.Size(144, 26)
        '
        'rbAcconto
        '
        Me.rbAcconto.Location = New System.Drawing.Point(69, 4)
        Me.rbAcconto.Name = "rbAcconto"
        Me.rbAcconto.Size = New System.Drawing.Size(71, 18)
        Me.rbAcconto.TabIndex = 0
        Me.rbAcconto.Text = "Acconto"
        '
        'rbSaldo
        '
        Me.rbSaldo.Checked = True
        Me.rbSaldo.Location = New System.Drawing.Point(4, 3)
        Me.rbSaldo.Name = "rbSaldo"
        Me.rbSaldo.Size = New System.Drawing.Size(58, 18)
        Me.rbSaldo.TabIndex = 1
        Me.rbSaldo.Text = "Saldo"
        '
        'lEuro
        '
        Me.lEuro.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lEuro.Location = New System.Drawing.Point(107, 128)
        Me.lEuro.Name = "lEuro"
        Me.lEuro.Size = New System.Drawing.Size(22, 22)
        Me.lEuro.Text = "€"
        '
        'cImporto
        '
        Me.cImporto.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.cImporto.Location = New System.Drawing.Point(135, 126)
        Me.cImporto.MaxLength = 8
        Me.cImporto.Name = "cImporto"
        Me.cImporto.Size = New System.Drawing.Size(80, 24)
        Me.cImporto.TabIndex = 1
        Me.cImporto.Text = "0,00"
        '
        'lImporto
        '
        Me.lImporto.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lImporto.Location = New System.Drawing.Point(1, 127)
        Me.lImporto.Name = "lImporto"
        Me.lImporto.Size = New System.Drawing.Size(87, 22)
        Me.lImporto.Text = "Importo"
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
        'LantaviaTastierino1
        '
        Me.LantaviaTastierino1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular)
        Me.LantaviaTastierino1.Location = New System.Drawing.Point(-3, 238)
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
        Me.LantaviaTitolo1.TabIndex = 54
        Me.LantaviaTitolo1.Titolo = "Incasso sospeso"
        '
        'cImportoTicket
        '
        Me.cImportoTicket.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.cImportoTicket.Location = New System.Drawing.Point(136, 153)
        Me.cImportoTicket.MaxLength = 8
        Me.cImportoTicket.Name = "cImportoTicket"
        Me.cImportoTicket.Size = New System.Drawing.Size(79, 24)
        Me.cImportoTicket.TabIndex = 75
        Me.cImportoTicket.Text = "0,00"
        '
        'lEuroTicket
        '
        Me.lEuroTicket.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lEuroTicket.Location = New System.Drawing.Point(107, 153)
        Me.lEuroTicket.Name = "lEuroTicket"
        Me.lEuroTicket.Size = New System.Drawing.Size(21, 22)
        Me.lEuroTicket.Text = "€"
        '
        'cbTicket
        '
        Me.cbTicket.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.cbTicket.Location = New System.Drawing.Point(3, 154)
        Me.cbTicket.Name = "cbTicket"
        Me.cbTicket.Size = New System.Drawing.Size(107, 20)
        Me.cbTicket.TabIndex = 74
        Me.cbTicket.Text = "TICKET"
        '
        'cbIncasso
        '
        Me.cbIncasso.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.cbIncasso.Location = New System.Drawing.Point(3, 128)
        Me.cbIncasso.Name = "cbIncasso"
        Me.cbIncasso.Size = New System.Drawing.Size(107, 20)
        Me.cbIncasso.TabIndex = 89
        Me.cbIncasso.Text = "INCASSO"
        '
        'frmAccontoSaldo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.cbIncasso)
        Me.Controls.Add(Me.cImportoTicket)
        Me.Controls.Add(Me.lEuroTicket)
        Me.Controls.Add(Me.cbTicket)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.LantaviaTastierino1)
        Me.Controls.Add(Me.lEuro)
        Me.Controls.Add(Me.cImporto)
        Me.Controls.Add(Me.lImporto)
        Me.Controls.Add(Me.pnlTipoIncasso)
        Me.Controls.Add(Me.lTipoIncasso)
        Me.Controls.Add(Me.cRifSospeso)
        Me.Controls.Add(Me.lRifSospeso)
        Me.Controls.Add(Me.cImpMinimo)
        Me.Controls.Add(Me.lImpMinimo)
        Me.Controls.Add(Me.cTotSospeso)
        Me.Controls.Add(Me.lTotSospeso)
        Me.Controls.Add(Me.cRagioneSociale1)
        Me.Controls.Add(Me.lRagioneSociale1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdConferma)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAccontoSaldo"
        Me.Text = "Incasso"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.pnlTipoIncasso.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
