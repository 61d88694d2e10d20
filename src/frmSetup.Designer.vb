Partial Public Class frmSetup
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)

    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata con l'utilizzo di Progettazione Windows Form. 
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetup))
        Me.panelPW = New System.Windows.Forms.Panel
        Me.Label20 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.cPW = New System.Windows.Forms.TextBox
        Me.panelSETUP = New System.Windows.Forms.Panel
        Me.TabCtrlSETUP = New System.Windows.Forms.TabControl
        Me.TabGenerale = New System.Windows.Forms.TabPage
        Me.cTargaAutomezzo = New System.Windows.Forms.TextBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.cPWMagProtetto = New System.Windows.Forms.TextBox
        Me.chkTCU = New System.Windows.Forms.CheckBox
        Me.cPassword = New System.Windows.Forms.TextBox
        Me.lPassword = New System.Windows.Forms.Label
        Me.lUtente = New System.Windows.Forms.Label
        Me.cUtente = New System.Windows.Forms.TextBox
        Me.cmdQUIT = New System.Windows.Forms.Button
        Me.lAgente = New System.Windows.Forms.Label
        Me.cAgente = New System.Windows.Forms.TextBox
        Me.lPWAdmin = New System.Windows.Forms.Label
        Me.cPWAdmin = New System.Windows.Forms.TextBox
        Me.chkDCU = New System.Windows.Forms.CheckBox
        Me.TabStampa = New System.Windows.Forms.TabPage
        Me.cBTFG = New System.Windows.Forms.TextBox
        Me.cBTGV = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.cCopie = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.cmbStampante = New System.Windows.Forms.ComboBox
        Me.cmbDataBit = New System.Windows.Forms.ComboBox
        Me.cmbStopBit = New System.Windows.Forms.ComboBox
        Me.cmbParity = New System.Windows.Forms.ComboBox
        Me.cmbBaud = New System.Windows.Forms.ComboBox
        Me.cmbPort = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabFlags = New System.Windows.Forms.TabPage
        Me.chkGestMag = New System.Windows.Forms.CheckBox
        Me.chkFAC = New System.Windows.Forms.CheckBox
        Me.chkForceRX = New System.Windows.Forms.CheckBox
        Me.cmbQIM = New System.Windows.Forms.ComboBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.btnDUD = New System.Windows.Forms.Button
        Me.Label19 = New System.Windows.Forms.Label
        Me.cmbArt = New System.Windows.Forms.ComboBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.cmbDisp = New System.Windows.Forms.ComboBox
        Me.chkResi = New System.Windows.Forms.CheckBox
        Me.TabTXRX = New System.Windows.Forms.TabPage
        Me.panelUP = New System.Windows.Forms.Panel
        Me.btnAnnulla = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.lblUP2 = New System.Windows.Forms.Label
        Me.lblUP1 = New System.Windows.Forms.Label
        Me.txtUP2 = New System.Windows.Forms.TextBox
        Me.txtUP1 = New System.Windows.Forms.TextBox
        Me.chkFTPIUseDNS = New System.Windows.Forms.CheckBox
        Me.btnTimeout = New System.Windows.Forms.Button
        Me.btnUPNSF = New System.Windows.Forms.Button
        Me.btnUPInt = New System.Windows.Forms.Button
        Me.btnUPExt = New System.Windows.Forms.Button
        Me.txtGPRSConn = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtNSFolder = New System.Windows.Forms.TextBox
        Me.txtIPInterno = New System.Windows.Forms.TextBox
        Me.txtIPEsterno = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.cmbTXRiordino = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.cmbRX = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.cmbTX = New System.Windows.Forms.ComboBox
        Me.cmdSI = New System.Windows.Forms.Button
        Me.cmdNO = New System.Windows.Forms.Button
        Me.panelDataOra = New System.Windows.Forms.Panel
        Me.DTPicker = New System.Windows.Forms.DateTimePicker
        Me.cMinuti = New System.Windows.Forms.TextBox
        Me.cOra = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.lData = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.LantaviaTitolo1 = New Dorvalin.LANTAVIATitolo
        Me.panelPW.SuspendLayout()
        Me.panelSETUP.SuspendLayout()
        Me.TabCtrlSETUP.SuspendLayout()
        Me.TabGenerale.SuspendLayout()
        Me.TabStampa.SuspendLayout()
        Me.TabFlags.SuspendLayout()
        Me.TabTXRX.SuspendLayout()
        Me.panelUP.SuspendLayout()
        Me.panelDataOra.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelPW
        '
        Me.panelPW.BackColor = System.Drawing.Color.Ivory
        Me.panelPW.Controls.Add(Me.Label20)
        Me.panelPW.Controls.Add(Me.PictureBox1)
        Me.panelPW.Controls.Add(Me.cPW)
        Me.panelPW.Location = New System.Drawing.Point(0, 23)
        Me.panelPW.Name = "panelPW"
        Me.panelPW.Size = New System.Drawing.Size(240, 214)
        '
        'Label20
        '
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.Label20.Location = New System.Drawing.Point(112, 16)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(120, 42)
        Me.Label20.Text = "Inserire password..."
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(8, 4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(88, 88)
        '
        'cPW
        '
        Me.cPW.AcceptsReturn = True
        Me.cPW.AcceptsTab = True
        Me.cPW.Location = New System.Drawing.Point(112, 70)
        Me.cPW.Name = "cPW"
        Me.cPW.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.cPW.Size = New System.Drawing.Size(116, 21)
        Me.cPW.TabIndex = 2
        '
        'panelSETUP
        '
        Me.panelSETUP.BackColor = System.Drawing.Color.Ivory
        Me.panelSETUP.Controls.Add(Me.TabCtrlSETUP)
        Me.panelSETUP.Location = New System.Drawing.Point(0, 23)
        Me.panelSETUP.Name = "panelSETUP"
        Me.panelSETUP.Size = New System.Drawing.Size(240, 214)
        '
        'TabCtrlSETUP
        '
        Me.TabCtrlSETUP.Controls.Add(Me.TabGenerale)
        Me.TabCtrlSETUP.Controls.Add(Me.TabStampa)
        Me.TabCtrlSETUP.Controls.Add(Me.TabFlags)
        Me.TabCtrlSETUP.Controls.Add(Me.TabTXRX)
        Me.TabCtrlSETUP.Location = New System.Drawing.Point(0, 0)
        Me.TabCtrlSETUP.Name = "TabCtrlSETUP"
        Me.TabCtrlSETUP.SelectedIndex = 0
        Me.TabCtrlSETUP.Size = New System.Drawing.Size(240, 215)
        Me.TabCtrlSETUP.TabIndex = 0
        '
        'TabGenerale
        '
        Me.TabGenerale.BackColor = System.Drawing.Color.Ivory
        Me.TabGenerale.Controls.Add(Me.cTargaAutomezzo)
        Me.TabGenerale.Controls.Add(Me.Label23)
        Me.TabGenerale.Controls.Add(Me.Label22)
        Me.TabGenerale.Controls.Add(Me.cPWMagProtetto)
        Me.TabGenerale.Controls.Add(Me.chkTCU)
        Me.TabGenerale.Controls.Add(Me.cPassword)
        Me.TabGenerale.Controls.Add(Me.lPassword)
        Me.TabGenerale.Controls.Add(Me.lUtente)
        Me.TabGenerale.Controls.Add(Me.cUtente)
        Me.TabGenerale.Controls.Add(Me.cmdQUIT)
        Me.TabGenerale.Controls.Add(Me.lAgente)
        Me.TabGenerale.Controls.Add(Me.cAgente)
        Me.TabGenerale.Controls.Add(Me.lPWAdmin)
        Me.TabGenerale.Controls.Add(Me.cPWAdmin)
        Me.TabGenerale.Controls.Add(Me.chkDCU)
        Me.TabGenerale.Location = New System.Drawing.Point(0, 0)
        Me.TabGenerale.Name = "TabGenerale"
        Me.TabGenerale.Size = New System.Drawing.Size(240, 192)
        Me.TabGenerale.Text = "Generale"
        '
        'cTargaAutomezzo
        '
        Me.cTargaAutomezzo.AcceptsReturn = True
        Me.cTargaAutomezzo.AcceptsTab = True
        Me.cTargaAutomezzo.Location = New System.Drawing.Point(78, 132)
        Me.cTargaAutomezzo.MaxLength = 12
        Me.cTargaAutomezzo.Name = "cTargaAutomezzo"
        Me.cTargaAutomezzo.Size = New System.Drawing.Size(128, 21)
        Me.cTargaAutomezzo.TabIndex = 15
        '
        'Label23
        '
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label23.Location = New System.Drawing.Point(4, 133)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(70, 18)
        Me.Label23.Text = "Targa aut."
        '
        'Label22
        '
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label22.Location = New System.Drawing.Point(4, 112)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(70, 18)
        Me.Label22.Text = "Pw Magaz."
        '
        'cPWMagProtetto
        '
        Me.cPWMagProtetto.AcceptsReturn = True
        Me.cPWMagProtetto.AcceptsTab = True
        Me.cPWMagProtetto.Location = New System.Drawing.Point(78, 110)
        Me.cPWMagProtetto.Name = "cPWMagProtetto"
        Me.cPWMagProtetto.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.cPWMagProtetto.Size = New System.Drawing.Size(128, 21)
        Me.cPWMagProtetto.TabIndex = 1
        '
        'chkTCU
        '
        Me.chkTCU.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.75!, System.Drawing.FontStyle.Bold)
        Me.chkTCU.Location = New System.Drawing.Point(8, 170)
        Me.chkTCU.Name = "chkTCU"
        Me.chkTCU.Size = New System.Drawing.Size(204, 18)
        Me.chkTCU.TabIndex = 2
        Me.chkTCU.Text = "Utente abilitato al cambio Ora"
        '
        'cPassword
        '
        Me.cPassword.AcceptsReturn = True
        Me.cPassword.AcceptsTab = True
        Me.cPassword.Location = New System.Drawing.Point(78, 88)
        Me.cPassword.Name = "cPassword"
        Me.cPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.cPassword.Size = New System.Drawing.Size(128, 21)
        Me.cPassword.TabIndex = 3
        '
        'lPassword
        '
        Me.lPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lPassword.Location = New System.Drawing.Point(4, 89)
        Me.lPassword.Name = "lPassword"
        Me.lPassword.Size = New System.Drawing.Size(70, 18)
        Me.lPassword.Text = "Pw Utente"
        '
        'lUtente
        '
        Me.lUtente.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lUtente.Location = New System.Drawing.Point(4, 67)
        Me.lUtente.Name = "lUtente"
        Me.lUtente.Size = New System.Drawing.Size(70, 18)
        Me.lUtente.Text = "Utente"
        '
        'cUtente
        '
        Me.cUtente.AcceptsReturn = True
        Me.cUtente.AcceptsTab = True
        Me.cUtente.Location = New System.Drawing.Point(78, 66)
        Me.cUtente.Name = "cUtente"
        Me.cUtente.Size = New System.Drawing.Size(128, 21)
        Me.cUtente.TabIndex = 6
        '
        'cmdQUIT
        '
        Me.cmdQUIT.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.cmdQUIT.Location = New System.Drawing.Point(135, 44)
        Me.cmdQUIT.Name = "cmdQUIT"
        Me.cmdQUIT.Size = New System.Drawing.Size(102, 20)
        Me.cmdQUIT.TabIndex = 7
        Me.cmdQUIT.Text = "Chiusura App."
        '
        'lAgente
        '
        Me.lAgente.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lAgente.Location = New System.Drawing.Point(4, 46)
        Me.lAgente.Name = "lAgente"
        Me.lAgente.Size = New System.Drawing.Size(70, 18)
        Me.lAgente.Text = "Agente"
        '
        'cAgente
        '
        Me.cAgente.AcceptsReturn = True
        Me.cAgente.AcceptsTab = True
        Me.cAgente.Location = New System.Drawing.Point(78, 44)
        Me.cAgente.MaxLength = 3
        Me.cAgente.Name = "cAgente"
        Me.cAgente.Size = New System.Drawing.Size(51, 21)
        Me.cAgente.TabIndex = 9
        '
        'lPWAdmin
        '
        Me.lPWAdmin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lPWAdmin.Location = New System.Drawing.Point(4, 4)
        Me.lPWAdmin.Name = "lPWAdmin"
        Me.lPWAdmin.Size = New System.Drawing.Size(224, 18)
        Me.lPWAdmin.Text = "Cambia Password Amministratore"
        '
        'cPWAdmin
        '
        Me.cPWAdmin.AcceptsReturn = True
        Me.cPWAdmin.AcceptsTab = True
        Me.cPWAdmin.Location = New System.Drawing.Point(4, 22)
        Me.cPWAdmin.Name = "cPWAdmin"
        Me.cPWAdmin.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.cPWAdmin.Size = New System.Drawing.Size(224, 21)
        Me.cPWAdmin.TabIndex = 11
        '
        'chkDCU
        '
        Me.chkDCU.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Bold)
        Me.chkDCU.Location = New System.Drawing.Point(8, 152)
        Me.chkDCU.Name = "chkDCU"
        Me.chkDCU.Size = New System.Drawing.Size(204, 18)
        Me.chkDCU.TabIndex = 12
        Me.chkDCU.Text = "Utente abilitato al cambio Data"
        '
        'TabStampa
        '
        Me.TabStampa.BackColor = System.Drawing.Color.Ivory
        Me.TabStampa.Controls.Add(Me.cBTFG)
        Me.TabStampa.Controls.Add(Me.cBTGV)
        Me.TabStampa.Controls.Add(Me.Label16)
        Me.TabStampa.Controls.Add(Me.cCopie)
        Me.TabStampa.Controls.Add(Me.Label6)
        Me.TabStampa.Controls.Add(Me.cmbStampante)
        Me.TabStampa.Controls.Add(Me.cmbDataBit)
        Me.TabStampa.Controls.Add(Me.cmbStopBit)
        Me.TabStampa.Controls.Add(Me.cmbParity)
        Me.TabStampa.Controls.Add(Me.cmbBaud)
        Me.TabStampa.Controls.Add(Me.cmbPort)
        Me.TabStampa.Controls.Add(Me.Label5)
        Me.TabStampa.Controls.Add(Me.Label4)
        Me.TabStampa.Controls.Add(Me.Label3)
        Me.TabStampa.Controls.Add(Me.Label2)
        Me.TabStampa.Controls.Add(Me.Label1)
        Me.TabStampa.Location = New System.Drawing.Point(0, 0)
        Me.TabStampa.Name = "TabStampa"
        Me.TabStampa.Size = New System.Drawing.Size(232, 189)
        Me.TabStampa.Text = "Stampante"
        '
        'cBTFG
        '
        Me.cBTFG.AcceptsReturn = True
        Me.cBTFG.AcceptsTab = True
        Me.cBTFG.Location = New System.Drawing.Point(88, 152)
        Me.cBTFG.Name = "cBTFG"
        Me.cBTFG.Size = New System.Drawing.Size(140, 21)
        Me.cBTFG.TabIndex = 0
        '
        'cBTGV
        '
        Me.cBTGV.AcceptsReturn = True
        Me.cBTGV.AcceptsTab = True
        Me.cBTGV.Location = New System.Drawing.Point(88, 128)
        Me.cBTGV.Name = "cBTGV"
        Me.cBTGV.Size = New System.Drawing.Size(140, 21)
        Me.cBTGV.TabIndex = 1
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label16.Location = New System.Drawing.Point(4, 154)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(82, 18)
        Me.Label16.Text = "Stamp. BT FG"
        '
        'cCopie
        '
        Me.cCopie.AcceptsReturn = True
        Me.cCopie.AcceptsTab = True
        Me.cCopie.Location = New System.Drawing.Point(88, 104)
        Me.cCopie.MaxLength = 2
        Me.cCopie.Name = "cCopie"
        Me.cCopie.Size = New System.Drawing.Size(68, 21)
        Me.cCopie.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label6.Location = New System.Drawing.Point(4, 10)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(82, 16)
        Me.Label6.Text = "Stampante"
        '
        'cmbStampante
        '
        Me.cmbStampante.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cmbStampante.Items.Add("Intermec")
        Me.cmbStampante.Items.Add("RW420")
        Me.cmbStampante.Items.Add("DACOM")
        Me.cmbStampante.Items.Add("Custom S'Print")
        Me.cmbStampante.Items.Add("Krell KI 80")
        Me.cmbStampante.Items.Add("Citizen PD24")
        Me.cmbStampante.Location = New System.Drawing.Point(88, 8)
        Me.cmbStampante.Name = "cmbStampante"
        Me.cmbStampante.Size = New System.Drawing.Size(140, 20)
        Me.cmbStampante.TabIndex = 5
        '
        'cmbDataBit
        '
        Me.cmbDataBit.Items.Add("5")
        Me.cmbDataBit.Items.Add("6")
        Me.cmbDataBit.Items.Add("7")
        Me.cmbDataBit.Items.Add("8")
        Me.cmbDataBit.Location = New System.Drawing.Point(88, 80)
        Me.cmbDataBit.Name = "cmbDataBit"
        Me.cmbDataBit.Size = New System.Drawing.Size(68, 22)
        Me.cmbDataBit.TabIndex = 6
        '
        'cmbStopBit
        '
        Me.cmbStopBit.Items.Add("1")
        Me.cmbStopBit.Items.Add("1,5")
        Me.cmbStopBit.Items.Add("2")
        Me.cmbStopBit.Location = New System.Drawing.Point(160, 80)
        Me.cmbStopBit.Name = "cmbStopBit"
        Me.cmbStopBit.Size = New System.Drawing.Size(68, 22)
        Me.cmbStopBit.TabIndex = 7
        '
        'cmbParity
        '
        Me.cmbParity.Items.Add("None")
        Me.cmbParity.Items.Add("Odd")
        Me.cmbParity.Items.Add("Even")
        Me.cmbParity.Items.Add("Mark")
        Me.cmbParity.Items.Add("Space")
        Me.cmbParity.Location = New System.Drawing.Point(160, 56)
        Me.cmbParity.Name = "cmbParity"
        Me.cmbParity.Size = New System.Drawing.Size(68, 22)
        Me.cmbParity.TabIndex = 8
        '
        'cmbBaud
        '
        Me.cmbBaud.Items.Add("1200")
        Me.cmbBaud.Items.Add("2400")
        Me.cmbBaud.Items.Add("4800")
        Me.cmbBaud.Items.Add("9600")
        Me.cmbBaud.Items.Add("19200")
        Me.cmbBaud.Items.Add("38400")
        Me.cmbBaud.Items.Add("57600")
        Me.cmbBaud.Items.Add("115200")
        Me.cmbBaud.Location = New System.Drawing.Point(88, 56)
        Me.cmbBaud.Name = "cmbBaud"
        Me.cmbBaud.Size = New System.Drawing.Size(68, 22)
        Me.cmbBaud.TabIndex = 9
        '
        'cmbPort
        '
        Me.cmbPort.Items.Add("COM0")
        Me.cmbPort.Items.Add("COM1")
        Me.cmbPort.Items.Add("COM2")
        Me.cmbPort.Items.Add("COM3")
        Me.cmbPort.Items.Add("COM4")
        Me.cmbPort.Items.Add("COM5")
        Me.cmbPort.Items.Add("COM6")
        Me.cmbPort.Items.Add("COM7")
        Me.cmbPort.Items.Add("COM8")
        Me.cmbPort.Items.Add("COM9")
        Me.cmbPort.Location = New System.Drawing.Point(88, 32)
        Me.cmbPort.Name = "cmbPort"
        Me.cmbPort.Size = New System.Drawing.Size(140, 22)
        Me.cmbPort.TabIndex = 10
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.75!, System.Drawing.FontStyle.Bold)
        Me.Label5.Location = New System.Drawing.Point(4, 130)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(82, 16)
        Me.Label5.Text = "Stamp. BT GV"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label4.Location = New System.Drawing.Point(4, 106)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(82, 16)
        Me.Label4.Text = "N.Copie"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label3.Location = New System.Drawing.Point(4, 82)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(82, 16)
        Me.Label3.Text = "Data/Stop bit"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label2.Location = New System.Drawing.Point(4, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(82, 16)
        Me.Label2.Text = "Baud/Parity"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(4, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 16)
        Me.Label1.Text = "Port"
        '
        'TabFlags
        '
        Me.TabFlags.BackColor = System.Drawing.Color.Ivory
        Me.TabFlags.Controls.Add(Me.chkGestMag)
        Me.TabFlags.Controls.Add(Me.chkFAC)
        Me.TabFlags.Controls.Add(Me.chkForceRX)
        Me.TabFlags.Controls.Add(Me.cmbQIM)
        Me.TabFlags.Controls.Add(Me.Label21)
        Me.TabFlags.Controls.Add(Me.btnDUD)
        Me.TabFlags.Controls.Add(Me.Label19)
        Me.TabFlags.Controls.Add(Me.cmbArt)
        Me.TabFlags.Controls.Add(Me.Label18)
        Me.TabFlags.Controls.Add(Me.Label17)
        Me.TabFlags.Controls.Add(Me.cmbDisp)
        Me.TabFlags.Controls.Add(Me.chkResi)
        Me.TabFlags.Location = New System.Drawing.Point(0, 0)
        Me.TabFlags.Name = "TabFlags"
        Me.TabFlags.Size = New System.Drawing.Size(232, 189)
        Me.TabFlags.Text = "Flags"
        '
        'chkGestMag
        '
        Me.chkGestMag.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.chkGestMag.Location = New System.Drawing.Point(8, 0)
        Me.chkGestMag.Name = "chkGestMag"
        Me.chkGestMag.Size = New System.Drawing.Size(204, 18)
        Me.chkGestMag.TabIndex = 0
        Me.chkGestMag.Text = "Gestione Magazzino"
        '
        'chkFAC
        '
        Me.chkFAC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.chkFAC.Location = New System.Drawing.Point(8, 40)
        Me.chkFAC.Name = "chkFAC"
        Me.chkFAC.Size = New System.Drawing.Size(204, 18)
        Me.chkFAC.TabIndex = 1
        Me.chkFAC.Text = "Filtra Articoli CARICATI"
        '
        'chkForceRX
        '
        Me.chkForceRX.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Bold)
        Me.chkForceRX.Location = New System.Drawing.Point(8, 154)
        Me.chkForceRX.Name = "chkForceRX"
        Me.chkForceRX.Size = New System.Drawing.Size(216, 18)
        Me.chkForceRX.TabIndex = 2
        Me.chkForceRX.Text = "Forza Ricezione dopo Trasmissione"
        '
        'cmbQIM
        '
        Me.cmbQIM.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cmbQIM.Items.Add("Modifica")
        Me.cmbQIM.Items.Add("Somma")
        Me.cmbQIM.Location = New System.Drawing.Point(88, 83)
        Me.cmbQIM.Name = "cmbQIM"
        Me.cmbQIM.Size = New System.Drawing.Size(136, 20)
        Me.cmbQIM.TabIndex = 3
        '
        'Label21
        '
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label21.Location = New System.Drawing.Point(8, 85)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(70, 16)
        Me.Label21.Text = "Inser. Qtà"
        '
        'btnDUD
        '
        Me.btnDUD.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnDUD.Location = New System.Drawing.Point(88, 130)
        Me.btnDUD.Name = "btnDUD"
        Me.btnDUD.Size = New System.Drawing.Size(136, 22)
        Me.btnDUD.TabIndex = 5
        Me.btnDUD.Text = "08/03/2007"
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label19.Location = New System.Drawing.Point(8, 132)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(70, 16)
        Me.Label19.Text = "Ultimo Doc."
        '
        'cmbArt
        '
        Me.cmbArt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cmbArt.Items.Add("Lista completa")
        Me.cmbArt.Items.Add("Raggr. per Categoria")
        Me.cmbArt.Location = New System.Drawing.Point(88, 60)
        Me.cmbArt.Name = "cmbArt"
        Me.cmbArt.Size = New System.Drawing.Size(136, 20)
        Me.cmbArt.TabIndex = 7
        '
        'Label18
        '
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label18.Location = New System.Drawing.Point(8, 62)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(70, 16)
        Me.Label18.Text = "Articoli"
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Bold)
        Me.Label17.Location = New System.Drawing.Point(8, 108)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(70, 16)
        Me.Label17.Text = "Disponibilità"
        '
        'cmbDisp
        '
        Me.cmbDisp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cmbDisp.Items.Add("Non superabile")
        Me.cmbDisp.Items.Add("Superabile")
        Me.cmbDisp.Items.Add("Si, con segnalazione")
        Me.cmbDisp.Location = New System.Drawing.Point(88, 106)
        Me.cmbDisp.Name = "cmbDisp"
        Me.cmbDisp.Size = New System.Drawing.Size(136, 20)
        Me.cmbDisp.TabIndex = 10
        '
        'chkResi
        '
        Me.chkResi.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.chkResi.Location = New System.Drawing.Point(8, 20)
        Me.chkResi.Name = "chkResi"
        Me.chkResi.Size = New System.Drawing.Size(204, 18)
        Me.chkResi.TabIndex = 11
        Me.chkResi.Text = "Abilita Resi su RIORDINO"
        '
        'TabTXRX
        '
        Me.TabTXRX.BackColor = System.Drawing.Color.Ivory
        Me.TabTXRX.Controls.Add(Me.panelUP)
        Me.TabTXRX.Controls.Add(Me.chkFTPIUseDNS)
        Me.TabTXRX.Controls.Add(Me.btnTimeout)
        Me.TabTXRX.Controls.Add(Me.btnUPNSF)
        Me.TabTXRX.Controls.Add(Me.btnUPInt)
        Me.TabTXRX.Controls.Add(Me.btnUPExt)
        Me.TabTXRX.Controls.Add(Me.txtGPRSConn)
        Me.TabTXRX.Controls.Add(Me.Label13)
        Me.TabTXRX.Controls.Add(Me.txtNSFolder)
        Me.TabTXRX.Controls.Add(Me.txtIPInterno)
        Me.TabTXRX.Controls.Add(Me.txtIPEsterno)
        Me.TabTXRX.Controls.Add(Me.Label12)
        Me.TabTXRX.Controls.Add(Me.Label11)
        Me.TabTXRX.Controls.Add(Me.Label10)
        Me.TabTXRX.Controls.Add(Me.Label9)
        Me.TabTXRX.Controls.Add(Me.cmbTXRiordino)
        Me.TabTXRX.Controls.Add(Me.Label8)
        Me.TabTXRX.Controls.Add(Me.cmbRX)
        Me.TabTXRX.Controls.Add(Me.Label7)
        Me.TabTXRX.Controls.Add(Me.cmbTX)
        Me.TabTXRX.Location = New System.Drawing.Point(0, 0)
        Me.TabTXRX.Name = "TabTXRX"
        Me.TabTXRX.Size = New System.Drawing.Size(232, 189)
        Me.TabTXRX.Text = "Tx/Rx"
        '
        'panelUP
        '
        Me.panelUP.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.panelUP.Controls.Add(Me.btnAnnulla)
        Me.panelUP.Controls.Add(Me.btnOk)
        Me.panelUP.Controls.Add(Me.lblUP2)
        Me.panelUP.Controls.Add(Me.lblUP1)
        Me.panelUP.Controls.Add(Me.txtUP2)
        Me.panelUP.Controls.Add(Me.txtUP1)
        Me.panelUP.Location = New System.Drawing.Point(5, 71)
        Me.panelUP.Name = "panelUP"
        Me.panelUP.Size = New System.Drawing.Size(232, 105)
        Me.panelUP.Visible = False
        '
        'btnAnnulla
        '
        Me.btnAnnulla.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnAnnulla.Location = New System.Drawing.Point(164, 39)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(64, 24)
        Me.btnAnnulla.TabIndex = 0
        Me.btnAnnulla.Text = "Annulla"
        '
        'btnOk
        '
        Me.btnOk.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnOk.Location = New System.Drawing.Point(164, 71)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(64, 24)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "Ok"
        '
        'lblUP2
        '
        Me.lblUP2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblUP2.Location = New System.Drawing.Point(4, 59)
        Me.lblUP2.Name = "lblUP2"
        Me.lblUP2.Size = New System.Drawing.Size(150, 16)
        Me.lblUP2.Text = "Password"
        '
        'lblUP1
        '
        Me.lblUP1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblUP1.Location = New System.Drawing.Point(4, 15)
        Me.lblUP1.Name = "lblUP1"
        Me.lblUP1.Size = New System.Drawing.Size(150, 16)
        Me.lblUP1.Text = "Utente"
        '
        'txtUP2
        '
        Me.txtUP2.Location = New System.Drawing.Point(4, 75)
        Me.txtUP2.Name = "txtUP2"
        Me.txtUP2.Size = New System.Drawing.Size(150, 21)
        Me.txtUP2.TabIndex = 4
        '
        'txtUP1
        '
        Me.txtUP1.Location = New System.Drawing.Point(4, 31)
        Me.txtUP1.Name = "txtUP1"
        Me.txtUP1.Size = New System.Drawing.Size(150, 21)
        Me.txtUP1.TabIndex = 5
        '
        'chkFTPIUseDNS
        '
        Me.chkFTPIUseDNS.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Bold)
        Me.chkFTPIUseDNS.Location = New System.Drawing.Point(4, 116)
        Me.chkFTPIUseDNS.Name = "chkFTPIUseDNS"
        Me.chkFTPIUseDNS.Size = New System.Drawing.Size(204, 18)
        Me.chkFTPIUseDNS.TabIndex = 1
        Me.chkFTPIUseDNS.Text = "Use DNS Resolve su FTP-RADIO"
        '
        'btnTimeout
        '
        Me.btnTimeout.Location = New System.Drawing.Point(212, 156)
        Me.btnTimeout.Name = "btnTimeout"
        Me.btnTimeout.Size = New System.Drawing.Size(20, 22)
        Me.btnTimeout.TabIndex = 2
        Me.btnTimeout.Text = ".."
        '
        'btnUPNSF
        '
        Me.btnUPNSF.Location = New System.Drawing.Point(212, 134)
        Me.btnUPNSF.Name = "btnUPNSF"
        Me.btnUPNSF.Size = New System.Drawing.Size(20, 22)
        Me.btnUPNSF.TabIndex = 3
        Me.btnUPNSF.Text = ".."
        '
        'btnUPInt
        '
        Me.btnUPInt.Location = New System.Drawing.Point(212, 94)
        Me.btnUPInt.Name = "btnUPInt"
        Me.btnUPInt.Size = New System.Drawing.Size(20, 22)
        Me.btnUPInt.TabIndex = 4
        Me.btnUPInt.Text = ".."
        '
        'btnUPExt
        '
        Me.btnUPExt.Location = New System.Drawing.Point(212, 71)
        Me.btnUPExt.Name = "btnUPExt"
        Me.btnUPExt.Size = New System.Drawing.Size(20, 22)
        Me.btnUPExt.TabIndex = 5
        Me.btnUPExt.Text = ".."
        '
        'txtGPRSConn
        '
        Me.txtGPRSConn.AcceptsReturn = True
        Me.txtGPRSConn.AcceptsTab = True
        Me.txtGPRSConn.Location = New System.Drawing.Point(104, 156)
        Me.txtGPRSConn.Name = "txtGPRSConn"
        Me.txtGPRSConn.Size = New System.Drawing.Size(108, 21)
        Me.txtGPRSConn.TabIndex = 6
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.75!, System.Drawing.FontStyle.Bold)
        Me.Label13.Location = New System.Drawing.Point(4, 158)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(100, 16)
        Me.Label13.Text = "GPRS Connection"
        '
        'txtNSFolder
        '
        Me.txtNSFolder.AcceptsReturn = True
        Me.txtNSFolder.AcceptsTab = True
        Me.txtNSFolder.Location = New System.Drawing.Point(104, 134)
        Me.txtNSFolder.Name = "txtNSFolder"
        Me.txtNSFolder.Size = New System.Drawing.Size(108, 21)
        Me.txtNSFolder.TabIndex = 8
        '
        'txtIPInterno
        '
        Me.txtIPInterno.AcceptsReturn = True
        Me.txtIPInterno.AcceptsTab = True
        Me.txtIPInterno.Location = New System.Drawing.Point(104, 94)
        Me.txtIPInterno.Name = "txtIPInterno"
        Me.txtIPInterno.Size = New System.Drawing.Size(108, 21)
        Me.txtIPInterno.TabIndex = 9
        '
        'txtIPEsterno
        '
        Me.txtIPEsterno.AcceptsReturn = True
        Me.txtIPEsterno.AcceptsTab = True
        Me.txtIPEsterno.Location = New System.Drawing.Point(104, 71)
        Me.txtIPEsterno.Name = "txtIPEsterno"
        Me.txtIPEsterno.Size = New System.Drawing.Size(108, 21)
        Me.txtIPEsterno.TabIndex = 10
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.75!, System.Drawing.FontStyle.Bold)
        Me.Label12.Location = New System.Drawing.Point(4, 136)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(100, 16)
        Me.Label12.Text = "Net Share Folder"
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label11.Location = New System.Drawing.Point(4, 96)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(92, 16)
        Me.Label11.Text = "Host IP Interno"
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label10.Location = New System.Drawing.Point(4, 73)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(92, 16)
        Me.Label10.Text = "Host IP Esterno"
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.75!, System.Drawing.FontStyle.Bold)
        Me.Label9.Location = New System.Drawing.Point(4, 50)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(68, 16)
        Me.Label9.Text = "Tx Riordino"
        '
        'cmbTXRiordino
        '
        Me.cmbTXRiordino.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cmbTXRiordino.Items.Add("- Inclusa in Tx -")
        Me.cmbTXRiordino.Items.Add("FTP [GPRS Connection]")
        Me.cmbTXRiordino.Items.Add("FTP [RADIO Connection]")
        Me.cmbTXRiordino.Items.Add("Net Share Folder [RADIO Connection]")
        Me.cmbTXRiordino.Items.Add("FTP [ActiveSync]")
        Me.cmbTXRiordino.Location = New System.Drawing.Point(74, 48)
        Me.cmbTXRiordino.Name = "cmbTXRiordino"
        Me.cmbTXRiordino.Size = New System.Drawing.Size(158, 20)
        Me.cmbTXRiordino.TabIndex = 15
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label8.Location = New System.Drawing.Point(4, 26)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(68, 16)
        Me.Label8.Text = "Rx"
        '
        'cmbRX
        '
        Me.cmbRX.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cmbRX.Items.Add("Test")
        Me.cmbRX.Items.Add("FTP [GPRS Connection]")
        Me.cmbRX.Items.Add("FTP [RADIO Connection]")
        Me.cmbRX.Items.Add("Net Share Folder [RADIO Connection]")
        Me.cmbRX.Items.Add("FTP [ActiveSync]")
        Me.cmbRX.Location = New System.Drawing.Point(74, 24)
        Me.cmbRX.Name = "cmbRX"
        Me.cmbRX.Size = New System.Drawing.Size(158, 20)
        Me.cmbRX.TabIndex = 17
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label7.Location = New System.Drawing.Point(4, 2)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(68, 16)
        Me.Label7.Text = "Tx"
        '
        'cmbTX
        '
        Me.cmbTX.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cmbTX.Items.Add("Test")
        Me.cmbTX.Items.Add("FTP [GPRS Connection]")
        Me.cmbTX.Items.Add("FTP [RADIO Connection]")
        Me.cmbTX.Items.Add("Net Share Folder [RADIO Connection]")
        Me.cmbTX.Items.Add("FTP [ActiveSync]")
        Me.cmbTX.Location = New System.Drawing.Point(74, 0)
        Me.cmbTX.Name = "cmbTX"
        Me.cmbTX.Size = New System.Drawing.Size(158, 20)
        Me.cmbTX.TabIndex = 19
        '
        'cmdSI
        '
        Me.cmdSI.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSI.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.cmdSI.Location = New System.Drawing.Point(161, 270)
        Me.cmdSI.Name = "cmdSI"
        Me.cmdSI.Size = New System.Drawing.Size(76, 24)
        Me.cmdSI.TabIndex = 1
        Me.cmdSI.Text = "Ok"
        '
        'cmdNO
        '
        Me.cmdNO.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNO.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.cmdNO.Location = New System.Drawing.Point(161, 296)
        Me.cmdNO.Name = "cmdNO"
        Me.cmdNO.Size = New System.Drawing.Size(76, 24)
        Me.cmdNO.TabIndex = 2
        Me.cmdNO.Text = "Annulla"
        '
        'panelDataOra
        '
        Me.panelDataOra.BackColor = System.Drawing.Color.Ivory
        Me.panelDataOra.Controls.Add(Me.DTPicker)
        Me.panelDataOra.Controls.Add(Me.cMinuti)
        Me.panelDataOra.Controls.Add(Me.cOra)
        Me.panelDataOra.Controls.Add(Me.Label15)
        Me.panelDataOra.Controls.Add(Me.lData)
        Me.panelDataOra.Controls.Add(Me.Label14)
        Me.panelDataOra.Location = New System.Drawing.Point(0, 23)
        Me.panelDataOra.Name = "panelDataOra"
        Me.panelDataOra.Size = New System.Drawing.Size(240, 214)
        '
        'DTPicker
        '
        Me.DTPicker.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.DTPicker.Location = New System.Drawing.Point(90, 12)
        Me.DTPicker.Name = "DTPicker"
        Me.DTPicker.Size = New System.Drawing.Size(128, 22)
        Me.DTPicker.TabIndex = 3
        '
        'cMinuti
        '
        Me.cMinuti.AcceptsReturn = True
        Me.cMinuti.AcceptsTab = True
        Me.cMinuti.Location = New System.Drawing.Point(128, 44)
        Me.cMinuti.MaxLength = 2
        Me.cMinuti.Name = "cMinuti"
        Me.cMinuti.Size = New System.Drawing.Size(23, 21)
        Me.cMinuti.TabIndex = 0
        '
        'cOra
        '
        Me.cOra.AcceptsReturn = True
        Me.cOra.AcceptsTab = True
        Me.cOra.Location = New System.Drawing.Point(90, 44)
        Me.cOra.MaxLength = 2
        Me.cOra.Name = "cOra"
        Me.cOra.Size = New System.Drawing.Size(23, 21)
        Me.cOra.TabIndex = 1
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(16, 45)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(69, 18)
        Me.Label15.Text = "Ora"
        '
        'lData
        '
        Me.lData.Location = New System.Drawing.Point(16, 16)
        Me.lData.Name = "lData"
        Me.lData.Size = New System.Drawing.Size(69, 18)
        Me.lData.Text = "Data"
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label14.Location = New System.Drawing.Point(111, 45)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(18, 18)
        Me.Label14.Text = ":"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LantaviaTitolo1
        '
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.TabIndex = 4
        Me.LantaviaTitolo1.Titolo = "Settaggi"
        '
        'frmSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.panelPW)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.panelSETUP)
        Me.Controls.Add(Me.panelDataOra)
        Me.Controls.Add(Me.cmdNO)
        Me.Controls.Add(Me.cmdSI)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetup"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.panelPW.ResumeLayout(False)
        Me.panelSETUP.ResumeLayout(False)
        Me.TabCtrlSETUP.ResumeLayout(False)
        Me.TabGenerale.ResumeLayout(False)
        Me.TabStampa.ResumeLayout(False)
        Me.TabFlags.ResumeLayout(False)
        Me.TabTXRX.ResumeLayout(False)
        Me.panelUP.ResumeLayout(False)
        Me.panelDataOra.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DTPicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents cTargaAutomezzo As System.Windows.Forms.TextBox
    Friend WithEvents LantaviaTitolo1 As Dorvalin.LANTAVIATitolo
    Friend WithEvents panelPW As System.Windows.Forms.Panel
    Friend WithEvents panelSETUP As System.Windows.Forms.Panel
    Friend WithEvents cPW As System.Windows.Forms.TextBox
    Friend WithEvents cmdSI As System.Windows.Forms.Button
    Friend WithEvents cmdNO As System.Windows.Forms.Button
    Friend WithEvents TabGenerale As System.Windows.Forms.TabPage
    Friend WithEvents cPassword As System.Windows.Forms.TextBox
    Friend WithEvents lPassword As System.Windows.Forms.Label
    Friend WithEvents lUtente As System.Windows.Forms.Label
    Friend WithEvents cUtente As System.Windows.Forms.TextBox
    Friend WithEvents cmdQUIT As System.Windows.Forms.Button
    Friend WithEvents lAgente As System.Windows.Forms.Label
    Friend WithEvents cAgente As System.Windows.Forms.TextBox
    Friend WithEvents lPWAdmin As System.Windows.Forms.Label
    Friend WithEvents cPWAdmin As System.Windows.Forms.TextBox
    Friend WithEvents TabCtrlSETUP As System.Windows.Forms.TabControl
    Friend WithEvents TabStampa As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbPort As System.Windows.Forms.ComboBox
    Friend WithEvents cmbBaud As System.Windows.Forms.ComboBox
    Friend WithEvents cmbParity As System.Windows.Forms.ComboBox
    Friend WithEvents cmbStopBit As System.Windows.Forms.ComboBox
    Friend WithEvents cmbDataBit As System.Windows.Forms.ComboBox
    Friend WithEvents cmbStampante As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TabTXRX As System.Windows.Forms.TabPage
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmbTX As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmbRX As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmbTXRiordino As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtIPEsterno As System.Windows.Forms.TextBox
    Friend WithEvents txtIPInterno As System.Windows.Forms.TextBox
    Friend WithEvents txtNSFolder As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtGPRSConn As System.Windows.Forms.TextBox
    Friend WithEvents panelDataOra As System.Windows.Forms.Panel
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents cMinuti As System.Windows.Forms.TextBox
    Friend WithEvents cOra As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents lData As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents cCopie As System.Windows.Forms.TextBox
    Friend WithEvents chkTCU As System.Windows.Forms.CheckBox
    Friend WithEvents chkDCU As System.Windows.Forms.CheckBox
    Friend WithEvents TabFlags As System.Windows.Forms.TabPage
    Friend WithEvents chkResi As System.Windows.Forms.CheckBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents cmbDisp As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents cmbArt As System.Windows.Forms.ComboBox
    Friend WithEvents btnUPExt As System.Windows.Forms.Button
    Friend WithEvents btnUPInt As System.Windows.Forms.Button
    Friend WithEvents btnUPNSF As System.Windows.Forms.Button
    Friend WithEvents panelUP As System.Windows.Forms.Panel
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents btnDUD As System.Windows.Forms.Button
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents cmbQIM As System.Windows.Forms.ComboBox
    Friend WithEvents chkForceRX As System.Windows.Forms.CheckBox
    Friend WithEvents btnTimeout As System.Windows.Forms.Button
    Friend WithEvents lblUP2 As System.Windows.Forms.Label
    Friend WithEvents lblUP1 As System.Windows.Forms.Label
    Friend WithEvents txtUP1 As System.Windows.Forms.TextBox
    Friend WithEvents txtUP2 As System.Windows.Forms.TextBox
    Friend WithEvents chkFAC As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cBTGV As System.Windows.Forms.TextBox
    Friend WithEvents cBTFG As System.Windows.Forms.TextBox
    Friend WithEvents chkFTPIUseDNS As System.Windows.Forms.CheckBox
    Friend WithEvents chkGestMag As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents cPWMagProtetto As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
End Class
