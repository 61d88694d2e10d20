Partial Class frmAssegno

#Region " Codice generato da Progettazione Windows Form "

	Inherits System.Windows.Forms.Form

	'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		MyBase.Dispose(disposing)
	End Sub

	'Richiesto da Progettazione Windows Form
	Private components As System.ComponentModel.IContainer

	Friend WithEvents cTotIncasso As System.Windows.Forms.Label
	Friend WithEvents lTotIncasso As System.Windows.Forms.Label
	Friend WithEvents cRagioneSociale1 As System.Windows.Forms.Label
	Friend WithEvents lRagioneSociale1 As System.Windows.Forms.Label
	Friend WithEvents lResiduo As System.Windows.Forms.Label
	Friend WithEvents lImporto As System.Windows.Forms.Label
	Friend WithEvents cImporto As System.Windows.Forms.TextBox
	Friend WithEvents lEuro As System.Windows.Forms.Label
	Friend WithEvents lDataAssegno As System.Windows.Forms.Label
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents cmdConferma As System.Windows.Forms.Button
	Friend WithEvents CM As System.Windows.Forms.ContextMenu
	Friend WithEvents MI1 As System.Windows.Forms.MenuItem
	Friend WithEvents MI2 As System.Windows.Forms.MenuItem
	Friend WithEvents cTotResiduo As System.Windows.Forms.Label
	Friend WithEvents cGiornoMese As System.Windows.Forms.ComboBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents txtEstremi As System.Windows.Forms.TextBox
	Friend WithEvents LantaviaTastierino1 As LANTAVIATastierino
	Friend WithEvents LantaviaTitolo1 As LANTAVIATitolo

	'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
	'Può essere modificata in Progettazione Windows Form.  
	'Non modificarla mediante l'editor del codice.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.cTotIncasso = New System.Windows.Forms.Label
		Me.lTotIncasso = New System.Windows.Forms.Label
		Me.cRagioneSociale1 = New System.Windows.Forms.Label
		Me.lRagioneSociale1 = New System.Windows.Forms.Label
		Me.cTotResiduo = New System.Windows.Forms.Label
		Me.lResiduo = New System.Windows.Forms.Label
		Me.lImporto = New System.Windows.Forms.Label
		Me.cImporto = New System.Windows.Forms.TextBox
		Me.lEuro = New System.Windows.Forms.Label
		Me.lDataAssegno = New System.Windows.Forms.Label
		Me.cGiornoMese = New System.Windows.Forms.ComboBox
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdConferma = New System.Windows.Forms.Button
		Me.CM = New System.Windows.Forms.ContextMenu
		Me.MI1 = New System.Windows.Forms.MenuItem
		Me.MI2 = New System.Windows.Forms.MenuItem
		Me.Label1 = New System.Windows.Forms.Label
		Me.txtEstremi = New System.Windows.Forms.TextBox
		Me.LantaviaTastierino1 = New LANTAVIATastierino
		Me.LantaviaTitolo1 = New LANTAVIATitolo
		Me.SuspendLayout()
		'
		'cTotIncasso
		'
		Me.cTotIncasso.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
		Me.cTotIncasso.ForeColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(0, Byte), CType(0, Byte))
		Me.cTotIncasso.Location = New System.Drawing.Point(41, 66)
		Me.cTotIncasso.Name = "cTotIncasso"
		Me.cTotIncasso.Size = New System.Drawing.Size(67, 16)
		'
		'lTotIncasso
		'
		Me.lTotIncasso.Location = New System.Drawing.Point(3, 66)
		Me.lTotIncasso.Name = "lTotIncasso"
		Me.lTotIncasso.Size = New System.Drawing.Size(33, 16)
		Me.lTotIncasso.Text = "Inc."
		'
		'cRagioneSociale1
		'
		Me.cRagioneSociale1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
		Me.cRagioneSociale1.Location = New System.Drawing.Point(70, 24)
		Me.cRagioneSociale1.Name = "cRagioneSociale1"
		Me.cRagioneSociale1.Size = New System.Drawing.Size(170, 36)
		'
		'lRagioneSociale1
		'
		Me.lRagioneSociale1.Location = New System.Drawing.Point(0, 24)
		Me.lRagioneSociale1.Name = "lRagioneSociale1"
		Me.lRagioneSociale1.Size = New System.Drawing.Size(66, 16)
		Me.lRagioneSociale1.Text = "R.Sociale"
		'
		'cTotResiduo
		'
		Me.cTotResiduo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
		Me.cTotResiduo.ForeColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(0, Byte), CType(0, Byte))
		Me.cTotResiduo.Location = New System.Drawing.Point(171, 67)
		Me.cTotResiduo.Name = "cTotResiduo"
		Me.cTotResiduo.Size = New System.Drawing.Size(69, 15)
		'
		'lResiduo
		'
		Me.lResiduo.Location = New System.Drawing.Point(114, 66)
		Me.lResiduo.Name = "lResiduo"
		Me.lResiduo.Size = New System.Drawing.Size(53, 16)
		Me.lResiduo.Text = "Residuo"
		'
		'lImporto
		'
		Me.lImporto.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
		Me.lImporto.Location = New System.Drawing.Point(2, 90)
		Me.lImporto.Name = "lImporto"
		Me.lImporto.Size = New System.Drawing.Size(74, 22)
		Me.lImporto.Text = "Importo"
		'
		'cImporto
		'
		Me.cImporto.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
		Me.cImporto.Location = New System.Drawing.Point(122, 88)
		Me.cImporto.MaxLength = 8
		Me.cImporto.Name = "cImporto"
		Me.cImporto.Size = New System.Drawing.Size(94, 25)
		Me.cImporto.TabIndex = 5
		Me.cImporto.Text = "0,00"
		'
		'lEuro
		'
		Me.lEuro.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
		Me.lEuro.Location = New System.Drawing.Point(218, 90)
		Me.lEuro.Name = "lEuro"
		Me.lEuro.Size = New System.Drawing.Size(22, 22)
		Me.lEuro.Text = "€"
		'
		'lDataAssegno
		'
		Me.lDataAssegno.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.75!, System.Drawing.FontStyle.Bold)
		Me.lDataAssegno.Location = New System.Drawing.Point(2, 116)
		Me.lDataAssegno.Name = "lDataAssegno"
		Me.lDataAssegno.Size = New System.Drawing.Size(122, 22)
		Me.lDataAssegno.Text = "Data assegno"
		'
		'cGiornoMese
		'
		Me.cGiornoMese.Location = New System.Drawing.Point(122, 116)
		Me.cGiornoMese.Name = "cGiornoMese"
		Me.cGiornoMese.Size = New System.Drawing.Size(118, 22)
		Me.cGiornoMese.TabIndex = 2
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
		Me.cmdCancel.Location = New System.Drawing.Point(132, 165)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(106, 28)
		Me.cmdCancel.TabIndex = 1
		Me.cmdCancel.Text = "Annulla"
		'
		'cmdConferma
		'
		Me.cmdConferma.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
		Me.cmdConferma.Location = New System.Drawing.Point(2, 165)
		Me.cmdConferma.Name = "cmdConferma"
		Me.cmdConferma.Size = New System.Drawing.Size(106, 28)
		Me.cmdConferma.TabIndex = 0
		Me.cmdConferma.Text = "Conferma"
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
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(3, 141)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(63, 16)
		Me.Label1.Text = "Estremi"
		'
		'txtEstremi
		'
		Me.txtEstremi.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtEstremi.Location = New System.Drawing.Point(56, 141)
		Me.txtEstremi.MaxLength = 50
		Me.txtEstremi.Name = "txtEstremi"
		Me.txtEstremi.Size = New System.Drawing.Size(184, 21)
		Me.txtEstremi.TabIndex = 17
		'
		'LantaviaTastierino1
		'
		Me.LantaviaTastierino1.Location = New System.Drawing.Point(56, 199)
		Me.LantaviaTastierino1.Name = "LantaviaTastierino1"
		Me.LantaviaTastierino1.Size = New System.Drawing.Size(150, 150)
		Me.LantaviaTastierino1.TabIndex = 28
		Me.LantaviaTastierino1.Visible = False
		'
		'LantaviaTitolo1
		'
		Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
		Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
		Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
		Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
		Me.LantaviaTitolo1.TabIndex = 40
		Me.LantaviaTitolo1.Titolo = "Assegno"
		'
		'frmAssegno
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.BackColor = System.Drawing.Color.Ivory
		Me.ClientSize = New System.Drawing.Size(240, 320)
		Me.ControlBox = False
		Me.Controls.Add(Me.LantaviaTitolo1)
		Me.Controls.Add(Me.LantaviaTastierino1)
		Me.Controls.Add(Me.txtEstremi)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.cmdConferma)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cGiornoMese)
		Me.Controls.Add(Me.lDataAssegno)
		Me.Controls.Add(Me.lEuro)
		Me.Controls.Add(Me.cImporto)
		Me.Controls.Add(Me.lImporto)
		Me.Controls.Add(Me.cTotResiduo)
		Me.Controls.Add(Me.lResiduo)
		Me.Controls.Add(Me.cTotIncasso)
		Me.Controls.Add(Me.lTotIncasso)
		Me.Controls.Add(Me.cRagioneSociale1)
		Me.Controls.Add(Me.lRagioneSociale1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(0, 0)
		Me.Name = "frmAssegno"
		Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
		Me.ResumeLayout(False)

	End Sub

#End Region

End Class
