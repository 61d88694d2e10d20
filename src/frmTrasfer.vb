' Runs one data exchange between the device and a server folder for the current agent, as a modal
' dialog that shows progress and ends with a colored summary. Lancia fills the pTXRX flags and
' shows the form. Load arms a one-second timer, and its single tick picks the channel from
' pTXRX.TipoConnessione and runs Main_TXRX, End_TXRX and CloseMe. Main_TXRX moves files by FTP or
' by copying to a share, then Post_TXRX works on the device database according to the ResultTX and
' ResultRX flags those transfers set. A "PPC." plus agent-code marker file sits on the server
' while a transfer runs, and every step reports through View_Status.
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Data.SqlServerCe
Imports Microsoft.WindowsCE.Forms
Public Class frmTrasfer

    ''' <summary>
    ''' The mode passed to Lancia; Post_TXRX reads it to decide whether Aggiorna_Flags is called.
    ''' </summary>
    Private pTipo As gTipoCOM
    Private IdConnessioneGPRS As IntPtr

    Public Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' A field of Structure type, so every pTXRX.X assignment in this form changes this one
    ''' instance in place; copying it into a local would give a detached copy whose result flags
    ''' CloseMe and Post_TXRX would never see.
    ''' </summary>
    Private pTXRX As structureTXRX

    ''' <summary>
    ''' Maps the mode to a connection type and export/import flags, resets all four result flags,
    ''' clears the list and then blocks in ShowDialog until the user closes the form.
    ''' TRASMISSIONE_RIORDINO uses gTipoTXRiordino, TRASMISSIONE and TRASMISSIONE_RICEZIONE use
    ''' gTipoTX, and RICEZIONE uses gTipoRX. The returned pEsito is set by the connection branch in
    ''' cTimer_Tick, not by the transfer result flags; for GPRS_FTP it stays False as set here.
    ''' </summary>
    Friend Function Lancia(ByVal fTipo As gTipoCOM, ByVal fPath As String, ByVal fName As String) As Boolean
        pTipo = fTipo
        pEsito = False
        pFileNameEXPORT = fName
        ' The same name as the import at start (frmSplash). Every match against this name
        ' upper-cases both sides.
        pFileNameIMPORT = "PA" & gCodAgente & ".xip"
        If pTipo = gTipoCOM.TRASMISSIONE_RIORDINO Then
            pFPath = fPath
            pFName = fName
            pTXRX.TipoConnessione = gTipoTXRiordino
            pTXRX.Esporta = True : pTXRX.Importa = False
        ElseIf pTipo = gTipoCOM.TRASMISSIONE Then
            pFPath = fPath
            pFName = fName
            pTXRX.TipoConnessione = gTipoTX
            pTXRX.Esporta = True : pTXRX.Importa = False
        ElseIf pTipo = gTipoCOM.RICEZIONE Then
            ' This branch leaves pFPath and pFName untouched, so they keep whatever an earlier
            ' call on this instance stored; only the export steps read them.
            pTXRX.TipoConnessione = gTipoRX
            pTXRX.Esporta = False : pTXRX.Importa = True
        ElseIf pTipo = gTipoCOM.TRASMISSIONE_RICEZIONE Then
            pFPath = fPath
            pFName = fName
            pTXRX.TipoConnessione = gTipoTX
            pTXRX.Esporta = True : pTXRX.Importa = True
        End If
        ' Copied from the globals at open time, so Post_TXRX and ImportazioneDati use the values
        ' in force when the dialog started.
        pTXRX.CancellaDB_PostTX = gRicreaDBPostExport
        pTXRX.CancellaDB_PostRX = gRicreaDBPreImport
        pTXRX.ResultRX = False : pTXRX.ResultTX = False : pTXRX.ResultImporta = False : pTXRX.ResultEsporta = False
        Write_LOG(pTipo.ToString & "-" & pTXRX.TipoConnessione.ToString, 0, 0)
        lstResult.BackColor = SystemColors.Window
        lstResult.Font = New Font("Microsoft Sans Serif", 8.25, System.Drawing.FontStyle.Regular)
        lstResult.Items.Clear()
        ' btnOK stays hidden until CloseMe shows it, and both btnOK_Click and Controls_KeyDown
        ' check its visibility, so the dialog cannot be closed while the transfer runs.
        btnOK.Visible = False
        btnOK.SendToBack()
        Me.ShowDialog()
        Return pEsito

    End Function

    Private Sub frmTrasfer_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.Refresh()
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    Private Sub frmTrasfer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        '<KEY BASE>
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    ''' <summary>
    ''' The transfer does not start here but on the timer tick about one second later, so the form
    ''' is painted before the blocking work begins; DoEvents lets that paint happen.
    ''' </summary>
    Private Sub frmTrasfer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cApp.PosizionaControlliCE(Me, "lstResult", False)
        cTimer.Interval = 1000 : cTimer.Enabled = True
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Picks the list background from the results. Export sets green or red. Import, if requested,
    ''' then overrides that: green when both ResultRX and ResultImporta are True, otherwise yellow
    ''' when export succeeded and red in every other case. For example, with Esporta and Importa
    ''' set, ResultTX True and no import file found, the result is yellow; a failed export followed
    ''' by a good import gives green. With neither flag set, v_Colore stays the default Color.
    ''' </summary>
    Private Sub CloseMe()
        Dim v_Colore As Color
        Dim cEsportaGreen As Color = Color.FromArgb(192, 255, 192)
        Dim cEsportaYellow As Color = Color.FromArgb(255, 255, 192)
        Dim cEsportaRed As Color = Color.FromArgb(255, 224, 192)

        LantaviaTitolo1.Titolo = "Trasferimento terminato."

        Dim fRetMsgEsporta As String = ""
        Dim fRetMsgImporta As String = ""
        If pTXRX.Esporta Then
            If pTXRX.ResultTX Then
                fRetMsgEsporta &= "Scarico dati verso sede:  OK"
                v_Colore = cEsportaGreen
            Else
                fRetMsgEsporta &= "Scarico dati verso sede:  NON riuscito"
                v_Colore = cEsportaRed
            End If
        End If
        If pTXRX.Importa Then
            ' ResultImporta is only set by Post_TXRX after ResultRX was True, so a file that was
            ' received but failed to import still counts as not done.
            If pTXRX.ResultRX And pTXRX.ResultImporta Then
                fRetMsgImporta &= "Carico dati da sede:  OK"
                v_Colore = cEsportaGreen
            Else
                fRetMsgImporta &= "Carico dati da sede:  NON riuscito"
                If pTXRX.Esporta And pTXRX.ResultTX Then
                    v_Colore = cEsportaYellow
                Else
                    v_Colore = cEsportaRed
                End If
            End If
        End If

        lstResult.BackColor = v_Colore
        Write_LOG(fRetMsgEsporta, 0, 0)
        Write_LOG(fRetMsgImporta, 0, 0)
        '
        View_Status(" ", , True)
        View_Status(" ", , True)
        View_Status("*************************************", , True)
        lstResult.Font = New Font("Microsoft Sans Serif", 8.25, System.Drawing.FontStyle.Bold)
        If fRetMsgEsporta <> "" Then
            View_Status(Space(1) & fRetMsgEsporta, , True)
        End If
        If fRetMsgImporta <> "" Then
            If fRetMsgEsporta <> "" Then
                View_Status(" ", , True)
            End If
            View_Status(Space(1) & fRetMsgImporta, , True)
        End If
        View_Status("*************************************", , True)
        View_Status(" ", , True)
        View_Status(" ", , True)
        btnOK.Visible = True
        btnOK.BringToFront()

        ' Only an all-green outcome plays Alarm2.wav; yellow, red and the default color all play
        ' msgbox.wav.
        If v_Colore.Equals(cEsportaGreen) Then
            PlaySOUND("\Windows\Alarm2.wav")
        Else
            PlaySOUND("\Windows\msgbox.wav")
        End If

    End Sub

    Private pEsito As Boolean
    Private pConnGUID As Guid
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        If btnOK.Visible Then Me.Close()

    End Sub

    Private pFPath As String
    Private pFName As String
    ''' <summary>
    ''' Holds the same value as pFName for export modes, but it is set on every call;
    ''' FileCopyTransfer and the TEST case use it, while the FTP methods use pFName.
    ''' </summary>
    Private pFileNameEXPORT As String
    Private pFileNameIMPORT As String

    ''' <summary>
    ''' Enter on the button or the list closes the form only after CloseMe has made btnOK visible;
    ''' while the button is hidden, the key is ignored.
    ''' </summary>
    Private Sub Controls_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnOK.KeyDown, _
                                                                                                               lstResult.KeyDown
        If Not Me.Visible Then
            Exit Sub
        Else
            If e.KeyCode = Keys.Enter And btnOK.Visible Then
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Disables the timer first so the transfer runs once per dialog. GPRS_FTP runs the transfer
    ''' without touching pEsito, so pEsito stays False and the last line calls CloseMe. The radio
    ''' types run RADIO_Connected, which calls CloseMe in its own Finally; if a setup step returns
    ''' False, the last line calls CloseMe instead. ActiveSync and TEST set pEsito True and call
    ''' CloseMe directly, so the last line is skipped. Each path therefore reaches CloseMe once.
    ''' </summary>
    Private Sub cTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cTimer.Tick

        cTimer.Enabled = False
        LantaviaTitolo1.Titolo = "Trasferimento dati in corso..."
        ' Lets the new title paint before the blocking transfer starts on the UI thread.
        Application.DoEvents()

        If pTXRX.TipoConnessione = gConnType.GPRS_FTP Then
            Main_TXRX()
            End_TXRX()
        ElseIf pTXRX.TipoConnessione = gConnType.RADIO_FTP Or pTXRX.TipoConnessione = gConnType.RADIO_NetShare Then
            pEsito = Load_DriverRETE(frmTrasfer.TipoRETE.RADIO)
            If pEsito Then pEsito = RADIOConnect()
            If pEsito Then RADIO_Connected()
        ElseIf pTXRX.TipoConnessione = gConnType.ActiveSync Then
            pEsito = True
            View_Status("Collegamento ActiveSync")
            Main_TXRX()
            End_TXRX()
            CloseMe()
        ElseIf pTXRX.TipoConnessione = gConnType.TEST Then
            pEsito = True
            View_Status("TRASMISSIONE MANUALE")
            Main_TXRX()
            End_TXRX()
            CloseMe()
        End If
        If Not pEsito Then CloseMe()
    End Sub

    Public Function RADIOConnect() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Main_TXRX runs before the Try, so only RADIODisconnect is guarded; End_TXRX and CloseMe in
    ''' Finally run whether or not the disconnect throws.
    ''' </summary>
    Private Sub RADIO_Connected()

        View_Status("Collegamento RADIO: Ok")
        Main_TXRX()
        Try
            View_Status("Disconnessione in corso...")
            RADIODisconnect()
        Catch
            Write_LOG("RADIO_Connected Error", 0, 0)
        Finally
            End_TXRX()
            CloseMe()
        End Try

    End Sub

    Public Function RADIODisconnect() As Boolean

    End Function

    ''' <summary>
    ''' Follows the same sequence as ftpTransfer, but at each step it chooses between two client
    ''' classes: cFTP when the OS major version is 5 on a PocketPC platform, cFTP2 otherwise. The
    ''' client not chosen stays Nothing, so every call must repeat the same test used when the
    ''' client was created. Unlike ftpTransfer, any remote entry matching the export name blocks the
    ''' run when overwriting is off, even if it also matches the marker name. Results go to
    ''' pTXRX.ResultTX and ResultRX, and the return value is Esito.
    ''' </summary>
    Private Function ftpTransferBHTUSB(ByVal IndirizzoFTP As String, ByVal UtenteFTP As String, ByVal PasswordFTP As String) As Boolean

        ' ***************************
        ' FTP: Trasferimento Netmedia
        ' ***************************


        Dim Directories As String() = New String(0) {""}
        Dim IndirizzoSEMAFORO As String
        Dim IndirizzoLOG As String = "Log.txt"
        Dim TextWriter As TextWriter
        Dim Esito As Boolean
        Dim FileToDownLoad As String
        Dim rmt_fNameIMPORT As String
        Dim lcl_fNameIMPORT As String
        Dim ftpTX As cFTP2 = Nothing
        Dim ftp As cFTP = Nothing

        ' *********************************
        ' Ridefinisce semaforo da condivisi
        ' *********************************

        IndirizzoSEMAFORO = "PPC." & gCodAgente

        Try

            '**************************************
            ' Elimina i semafori precedentemente usati 
            'e tutti i file di modifica fatti
            '**************************************
            Esito = False
            ' File.Delete does nothing when the file is absent, so these pre-clean steps also pass
            ' on a first run.
            System.IO.File.Delete(IndirizzoLOG)
            System.IO.File.Delete(IndirizzoSEMAFORO)
            ' *****************************************
            ' Crea semaforo PPC.DG (xDG per agente DG)
            ' *****************************************

            TextWriter = New StreamWriter(IndirizzoSEMAFORO)
            TextWriter.WriteLine("1")
            TextWriter.Close()
            TextWriter = Nothing

            ' ************************************************************

            View_Status("Avvia la sessione FTP", 20)
            View_Status("Server FTP: " & IndirizzoFTP)

            ' **********************************
            ' Connessione e apertura della sessione
            ' **********************************

            If pTXRX.TipoConnessione = gConnType.ActiveSync Or _
                (pTXRX.TipoConnessione = gConnType.RADIO_FTP And Not gFTPInternoUseDNS) Then
                ' Reached for ActiveSync, or for RADIO_FTP when gFTPInternoUseDNS is False. A
                ' four-part dotted address is packed into a Long with the first part in the lowest
                ' byte, as IPAddress(Long) expects; for example, parts 1,2,3,4 give
                ' 4*16777216+3*65536+2*256+1 = 67305985. Any other part count goes to the
                ' constructor that takes the string. A non-numeric part makes CLng throw, which
                ' lands in the Catch.
                Dim fHost As System.Net.IPAddress
                Dim ArrEXPORT As String() = IndirizzoFTP.Split(".")
                If ArrEXPORT.GetUpperBound(0) = 3 Then
                    Dim fAddress As Long = CLng(ArrEXPORT(3)) * 16777216 + CLng(ArrEXPORT(2)) * 65536 + CLng(ArrEXPORT(1)) * 256 + CLng(ArrEXPORT(0))
                    fHost = New System.Net.IPAddress(fAddress)
                    If System.Environment.OSVersion.Version.Major() = 5 AndAlso _
                        Microsoft.WindowsCE.Forms.SystemSettings.Platform = Microsoft.WindowsCE.Forms.WinCEPlatform.PocketPC Then
                        ftp = New cFTP(fHost, 21, 0)
                    Else
                        ftpTX = New cFTP2(fHost, 21, 0)
                    End If
                Else
                    If System.Environment.OSVersion.Version.Major() = 5 AndAlso _
                        Microsoft.WindowsCE.Forms.SystemSettings.Platform = Microsoft.WindowsCE.Forms.WinCEPlatform.PocketPC Then
                        ftp = New cFTP(IndirizzoFTP, 21, 0)
                    Else
                        ftpTX = New cFTP2(IndirizzoFTP, 21, 0)
                    End If
                End If
            Else
                ' GPRS_FTP, and RADIO_FTP with gFTPInternoUseDNS set, use the single-argument
                ' constructor with the address string.
                View_Status("Connessione GPRS. Apre FTP", 40)
                If System.Environment.OSVersion.Version.Major() = 5 AndAlso _
                    Microsoft.WindowsCE.Forms.SystemSettings.Platform = Microsoft.WindowsCE.Forms.WinCEPlatform.PocketPC Then
                    ftp = New cFTP(IndirizzoFTP)
                Else
                    ftpTX = New cFTP2(IndirizzoFTP)
                End If
            End If

            View_Status("Login", 30)

            If System.Environment.OSVersion.Version.Major() = 5 AndAlso _
                Microsoft.WindowsCE.Forms.SystemSettings.Platform = Microsoft.WindowsCE.Forms.WinCEPlatform.PocketPC Then
                ftp.Login(UtenteFTP, PasswordFTP)
            Else
                ftpTX.login(UtenteFTP, PasswordFTP)
            End If
            View_Status("Imposta directory corrente", 40)

            ' Assume la root e la directory del netmedia (agente)

            If System.Environment.OSVersion.Version.Major() = 5 AndAlso _
                Microsoft.WindowsCE.Forms.SystemSettings.Platform = Microsoft.WindowsCE.Forms.WinCEPlatform.PocketPC Then

                ' Moves from the root to Agenti and then to the agent folder, the same folder that
                ' is listed below by absolute path.
                ftp.ChDir("/")
                ftp.ChDir("Agenti")
                ftp.ChDir(gCodAgente)

            Else

                ftpTX.chdir("/")
                ftpTX.chdir("Agenti")
                ftpTX.chdir(gCodAgente)

            End If

            ' ***************
            ' Transfer Type
            ' ***************

            View_Status("Imposta Transfer Type BYNARY")

            If System.Environment.OSVersion.Version.Major() = 5 AndAlso _
                Microsoft.WindowsCE.Forms.SystemSettings.Platform = Microsoft.WindowsCE.Forms.WinCEPlatform.PocketPC Then

                ftp.TransferType = 2

            Else
                ftpTX.setBinaryMode(True)
            End If


            View_Status("Controlla la directory", 60)

            If System.Environment.OSVersion.Version.Major() = 5 AndAlso _
                Microsoft.WindowsCE.Forms.SystemSettings.Platform = Microsoft.WindowsCE.Forms.WinCEPlatform.PocketPC Then

                ' The listing is read once here and reused for both the export check and the
                ' import search, so files that appear on the server after this point are not seen
                ' in this run.
                Directories = ftp.Dir("/Agenti/" & gCodAgente)

            Else

                Directories = ftpTX.getFileList("/Agenti/" & gCodAgente).ToArray()

            End If

            ' *****************
            '  Export
            ' *****************

            If pTXRX.Esporta Then
                Dim fPfDati As String
                For Each fPfDati In Directories

                    ' InStr returns the 1-based position, or 0 when absent, so any entry whose
                    ' upper-cased text contains pFName counts as a match, not only an exact name.
                    ' With gSovrascriviFileAP the entry is deleted and the loop goes on; otherwise
                    ' Exit Try ends the run with Esito False, and Finally clears gImportPath.
                    If InStr(fPfDati.ToUpper, pFName.ToUpper) Then
                        If gSovrascriviFileAP Then
                            ' *****************************************************************************
                            ' Caso di BHT scaricati ma non ancora allineati - Non acquisiti dal HOST !
                            ' Posso decidere se sovrascrivere o meno
                            ' Nel caso si sovrascriva i dati non allineati vanno persi per sempre.
                            ' *****************************************************************************

                            If System.Environment.OSVersion.Version.Major() = 5 AndAlso _
                                Microsoft.WindowsCE.Forms.SystemSettings.Platform = Microsoft.WindowsCE.Forms.WinCEPlatform.PocketPC Then

                                ftp.Delete(fPfDati)

                            Else
                                ftpTX.deleteRemoteFile(fPfDati)
                            End If

                        Else
                            '**********************************************
                            '           Non sovrascrive !!!!
                            '**********************************************
                            Esito = False
                            View_Status("Dati remoti presenti")
                            MessageBox.Show("I dati trasmessi la volta precedente non sono ancora stati acquisiti!" & vbCrLf & _
                                            "Impossibile continuare.", "TRASFERIMENTO DATI", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
                            Exit Try
                        End If
                    End If
                Next
            End If

            ' ******************************
            ' Copy del semaforo sul server
            ' ******************************

            View_Status("Scrive semaforo " & IndirizzoSEMAFORO)
            ' The marker is uploaded only after the export check has passed; the export and import
            ' happen while it is on the server.
            If System.Environment.OSVersion.Version.Major() = 5 AndAlso _
                Microsoft.WindowsCE.Forms.SystemSettings.Platform = Microsoft.WindowsCE.Forms.WinCEPlatform.PocketPC Then

                ftp.Put(IndirizzoSEMAFORO, IndirizzoSEMAFORO)
            Else
                ftpTX.upload(IndirizzoSEMAFORO, False)
            End If

            ' esporta  (agenti verso azienda) ******

            If pTXRX.Esporta Then
                View_Status("Scrive " & pFName)

                If System.Environment.OSVersion.Version.Major() = 5 AndAlso _
                    Microsoft.WindowsCE.Forms.SystemSettings.Platform = Microsoft.WindowsCE.Forms.WinCEPlatform.PocketPC Then
                    ' The local export file is deleted and ResultTX set only after the upload call
                    ' returns; if the upload throws, neither happens and the file stays on the
                    ' device.
                    ftp.Put(pFPath, pFName, True)
                Else
                    ftpTX.upload(pFPath, False)
                End If
                System.IO.File.Delete(pFPath)
                pTXRX.ResultTX = True
            End If

            ' importazione

            If pTXRX.Importa Then
                View_Status("Controlla presenza nuovi dati", 80)
                Dim fPfDati As String
                For Each fPfDati In Directories

                    ' Takes the first listing entry that contains pFileNameIMPORT,
                    ' case-insensitively. It is saved under gImportPath with exactly that name
                    ' whatever the remote path, so ImportazioneDati in Post_TXRX finds it, and it
                    ' is then deleted on the server. Exit For limits the run to one file.
                    If InStr(fPfDati.ToUpper, pFileNameIMPORT.ToUpper) Then
                        View_Status("Acquisisce i nuovi dati")

                        ' Costruisce lo stesso file ma lato BHT
                        ' Uno lo legge e ovviamente deve cancellarlo

                        rmt_fNameIMPORT = fPfDati.Replace("/", "\")
                        lcl_fNameIMPORT = pFileNameIMPORT

                        FileToDownLoad = Path.Combine(gImportPath, lcl_fNameIMPORT)
                        ' Prepara a guardare
                        rmt_fNameIMPORT = fPfDati.Replace("\", "/")

                        ' Cancella eventuali file precedenti

                        System.IO.File.Delete(FileToDownLoad)

                        If System.Environment.OSVersion.Version.Major() = 5 AndAlso _
                            Microsoft.WindowsCE.Forms.SystemSettings.Platform = Microsoft.WindowsCE.Forms.WinCEPlatform.PocketPC Then

                            ftp.Get(FileToDownLoad, rmt_fNameIMPORT)
                            ftp.Delete(fPfDati)

                        Else
                            ftpTX.download(FileToDownLoad, rmt_fNameIMPORT)
                            ftpTX.deleteRemoteFile(fPfDati)
                        End If
                        ' Cosi dovrebbe sparire i dati vecchi

                        pTXRX.ResultRX = True
                        Exit For
                    End If
                Next
                ' Finding no import file is not an error: Esito still becomes True, and CloseMe
                ' reports the import as not done because ResultRX is False.
                If Not pTXRX.ResultRX Then View_Status("Nuovi dati NON PRESENTI.")
            Else
                ' An empty message adds no list item, so this only moves the progress bar to 80.
                View_Status("", 80)
            End If

            ' ******************************************
            ' Toglie il semaforo
            ' ******************************************
            View_Status("Elimina semaforo " & IndirizzoSEMAFORO)
            If System.Environment.OSVersion.Version.Major() = 5 AndAlso _
                Microsoft.WindowsCE.Forms.SystemSettings.Platform = Microsoft.WindowsCE.Forms.WinCEPlatform.PocketPC Then

                ftp.Delete(IndirizzoSEMAFORO)
            Else
                ftpTX.deleteRemoteFile(IndirizzoSEMAFORO)
            End If
            ' The marker is removed both remotely and locally before Esito turns True.
            System.IO.File.Delete(IndirizzoSEMAFORO)
            View_Status("", 100)
            Esito = True

        Catch Ex1 As Exception

            Esito = False
            Write_LOG(Ex1.Message, 0, 0)
            MsgBox("Errore generico durante il trasferimento dei dati!" & vbCrLf & _
                    "Exception: " & Ex1.Message)

        Finally

            ' Clean up.

            If System.Environment.OSVersion.Version.Major() = 5 AndAlso _
                Microsoft.WindowsCE.Forms.SystemSettings.Platform = Microsoft.WindowsCE.Forms.WinCEPlatform.PocketPC Then


                ' Only the client created at the start can be non-Nothing, and the same platform
                ' test picks which one to close.
                If ftp IsNot Nothing Then
                    ftp.Quit()
                    ftp = Nothing
                End If
            Else
                If ftpTX IsNot Nothing Then
                    ftpTX.close()
                    ftpTX = Nothing
                End If
            End If
            ' On any failure, including the Exit Try stop, every file in gImportPath is deleted,
            ' not only the one downloaded in this run. The return value is assigned in Finally, so
            ' it holds on every path.
            If Not Esito Then
                ' Elimina i file scaricati
                Dim fPfDel As String
                For Each fPfDel In Directory.GetFiles(gImportPath)
                    System.IO.File.Delete(fPfDel)
                Next
            End If
            ftpTransferBHTUSB = Esito
        End Try

    End Function

    ''' <summary>
    ''' Main_TXRX calls this for GPRS_FTP with the external server settings, and for RADIO_FTP and
    ''' ActiveSync with the internal ones. The order is: write the local marker, connect, log in,
    ''' move to /Agenti/&lt;agent&gt;, list once, check for a pending export, upload the marker,
    ''' upload and delete the export file, download and delete one import file, and remove the
    ''' marker. The caller ignores the return value; what matters downstream are pTXRX.ResultTX and
    ''' ResultRX, each set only after its transfer completes.
    ''' </summary>
    Private Function ftpTransfer(ByVal IndirizzoFTP As String, ByVal UtenteFTP As String, ByVal PasswordFTP As String) As Boolean
        Dim Esito As Boolean
        Dim Directories As String() = New String(0) {""}
        Dim IndirizzoSEMAFORO As String
        Dim IndirizzoLOG As String = "Log.txt"
        Dim TextWriter As TextWriter
        Dim FileToDownLoad As String
        Dim rmt_fNameIMPORT As String
        Dim lcl_fNameIMPORT As String
        Dim ftp As cFTP2 = Nothing

        ' *********************************
        ' Ridefinisce semaforo da condivisi
        ' *********************************

        IndirizzoSEMAFORO = "PPC." & gCodAgente

        Try

            '**************************************
            ' Elimina i semafori precedentemente usati 
            'e tutti i file di modifica fatti
            '**************************************
            Esito = False
            System.IO.File.Delete(IndirizzoLOG)
            System.IO.File.Delete(IndirizzoSEMAFORO)
            ' *****************************************
            ' Crea semaforo PPC.DG (xDG per agente DG)
            ' *****************************************

            TextWriter = New StreamWriter(IndirizzoSEMAFORO)
            TextWriter.WriteLine("1")
            TextWriter.Close()
            TextWriter = Nothing

            ' ************************************************************

            View_Status("Avvia la sessione FTP", 20)
            View_Status("Server FTP: " & IndirizzoFTP)

            ' **********************************
            ' Connessione e apertura della sessione
            ' **********************************

            If pTXRX.TipoConnessione = gConnType.ActiveSync Or _
                (pTXRX.TipoConnessione = gConnType.RADIO_FTP And Not gFTPInternoUseDNS) Then
                ' Same packing as in ftpTransferBHTUSB: four numeric parts become one Long with
                ' the first part in the lowest byte, and any other part count uses the string
                ' constructor.
                Dim fHost As System.Net.IPAddress
                Dim ArrEXPORT As String() = IndirizzoFTP.Split(".")
                If ArrEXPORT.GetUpperBound(0) = 3 Then
                    Dim fAddress As Long = CLng(ArrEXPORT(3)) * 16777216 + CLng(ArrEXPORT(2)) * 65536 + CLng(ArrEXPORT(1)) * 256 + CLng(ArrEXPORT(0))
                    fHost = New System.Net.IPAddress(fAddress)
                    ftp = New cFTP2(fHost, 21, 0)
                Else
                    ftp = New cFTP2(IndirizzoFTP, 21, 0)
                End If
            Else
                View_Status("Connessione GPRS. Apre FTP", 40)
                ftp = New cFTP2(IndirizzoFTP)
            End If

            View_Status("Login", 30)
            ftp.login(UtenteFTP, PasswordFTP)
            View_Status("Imposta directory corrente", 40)

            ' Assume la root e la directory del netmedia (agente)
            ftp.chdir("/")
            ftp.chdir("Agenti")
            ftp.chdir(gCodAgente)

            ' ***************
            ' Transfer Type
            ' ***************

            View_Status("Imposta Transfer Type BYNARY")
            ftp.setBinaryMode(True)

            View_Status("Controlla la directory", 60)

            Directories = ftp.getFileList("/Agenti/" & gCodAgente).ToArray()

            ' *****************
            '  Export
            ' *****************

            If pTXRX.Esporta Then
                Dim fPfDati As String
                For Each fPfDati In Directories
                    ' This is a substring match, as in ftpTransferBHTUSB.
                    If InStr(fPfDati.ToUpper, pFName.ToUpper) Then
                        If gSovrascriviFileAP Then
                            ' *****************************************************************************
                            ' Caso di BHT scaricati ma non ancora allineati - Non acquisiti dal HOST !
                            ' Posso decidere se sovrascrivere o meno
                            ' Nel caso si sovrascriva i dati non allineati vanno persi per sempre.
                            ' *****************************************************************************
                            ftp.deleteRemoteFile(fPfDati)
                        Else
                            '**********************************************
                            ' Se sono gli stessi semafori di questo BHT, cancellali !
                            ' non sovrascive altrimenti
                            '**********************************************
                            If InStr(fPfDati.ToUpper, IndirizzoSEMAFORO.ToUpper) Then
                                ' When overwriting is off, an entry whose name contains both
                                ' pFName and the marker name is deleted instead of stopping the
                                ' run; any other match stops the run.
                                ftp.deleteRemoteFile(fPfDati)
                            Else
                                Esito = False
                                View_Status("Dati remoti presenti")
                                MessageBox.Show("I dati trasmessi la volta precedente non sono ancora stati acquisiti!" & vbCrLf & _
                                                "Impossibile continuare.", "TRASFERIMENTO DATI", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)

                                Exit Try
                            End If
                        End If
                    End If
                Next
            End If

            ' ******************************
            ' Copy del semaforo sul server
            ' ******************************

            View_Status("Scrive semaforo " & IndirizzoSEMAFORO)
            ftp.upload(IndirizzoSEMAFORO, False)

            ' esporta  (agenti verso azienda) ******

            If pTXRX.Esporta Then
                View_Status("Scrive " & pFName)
                ftp.upload(pFPath, False)
                System.IO.File.Delete(pFPath)
                pTXRX.ResultTX = True
            End If

            ' importazione

            If pTXRX.Importa Then
                View_Status("Controlla presenza nuovi dati", 80)
                Dim fPfDati As String
                For Each fPfDati In Directories

                    If InStr(fPfDati.ToUpper, pFileNameIMPORT.ToUpper) Then
                        View_Status("Acquisisce i nuovi dati")
                        ' Costruisce lo stesso file ma lato BHT
                        ' Uno lo legge e ovviamente deve cancellarlo

                        rmt_fNameIMPORT = fPfDati.Replace("/", "\")
                        lcl_fNameIMPORT = pFileNameIMPORT
                        FileToDownLoad = Path.Combine(gImportPath, lcl_fNameIMPORT)
                        ' Prepara a guardare
                        rmt_fNameIMPORT = fPfDati.Replace("\", "/")
                        ' Cancella eventuali file precedenti

                        System.IO.File.Delete(FileToDownLoad)
                        ' The file is always saved locally as pFileNameIMPORT, whatever the remote
                        ' entry's path.
                        ftp.download(FileToDownLoad, rmt_fNameIMPORT)
                        ftp.deleteRemoteFile(fPfDati)
                        ' Cosi dovrebbe sparire i dati vecchi

                        pTXRX.ResultRX = True
                        Exit For
                    End If
                Next
                If Not pTXRX.ResultRX Then View_Status("Nuovi dati NON PRESENTI.")
            Else
                View_Status("", 80)
            End If

            ' ******************************************
            ' Toglie il semaforo
            ' ******************************************
            View_Status("Elimina semaforo " & IndirizzoSEMAFORO)
            ftp.deleteRemoteFile(IndirizzoSEMAFORO)
            System.IO.File.Delete(IndirizzoSEMAFORO)
            View_Status("", 100)
            Esito = True

        Catch Ex1 As Exception

            Esito = False
            Write_LOG(Ex1.Message, 0, 0)
            MsgBox("Errore generico durante il trasferimento dei dati!" & vbCrLf & _
                    "Exception: " & Ex1.Message)

        Finally

            ' Clean up.

            If ftp IsNot Nothing Then
                ftp.close()
                ftp = Nothing
            End If

            ' The failure cleanup empties all of gImportPath, as in ftpTransferBHTUSB.
            If Not Esito Then
                ' Elimina i file scaricati
                Dim fPfDel As String

                For Each fPfDel In Directory.GetFiles(gImportPath)
                    System.IO.File.Delete(fPfDel)
                Next

            End If

            ftpTransfer = Esito

        End Try

    End Function

    ''' <summary>
    ''' Share variant used for RADIO_NetShare. It runs the same marker, export and import steps as
    ''' the FTP methods, but uses File.Copy into gWNETShare\Agenti\&lt;agent&gt;. Names are compared
    ''' whole and case-insensitively through Path.GetFileName rather than by substring. With
    ''' gSovrascriviFileAP True, an existing export file is not deleted first; the copy with
    ''' overwrite True replaces it.
    ''' </summary>
    Private Function FileCopyTransfer() As Boolean
        Dim Esito As Boolean

        Dim DirToCopy As String = System.IO.Path.Combine(gWNETShare, "Agenti")
        DirToCopy = System.IO.Path.Combine(DirToCopy, gCodAgente)
        Dim fromPfExport As String = pFPath
        Dim toPfExport As String = System.IO.Path.Combine(DirToCopy, pFileNameEXPORT)
        Dim toPfImport As String = System.IO.Path.Combine(gImportPath, pFileNameIMPORT)
        Dim fromPfImport As String = System.IO.Path.Combine(DirToCopy, pFileNameIMPORT)
        Dim IndirizzoSEMAFORO As String = "PPC." & gCodAgente
        Try
            '**************************************
            ' Elimina i semafori precedentemente usati 
            'e tutti i file di modifica fatti
            '**************************************
            Esito = False

            '***********************************************
            ' Crea semaforo PPC.DG (xDG per agente DG)
            '***********************************************
            System.IO.File.Delete(IndirizzoSEMAFORO)
            Dim TextWriter2 As TextWriter = New StreamWriter(IndirizzoSEMAFORO)
            TextWriter2.WriteLine("1")
            TextWriter2.Close()
            TextWriter2 = Nothing
            ' ************************************************************

            View_Status("Avvia la sessione", 20)

            ' **********************************
            ' Controlla se esiste il file da esportare su Netmedia
            ' **********************************
            ' esporta  (agenti verso azienda) ******
            If pTXRX.Esporta Then
                ' If the agent folder cannot be reached, Directory.GetFiles throws
                ' DirectoryNotFoundException, an IOException, which ends in the second Catch.
                Dim fsFiles As String() = Directory.GetFiles(DirToCopy)
                For Each fPFName As String In fsFiles
                    If Path.GetFileName(fPFName).ToUpper = pFileNameEXPORT.ToUpper Then
                        If Not gSovrascriviFileAP Then
                            Esito = False
                            View_Status("Dati remoti presenti")
                            MessageBox.Show("I dati trasmessi la volta precedente non sono ancora stati acquisiti!" & vbCrLf & _
                                            "Impossibile continuare.", "TRASFERIMENTO DATI", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
                            Exit Try
                        End If
                    End If
                Next
            End If

            ' ******************************
            ' Copy del semaforo sul server
            ' ******************************
            View_Status("Scrive semaforo " & IndirizzoSEMAFORO)
            ' Overwrite True replaces a marker of the same name already in the share folder.
            System.IO.File.Copy(IndirizzoSEMAFORO, System.IO.Path.Combine(DirToCopy, IndirizzoSEMAFORO), True)

            ' esporta  (agenti verso azienda) ******
            If pTXRX.Esporta Then
                View_Status("Scrive " & pFName)
                ' The file is copied under pFileNameEXPORT and the local file at pFPath is deleted
                ' only after the copy succeeds.
                System.IO.File.Copy(fromPfExport, toPfExport, True)
                System.IO.File.Delete(fromPfExport)
                pTXRX.ResultTX = True
            End If

            ' importazione
            If pTXRX.Importa Then
                View_Status("Acquisisce i nuovi dati", 80)
                ' Unlike the FTP methods, the folder is listed again here, so the list reflects
                ' the state after the export copy.
                Dim fsFiles As String() = Directory.GetFiles(DirToCopy)
                For Each fPFName As String In fsFiles
                    If Path.GetFileName(fPFName).ToUpper = pFileNameIMPORT.ToUpper Then
                        ' Uses the listed full path, so the copy and delete use the share file's
                        ' own name casing.
                        fromPfImport = fPFName
                        System.IO.File.Copy(fromPfImport, toPfImport, True)
                        System.IO.File.Delete(fromPfImport)
                        pTXRX.ResultRX = True
                        Exit For
                    End If
                Next
            Else
                View_Status("", 80)
            End If

            ' ******************************************
            ' Toglie il semaforo
            ' ******************************************
            View_Status("Elimina semaforo " & IndirizzoSEMAFORO)
            System.IO.File.Delete(System.IO.Path.Combine(DirToCopy, IndirizzoSEMAFORO))
            System.IO.File.Delete(IndirizzoSEMAFORO)
            View_Status("", 100)
            Esito = True

        Catch uae As UnauthorizedAccessException
            Esito = False
            Write_LOG("UnauthorizedAccessException " & uae.Message, 0, 0)
            MessageBox.Show("Errore durante la connessione al server!" & vbCrLf & "Accesso sul server non autorizzato.")
        Catch ioe As IO.IOException
            Esito = False
            Write_LOG("IOException " & ioe.Message, 0, 0)
            MessageBox.Show("Errore durante la connessione al server!" & vbCrLf & "Impossibile connettersi al server.")

        Finally
            If Not Esito Then
                ' Elimina i file scaricati
                Application.DoEvents()
                For Each fPfDel As String In Directory.GetFiles(gImportPath)
                    System.IO.File.Delete(fPfDel)
                Next
            End If
            FileCopyTransfer = Esito
        End Try
    End Function

    ''' <summary>
    ''' Dispatches on the connection type and then always runs Post_TXRX, whatever the transfer
    ''' outcome; Post_TXRX checks the result flags itself. TEST moves nothing: it sets ResultTX from
    ''' whether the export file exists in gExportPath and ResultRX from whether the import file
    ''' exists in gImportPath, so files placed there by hand can drive the rest of the flow.
    ''' </summary>
    Private Sub Main_TXRX()

        Select Case pTXRX.TipoConnessione
            Case gConnType.GPRS_FTP
                ftpTransfer(gIndirizzoFTPEsterno, gUtenteFTPEsterno, gPasswordFTPEsterno)
            Case gConnType.RADIO_FTP
                ftpTransfer(gIndirizzoFTPInterno, gUtenteFTPInterno, gPasswordFTPInterno)
            Case gConnType.RADIO_NetShare
                FileCopyTransfer()
            Case gConnType.ActiveSync
                ftpTransfer(gIndirizzoFTPInterno, gUtenteFTPInterno, gPasswordFTPInterno)
            Case gConnType.TEST
                If pTXRX.Esporta Then pTXRX.ResultTX = System.IO.File.Exists(System.IO.Path.Combine(gExportPath, pFileNameEXPORT))
                If pTXRX.Importa Then pTXRX.ResultRX = System.IO.File.Exists(System.IO.Path.Combine(gImportPath, pFileNameIMPORT))
        End Select
        Post_TXRX()

    End Sub

    ''' <summary>
    ''' Runs the database step only for a leg that succeeded. After an export it either rebuilds the
    ''' database or marks rows as sent. After a received file it runs ImportazioneDati and stores
    ''' the result in ResultImporta, which CloseMe and End_TXRX read. Exceptions are logged and
    ''' swallowed, leaving ResultEsporta or ResultImporta False, and the wait cursor is reset in
    ''' Finally.
    ''' </summary>
    Private Function Post_TXRX() As Boolean

        Try
            Cursor.Current = Cursors.WaitCursor : Cursor.Show()

            ' ******************
            ' Cancella dati gia trasmessi
            ' ******************

            If pTXRX.Esporta And pTXRX.ResultTX Then
                ' If Ricrea_DATABASE returns False, the application exits; BACKUP_ProxProgVENDITA
                ' must run before Cancella_DATABASE so the values exist for the rebuild to
                ' restore.
                If pTXRX.CancellaDB_PostTX Then
                    ' ***************************************************
                    ' Incrementa valori prox prog vendita prima di 
                    ' cancellare il database, poi dopo ripristina.
                    ' ***************************************************
                    BACKUP_ProxProgVENDITA()
                    ' ********************************************
                    Cancella_DATABASE()
                    If Not Ricrea_DATABASE() Then ' Ricrea tutto (compreso Anagrafica Ditta e Ripristino ProgVendita)
                        Application.Exit()
                    End If
                Else
                    ' Segna i dati trasmessi per evitare di ritrasmetterli
                    FlagDatiTrasmessi()
                End If
                ' Only TRASMISSIONE and TRASMISSIONE_RICEZIONE record Eseguita_TX, so a
                ' TRASMISSIONE_RIORDINO export leaves that flag alone.
                If pTipo = gTipoCOM.TRASMISSIONE Or pTipo = gTipoCOM.TRASMISSIONE_RICEZIONE Then Aggiorna_Flags(AggiornaFlags.Eseguita_TX, True, "", 0, Nothing)
                pTXRX.ResultEsporta = True
            End If

            ' ************
            ' Importazione
            ' ************
            If pTXRX.Importa And pTXRX.ResultRX Then
                ' Reads the file saved as gImportPath plus pFileNameIMPORT, the name every
                ' transfer method writes to.
                pTXRX.ResultImporta = ImportazioneDati(gImportPath, pFileNameIMPORT, pTXRX.CancellaDB_PostRX)
            End If


        Catch ex As Exception
            Write_LOG("Post_TXRX " & ex.Message, 0, 0)

        Finally
            Cursor.Current = Cursors.Default : Cursor.Show()

        End Try

    End Function

    ''' <summary>
    ''' Sets InHost = 1 on every row of the listed tables, since the statements have no WHERE
    ''' clause. With gInviaSoloDocumenti = 1 only DocumentiTeste is updated; otherwise seven tables,
    ''' DocumentiTeste included, are updated. It opens and closes its own connection around the
    ''' updates.
    ''' </summary>
    Private Sub FlagDatiTrasmessi()
        OpenDBConnection("")
        If gInviaSoloDocumenti = 1 Then 'Invia solo documenti
            EseguiSQL("UPDATE DocumentiTeste SET InHost = 1", True)
        Else 'Invia tutto
            EseguiSQL("UPDATE DocumentiTeste SET InHost = 1", True)
            EseguiSQL("UPDATE Incassi SET InHost = 1", True)
            EseguiSQL("UPDATE Assegni SET InHost = 1", True)
            EseguiSQL("UPDATE CommentiAgente SET InHost = 1", True)
            EseguiSQL("UPDATE MessaggiClienti SET InHost = 1", True)
            EseguiSQL("UPDATE Giri SET InHost = 1", True)
            EseguiSQL("UPDATE Clienti SET InHost = 1", True)
        End If
        CloseDBConnection()
    End Sub

    ''' <summary>
    ''' Only a completed receive plus import closes the database connection and calls WarmBoot;
    ''' export-only runs and failed imports skip both. Each caller runs this before CloseMe.
    ''' </summary>
    Private Sub End_TXRX()
        If pTXRX.ResultRX And pTXRX.ResultImporta Then 'Se tutto OK
            CloseDBConnection()
            WarmBoot()
        End If
    End Sub

    ''' <summary>
    ''' An empty Msg adds no line and writes no log, so View_Status("", n) only moves the bar;
    ''' PBValue 0, the default, leaves the bar unchanged. Selecting the last item keeps the newest
    ''' line in view, and DoEvents repaints because the whole transfer runs on the UI thread.
    ''' </summary>
    Private Sub View_Status(ByVal Msg As String, Optional ByVal PBValue As Short = 0, _
                            Optional ByVal DisplayOnly As Boolean = False)
        If Msg <> "" Then
            lstResult.Items.Add(Msg)
            lstResult.SelectedIndex = lstResult.Items.Count - 1
            If Not DisplayOnly Then Write_LOG(Msg, 0, 0)
        End If
        If PBValue > 0 Then PB.Value = PBValue
        Application.DoEvents()
    End Sub

    Friend Function Load_DriverRETE(ByVal Tipo As TipoRETE) As Boolean
        Return True
    End Function

#Region " Classes "

    ''' <summary>
    ''' Esporta and Importa are the requested legs. ResultTX and ResultRX say a file was moved, and
    ''' ResultEsporta and ResultImporta say the database step after it succeeded; Lancia resets all
    ''' four results to False.
    ''' </summary>
    Private Structure structureTXRX
        Public TipoConnessione As gConnType
        Public Esporta As Boolean
        Public Importa As Boolean
        Public CancellaDB_PostTX As Boolean
        Public CancellaDB_PostRX As Boolean
        Public ResultRX As Boolean
        Public ResultTX As Boolean
        Public ResultImporta As Boolean
        Public ResultEsporta As Boolean
    End Structure

#Region " Rete "
    ''' <summary>
    ''' Passed to Load_DriverRETE; cTimer_Tick passes only RADIO.
    ''' </summary>
    Friend Enum TipoRETE
        RADIO
        GSM
    End Enum

#End Region


#End Region

End Class
