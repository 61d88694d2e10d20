Partial Public Class frmQtaArticolo
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lPrezzoCLI = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdConferma = New System.Windows.Forms.Button
        Me.panelValori = New System.Windows.Forms.Panel
        Me.cValoreLordo = New System.Windows.Forms.Label
        Me.cValoreNetto = New System.Windows.Forms.Label
        Me.lEuroNetto = New System.Windows.Forms.Label
        Me.lValoreNetto = New System.Windows.Forms.Label
        Me.lEuroLordo = New System.Windows.Forms.Label
        Me.lValoreLordo = New System.Windows.Forms.Label
        Me.panelInfo = New System.Windows.Forms.Panel
        Me.lblInfo = New System.Windows.Forms.Label
        Me.lPercIVA = New System.Windows.Forms.Label
        Me.cQuantita = New System.Windows.Forms.TextBox
        Me.lQuantita = New System.Windows.Forms.Label
        Me.lAliquotaIVA = New System.Windows.Forms.Label
        Me.lArticolo = New System.Windows.Forms.Label
        Me.lDisponibili = New System.Windows.Forms.Label
        Me.lDisp = New System.Windows.Forms.Label
        Me.lPercSc1 = New System.Windows.Forms.Label
        Me.lPercSconto1 = New System.Windows.Forms.Label
        Me.lPercSc2 = New System.Windows.Forms.Label
        Me.lPercSconto2 = New System.Windows.Forms.Label
        Me.lQuantita2 = New System.Windows.Forms.Label
        Me.cQuantita2 = New System.Windows.Forms.TextBox
        Me.cCodArticolo = New System.Windows.Forms.Label
        Me.cDesArticolo = New System.Windows.Forms.Label
        Me.cPrezzoCLI = New System.Windows.Forms.Label
        Me.cAliquotaIVA = New System.Windows.Forms.Label
        Me.cPercSconto1 = New System.Windows.Forms.TextBox
        Me.cPercSconto2 = New System.Windows.Forms.TextBox
        Me.cUnitaMisura = New System.Windows.Forms.Label
        Me.cUnitaMisura2 = New System.Windows.Forms.Label
        Me.lLotto = New System.Windows.Forms.Label
        Me.cLotto = New System.Windows.Forms.TextBox
        Me.cPercSconto3 = New System.Windows.Forms.TextBox
        Me.lPercSc3 = New System.Windows.Forms.Label
        Me.lPercSconto3 = New System.Windows.Forms.Label
        Me.lDisp2 = New System.Windows.Forms.Label
        Me.cQtaPrec = New System.Windows.Forms.TextBox
        Me.lQtaPrec = New System.Windows.Forms.Label
        Me.cUMPrec = New System.Windows.Forms.Label
        Me.cPrezzoUnitario = New System.Windows.Forms.TextBox
        Me.lPrezzoUnitario = New System.Windows.Forms.Label
        Me.lPromo = New System.Windows.Forms.Label
        Me.lblSegnoPiu = New System.Windows.Forms.Label
        Me.lblCausale = New System.Windows.Forms.Label
        Me.cmdDettaglio = New System.Windows.Forms.Button
        Me.cbLotti = New System.Windows.Forms.ComboBox
        Me.LantaviaTitolo1 = New LANTAVIATitolo
        Me.LantaviaTastierino1 = New LANTAVIATastierino
        Me.panelValori.SuspendLayout()
        Me.panelInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'lPrezzoCLI
        '
        Me.lPrezzoCLI.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.75!, System.Drawing.FontStyle.Bold)
        Me.lPrezzoCLI.Location = New System.Drawing.Point(4, 82)
        Me.lPrezzoCLI.Name = "lPrezzoCLI"
        Me.lPrezzoCLI.Size = New System.Drawing.Size(52, 16)
        Me.lPrezzoCLI.Text = "P.Cliente"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdCancel.Location = New System.Drawing.Point(160, 220)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(78, 26)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "Annulla"
        '
        'cmdConferma
        '
        Me.cmdConferma.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdConferma.Font = New System.Drawing.Font("Tahoma", 9.5!, System.Drawing.FontStyle.Bold)
        Me.cmdConferma.Location = New System.Drawing.Point(160, 188)
        Me.cmdConferma.Name = "cmdConferma"
        Me.cmdConferma.Size = New System.Drawing.Size(78, 26)
        Me.cmdConferma.TabIndex = 6
        Me.cmdConferma.Text = "Conferma"
        '
        'panelValori
        '
        Me.panelValori.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panelValori.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.panelValori.Controls.Add(Me.cValoreLordo)
        Me.panelValori.Controls.Add(Me.cValoreNetto)
        Me.panelValori.Controls.Add(Me.lEuroNetto)
        Me.panelValori.Controls.Add(Me.lValoreNetto)
        Me.panelValori.Controls.Add(Me.lEuroLordo)
        Me.panelValori.Controls.Add(Me.lValoreLordo)
        Me.panelValori.Controls.Add(Me.panelInfo)
        Me.panelValori.Location = New System.Drawing.Point(80, 278)
        Me.panelValori.Name = "panelValori"
        Me.panelValori.Size = New System.Drawing.Size(158, 42)
        '
        'cValoreLordo
        '
        Me.cValoreLordo.Location = New System.Drawing.Point(69, 20)
        Me.cValoreLordo.Name = "cValoreLordo"
        Me.cValoreLordo.Size = New System.Drawing.Size(83, 16)
        Me.cValoreLordo.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cValoreNetto
        '
        Me.cValoreNetto.Location = New System.Drawing.Point(69, 2)
        Me.cValoreNetto.Name = "cValoreNetto"
        Me.cValoreNetto.Size = New System.Drawing.Size(83, 16)
        Me.cValoreNetto.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lEuroNetto
        '
        Me.lEuroNetto.Location = New System.Drawing.Point(47, 2)
        Me.lEuroNetto.Name = "lEuroNetto"
        Me.lEuroNetto.Size = New System.Drawing.Size(18, 16)
        Me.lEuroNetto.Text = "€"
        '
        'lValoreNetto
        '
        Me.lValoreNetto.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lValoreNetto.Location = New System.Drawing.Point(3, 2)
        Me.lValoreNetto.Name = "lValoreNetto"
        Me.lValoreNetto.Size = New System.Drawing.Size(46, 16)
        Me.lValoreNetto.Text = "Netto"
        '
        'lEuroLordo
        '
        Me.lEuroLordo.Location = New System.Drawing.Point(47, 20)
        Me.lEuroLordo.Name = "lEuroLordo"
        Me.lEuroLordo.Size = New System.Drawing.Size(18, 16)
        Me.lEuroLordo.Text = "€"
        '
        'lValoreLordo
        '
        Me.lValoreLordo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lValoreLordo.Location = New System.Drawing.Point(3, 20)
        Me.lValoreLordo.Name = "lValoreLordo"
        Me.lValoreLordo.Size = New System.Drawing.Size(46, 16)
        Me.lValoreLordo.Text = "Lordo"
        '
        'panelInfo
        '
        Me.panelInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panelInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.panelInfo.Controls.Add(Me.lblInfo)
        Me.panelInfo.Location = New System.Drawing.Point(0, 1)
        Me.panelInfo.Name = "panelInfo"
        Me.panelInfo.Size = New System.Drawing.Size(158, 38)
        '
        'lblInfo
        '
        Me.lblInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblInfo.Location = New System.Drawing.Point(2, 0)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(158, 38)
        Me.lblInfo.Text = "Informazioni "
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lPercIVA
        '
        Me.lPercIVA.Location = New System.Drawing.Point(160, 80)
        Me.lPercIVA.Name = "lPercIVA"
        Me.lPercIVA.Size = New System.Drawing.Size(18, 16)
        Me.lPercIVA.Text = "%"
        '
        'cQuantita
        '
        Me.cQuantita.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.cQuantita.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cQuantita.Location = New System.Drawing.Point(43, 124)
        Me.cQuantita.Name = "cQuantita"
        Me.cQuantita.Size = New System.Drawing.Size(54, 24)
        Me.cQuantita.TabIndex = 1
        '
        'lQuantita
        '
        Me.lQuantita.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.lQuantita.Location = New System.Drawing.Point(2, 127)
        Me.lQuantita.Name = "lQuantita"
        Me.lQuantita.Size = New System.Drawing.Size(41, 22)
        Me.lQuantita.Text = "Q.tà"
        '
        'lAliquotaIVA
        '
        Me.lAliquotaIVA.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lAliquotaIVA.Location = New System.Drawing.Point(126, 80)
        Me.lAliquotaIVA.Name = "lAliquotaIVA"
        Me.lAliquotaIVA.Size = New System.Drawing.Size(34, 16)
        Me.lAliquotaIVA.Text = "IVA"
        '
        'lArticolo
        '
        Me.lArticolo.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.lArticolo.Location = New System.Drawing.Point(2, 22)
        Me.lArticolo.Name = "lArticolo"
        Me.lArticolo.Size = New System.Drawing.Size(59, 22)
        Me.lArticolo.Text = "Articolo"
        '
        'lDisponibili
        '
        Me.lDisponibili.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.lDisponibili.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lDisponibili.Location = New System.Drawing.Point(3, 150)
        Me.lDisponibili.Name = "lDisponibili"
        Me.lDisponibili.Size = New System.Drawing.Size(39, 18)
        Me.lDisponibili.Text = "Disp."
        '
        'lDisp
        '
        Me.lDisp.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.lDisp.Location = New System.Drawing.Point(58, 152)
        Me.lDisp.Name = "lDisp"
        Me.lDisp.Size = New System.Drawing.Size(69, 18)
        Me.lDisp.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lPercSc1
        '
        Me.lPercSc1.Location = New System.Drawing.Point(160, 96)
        Me.lPercSc1.Name = "lPercSc1"
        Me.lPercSc1.Size = New System.Drawing.Size(18, 16)
        Me.lPercSc1.Text = "%"
        '
        'lPercSconto1
        '
        Me.lPercSconto1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lPercSconto1.Location = New System.Drawing.Point(126, 96)
        Me.lPercSconto1.Name = "lPercSconto1"
        Me.lPercSconto1.Size = New System.Drawing.Size(34, 16)
        Me.lPercSconto1.Text = "Sc.1"
        '
        'lPercSc2
        '
        Me.lPercSc2.Location = New System.Drawing.Point(160, 112)
        Me.lPercSc2.Name = "lPercSc2"
        Me.lPercSc2.Size = New System.Drawing.Size(18, 16)
        Me.lPercSc2.Text = "%"
        '
        'lPercSconto2
        '
        Me.lPercSconto2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lPercSconto2.Location = New System.Drawing.Point(126, 112)
        Me.lPercSconto2.Name = "lPercSconto2"
        Me.lPercSconto2.Size = New System.Drawing.Size(34, 16)
        Me.lPercSconto2.Text = "Sc.2"
        '
        'lQuantita2
        '
        Me.lQuantita2.Location = New System.Drawing.Point(2, 199)
        Me.lQuantita2.Name = "lQuantita2"
        Me.lQuantita2.Size = New System.Drawing.Size(53, 16)
        Me.lQuantita2.Text = "II Q.tà"
        '
        'cQuantita2
        '
        Me.cQuantita2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cQuantita2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cQuantita2.Location = New System.Drawing.Point(56, 197)
        Me.cQuantita2.MaxLength = 6
        Me.cQuantita2.Name = "cQuantita2"
        Me.cQuantita2.Size = New System.Drawing.Size(63, 21)
        Me.cQuantita2.TabIndex = 38
        Me.cQuantita2.Text = "0"
        '
        'cCodArticolo
        '
        Me.cCodArticolo.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.cCodArticolo.Location = New System.Drawing.Point(61, 22)
        Me.cCodArticolo.Name = "cCodArticolo"
        Me.cCodArticolo.Size = New System.Drawing.Size(85, 22)
        '
        'cDesArticolo
        '
        Me.cDesArticolo.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cDesArticolo.ForeColor = System.Drawing.Color.Black
        Me.cDesArticolo.Location = New System.Drawing.Point(2, 42)
        Me.cDesArticolo.Name = "cDesArticolo"
        Me.cDesArticolo.Size = New System.Drawing.Size(236, 37)
        '
        'cPrezzoCLI
        '
        Me.cPrezzoCLI.Location = New System.Drawing.Point(61, 83)
        Me.cPrezzoCLI.Name = "cPrezzoCLI"
        Me.cPrezzoCLI.Size = New System.Drawing.Size(58, 16)
        Me.cPrezzoCLI.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cAliquotaIVA
        '
        Me.cAliquotaIVA.BackColor = System.Drawing.Color.White
        Me.cAliquotaIVA.Location = New System.Drawing.Point(180, 80)
        Me.cAliquotaIVA.Name = "cAliquotaIVA"
        Me.cAliquotaIVA.Size = New System.Drawing.Size(52, 16)
        Me.cAliquotaIVA.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cPercSconto1
        '
        Me.cPercSconto1.BackColor = System.Drawing.Color.White
        Me.cPercSconto1.Location = New System.Drawing.Point(180, 97)
        Me.cPercSconto1.Name = "cPercSconto1"
        Me.cPercSconto1.Size = New System.Drawing.Size(52, 21)
        Me.cPercSconto1.TabIndex = 3
        '
        'cPercSconto2
        '
        Me.cPercSconto2.BackColor = System.Drawing.Color.White
        Me.cPercSconto2.Location = New System.Drawing.Point(180, 112)
        Me.cPercSconto2.Name = "cPercSconto2"
        Me.cPercSconto2.Size = New System.Drawing.Size(52, 21)
        Me.cPercSconto2.TabIndex = 4
        '
        'cUnitaMisura
        '
        Me.cUnitaMisura.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.cUnitaMisura.Location = New System.Drawing.Point(98, 125)
        Me.cUnitaMisura.Name = "cUnitaMisura"
        Me.cUnitaMisura.Size = New System.Drawing.Size(23, 22)
        '
        'cUnitaMisura2
        '
        Me.cUnitaMisura2.Location = New System.Drawing.Point(126, 199)
        Me.cUnitaMisura2.Name = "cUnitaMisura2"
        Me.cUnitaMisura2.Size = New System.Drawing.Size(23, 16)
        '
        'lLotto
        '
        Me.lLotto.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.lLotto.Location = New System.Drawing.Point(2, 174)
        Me.lLotto.Name = "lLotto"
        Me.lLotto.Size = New System.Drawing.Size(53, 22)
        Me.lLotto.Text = "Lotto"
        '
        'cLotto
        '
        Me.cLotto.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.cLotto.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cLotto.Location = New System.Drawing.Point(55, 171)
        Me.cLotto.MaxLength = 20
        Me.cLotto.Name = "cLotto"
        Me.cLotto.Size = New System.Drawing.Size(103, 24)
        Me.cLotto.TabIndex = 2
        Me.cLotto.Visible = False
        '
        'cPercSconto3
        '
        Me.cPercSconto3.BackColor = System.Drawing.Color.White
        Me.cPercSconto3.Location = New System.Drawing.Point(180, 127)
        Me.cPercSconto3.Name = "cPercSconto3"
        Me.cPercSconto3.Size = New System.Drawing.Size(52, 21)
        Me.cPercSconto3.TabIndex = 5
        Me.cPercSconto3.Visible = False
        '
        'lPercSc3
        '
        Me.lPercSc3.Location = New System.Drawing.Point(160, 127)
        Me.lPercSc3.Name = "lPercSc3"
        Me.lPercSc3.Size = New System.Drawing.Size(18, 16)
        Me.lPercSc3.Text = "%"
        Me.lPercSc3.Visible = False
        '
        'lPercSconto3
        '
        Me.lPercSconto3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lPercSconto3.Location = New System.Drawing.Point(126, 127)
        Me.lPercSconto3.Name = "lPercSconto3"
        Me.lPercSconto3.Size = New System.Drawing.Size(34, 16)
        Me.lPercSconto3.Text = "Sc.3"
        Me.lPercSconto3.Visible = False
        '
        'lDisp2
        '
        Me.lDisp2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lDisp2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lDisp2.Location = New System.Drawing.Point(4, 244)
        Me.lDisp2.Name = "lDisp2"
        Me.lDisp2.Size = New System.Drawing.Size(72, 10)
        Me.lDisp2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cQtaPrec
        '
        Me.cQtaPrec.Enabled = False
        Me.cQtaPrec.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cQtaPrec.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cQtaPrec.Location = New System.Drawing.Point(56, 219)
        Me.cQtaPrec.Name = "cQtaPrec"
        Me.cQtaPrec.Size = New System.Drawing.Size(62, 21)
        Me.cQtaPrec.TabIndex = 7
        Me.cQtaPrec.Text = "0"
        '
        'lQtaPrec
        '
        Me.lQtaPrec.Location = New System.Drawing.Point(2, 222)
        Me.lQtaPrec.Name = "lQtaPrec"
        Me.lQtaPrec.Size = New System.Drawing.Size(53, 16)
        Me.lQtaPrec.Text = "Qtà prec"
        '
        'cUMPrec
        '
        Me.cUMPrec.Location = New System.Drawing.Point(125, 221)
        Me.cUMPrec.Name = "cUMPrec"
        Me.cUMPrec.Size = New System.Drawing.Size(23, 16)
        '
        'cPrezzoUnitario
        '
        Me.cPrezzoUnitario.Enabled = False
        Me.cPrezzoUnitario.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cPrezzoUnitario.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cPrezzoUnitario.Location = New System.Drawing.Point(56, 102)
        Me.cPrezzoUnitario.Name = "cPrezzoUnitario"
        Me.cPrezzoUnitario.Size = New System.Drawing.Size(64, 21)
        Me.cPrezzoUnitario.TabIndex = 2
        Me.cPrezzoUnitario.Text = "0"
        '
        'lPrezzoUnitario
        '
        Me.lPrezzoUnitario.Location = New System.Drawing.Point(3, 104)
        Me.lPrezzoUnitario.Name = "lPrezzoUnitario"
        Me.lPrezzoUnitario.Size = New System.Drawing.Size(53, 16)
        Me.lPrezzoUnitario.Text = "Prezzo"
        '
        'lPromo
        '
        Me.lPromo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lPromo.Location = New System.Drawing.Point(128, 62)
        Me.lPromo.Name = "lPromo"
        Me.lPromo.Size = New System.Drawing.Size(110, 16)
        Me.lPromo.Text = "In Promozione"
        Me.lPromo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblSegnoPiu
        '
        Me.lblSegnoPiu.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.lblSegnoPiu.Location = New System.Drawing.Point(38, 151)
        Me.lblSegnoPiu.Name = "lblSegnoPiu"
        Me.lblSegnoPiu.Size = New System.Drawing.Size(14, 18)
        Me.lblSegnoPiu.Text = "+"
        Me.lblSegnoPiu.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblCausale
        '
        Me.lblCausale.Font = New System.Drawing.Font("Tahoma", 8.5!, System.Drawing.FontStyle.Regular)
        Me.lblCausale.Location = New System.Drawing.Point(150, 22)
        Me.lblCausale.Name = "lblCausale"
        Me.lblCausale.Size = New System.Drawing.Size(88, 22)
        Me.lblCausale.Text = "Causale Riga"
        Me.lblCausale.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cmdDettaglio
        '
        Me.cmdDettaglio.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDettaglio.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdDettaglio.Location = New System.Drawing.Point(160, 251)
        Me.cmdDettaglio.Name = "cmdDettaglio"
        Me.cmdDettaglio.Size = New System.Drawing.Size(78, 26)
        Me.cmdDettaglio.TabIndex = 99
        Me.cmdDettaglio.Text = "Dettaglio"
        '
        'cbLotti
        '
        Me.cbLotti.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cbLotti.Location = New System.Drawing.Point(55, 172)
        Me.cbLotti.Name = "cbLotti"
        Me.cbLotti.Size = New System.Drawing.Size(103, 22)
        Me.cbLotti.TabIndex = 100
        '
        'LantaviaTitolo1
        '
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular)
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.TabIndex = 69
        Me.LantaviaTitolo1.Titolo = "Quantità articolo"
        '
        'LantaviaTastierino1
        '
        Me.LantaviaTastierino1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular)
        Me.LantaviaTastierino1.Location = New System.Drawing.Point(10, 258)
        Me.LantaviaTastierino1.Name = "LantaviaTastierino1"
        Me.LantaviaTastierino1.Size = New System.Drawing.Size(150, 150)
        Me.LantaviaTastierino1.TabIndex = 39
        Me.LantaviaTastierino1.Visible = False
        '
        'frmQtaArticolo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.cQuantita)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.LantaviaTastierino1)
        Me.Controls.Add(Me.panelValori)
        Me.Controls.Add(Me.lblCausale)
        Me.Controls.Add(Me.lblSegnoPiu)
        Me.Controls.Add(Me.cLotto)
        Me.Controls.Add(Me.lPromo)
        Me.Controls.Add(Me.lPrezzoUnitario)
        Me.Controls.Add(Me.cPrezzoUnitario)
        Me.Controls.Add(Me.cUMPrec)
        Me.Controls.Add(Me.cQtaPrec)
        Me.Controls.Add(Me.lQtaPrec)
        Me.Controls.Add(Me.lDisp2)
        Me.Controls.Add(Me.cPercSconto3)
        Me.Controls.Add(Me.lPercSc3)
        Me.Controls.Add(Me.lPercSconto3)
        Me.Controls.Add(Me.lLotto)
        Me.Controls.Add(Me.cUnitaMisura2)
        Me.Controls.Add(Me.cUnitaMisura)
        Me.Controls.Add(Me.cPercSconto2)
        Me.Controls.Add(Me.cPercSconto1)
        Me.Controls.Add(Me.cAliquotaIVA)
        Me.Controls.Add(Me.cPrezzoCLI)
        Me.Controls.Add(Me.cDesArticolo)
        Me.Controls.Add(Me.cCodArticolo)
        Me.Controls.Add(Me.lQuantita2)
        Me.Controls.Add(Me.lPercSc2)
        Me.Controls.Add(Me.lPercSconto2)
        Me.Controls.Add(Me.lPercSc1)
        Me.Controls.Add(Me.lPercSconto1)
        Me.Controls.Add(Me.lDisp)
        Me.Controls.Add(Me.lDisponibili)
        Me.Controls.Add(Me.lPrezzoCLI)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdConferma)
        Me.Controls.Add(Me.lPercIVA)
        Me.Controls.Add(Me.lQuantita)
        Me.Controls.Add(Me.lAliquotaIVA)
        Me.Controls.Add(Me.lArticolo)
        Me.Controls.Add(Me.cQuantita2)
        Me.Controls.Add(Me.cmdDettaglio)
        Me.Controls.Add(Me.cbLotti)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmQtaArticolo"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.panelValori.ResumeLayout(False)
        Me.panelInfo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
