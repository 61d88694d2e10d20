Partial Class frmClienteMod
    Inherits System.Windows.Forms.Form

    'Dispose del form chiamato dalla clausola Dispose del Windows Form Designer
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub


    'Richiesto dalla Gestione form Windows
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta dalla Gestione form Windows
    'Può essere modificata mediante Gestione form Windows.  
    'Non modificarla mediante l'editor del codice.
    Friend WithEvents LantaviaPulsantiera1 As LANTAVIAPulsantiera
    Friend WithEvents LantaviaTitolo1 As LANTAVIATitolo
    Friend WithEvents TC As System.Windows.Forms.TabControl
    Friend WithEvents Generale As System.Windows.Forms.TabPage
    Friend WithEvents cCAP As System.Windows.Forms.TextBox
    Friend WithEvents lCAP As System.Windows.Forms.Label
    Friend WithEvents cCFPartitaIva As System.Windows.Forms.TextBox
    Friend WithEvents lCFPartitaIva As System.Windows.Forms.Label
    Friend WithEvents rbPGiuridica As System.Windows.Forms.RadioButton
    Friend WithEvents cProvincia As System.Windows.Forms.TextBox
    Friend WithEvents lProvincia As System.Windows.Forms.Label
    Friend WithEvents cComune As System.Windows.Forms.TextBox
    Friend WithEvents lComune As System.Windows.Forms.Label
    Friend WithEvents cLocalita As System.Windows.Forms.TextBox
    Friend WithEvents lLocalita As System.Windows.Forms.Label
    Friend WithEvents cInidirizzo As System.Windows.Forms.TextBox
    Friend WithEvents lIndirizzo As System.Windows.Forms.Label
    Friend WithEvents cRagioneSociale2 As System.Windows.Forms.TextBox
    Friend WithEvents cRagioneSociale1 As System.Windows.Forms.TextBox
    Friend WithEvents lRagioneSociale1 As System.Windows.Forms.Label
    Friend WithEvents AltriDati As System.Windows.Forms.TabPage
    Friend WithEvents cNumeroFrigoriferi As System.Windows.Forms.TextBox
    Friend WithEvents lNumeroFrigoriferi As System.Windows.Forms.Label
    Friend WithEvents cTelefono2 As System.Windows.Forms.TextBox
    Friend WithEvents lTelefono2 As System.Windows.Forms.Label
    Friend WithEvents cTelefono1 As System.Windows.Forms.TextBox
    Friend WithEvents lTelefono1 As System.Windows.Forms.Label
    Friend WithEvents cFax As System.Windows.Forms.TextBox
    Friend WithEvents lFax As System.Windows.Forms.Label
    Friend WithEvents cCellulare As System.Windows.Forms.TextBox
    Friend WithEvents lCellulare As System.Windows.Forms.Label
    Friend WithEvents DatiContabili As System.Windows.Forms.TabPage
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lQtaAnnoPrecedente As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lFattAnnoCorrente As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lFattAnnoPrecedente As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents lSaldoContabile As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lQtaAnnoCorrente As System.Windows.Forms.Label
    Friend WithEvents PA1 As System.Windows.Forms.Panel
    Friend WithEvents lGiornoChiusura As System.Windows.Forms.Label
    Friend WithEvents cLunChiuso As System.Windows.Forms.CheckBox
    Friend WithEvents cMarChiuso As System.Windows.Forms.CheckBox
    Friend WithEvents cMerChiuso As System.Windows.Forms.CheckBox
    Friend WithEvents cGioChiuso As System.Windows.Forms.CheckBox
    Friend WithEvents cVenChiuso As System.Windows.Forms.CheckBox
    Friend WithEvents cSabChiuso As System.Windows.Forms.CheckBox
    Friend WithEvents cDomChiuso As System.Windows.Forms.CheckBox
    Friend WithEvents Vari As System.Windows.Forms.TabPage
    Friend WithEvents cmbCatArt1 As System.Windows.Forms.ComboBox
    Friend WithEvents lCatArt1 As System.Windows.Forms.Label
    Friend WithEvents cNote As System.Windows.Forms.TextBox
    Friend WithEvents lEmail As System.Windows.Forms.Label
    Friend WithEvents cEmail As System.Windows.Forms.TextBox
    Friend WithEvents lNote As System.Windows.Forms.Label
    Friend WithEvents cCatArt1 As System.Windows.Forms.TextBox
    Friend WithEvents rbPFisica As System.Windows.Forms.RadioButton
    Friend WithEvents cSaldoContabile As System.Windows.Forms.Label
    Friend WithEvents cFattAnnoPrecedente As System.Windows.Forms.Label
    Friend WithEvents cFattAnnoCorrente As System.Windows.Forms.Label
    Friend WithEvents cQtaAnnoPrecedente As System.Windows.Forms.Label
    Friend WithEvents cQtaAnnoCorrente As System.Windows.Forms.Label
    Friend WithEvents CM As System.Windows.Forms.ContextMenu
    Friend WithEvents MI1 As System.Windows.Forms.MenuItem
    Friend WithEvents MI3 As System.Windows.Forms.MenuItem
    Friend WithEvents MI2 As System.Windows.Forms.MenuItem
    Friend WithEvents lListino As System.Windows.Forms.Label
    Friend WithEvents cmbLISTINO As System.Windows.Forms.ComboBox
    'NOTA: la procedura che segue è richiesta dalla Gestione form Windows
    'Può essere modificata mediante Gestione form Windows.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TC = New System.Windows.Forms.TabControl
        Me.Generale = New System.Windows.Forms.TabPage
        Me.lListino = New System.Windows.Forms.Label
        Me.cmbLISTINO = New System.Windows.Forms.ComboBox
        Me.cCAP = New System.Windows.Forms.TextBox
        Me.lCAP = New System.Windows.Forms.Label
        Me.cCFPartitaIva = New System.Windows.Forms.TextBox
        Me.lCFPartitaIva = New System.Windows.Forms.Label
        Me.rbPGiuridica = New System.Windows.Forms.RadioButton
        Me.rbPFisica = New System.Windows.Forms.RadioButton
        Me.cProvincia = New System.Windows.Forms.TextBox
        Me.lProvincia = New System.Windows.Forms.Label
        Me.cComune = New System.Windows.Forms.TextBox
        Me.lComune = New System.Windows.Forms.Label
        Me.cLocalita = New System.Windows.Forms.TextBox
        Me.lLocalita = New System.Windows.Forms.Label
        Me.cInidirizzo = New System.Windows.Forms.TextBox
        Me.lIndirizzo = New System.Windows.Forms.Label
        Me.cRagioneSociale2 = New System.Windows.Forms.TextBox
        Me.cRagioneSociale1 = New System.Windows.Forms.TextBox
        Me.lRagioneSociale1 = New System.Windows.Forms.Label
        Me.AltriDati = New System.Windows.Forms.TabPage
        Me.cEmail = New System.Windows.Forms.TextBox
        Me.lEmail = New System.Windows.Forms.Label
        Me.cNumeroFrigoriferi = New System.Windows.Forms.TextBox
        Me.lNumeroFrigoriferi = New System.Windows.Forms.Label
        Me.cTelefono2 = New System.Windows.Forms.TextBox
        Me.lTelefono2 = New System.Windows.Forms.Label
        Me.cTelefono1 = New System.Windows.Forms.TextBox
        Me.lTelefono1 = New System.Windows.Forms.Label
        Me.cFax = New System.Windows.Forms.TextBox
        Me.lFax = New System.Windows.Forms.Label
        Me.cCellulare = New System.Windows.Forms.TextBox
        Me.lCellulare = New System.Windows.Forms.Label
        Me.Vari = New System.Windows.Forms.TabPage
        Me.lNote = New System.Windows.Forms.Label
        Me.lCatArt1 = New System.Windows.Forms.Label
        Me.cNote = New System.Windows.Forms.TextBox
        Me.cmbCatArt1 = New System.Windows.Forms.ComboBox
        Me.cCatArt1 = New System.Windows.Forms.TextBox
        Me.DatiContabili = New System.Windows.Forms.TabPage
        Me.cQtaAnnoCorrente = New System.Windows.Forms.Label
        Me.cQtaAnnoPrecedente = New System.Windows.Forms.Label
        Me.cFattAnnoCorrente = New System.Windows.Forms.Label
        Me.cFattAnnoPrecedente = New System.Windows.Forms.Label
        Me.cSaldoContabile = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.lQtaAnnoPrecedente = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.lFattAnnoCorrente = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.lFattAnnoPrecedente = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.lSaldoContabile = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lQtaAnnoCorrente = New System.Windows.Forms.Label
        Me.PA1 = New System.Windows.Forms.Panel
        Me.cDomChiuso = New System.Windows.Forms.CheckBox
        Me.cLunChiuso = New System.Windows.Forms.CheckBox
        Me.cMarChiuso = New System.Windows.Forms.CheckBox
        Me.cMerChiuso = New System.Windows.Forms.CheckBox
        Me.cGioChiuso = New System.Windows.Forms.CheckBox
        Me.cVenChiuso = New System.Windows.Forms.CheckBox
        Me.cSabChiuso = New System.Windows.Forms.CheckBox
        Me.lGiornoChiusura = New System.Windows.Forms.Label
        Me.CM = New System.Windows.Forms.ContextMenu
        Me.MI1 = New System.Windows.Forms.MenuItem
        Me.MI2 = New System.Windows.Forms.MenuItem
        Me.MI3 = New System.Windows.Forms.MenuItem
        Me.LantaviaPulsantiera1 = New LANTAVIAPulsantiera
        Me.LantaviaTitolo1 = New LANTAVIATitolo
        Me.TC.SuspendLayout()
        Me.Generale.SuspendLayout()
        Me.AltriDati.SuspendLayout()
        Me.Vari.SuspendLayout()
        Me.DatiContabili.SuspendLayout()
        Me.PA1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TC
        '
        Me.TC.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TC.Controls.Add(Me.Generale)
        Me.TC.Controls.Add(Me.AltriDati)
        Me.TC.Controls.Add(Me.Vari)
        Me.TC.Controls.Add(Me.DatiContabili)
        Me.TC.Dock = System.Windows.Forms.DockStyle.None
        Me.TC.Location = New System.Drawing.Point(0, 68)
        Me.TC.Name = "TC"
        Me.TC.SelectedIndex = 0
        Me.TC.Size = New System.Drawing.Size(240, 252)
        Me.TC.TabIndex = 0
        '
        'Generale
        '
        Me.Generale.Controls.Add(Me.lListino)
        Me.Generale.Controls.Add(Me.cmbLISTINO)
        Me.Generale.Controls.Add(Me.cCAP)
        Me.Generale.Controls.Add(Me.lCAP)
        Me.Generale.Controls.Add(Me.cCFPartitaIva)
        Me.Generale.Controls.Add(Me.lCFPartitaIva)
        Me.Generale.Controls.Add(Me.rbPGiuridica)
        Me.Generale.Controls.Add(Me.rbPFisica)
        Me.Generale.Controls.Add(Me.cProvincia)
        Me.Generale.Controls.Add(Me.lProvincia)
        Me.Generale.Controls.Add(Me.cComune)
        Me.Generale.Controls.Add(Me.lComune)
        Me.Generale.Controls.Add(Me.cLocalita)
        Me.Generale.Controls.Add(Me.lLocalita)
        Me.Generale.Controls.Add(Me.cInidirizzo)
        Me.Generale.Controls.Add(Me.lIndirizzo)
        Me.Generale.Controls.Add(Me.cRagioneSociale2)
        Me.Generale.Controls.Add(Me.cRagioneSociale1)
        Me.Generale.Controls.Add(Me.lRagioneSociale1)
        Me.Generale.Location = New System.Drawing.Point(0, 0)
        Me.Generale.Name = "Generale"
        Me.Generale.Size = New System.Drawing.Size(240, 229)
        Me.Generale.Text = "Generale"
        '
        'lListino
        '
        Me.lListino.Font = New System.Drawing.Font("Tahoma", 9.25!, System.Drawing.FontStyle.Regular)
        Me.lListino.Location = New System.Drawing.Point(3, 162)
        Me.lListino.Name = "lListino"
        Me.lListino.Size = New System.Drawing.Size(41, 18)
        Me.lListino.Text = "Listino"
        '
        'cmbLISTINO
        '
        Me.cmbLISTINO.Location = New System.Drawing.Point(50, 159)
        Me.cmbLISTINO.Name = "cmbLISTINO"
        Me.cmbLISTINO.Size = New System.Drawing.Size(96, 22)
        Me.cmbLISTINO.TabIndex = 1
        Me.cmbLISTINO.Visible = False
        '
        'cCAP
        '
        Me.cCAP.Location = New System.Drawing.Point(187, 88)
        Me.cCAP.MaxLength = 5
        Me.cCAP.Name = "cCAP"
        Me.cCAP.Size = New System.Drawing.Size(42, 21)
        Me.cCAP.TabIndex = 2
        '
        'lCAP
        '
        Me.lCAP.Location = New System.Drawing.Point(159, 89)
        Me.lCAP.Name = "lCAP"
        Me.lCAP.Size = New System.Drawing.Size(31, 18)
        Me.lCAP.Text = "CAP"
        '
        'cCFPartitaIva
        '
        Me.cCFPartitaIva.Location = New System.Drawing.Point(50, 136)
        Me.cCFPartitaIva.MaxLength = 16
        Me.cCFPartitaIva.Name = "cCFPartitaIva"
        Me.cCFPartitaIva.Size = New System.Drawing.Size(96, 21)
        Me.cCFPartitaIva.TabIndex = 4
        '
        'lCFPartitaIva
        '
        Me.lCFPartitaIva.Location = New System.Drawing.Point(2, 136)
        Me.lCFPartitaIva.Name = "lCFPartitaIva"
        Me.lCFPartitaIva.Size = New System.Drawing.Size(49, 18)
        Me.lCFPartitaIva.Text = "C.Fisc."
        '
        'rbPGiuridica
        '
        Me.rbPGiuridica.Checked = True
        Me.rbPGiuridica.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.rbPGiuridica.Location = New System.Drawing.Point(153, 137)
        Me.rbPGiuridica.Name = "rbPGiuridica"
        Me.rbPGiuridica.Size = New System.Drawing.Size(76, 20)
        Me.rbPGiuridica.TabIndex = 6
        Me.rbPGiuridica.Text = "Pers. giur."
        '
        'rbPFisica
        '
        Me.rbPFisica.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.rbPFisica.Location = New System.Drawing.Point(153, 157)
        Me.rbPFisica.Name = "rbPFisica"
        Me.rbPFisica.Size = New System.Drawing.Size(72, 20)
        Me.rbPFisica.TabIndex = 7
        Me.rbPFisica.Text = "Pers. fis."
        '
        'cProvincia
        '
        Me.cProvincia.Location = New System.Drawing.Point(186, 112)
        Me.cProvincia.MaxLength = 2
        Me.cProvincia.Name = "cProvincia"
        Me.cProvincia.Size = New System.Drawing.Size(31, 21)
        Me.cProvincia.TabIndex = 8
        '
        'lProvincia
        '
        Me.lProvincia.Location = New System.Drawing.Point(163, 105)
        Me.lProvincia.Name = "lProvincia"
        Me.lProvincia.Size = New System.Drawing.Size(26, 18)
        Me.lProvincia.Text = "Pr."
        '
        'cComune
        '
        Me.cComune.Location = New System.Drawing.Point(37, 112)
        Me.cComune.MaxLength = 50
        Me.cComune.Name = "cComune"
        Me.cComune.Size = New System.Drawing.Size(120, 21)
        Me.cComune.TabIndex = 10
        '
        'lComune
        '
        Me.lComune.Location = New System.Drawing.Point(3, 113)
        Me.lComune.Name = "lComune"
        Me.lComune.Size = New System.Drawing.Size(54, 18)
        Me.lComune.Text = "Com."
        '
        'cLocalita
        '
        Me.cLocalita.Location = New System.Drawing.Point(37, 88)
        Me.cLocalita.MaxLength = 50
        Me.cLocalita.Name = "cLocalita"
        Me.cLocalita.Size = New System.Drawing.Size(120, 21)
        Me.cLocalita.TabIndex = 12
        '
        'lLocalita
        '
        Me.lLocalita.Location = New System.Drawing.Point(3, 89)
        Me.lLocalita.Name = "lLocalita"
        Me.lLocalita.Size = New System.Drawing.Size(48, 18)
        Me.lLocalita.Text = "Loc."
        '
        'cInidirizzo
        '
        Me.cInidirizzo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cInidirizzo.Location = New System.Drawing.Point(37, 64)
        Me.cInidirizzo.MaxLength = 50
        Me.cInidirizzo.Name = "cInidirizzo"
        Me.cInidirizzo.Size = New System.Drawing.Size(201, 21)
        Me.cInidirizzo.TabIndex = 14
        '
        'lIndirizzo
        '
        Me.lIndirizzo.Location = New System.Drawing.Point(3, 65)
        Me.lIndirizzo.Name = "lIndirizzo"
        Me.lIndirizzo.Size = New System.Drawing.Size(54, 18)
        Me.lIndirizzo.Text = "Ind."
        '
        'cRagioneSociale2
        '
        Me.cRagioneSociale2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cRagioneSociale2.Location = New System.Drawing.Point(4, 40)
        Me.cRagioneSociale2.MaxLength = 50
        Me.cRagioneSociale2.Name = "cRagioneSociale2"
        Me.cRagioneSociale2.Size = New System.Drawing.Size(234, 21)
        Me.cRagioneSociale2.TabIndex = 16
        '
        'cRagioneSociale1
        '
        Me.cRagioneSociale1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cRagioneSociale1.Location = New System.Drawing.Point(4, 18)
        Me.cRagioneSociale1.MaxLength = 50
        Me.cRagioneSociale1.Multiline = True
        Me.cRagioneSociale1.Name = "cRagioneSociale1"
        Me.cRagioneSociale1.Size = New System.Drawing.Size(234, 21)
        Me.cRagioneSociale1.TabIndex = 17
        '
        'lRagioneSociale1
        '
        Me.lRagioneSociale1.Font = New System.Drawing.Font("Tahoma", 9.25!, System.Drawing.FontStyle.Regular)
        Me.lRagioneSociale1.Location = New System.Drawing.Point(4, 2)
        Me.lRagioneSociale1.Name = "lRagioneSociale1"
        Me.lRagioneSociale1.Size = New System.Drawing.Size(102, 18)
        Me.lRagioneSociale1.Text = "Ragione Sociale"
        '
        'AltriDati
        '
        Me.AltriDati.Controls.Add(Me.cEmail)
        Me.AltriDati.Controls.Add(Me.lEmail)
        Me.AltriDati.Controls.Add(Me.cNumeroFrigoriferi)
        Me.AltriDati.Controls.Add(Me.lNumeroFrigoriferi)
        Me.AltriDati.Controls.Add(Me.cTelefono2)
        Me.AltriDati.Controls.Add(Me.lTelefono2)
        Me.AltriDati.Controls.Add(Me.cTelefono1)
        Me.AltriDati.Controls.Add(Me.lTelefono1)
        Me.AltriDati.Controls.Add(Me.cFax)
        Me.AltriDati.Controls.Add(Me.lFax)
        Me.AltriDati.Controls.Add(Me.cCellulare)
        Me.AltriDati.Controls.Add(Me.lCellulare)
        Me.AltriDati.Location = New System.Drawing.Point(0, 0)
        Me.AltriDati.Name = "AltriDati"
        Me.AltriDati.Size = New System.Drawing.Size(232, 226)
        Me.AltriDati.Text = "Altri dati"
        '
        'cEmail
        '
        Me.cEmail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cEmail.Location = New System.Drawing.Point(79, 100)
        Me.cEmail.MaxLength = 25
        Me.cEmail.Name = "cEmail"
        Me.cEmail.Size = New System.Drawing.Size(146, 21)
        Me.cEmail.TabIndex = 0
        '
        'lEmail
        '
        Me.lEmail.Location = New System.Drawing.Point(4, 100)
        Me.lEmail.Name = "lEmail"
        Me.lEmail.Size = New System.Drawing.Size(74, 18)
        Me.lEmail.Text = "Email"
        '
        'cNumeroFrigoriferi
        '
        Me.cNumeroFrigoriferi.Location = New System.Drawing.Point(79, 124)
        Me.cNumeroFrigoriferi.MaxLength = 3
        Me.cNumeroFrigoriferi.Name = "cNumeroFrigoriferi"
        Me.cNumeroFrigoriferi.Size = New System.Drawing.Size(64, 21)
        Me.cNumeroFrigoriferi.TabIndex = 2
        '
        'lNumeroFrigoriferi
        '
        Me.lNumeroFrigoriferi.Location = New System.Drawing.Point(4, 124)
        Me.lNumeroFrigoriferi.Name = "lNumeroFrigoriferi"
        Me.lNumeroFrigoriferi.Size = New System.Drawing.Size(85, 18)
        Me.lNumeroFrigoriferi.Text = "N.Frigoriferi"
        '
        'cTelefono2
        '
        Me.cTelefono2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cTelefono2.Location = New System.Drawing.Point(79, 28)
        Me.cTelefono2.MaxLength = 15
        Me.cTelefono2.Name = "cTelefono2"
        Me.cTelefono2.Size = New System.Drawing.Size(146, 21)
        Me.cTelefono2.TabIndex = 4
        '
        'lTelefono2
        '
        Me.lTelefono2.Location = New System.Drawing.Point(4, 28)
        Me.lTelefono2.Name = "lTelefono2"
        Me.lTelefono2.Size = New System.Drawing.Size(74, 18)
        Me.lTelefono2.Text = "Telefono 2"
        '
        'cTelefono1
        '
        Me.cTelefono1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cTelefono1.Location = New System.Drawing.Point(79, 4)
        Me.cTelefono1.MaxLength = 15
        Me.cTelefono1.Name = "cTelefono1"
        Me.cTelefono1.Size = New System.Drawing.Size(146, 21)
        Me.cTelefono1.TabIndex = 6
        '
        'lTelefono1
        '
        Me.lTelefono1.Location = New System.Drawing.Point(4, 4)
        Me.lTelefono1.Name = "lTelefono1"
        Me.lTelefono1.Size = New System.Drawing.Size(73, 18)
        Me.lTelefono1.Text = "Telefono 1"
        '
        'cFax
        '
        Me.cFax.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cFax.Location = New System.Drawing.Point(79, 76)
        Me.cFax.MaxLength = 15
        Me.cFax.Name = "cFax"
        Me.cFax.Size = New System.Drawing.Size(146, 21)
        Me.cFax.TabIndex = 8
        '
        'lFax
        '
        Me.lFax.Location = New System.Drawing.Point(4, 76)
        Me.lFax.Name = "lFax"
        Me.lFax.Size = New System.Drawing.Size(74, 18)
        Me.lFax.Text = "Fax"
        '
        'cCellulare
        '
        Me.cCellulare.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cCellulare.Location = New System.Drawing.Point(79, 52)
        Me.cCellulare.MaxLength = 15
        Me.cCellulare.Name = "cCellulare"
        Me.cCellulare.Size = New System.Drawing.Size(146, 21)
        Me.cCellulare.TabIndex = 10
        '
        'lCellulare
        '
        Me.lCellulare.Location = New System.Drawing.Point(4, 52)
        Me.lCellulare.Name = "lCellulare"
        Me.lCellulare.Size = New System.Drawing.Size(74, 18)
        Me.lCellulare.Text = "Cellulare"
        '
        'Vari
        '
        Me.Vari.Controls.Add(Me.lNote)
        Me.Vari.Controls.Add(Me.lCatArt1)
        Me.Vari.Controls.Add(Me.cNote)
        Me.Vari.Controls.Add(Me.cmbCatArt1)
        Me.Vari.Controls.Add(Me.cCatArt1)
        Me.Vari.Location = New System.Drawing.Point(0, 0)
        Me.Vari.Name = "Vari"
        Me.Vari.Size = New System.Drawing.Size(232, 226)
        Me.Vari.Text = "Vari"
        '
        'lNote
        '
        Me.lNote.Font = New System.Drawing.Font("Tahoma", 9.5!, System.Drawing.FontStyle.Regular)
        Me.lNote.Location = New System.Drawing.Point(4, 4)
        Me.lNote.Name = "lNote"
        Me.lNote.Size = New System.Drawing.Size(72, 16)
        Me.lNote.Text = "Note"
        '
        'lCatArt1
        '
        Me.lCatArt1.Location = New System.Drawing.Point(4, 110)
        Me.lCatArt1.Name = "lCatArt1"
        Me.lCatArt1.Size = New System.Drawing.Size(216, 18)
        Me.lCatArt1.Text = "Categoria Articolo 1"
        '
        'cNote
        '
        Me.cNote.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cNote.Enabled = False
        Me.cNote.Location = New System.Drawing.Point(4, 20)
        Me.cNote.MaxLength = 50
        Me.cNote.Multiline = True
        Me.cNote.Name = "cNote"
        Me.cNote.Size = New System.Drawing.Size(224, 77)
        Me.cNote.TabIndex = 2
        '
        'cmbCatArt1
        '
        Me.cmbCatArt1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbCatArt1.Location = New System.Drawing.Point(4, 128)
        Me.cmbCatArt1.Name = "cmbCatArt1"
        Me.cmbCatArt1.Size = New System.Drawing.Size(225, 22)
        Me.cmbCatArt1.TabIndex = 3
        Me.cmbCatArt1.Visible = False
        '
        'cCatArt1
        '
        Me.cCatArt1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cCatArt1.Enabled = False
        Me.cCatArt1.Location = New System.Drawing.Point(4, 128)
        Me.cCatArt1.Name = "cCatArt1"
        Me.cCatArt1.Size = New System.Drawing.Size(224, 21)
        Me.cCatArt1.TabIndex = 4
        Me.cCatArt1.Visible = False
        '
        'DatiContabili
        '
        Me.DatiContabili.Controls.Add(Me.cQtaAnnoCorrente)
        Me.DatiContabili.Controls.Add(Me.cQtaAnnoPrecedente)
        Me.DatiContabili.Controls.Add(Me.cFattAnnoCorrente)
        Me.DatiContabili.Controls.Add(Me.cFattAnnoPrecedente)
        Me.DatiContabili.Controls.Add(Me.cSaldoContabile)
        Me.DatiContabili.Controls.Add(Me.Label8)
        Me.DatiContabili.Controls.Add(Me.lQtaAnnoPrecedente)
        Me.DatiContabili.Controls.Add(Me.Label10)
        Me.DatiContabili.Controls.Add(Me.lFattAnnoCorrente)
        Me.DatiContabili.Controls.Add(Me.Label12)
        Me.DatiContabili.Controls.Add(Me.lFattAnnoPrecedente)
        Me.DatiContabili.Controls.Add(Me.Label14)
        Me.DatiContabili.Controls.Add(Me.lSaldoContabile)
        Me.DatiContabili.Controls.Add(Me.Label1)
        Me.DatiContabili.Controls.Add(Me.lQtaAnnoCorrente)
        Me.DatiContabili.Controls.Add(Me.PA1)
        Me.DatiContabili.Location = New System.Drawing.Point(0, 0)
        Me.DatiContabili.Name = "DatiContabili"
        Me.DatiContabili.Size = New System.Drawing.Size(232, 226)
        Me.DatiContabili.Text = "Dati Contabili"
        '
        'cQtaAnnoCorrente
        '
        Me.cQtaAnnoCorrente.Location = New System.Drawing.Point(167, 67)
        Me.cQtaAnnoCorrente.Name = "cQtaAnnoCorrente"
        Me.cQtaAnnoCorrente.Size = New System.Drawing.Size(69, 18)
        Me.cQtaAnnoCorrente.Text = "0.00"
        '
        'cQtaAnnoPrecedente
        '
        Me.cQtaAnnoPrecedente.Location = New System.Drawing.Point(167, 50)
        Me.cQtaAnnoPrecedente.Name = "cQtaAnnoPrecedente"
        Me.cQtaAnnoPrecedente.Size = New System.Drawing.Size(69, 18)
        Me.cQtaAnnoPrecedente.Text = "0.00"
        '
        'cFattAnnoCorrente
        '
        Me.cFattAnnoCorrente.Location = New System.Drawing.Point(167, 34)
        Me.cFattAnnoCorrente.Name = "cFattAnnoCorrente"
        Me.cFattAnnoCorrente.Size = New System.Drawing.Size(69, 18)
        Me.cFattAnnoCorrente.Text = "0.00"
        '
        'cFattAnnoPrecedente
        '
        Me.cFattAnnoPrecedente.Location = New System.Drawing.Point(167, 19)
        Me.cFattAnnoPrecedente.Name = "cFattAnnoPrecedente"
        Me.cFattAnnoPrecedente.Size = New System.Drawing.Size(69, 18)
        Me.cFattAnnoPrecedente.Text = "0.00"
        '
        'cSaldoContabile
        '
        Me.cSaldoContabile.Location = New System.Drawing.Point(167, 3)
        Me.cSaldoContabile.Name = "cSaldoContabile"
        Me.cSaldoContabile.Size = New System.Drawing.Size(69, 18)
        Me.cSaldoContabile.Text = "0.00"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label8.Location = New System.Drawing.Point(144, 50)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(21, 18)
        Me.Label8.Text = "NR"
        '
        'lQtaAnnoPrecedente
        '
        Me.lQtaAnnoPrecedente.Font = New System.Drawing.Font("Tahoma", 9.5!, System.Drawing.FontStyle.Regular)
        Me.lQtaAnnoPrecedente.Location = New System.Drawing.Point(4, 50)
        Me.lQtaAnnoPrecedente.Name = "lQtaAnnoPrecedente"
        Me.lQtaAnnoPrecedente.Size = New System.Drawing.Size(140, 18)
        Me.lQtaAnnoPrecedente.Text = "Q.tà Anno Precedente"
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label10.Location = New System.Drawing.Point(144, 34)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(21, 18)
        Me.Label10.Text = "€"
        '
        'lFattAnnoCorrente
        '
        Me.lFattAnnoCorrente.Location = New System.Drawing.Point(4, 34)
        Me.lFattAnnoCorrente.Name = "lFattAnnoCorrente"
        Me.lFattAnnoCorrente.Size = New System.Drawing.Size(140, 18)
        Me.lFattAnnoCorrente.Text = "Fatt.Anno Corrente"
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label12.Location = New System.Drawing.Point(144, 19)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(21, 18)
        Me.Label12.Text = "€"
        '
        'lFattAnnoPrecedente
        '
        Me.lFattAnnoPrecedente.Location = New System.Drawing.Point(4, 19)
        Me.lFattAnnoPrecedente.Name = "lFattAnnoPrecedente"
        Me.lFattAnnoPrecedente.Size = New System.Drawing.Size(140, 18)
        Me.lFattAnnoPrecedente.Text = "Fatt.Anno Precedente"
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label14.Location = New System.Drawing.Point(144, 3)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(21, 18)
        Me.Label14.Text = "€"
        '
        'lSaldoContabile
        '
        Me.lSaldoContabile.Location = New System.Drawing.Point(4, 3)
        Me.lSaldoContabile.Name = "lSaldoContabile"
        Me.lSaldoContabile.Size = New System.Drawing.Size(140, 18)
        Me.lSaldoContabile.Text = "Saldo contabile"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(144, 67)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(21, 18)
        Me.Label1.Text = "NR"
        '
        'lQtaAnnoCorrente
        '
        Me.lQtaAnnoCorrente.Location = New System.Drawing.Point(4, 67)
        Me.lQtaAnnoCorrente.Name = "lQtaAnnoCorrente"
        Me.lQtaAnnoCorrente.Size = New System.Drawing.Size(140, 18)
        Me.lQtaAnnoCorrente.Text = "Q.tà Anno Corrente"
        '
        'PA1
        '
        Me.PA1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PA1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PA1.Controls.Add(Me.cDomChiuso)
        Me.PA1.Controls.Add(Me.cLunChiuso)
        Me.PA1.Controls.Add(Me.cMarChiuso)
        Me.PA1.Controls.Add(Me.cMerChiuso)
        Me.PA1.Controls.Add(Me.cGioChiuso)
        Me.PA1.Controls.Add(Me.cVenChiuso)
        Me.PA1.Controls.Add(Me.cSabChiuso)
        Me.PA1.Controls.Add(Me.lGiornoChiusura)
        Me.PA1.Location = New System.Drawing.Point(4, 85)
        Me.PA1.Name = "PA1"
        Me.PA1.Size = New System.Drawing.Size(224, 139)
        '
        'cDomChiuso
        '
        Me.cDomChiuso.Location = New System.Drawing.Point(121, 58)
        Me.cDomChiuso.Name = "cDomChiuso"
        Me.cDomChiuso.Size = New System.Drawing.Size(88, 18)
        Me.cDomChiuso.TabIndex = 0
        Me.cDomChiuso.Text = "Domenica"
        '
        'cLunChiuso
        '
        Me.cLunChiuso.Font = New System.Drawing.Font("Tahoma", 8.75!, System.Drawing.FontStyle.Regular)
        Me.cLunChiuso.Location = New System.Drawing.Point(8, 19)
        Me.cLunChiuso.Name = "cLunChiuso"
        Me.cLunChiuso.Size = New System.Drawing.Size(76, 14)
        Me.cLunChiuso.TabIndex = 1
        Me.cLunChiuso.Text = "Lunedì"
        '
        'cMarChiuso
        '
        Me.cMarChiuso.Font = New System.Drawing.Font("Tahoma", 8.75!, System.Drawing.FontStyle.Regular)
        Me.cMarChiuso.Location = New System.Drawing.Point(8, 33)
        Me.cMarChiuso.Name = "cMarChiuso"
        Me.cMarChiuso.Size = New System.Drawing.Size(76, 14)
        Me.cMarChiuso.TabIndex = 2
        Me.cMarChiuso.Text = "Martedì"
        '
        'cMerChiuso
        '
        Me.cMerChiuso.Location = New System.Drawing.Point(8, 49)
        Me.cMerChiuso.Name = "cMerChiuso"
        Me.cMerChiuso.Size = New System.Drawing.Size(88, 17)
        Me.cMerChiuso.TabIndex = 3
        Me.cMerChiuso.Text = "Mercoledì"
        '
        'cGioChiuso
        '
        Me.cGioChiuso.Font = New System.Drawing.Font("Tahoma", 8.75!, System.Drawing.FontStyle.Regular)
        Me.cGioChiuso.Location = New System.Drawing.Point(121, 16)
        Me.cGioChiuso.Name = "cGioChiuso"
        Me.cGioChiuso.Size = New System.Drawing.Size(76, 14)
        Me.cGioChiuso.TabIndex = 4
        Me.cGioChiuso.Text = "Giovedì"
        '
        'cVenChiuso
        '
        Me.cVenChiuso.Font = New System.Drawing.Font("Tahoma", 8.75!, System.Drawing.FontStyle.Regular)
        Me.cVenChiuso.Location = New System.Drawing.Point(121, 30)
        Me.cVenChiuso.Name = "cVenChiuso"
        Me.cVenChiuso.Size = New System.Drawing.Size(76, 14)
        Me.cVenChiuso.TabIndex = 5
        Me.cVenChiuso.Text = "Venerdì"
        '
        'cSabChiuso
        '
        Me.cSabChiuso.Font = New System.Drawing.Font("Tahoma", 8.75!, System.Drawing.FontStyle.Regular)
        Me.cSabChiuso.Location = New System.Drawing.Point(121, 44)
        Me.cSabChiuso.Name = "cSabChiuso"
        Me.cSabChiuso.Size = New System.Drawing.Size(76, 14)
        Me.cSabChiuso.TabIndex = 6
        Me.cSabChiuso.Text = "Sabato"
        '
        'lGiornoChiusura
        '
        Me.lGiornoChiusura.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.75!, System.Drawing.FontStyle.Bold)
        Me.lGiornoChiusura.Location = New System.Drawing.Point(4, 2)
        Me.lGiornoChiusura.Name = "lGiornoChiusura"
        Me.lGiornoChiusura.Size = New System.Drawing.Size(92, 18)
        Me.lGiornoChiusura.Text = "Giorni chiusura"
        '
        'CM
        '
        Me.CM.MenuItems.Add(Me.MI1)
        Me.CM.MenuItems.Add(Me.MI2)
        Me.CM.MenuItems.Add(Me.MI3)
        '
        'MI1
        '
        Me.MI1.Text = "Salva ed esci"
        '
        'MI2
        '
        Me.MI2.Text = "Ripristina dati"
        '
        'MI3
        '
        Me.MI3.Text = "Esci"
        '
        'LantaviaPulsantiera1
        '
        Me.LantaviaPulsantiera1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaPulsantiera1.Location = New System.Drawing.Point(0, 20)
        Me.LantaviaPulsantiera1.Name = "LantaviaPulsantiera1"
        Me.LantaviaPulsantiera1.Size = New System.Drawing.Size(240, 48)
        Me.LantaviaPulsantiera1.TabIndex = 22
        '
        'LantaviaTitolo1
        '
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.TabIndex = 19
        Me.LantaviaTitolo1.Titolo = "Gestione cliente"
        '
        'frmClienteMod
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.LantaviaPulsantiera1)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.TC)
        Me.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmClienteMod"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.TC.ResumeLayout(False)
        Me.Generale.ResumeLayout(False)
        Me.AltriDati.ResumeLayout(False)
        Me.Vari.ResumeLayout(False)
        Me.DatiContabili.ResumeLayout(False)
        Me.PA1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
