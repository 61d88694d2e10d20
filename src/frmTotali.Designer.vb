Partial Class frmTotali
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents cTotResi As System.Windows.Forms.Label
    Friend WithEvents lCodice As System.Windows.Forms.Label
    Friend WithEvents lRagioneSociale1 As System.Windows.Forms.Label
    Friend WithEvents lIndirizzo As System.Windows.Forms.Label
    Friend WithEvents lLocalita As System.Windows.Forms.Label
    Friend WithEvents lTotDocumento As System.Windows.Forms.Label
    Friend WithEvents lTotAcquistato As System.Windows.Forms.Label
    Friend WithEvents lSaldo As System.Windows.Forms.Label
    Friend WithEvents lFAP As System.Windows.Forms.Label
    Friend WithEvents lFAC As System.Windows.Forms.Label
    Friend WithEvents lQAP As System.Windows.Forms.Label
    Friend WithEvents lQAC As System.Windows.Forms.Label
    Friend WithEvents cCodice As System.Windows.Forms.Label
    Friend WithEvents cRagioneSociale1 As System.Windows.Forms.Label
    Friend WithEvents cIndirizzo As System.Windows.Forms.Label
    Friend WithEvents cLocalita As System.Windows.Forms.Label
    Friend WithEvents cProvincia As System.Windows.Forms.Label
    Friend WithEvents cTotDocumento As System.Windows.Forms.Label
    Friend WithEvents cTotAcquistato As System.Windows.Forms.Label
    Friend WithEvents cSaldo As System.Windows.Forms.Label
    Friend WithEvents cFAP As System.Windows.Forms.Label
    Friend WithEvents cFAC As System.Windows.Forms.Label
    Friend WithEvents cQAP As System.Windows.Forms.Label
    Friend WithEvents cQAC As System.Windows.Forms.Label
    Friend WithEvents lTotResi As System.Windows.Forms.Label
    Friend WithEvents cmdEsci As System.Windows.Forms.Button
    Friend WithEvents LantaviaTitolo1 As Dorvalin.LANTAVIATitolo

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cTotResi = New System.Windows.Forms.Label
        Me.lCodice = New System.Windows.Forms.Label
        Me.lRagioneSociale1 = New System.Windows.Forms.Label
        Me.lIndirizzo = New System.Windows.Forms.Label
        Me.lLocalita = New System.Windows.Forms.Label
        Me.lTotDocumento = New System.Windows.Forms.Label
        Me.lTotAcquistato = New System.Windows.Forms.Label
        Me.lSaldo = New System.Windows.Forms.Label
        Me.lFAP = New System.Windows.Forms.Label
        Me.lFAC = New System.Windows.Forms.Label
        Me.lQAP = New System.Windows.Forms.Label
        Me.lQAC = New System.Windows.Forms.Label
        Me.cCodice = New System.Windows.Forms.Label
        Me.cRagioneSociale1 = New System.Windows.Forms.Label
        Me.cIndirizzo = New System.Windows.Forms.Label
        Me.cLocalita = New System.Windows.Forms.Label
        Me.cProvincia = New System.Windows.Forms.Label
        Me.cTotDocumento = New System.Windows.Forms.Label
        Me.cTotAcquistato = New System.Windows.Forms.Label
        Me.cSaldo = New System.Windows.Forms.Label
        Me.cFAP = New System.Windows.Forms.Label
        Me.cFAC = New System.Windows.Forms.Label
        Me.cQAP = New System.Windows.Forms.Label
        Me.cQAC = New System.Windows.Forms.Label
        Me.lTotResi = New System.Windows.Forms.Label
        Me.cmdEsci = New System.Windows.Forms.Button
        Me.LantaviaTitolo1 = New Dorvalin.LANTAVIATitolo
        Me.SuspendLayout()
        '
        'cTotResi
        '
        Me.cTotResi.BackColor = System.Drawing.Color.White
        Me.cTotResi.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cTotResi.Location = New System.Drawing.Point(95, 165)
        Me.cTotResi.Name = "cTotResi"
        Me.cTotResi.Size = New System.Drawing.Size(75, 18)
        '
        'lCodice
        '
        Me.lCodice.Location = New System.Drawing.Point(0, 27)
        Me.lCodice.Name = "lCodice"
        Me.lCodice.Size = New System.Drawing.Size(54, 18)
        Me.lCodice.Text = "Codice"
        '
        'lRagioneSociale1
        '
        Me.lRagioneSociale1.Location = New System.Drawing.Point(0, 46)
        Me.lRagioneSociale1.Name = "lRagioneSociale1"
        Me.lRagioneSociale1.Size = New System.Drawing.Size(62, 18)
        Me.lRagioneSociale1.Text = "R.Sociale"
        '
        'lIndirizzo
        '
        Me.lIndirizzo.Location = New System.Drawing.Point(0, 81)
        Me.lIndirizzo.Name = "lIndirizzo"
        Me.lIndirizzo.Size = New System.Drawing.Size(62, 18)
        Me.lIndirizzo.Text = "Indirizzo"
        '
        'lLocalita
        '
        Me.lLocalita.Location = New System.Drawing.Point(0, 101)
        Me.lLocalita.Name = "lLocalita"
        Me.lLocalita.Size = New System.Drawing.Size(54, 18)
        Me.lLocalita.Text = "Località"
        '
        'lTotDocumento
        '
        Me.lTotDocumento.Location = New System.Drawing.Point(0, 123)
        Me.lTotDocumento.Name = "lTotDocumento"
        Me.lTotDocumento.Size = New System.Drawing.Size(89, 18)
        Me.lTotDocumento.Text = "Val. Doc."
        '
        'lTotAcquistato
        '
        Me.lTotAcquistato.Location = New System.Drawing.Point(0, 144)
        Me.lTotAcquistato.Name = "lTotAcquistato"
        Me.lTotAcquistato.Size = New System.Drawing.Size(99, 18)
        Me.lTotAcquistato.Text = "Val. Altri Doc."
        '
        'lSaldo
        '
        Me.lSaldo.Location = New System.Drawing.Point(0, 186)
        Me.lSaldo.Name = "lSaldo"
        Me.lSaldo.Size = New System.Drawing.Size(89, 18)
        Me.lSaldo.Text = "Saldo Contab."
        '
        'lFAP
        '
        Me.lFAP.Location = New System.Drawing.Point(0, 207)
        Me.lFAP.Name = "lFAP"
        Me.lFAP.Size = New System.Drawing.Size(89, 18)
        Me.lFAP.Text = "Fat. A. Prec."
        '
        'lFAC
        '
        Me.lFAC.Location = New System.Drawing.Point(0, 228)
        Me.lFAC.Name = "lFAC"
        Me.lFAC.Size = New System.Drawing.Size(99, 18)
        Me.lFAC.Text = "Fat. Anno Corr."
        '
        'lQAP
        '
        Me.lQAP.Location = New System.Drawing.Point(0, 249)
        Me.lQAP.Name = "lQAP"
        Me.lQAP.Size = New System.Drawing.Size(89, 18)
        Me.lQAP.Text = "Qta A. Prec."
        '
        'lQAC
        '
        Me.lQAC.Location = New System.Drawing.Point(0, 270)
        Me.lQAC.Name = "lQAC"
        Me.lQAC.Size = New System.Drawing.Size(99, 18)
        Me.lQAC.Text = "Qta Anno Corr."
        '
        'cCodice
        '
        Me.cCodice.Location = New System.Drawing.Point(58, 27)
        Me.cCodice.Name = "cCodice"
        Me.cCodice.Size = New System.Drawing.Size(180, 18)
        '
        'cRagioneSociale1
        '
        Me.cRagioneSociale1.Location = New System.Drawing.Point(58, 47)
        Me.cRagioneSociale1.Name = "cRagioneSociale1"
        Me.cRagioneSociale1.Size = New System.Drawing.Size(180, 32)
        '
        'cIndirizzo
        '
        Me.cIndirizzo.Location = New System.Drawing.Point(58, 81)
        Me.cIndirizzo.Name = "cIndirizzo"
        Me.cIndirizzo.Size = New System.Drawing.Size(180, 18)
        '
        'cLocalita
        '
        Me.cLocalita.Location = New System.Drawing.Point(58, 101)
        Me.cLocalita.Name = "cLocalita"
        Me.cLocalita.Size = New System.Drawing.Size(150, 18)
        '
        'cProvincia
        '
        Me.cProvincia.Location = New System.Drawing.Point(210, 101)
        Me.cProvincia.Name = "cProvincia"
        Me.cProvincia.Size = New System.Drawing.Size(28, 18)
        '
        'cTotDocumento
        '
        Me.cTotDocumento.BackColor = System.Drawing.Color.White
        Me.cTotDocumento.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cTotDocumento.Location = New System.Drawing.Point(95, 123)
        Me.cTotDocumento.Name = "cTotDocumento"
        Me.cTotDocumento.Size = New System.Drawing.Size(75, 18)
        '
        'cTotAcquistato
        '
        Me.cTotAcquistato.BackColor = System.Drawing.Color.White
        Me.cTotAcquistato.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cTotAcquistato.Location = New System.Drawing.Point(95, 144)
        Me.cTotAcquistato.Name = "cTotAcquistato"
        Me.cTotAcquistato.Size = New System.Drawing.Size(75, 18)
        '
        'cSaldo
        '
        Me.cSaldo.BackColor = System.Drawing.Color.White
        Me.cSaldo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cSaldo.Location = New System.Drawing.Point(95, 186)
        Me.cSaldo.Name = "cSaldo"
        Me.cSaldo.Size = New System.Drawing.Size(75, 18)
        '
        'cFAP
        '
        Me.cFAP.BackColor = System.Drawing.Color.White
        Me.cFAP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cFAP.Location = New System.Drawing.Point(95, 207)
        Me.cFAP.Name = "cFAP"
        Me.cFAP.Size = New System.Drawing.Size(75, 18)
        '
        'cFAC
        '
        Me.cFAC.BackColor = System.Drawing.Color.White
        Me.cFAC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cFAC.Location = New System.Drawing.Point(95, 228)
        Me.cFAC.Name = "cFAC"
        Me.cFAC.Size = New System.Drawing.Size(75, 18)
        '
        'cQAP
        '
        Me.cQAP.BackColor = System.Drawing.Color.White
        Me.cQAP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cQAP.Location = New System.Drawing.Point(95, 249)
        Me.cQAP.Name = "cQAP"
        Me.cQAP.Size = New System.Drawing.Size(75, 18)
        '
        'cQAC
        '
        Me.cQAC.BackColor = System.Drawing.Color.White
        Me.cQAC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cQAC.Location = New System.Drawing.Point(95, 270)
        Me.cQAC.Name = "cQAC"
        Me.cQAC.Size = New System.Drawing.Size(75, 18)
        '
        'lTotResi
        '
        Me.lTotResi.Location = New System.Drawing.Point(0, 165)
        Me.lTotResi.Name = "lTotResi"
        Me.lTotResi.Size = New System.Drawing.Size(89, 18)
        Me.lTotResi.Text = "Valore Resi"
        '
        'cmdEsci
        '
        Me.cmdEsci.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEsci.Location = New System.Drawing.Point(159, 291)
        Me.cmdEsci.Name = "cmdEsci"
        Me.cmdEsci.Size = New System.Drawing.Size(78, 26)
        Me.cmdEsci.TabIndex = 0
        Me.cmdEsci.Text = "Esci"
        '
        'LantaviaTitolo1
        '
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.TabIndex = 27
        Me.LantaviaTitolo1.Titolo = "Totali"
        '
        'frmTotali
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.cmdEsci)
        Me.Controls.Add(Me.cTotResi)
        Me.Controls.Add(Me.lTotResi)
        Me.Controls.Add(Me.cQAC)
        Me.Controls.Add(Me.cQAP)
        Me.Controls.Add(Me.cFAC)
        Me.Controls.Add(Me.cFAP)
        Me.Controls.Add(Me.cSaldo)
        Me.Controls.Add(Me.cTotAcquistato)
        Me.Controls.Add(Me.cTotDocumento)
        Me.Controls.Add(Me.cProvincia)
        Me.Controls.Add(Me.cLocalita)
        Me.Controls.Add(Me.cIndirizzo)
        Me.Controls.Add(Me.cRagioneSociale1)
        Me.Controls.Add(Me.cCodice)
        Me.Controls.Add(Me.lQAC)
        Me.Controls.Add(Me.lQAP)
        Me.Controls.Add(Me.lFAC)
        Me.Controls.Add(Me.lFAP)
        Me.Controls.Add(Me.lSaldo)
        Me.Controls.Add(Me.lTotAcquistato)
        Me.Controls.Add(Me.lTotDocumento)
        Me.Controls.Add(Me.lLocalita)
        Me.Controls.Add(Me.lIndirizzo)
        Me.Controls.Add(Me.lRagioneSociale1)
        Me.Controls.Add(Me.lCodice)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmTotali"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

End Class
