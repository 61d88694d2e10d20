' Runs one dialog form in three modes: a settings editor, a password prompt and a system date/time
' editor. Each mode is shown by its own Load routine, which hides the other two panels and brings
' its own to the front. Callers choose the mode, show the form, and read Result and PWEdited after
' it closes. The shared OK and cancel handlers, also reached through Enter and Escape, act
' according to which panel is visible. Settings are copied from globals into controls on load, and
' written back to the INI file and the globals on save.
Imports System.Data.SqlServerCe

Public Class frmSetup

    Private hWndSetup As IntPtr
    Private clsTimeTool As New TimeTool
    ''' <summary>
    ''' These two flags are set by the DTPicker, cOra and cMinuti change handlers and reset in
    ''' LoadDATAORA. SalvaDataSistema and SalvaOraSistema write the system clock only when they are
    ''' set.
    ''' </summary>
    Private pDateChanged As Boolean
    Private pTimeChanged As Boolean
    ''' <summary>
    ''' Copied from LoadPASSWORD's argument. When True, cmdSI_Click accepts only the admin password;
    ''' otherwise it also accepts the user and protected-store passwords.
    ''' </summary>
    Private pOnlyAdmin As Boolean
    ''' <summary>
    ''' Working copy of the connection timeout, edited in the side panel. It reaches
    ''' gConnessioneTimeOut and the INI file only through SalvaSETTAGGI.
    ''' </summary>
    Private pConnessioneTimeOut As Integer

    Public Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Aggiungere eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent()
        cmdQUIT.Visible = False
        TabGenerale.BackColor = Color.FromArgb(255, 255, 192)
        btnDUD.BackColor = TabFlags.BackColor
    End Sub

#Region " PROPERTIES "
    ''' <summary>
    ''' Outcome read after the form closes, with a meaning that depends on the mode. It means
    ''' password matched, date accepted or quit confirmed. It is False after settings were saved and
    ''' after cancelling outside date/time mode.
    ''' </summary>
    Private pResult As Boolean
    Friend Property Result() As Boolean
        Get
            Return pResult
        End Get
        Set(ByVal Value As Boolean)
            pResult = Value
        End Set
    End Property

    ''' <summary>
    ''' Set only by cmdSI_Click in password mode, and only when the password matched, as the
    ''' upper-cased entered text.
    ''' </summary>
    Private pPWEdited As String
    Friend Property PWEdited() As String
        Get
            Return pPWEdited
        End Get
        Set(ByVal Value As String)
            pPWEdited = Value
        End Set
    End Property
#End Region


    Private Sub frmSetup_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.Refresh()
        Main.cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    Private Sub frmSetup_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Main.cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    ''' <summary>
    ''' Publishes this instance through modForms.formSETUP, then lays out the controls through
    ''' Main.cApp.PosizionaControlliCE.
    ''' </summary>
    Private Sub frmSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        modForms.formSETUP = Me
        Main.cApp.PosizionaControlliCE(Me, "", False)
    End Sub

    ''' <summary>
    ''' Switches to settings mode and fills the controls from the current globals. The form stays
    ''' disabled while the values are loaded and is re-enabled at the end.
    ''' </summary>
    Friend Sub LoadSettaggi()
        Me.Enabled = False
        Me.LantaviaTitolo1.Titolo = "Settaggi"

        Me.panelPW.Visible = False
        Me.panelPW.SendToBack()
        Me.panelDataOra.Visible = False
        Me.panelDataOra.SendToBack()

        Me.panelSETUP.Visible = True
        Me.panelSETUP.BringToFront()

        Me.cPWAdmin.Text = gPWAdmin
        Me.cAgente.Text = gCodAgente
        Dim strSQL As String, TargaCamion As String
        ' Reads the plate of the current agent's Agenti row. The second argument to ChkNull is the
        ' fallback plate text.
        strSQL = "SELECT TargaCamion  FROM Agenti WHERE Agente=" & gCodAgente
        TargaCamion = ChkNull(EseguiSQL(strSQL, True), "XX123YY")
        Me.cTargaAutomezzo.Text = TargaCamion
        Me.cUtente.Text = gUtente
        Me.cPassword.Text = gPassword
        Me.cPWMagProtetto.Text = gPWMagProtetto
        Me.chkDCU.Checked = gCambioDataUtente
        Me.chkTCU.Checked = gCambioOraUtente

        Me.cAgente.Enabled = True

        Me.chkGestMag.Checked = gGestioneMagazzino
        Me.chkResi.Checked = gResoSuRiordino

        Me.chkFAC.Checked = gFiltraArtCarico
        Me.cmbDisp.SelectedIndex = gGiacenzaSuperabile
        Me.cmbArt.SelectedIndex = gRicercaPerCategoria
        ' An empty stored last-document date shows as a blank button; otherwise it is parsed and
        ' shown as day/month/year.
        If gDataUltimoDoc = "" Then
            Me.btnDUD.Text = ""
        Else
            Me.btnDUD.Text = Convert.ToDateTime(gDataUltimoDoc).ToString("dd/MM/yyyy")
        End If
        Me.cmbQIM.SelectedIndex = gQtaInsMode
        Me.chkForceRX.Checked = gForceRXAfterTX

        Me.cmbStampante.SelectedIndex = gTipoStampa
        ' The port is upper-cased and stripped of its colon before matching the list, so a stored
        ' com1: selects the item COM1.
        Me.cmbPort.SelectedItem = gPortaCom.ToUpper.Replace(":", "")
        Me.cmbBaud.SelectedItem = gPortaComBaud
        Me.cmbParity.SelectedIndex = gPortaComParity
        Me.cmbDataBit.SelectedItem = gPortaComByteSize.ToString
        Me.cmbStopBit.SelectedItem = gPortaComStopBit.ToString
        Me.cCopie.Text = gNumeroCopie.ToString

        Me.cBTGV.Text = gBTPrinterGV
        Me.cBTFG.Text = gBTPrinterFG
        ' The Bluetooth printer fields are shown but locked here, yet their text is still written
        ' back by SalvaSETTAGGI.
        Me.cBTGV.Enabled = False
        Me.cBTFG.Enabled = False

        Me.cmbTX.SelectedIndex = gTipoTX
        Me.cmbRX.SelectedIndex = gTipoRX
        Me.cmbTXRiordino.SelectedIndex = gTipoTXRiordino

        Me.txtIPEsterno.Text = gIndirizzoFTPEsterno
        ' Credential slot 0 is the external FTP server, 1 the internal one and 2 the network
        ' share. btnUP_Click uses the same indexes to choose which pair the side panel edits.
        pUtente(0) = gUtenteFTPEsterno
        pPassword(0) = gPasswordFTPEsterno

        Me.txtIPInterno.Text = gIndirizzoFTPInterno
        pUtente(1) = gUtenteFTPInterno
        pPassword(1) = gPasswordFTPInterno
        Me.chkFTPIUseDNS.Checked = gFTPInternoUseDNS

        Me.txtNSFolder.Text = gWNETShare
        pUtente(2) = gWNETUserName
        pPassword(2) = gWNETPassword

        Me.txtGPRSConn.Text = gConnessioneInternet
        pConnessioneTimeOut = gConnessioneTimeOut

        ' The side panel for credentials and timeout starts hidden each time settings are loaded.
        Me.panelUP.Visible = False

        Me.Enabled = True

        ' Opens on the first tab with the admin password field selected and focused.
        Me.TabCtrlSETUP.SelectedIndex = 0
        cPWAdmin.SelectAll()
        cPWAdmin.Focus()
    End Sub

    ''' <summary>
    ''' Switches to password mode and clears the entry box. OnlyAdmin later decides in cmdSI_Click
    ''' which passwords are accepted.
    ''' </summary>
    Friend Sub LoadPASSWORD(Optional ByVal OnlyAdmin As Boolean = True)
        Me.Enabled = False
        Me.LantaviaTitolo1.Titolo = "Controllo password"

        Me.panelSETUP.Visible = False
        Me.panelSETUP.SendToBack()
        Me.panelDataOra.Visible = False
        Me.panelDataOra.SendToBack()

        Me.panelPW.Visible = True
        Me.panelPW.BringToFront()

        pOnlyAdmin = OnlyAdmin

        Me.cPW.Text = ""

        Me.Enabled = True
        Me.cPW.Focus()
    End Sub

    ''' <summary>
    ''' Switches to date/time mode and fills hour and minutes from the clock, zero-padded to two
    ''' digits (7:05 shows as 07 and 05). Date or time editing is enabled only if the given password
    ''' equals the admin password or the matching user permission flag is set.
    ''' </summary>
    Friend Sub LoadDATAORA(ByVal PWEdited As String)
        Me.Enabled = False
        Me.LantaviaTitolo1.Titolo = "Data e Ora"

        Me.panelSETUP.Visible = False
        Me.panelSETUP.SendToBack()
        Me.panelPW.Visible = False
        Me.panelPW.SendToBack()

        Me.panelDataOra.Visible = True
        Me.panelDataOra.BringToFront()

        Dim Data As Date
        Try
            Data = Date.Today
            Me.cOra.Text = Date.Now.Hour.ToString.PadLeft(2, "0"c)
            Me.cMinuti.Text = Date.Now.Minute.ToString.PadLeft(2, "0"c)

        Catch ex As Exception
            MessageBox.Show("Errore! Impostare Fuso Orario su 'GMT +1 Berlin,Rome' e" & vbCrLf & _
                            "Regional Settings su 'Italian(Italy)'", "Data e Ora", _
                             MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

        ' Reset after cOra and cMinuti are filled, because those assignments raise TextChanged and
        ' would otherwise mark the time as changed.
        Me.pDateChanged = False
        Me.pTimeChanged = False
        ' The supplied password is trimmed and upper-cased, while gPWAdmin is only upper-cased, so
        ' surrounding spaces and case in the entered value are ignored.
        Me.DTPicker.Enabled = ((PWEdited.Trim.ToUpper = gPWAdmin.ToUpper) _
                        Or gCambioDataUtente)
        Me.cOra.Enabled = ((PWEdited.Trim.ToUpper = gPWAdmin.ToUpper) _
                                Or gCambioOraUtente)
        Me.cMinuti.Enabled = ((PWEdited.Trim.ToUpper = gPWAdmin.ToUpper) _
                                Or gCambioOraUtente)
        Me.Enabled = True
    End Sub

    Private Sub DTPicker_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DTPicker.ValueChanged
        pDateChanged = True
    End Sub

    ''' <summary>
    ''' Any text change marks the time for rewriting, even one that leaves the same value.
    ''' </summary>
    Private Sub cOraMinuti_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cOra.TextChanged, cMinuti.TextChanged
        pTimeChanged = True
    End Sub

    ''' <summary>
    ''' Outside global keyboard mode, an active soft keyboard is switched through AttivaTastiera
    ''' before closing. DoEvents lets that take effect first.
    ''' </summary>
    Friend Sub CloseMe()
        If Not gTastiera Then
            If Me.LantaviaTitolo1.TastieraAttiva Then Me.LantaviaTitolo1.AttivaTastiera()
            Application.DoEvents()
        End If
        Me.Close()

    End Sub

    ''' <summary>
    ''' Entering the password box calls AttivaTastiera to bring up the soft keyboard when it is not
    ''' active, unless gTastiera is set.
    ''' </summary>
    Private Sub cPW_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cPW.GotFocus
        If Not gTastiera Then
            If Not Me.LantaviaTitolo1.TastieraAttiva Then Me.LantaviaTitolo1.AttivaTastiera()
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Shared key handler for the listed controls, mapping Escape to cancel and Enter to OK.
    ''' </summary>
    Private Sub Controls_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cCopie.KeyDown, _
                                                   cPWAdmin.KeyDown, cPW.KeyDown, cUtente.KeyDown, cPassword.KeyDown, _
                                                   cAgente.KeyDown, cmbPort.KeyDown, cmbBaud.KeyDown, cmbParity.KeyDown, _
                                                   cmbStopBit.KeyDown, cmbDataBit.KeyDown, cmbStampante.KeyDown, _
                                                   cmbTX.KeyDown, cmbRX.KeyDown, cmbTXRiordino.KeyDown, txtIPEsterno.KeyDown, _
                                                   txtIPInterno.KeyDown, txtNSFolder.KeyDown, txtGPRSConn.KeyDown, _
                                                   cOra.KeyDown, cMinuti.KeyDown, cBTGV.KeyDown, cBTFG.KeyDown, _
                                                   cPWMagProtetto.KeyDown, _
                                                   chkTCU.KeyDown, chkDCU.KeyDown, chkResi.KeyDown, _
                                                  cmbDisp.KeyDown, cmbArt.KeyDown, _
                                                  chkFTPIUseDNS.KeyDown, chkForceRX.KeyDown, _
                                                  chkFAC.KeyDown, cmbQIM.KeyDown, TabFlags.KeyDown, TabGenerale.KeyDown, _
                                                  TabStampa.KeyDown, TabTXRX.KeyDown, TabCtrlSETUP.KeyDown, _
                                                  cmdSI.KeyDown, cmdNO.KeyDown, btnUPExt.KeyDown, btnUPInt.KeyDown, _
                                                  btnUPNSF.KeyDown, btnUPNSF.KeyDown, btnDUD.KeyDown
        ' Keys are ignored while the form is hidden.
        If Not Me.Visible Then Exit Sub
        Select Case e.KeyCode
            Case Keys.Escape
                Call cmdNO_Click(Nothing, System.EventArgs.Empty)
            Case Keys.Enter
                ' Enter confirms only when the keyboard picture is hidden. Otherwise the key is
                ' consumed and an active keyboard is switched through AttivaTastiera.
                If Not Me.LantaviaTitolo1.pbTastiera.Visible Then
                    Call cmdSI_Click(Nothing, System.EventArgs.Empty)
                    e.Handled = True
                Else
                    e.Handled = True
                    If Me.LantaviaTitolo1.TastieraAttiva Then Me.LantaviaTitolo1.AttivaTastiera()
                End If
        End Select
    End Sub
    ''' <summary>
    ''' In date/time mode, cancel closes with Result True only if Check_CambioData accepts today's
    ''' date; otherwise the form stays open. In the other modes it closes with Result False.
    ''' </summary>
    Private Sub cmdNO_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNO.Click
        If Me.panelDataOra.Visible Then
            If modDocumenti.Check_CambioData(Today.Date) Then
                pResult = True
                Me.CloseMe()
            End If

        Else
            pResult = False
            Me.CloseMe()

        End If
    End Sub

    ''' <summary>
    ''' In password mode OK always closes, with Result telling whether the text matched. Settings
    ''' mode closes only after a successful save. Date/time mode writes the date, stops on an
    ''' invalid time, and closes only if Check_CambioData accepts the picked date.
    ''' </summary>
    Private Sub cmdSI_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSI.Click
        If Me.panelPW.Visible Then
            If pOnlyAdmin Then
                ' The comparison ignores case, so abc matches a stored ABC.
                pResult = (Me.cPW.Text.ToUpper = gPWAdmin.ToUpper)
            Else
                pResult = (Me.cPW.Text.ToUpper = gPWAdmin.ToUpper) Or _
                        (Me.cPW.Text.ToUpper = gPassword.ToUpper) Or _
                        (Me.cPW.Text.ToUpper = gPWMagProtetto.ToUpper)
            End If
            If pResult Then
                Me.pPWEdited = Me.cPW.Text.ToUpper
            Else
                MessageBox.Show("Password ERRATA!", "PASSWORD", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End If
            Me.CloseMe()

        ElseIf Me.panelSETUP.Visible Then
            ' Result is False both after a save and after a cancel in this mode, so Result alone
            ' does not tell them apart.
            If SalvaSETTAGGI() Then
                pResult = False
                Me.CloseMe()

            End If

        ElseIf Me.panelDataOra.Visible Then
            ' The date is written before the time is validated, so an invalid time still leaves a
            ' changed date applied.
            Call SalvaDataSistema()
            If Not SalvaOraSistema() Then Exit Sub
            If modDocumenti.Check_CambioData(Me.DTPicker.Value) Then
                pResult = True
                Me.CloseMe()

            End If
        End If
    End Sub
    Private Sub cmdQUIT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdQUIT.Click

        ' The default button is No; Yes closes with Result True.
        If MessageBox.Show("Abbandonare l'applicazione?", gAppName, MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            pResult = True
            Me.CloseMe()
        Else
            Me.cPWAdmin.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Returns True when the Agenti table is empty, or when the count fails, since an error counts
    ''' as zero rows. It also returns True when the code already exists; otherwise it asks the user
    ''' to confirm the unknown code and returns that answer.
    ''' </summary>
    Private Function Ctrl_Agente(ByVal Agente As Integer) As Boolean
        Dim cmd As SqlCeCommand = Nothing
        Ctrl_Agente = False
        OpenDBConnection("")
        Dim aResult As Object, countAgenti As Integer
        Try
            cmd = New SqlCeCommand("SELECT COUNT(*) FROM Agenti", gConn)
            aResult = cmd.ExecuteScalar
            countAgenti = ChkNull(aResult, 0D)
        Catch ex As SqlCeException
            MsgBox(ex.Message)
            countAgenti = 0
        Finally
            If cmd IsNot Nothing Then cmd.Dispose()
        End Try
        If countAgenti = 0 Then
            Ctrl_Agente = True
            Exit Function
        End If
        Dim esiste As Boolean
        Try
            cmd = New SqlCeCommand("SELECT COUNT(*) FROM Agenti WHERE Agente = " & Agente, gConn)

            aResult = cmd.ExecuteScalar
            ' The count becomes a Boolean, so 1 gives True and 0 gives False.
            esiste = ChkNull(aResult, False)
        Catch ex As SqlCeException
            MsgBox(ex.Message)
            esiste = False
        Finally
            If cmd IsNot Nothing Then cmd.Dispose()
        End Try
        If esiste Then
            Ctrl_Agente = True
        Else
            Ctrl_Agente = _
                (MessageBox.Show("Codice Agente NON presente in archivio." & vbCrLf & "Confermi?", _
                "Controllo CODICE AGENTE", MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                MessageBoxDefaultButton.Button2) = DialogResult.Yes)
        End If
    End Function

    ''' <summary>
    ''' Writes the truck plate to the database, then the settings to the INI file and their globals.
    ''' Returns True only after the INI update call completes without an exception.
    ''' </summary>
    Private Function SalvaSETTAGGI() As Boolean
        Dim Agente As Integer
        Dim Copie As Int16

        Dim strSQL As String
        strSQL = "UPDATE Agenti SET TargaCamion='" & Me.cTargaAutomezzo.Text.Replace("'", "''") & "' " & _
                    " WHERE Agente = " & gCodAgente
        ' The plate update runs before the Try, so it stays applied even if the agent check is
        ' declined or the INI save fails.
        EseguiSQL(strSQL, True)
        gTargaCamion = Me.cTargaAutomezzo.Text


        Dim clsIniFile As clINIFile = Nothing
        Try
            SalvaSETTAGGI = False
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            clsIniFile = New clINIFile(gFileIni)

            ' LoadSettaggi enables cAgente, so the agent code is validated on save.
            If Me.cAgente.Enabled Then
                ' Blank or unparseable input becomes 0 and then 1. The code is saved three digits
                ' wide, so 7 is stored as 007.
                If Me.cAgente.Text.Trim = "" Then Me.cAgente.Text = "0"
                Try
                    Agente = Convert.ToInt32(Me.cAgente.Text.Trim)
                Catch ex As Exception
                    MsgBox(ex.Message)
                    Agente = 0
                End Try

                If Agente = 0 Then Agente = 1
                If Ctrl_Agente(Agente) Then
                    Main.gCodAgente = Agente.ToString("000")
                    gAgente = Convert.ToInt32(gCodAgente)
                    ' Each INI Set call's return value becomes the matching global, so globals and
                    ' file entries are refreshed in the same step.
                    gCodAgente = clsIniFile.SetStringValue("SetUp", "CODAGENTE", gCodAgente)
                Else
                    ' Declining an unknown agent returns False before any INI value is set; the
                    ' Finally block still restores the cursor and disposes the INI object.
                    Exit Function
                End If
            End If

            ' Passwords and FTP addresses and users go through SetCryptedValue; the other values
            ' go through the plain typed setters.
            gPWAdmin = clsIniFile.SetCryptedValue("SetUp", "PWADMIN", Me.cPWAdmin.Text.Trim)

            gUtente = clsIniFile.SetStringValue("SetUp", "UTENTE", Me.cUtente.Text.Trim)
            gPassword = clsIniFile.SetCryptedValue("SetUp", "PASSWORD", Me.cPassword.Text.Trim)
            gPWMagProtetto = clsIniFile.SetCryptedValue("SetUp", "PWMagProtetto", Me.cPWMagProtetto.Text.Trim)

            gCambioDataUtente = clsIniFile.SetBoolValue("SetUp", "CambioDataUtente", Me.chkDCU.Checked)
            gCambioOraUtente = clsIniFile.SetBoolValue("SetUp", "CambioOraUtente", Me.chkTCU.Checked)

            gGestioneMagazzino = clsIniFile.SetBoolValue("SetUp", "GestioneMagazzino", Me.chkGestMag.Checked)
            gResoSuRiordino = clsIniFile.SetBoolValue("SetUp", "ResoRabbocco", Me.chkResi.Checked)
            gFiltraArtCarico = clsIniFile.SetBoolValue("SetUp", "FiltraArtCarico", Me.chkFAC.Checked)
            gGiacenzaSuperabile = clsIniFile.SetInt16Value("SetUp", "GiacenzaSuperabile", Me.cmbDisp.SelectedIndex)
            gRicercaPerCategoria = clsIniFile.SetInt16Value("SetUp", "RicercaPerCategoria", Me.cmbArt.SelectedIndex)
            gQtaInsMode = CType(clsIniFile.SetInt16Value("SetUp", "QtaInsMode", Me.cmbQIM.SelectedIndex), gQtaInsModeType)
            gForceRXAfterTX = clsIniFile.SetBoolValue("SetUp", "ForceRXAfterTX", Me.chkForceRX.Checked)

            ' A copy count that doesn't parse is reported and saved as 0.
            Try
                Copie = Convert.ToInt16(Me.cCopie.Text.Trim)
            Catch ex As Exception
                MsgBox(ex.Message)
                Copie = 0
            End Try

            gTipoStampa = CType(clsIniFile.SetInt16Value("Stampa", "TipoStampa", Me.cmbStampante.SelectedIndex), Main.gSTAMPANTE)
            gPortaCom = clsIniFile.SetStringValue("Stampa", "PortaCom", Convert.ToString(Me.cmbPort.SelectedItem))
            gPortaComBaud = clsIniFile.SetStringValue("Stampa", "PortaComBaud", Convert.ToString(Me.cmbBaud.SelectedItem))
            gPortaComParity = clsIniFile.SetInt32Value("Stampa", "PortaComParity", Me.cmbParity.SelectedIndex)
            ' Stop bits and data bits are saved from the item text converted to Int32, while
            ' parity is saved as the list index.
            gPortaComStopBit = clsIniFile.SetInt32Value("Stampa", "PortaComStopBit", Convert.ToInt32(Me.cmbStopBit.SelectedItem))
            gPortaComByteSize = clsIniFile.SetInt32Value("Stampa", "PortaComByteSize", Convert.ToInt32(Me.cmbDataBit.SelectedItem))
            gNumeroCopie = clsIniFile.SetInt16Value("Stampa", "NumeroCopie", Copie)
            gBTPrinterGV = clsIniFile.SetStringValue("Stampa", "BTPrinterGV", Me.cBTGV.Text.Trim)
            gBTPrinterFG = clsIniFile.SetStringValue("Stampa", "BTPrinterFG", Me.cBTFG.Text.Trim)
            gTipoTX = CType(clsIniFile.SetInt16Value("SetUp", "TipoTX", Me.cmbTX.SelectedIndex), Main.gConnType)
            gTipoRX = CType(clsIniFile.SetInt16Value("SetUp", "TipoRX", Me.cmbRX.SelectedIndex), Main.gConnType)
            gTipoTXRiordino = CType(clsIniFile.SetInt16Value("SetUp", "TipoTXRiordino", Me.cmbTXRiordino.SelectedIndex), Main.gConnType)

            ' The three credential pairs are saved from the pUtente and pPassword buffers, so
            ' side-panel edits persist only through this save.
            gIndirizzoFTPEsterno = clsIniFile.SetCryptedValue("SetUp", "IndirizzoFTPEsterno", Me.txtIPEsterno.Text)
            gUtenteFTPEsterno = clsIniFile.SetCryptedValue("SetUp", "UtenteFTPE", pUtente(0))
            gPasswordFTPEsterno = clsIniFile.SetCryptedValue("SetUp", "PasswordFTPE", pPassword(0))

            gIndirizzoFTPInterno = clsIniFile.SetCryptedValue("SetUp", "IndirizzoFTPInterno", Me.txtIPInterno.Text)
            gUtenteFTPInterno = clsIniFile.SetCryptedValue("SetUp", "UtenteFTPI", pUtente(1))
            gPasswordFTPInterno = clsIniFile.SetCryptedValue("SetUp", "PasswordFTPI", pPassword(1))
            gFTPInternoUseDNS = clsIniFile.SetBoolValue("SetUp", "UseDNSFTPI", Me.chkFTPIUseDNS.Checked)

            gWNETShare = clsIniFile.SetStringValue("SetUp", "WNETShare", Me.txtNSFolder.Text)
            gWNETUserName = clsIniFile.SetStringValue("SetUp", "WNETUserName", pUtente(2))
            gWNETPassword = clsIniFile.SetCryptedValue("SetUp", "WNETPassword", pPassword(2))

            gConnessioneInternet = clsIniFile.SetStringValue("SetUp", "ConnessioneInternet", Me.txtGPRSConn.Text)
            gConnessioneTimeOut = clsIniFile.SetInt32Value("SetUp", "ConnessioneTimeOut", pConnessioneTimeOut)

            ' Runs after all values are set; the result becomes True only once this call returns.
            clsIniFile.Update(True)
            SalvaSETTAGGI = True

        Catch ex As Exception
            SalvaSETTAGGI = False
            MessageBox.Show("SalvaSETTAGGI. Errore: " & ex.Message)
        Finally
            Cursor.Current = Cursors.Default
            Cursor.Show()
            If clsIniFile IsNot Nothing Then clsIniFile.Dispose()
        End Try
    End Function


    ''' <summary>
    ''' Writes year, month and day through TimeTool's shared properties, but only if the picker
    ''' changed since LoadDATAORA.
    ''' </summary>
    Private Sub SalvaDataSistema()
        Dim ex As Exception
        Try
            If Me.pDateChanged Then
                TimeTool.SystemDate_Year = Me.DTPicker.Value.Year.ToString
                TimeTool.SystemDate_Month = Me.DTPicker.Value.Month.ToString
                TimeTool.SystemDate_Day = Me.DTPicker.Value.Day.ToString
            End If
        Catch ex
            MessageBox.Show("SalvaDataSistema. Errore:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts hour 0-23 and minute 0-59. A value of 24 or 60, or non-numeric text rejected by
    ''' CInt, ends in the same warning and a False result.
    ''' </summary>
    Private Function SalvaOraSistema() As Boolean
        Try
            SalvaOraSistema = True
            If Me.pTimeChanged Then
                If CInt(Me.cOra.Text) < 0 Or CInt(Me.cOra.Text) > 23 Then
                    Throw New Exception("ORA inserita non valida!")
                End If
                If CInt(Me.cMinuti.Text) < 0 Or CInt(Me.cMinuti.Text) > 59 Then
                    Throw New Exception("ORA inserita non valida!")
                End If
                TimeTool.SystemTime_Hour = Me.cOra.Text
                TimeTool.SystemTime_Minute = Me.cMinuti.Text
            End If

        Catch ex As Exception
            SalvaOraSistema = False
            MessageBox.Show("ORA inserita non valida!", "Cambio ORA", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        Finally
            SalvaOraSistema = SalvaOraSistema
            ' Whatever happened, the boxes are refilled from the current system time. pTimeChanged
            ' is cleared after that refill, because the refill itself raises TextChanged.
            cOra.Text = TimeTool.SystemTime_Hour.PadLeft(2, "0"c)
            cMinuti.Text = TimeTool.SystemTime_Minute.PadLeft(2, "0"c)
            pTimeChanged = False
        End Try

    End Function

    ''' <summary>
    ''' Offers to clear the stored last-document date through Main.Aggiorna_Flags, then redraws the
    ''' button from gDataUltimoDoc as it stands after that call.
    ''' </summary>
    Private Sub btnDUD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDUD.Click

        If gDataUltimoDoc = "" Then
            MessageBox.Show("Nessuna DATA ULTIMO DOCUMENTO memorizzata.", "DATA ULTIMO DOCUMENTO", _
                MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        Else
            If MessageBox.Show("Azzerare DATA ULTIMO DOCUMENTO emesso?", "DATA ULTIMO DOCUMENTO", _
            MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                Main.Aggiorna_Flags(Main.AggiornaFlags.Azzera_DataUltimoDoc, True, "", 0, Nothing)
                If gDataUltimoDoc = "" Then
                    Me.btnDUD.Text = ""
                Else
                    Me.btnDUD.Text = Convert.ToDateTime(gDataUltimoDoc).ToString("dd/MM/yyyy")
                End If
            End If
        End If
    End Sub

#Region " PROPRIETA' DI COMUNICAZIONE "

    ''' <summary>
    ''' Opens the side panel for one credential pair, picking slot 0, 1 or 2 from the clicked
    ''' button. The main OK and cancel stay disabled until btnOkAnnulla_Click closes the panel.
    ''' </summary>
    Private Sub btnUP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                                    Handles btnUPExt.Click, btnUPInt.Click, btnUPNSF.Click

        cmdSI.Enabled = False
        cmdNO.Enabled = False
        If sender.Equals(Me.btnUPExt) Then
            idxUP = 0
            lblUP1.Text = "[Esterno] Utente"
        ElseIf sender.Equals(Me.btnUPInt) Then
            idxUP = 1
            lblUP1.Text = "[Interno] Utente"
        ElseIf sender.Equals(Me.btnUPNSF) Then
            lblUP1.Text = "[NSF] Utente"
            idxUP = 2
        End If

        Me.txtUP1.Text = pUtente(idxUP)
        Me.txtUP2.Text = pPassword(idxUP)
        Me.lblUP2.Visible = True
        Me.txtUP2.Visible = True
        panelUtentePw = True


        Me.panelUP.Visible = True
    End Sub
    ''' <summary>
    ''' Reuses the side panel for the connection timeout with the second field hidden. panelUtentePw
    ''' False tells btnOkAnnulla_Click to read txtUP1 as a number.
    ''' </summary>
    Private Sub btnTimeout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTimeout.Click
        cmdSI.Enabled = False
        cmdNO.Enabled = False
        Me.txtUP1.Text = pConnessioneTimeOut.ToString
        Me.txtUP2.Text = ""
        Me.lblUP1.Text = "Timeout"
        Me.lblUP2.Visible = False
        Me.txtUP2.Visible = False
        panelUtentePw = False

        Me.panelUP.Visible = True
    End Sub
    ''' <summary>
    ''' Only btnOk stores the edits, and a timeout that doesn't parse is reported and becomes 1.
    ''' Either button re-enables the main buttons and hides the panel.
    ''' </summary>
    Private Sub btnOkAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click, btnAnnulla.Click
        If sender.Equals(btnOk) Then
            If panelUtentePw Then
                pUtente(idxUP) = txtUP1.Text
                pPassword(idxUP) = txtUP2.Text
            Else
                Try
                    pConnessioneTimeOut = Convert.ToInt32(Me.txtUP1.Text.Trim)
                Catch ex As Exception
                    MsgBox(ex.Message)
                    pConnessioneTimeOut = 1
                End Try
            End If
        End If
        cmdSI.Enabled = True
        cmdNO.Enabled = True
        panelUP.Visible = False
    End Sub
    ''' <summary>
    ''' idxUP and panelUtentePw carry the side panel's mode from the opening button to
    ''' btnOkAnnulla_Click.
    ''' </summary>
    Private idxUP As Short
    Private panelUtentePw As Boolean
    ''' <summary>
    ''' Three slots each, indexes 0 to 2.
    ''' </summary>
    Private pUtente() As String = New String(2) {}
    Private pPassword() As String = New String(2) {}
#End Region

    ''' <summary>
    ''' Leaving the password box switches off an active soft keyboard.
    ''' </summary>
    Private Sub cPW_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cPW.LostFocus
        If LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
    End Sub

End Class
