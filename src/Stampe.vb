' Prints documents and payment records on a Bluetooth serial printer. CollegaStampante finds and
' pairs a printer through BthUtil.dll and returns its serial port name, and VerificaStampante
' checks or restores that link. Stampa splits a text layout at its &CORPOSTART/&CORPOEND markers
' into module fields, loads the document into the shared DataSet pDS through LoadDS_Stampa, writes
' the print text to StampaTemp.txt, sends that file to the serial port and then flags the printed
' rows in the database. A later copy resends the file that the first copy wrote, so the first copy
' must be printed before any other.
Imports System.IO
Imports System.Data.SqlServerCe

Partial Module Stampe
    ''' <summary>
    ''' Layout sections read from the layout file by Stampa: header, body, footer, and the EC and SC
    ''' blocks cut out of the footer. All are set to empty text when the print type needs no layout
    ''' file.
    ''' </summary>
    Private pLayoutTESTA, pLayoutCORPO, pLayoutPIEDE, _
            pLayoutEC, pLayoutSC As String
    ''' <summary>
    ''' Reset to -1 just before the EC block is taken from the footer, so a value from an earlier
    ''' print does not carry over.
    ''' </summary>
    Private pPosEC_Start As Integer
    Private pPosSC_Start As Integer
    Private pTesta, pCorpo, pPiede As String
    Private pEstrattoCONTO As String
    Private pINITDoc, pENDDoc As String
    Private pRighe As Integer
    ''' <summary>
    ''' Used with TrimEnd, which strips any mix of trailing CR and LF characters rather than only
    ''' one complete CRLF pair.
    ''' </summary>
    Private CRLF() As Char = {Chr(13), Chr(10)}
    ''' <summary>
    ''' Document-type codes compared with the trimmed Tipo. They pick the record tables, the row
    ''' query and the flags that are set after printing.
    ''' </summary>
    Private pTDIncasso As String = "I"
    Private pTDSospeso As String = "A"
    ''' <summary>
    ''' One DataSet shared by every print. LoadDS_Stampa empties its tables on entry and
    ''' ChiudiDS_Stampa empties them on exit, so no rows from one document reach the next.
    ''' </summary>
    Private pDS As New DataSet
    ''' <summary>
    ''' Declared with upper bound 10, so each of these arrays holds 11 slots, indexed 0 to 10.
    ''' </summary>
    Private pIVA(10) As Decimal
    Private pImportiNonIvati(10) As Decimal
    Private pImponibiliIVA(10) As Decimal
    Private TabIVA(10) As TabellaIVA
    Private TotaleOmaggi As Decimal
    Private pValoreNominale As Decimal
    Private pTotValoreNominale As Decimal

#Region " Funzioni dal dll di BTH "
    ''' <summary>
    ''' Return codes of the BthUtil.dll calls. VerificaStampante tests the literal values 0, 3, 4
    ''' and 5, which match SUCCESS, DISCONNECT, CONNECT_SPP_DEV_A and CONNECT_DUN_DT here.
    ''' </summary>
    Private Const DLL_RET_SUCCESS As Integer = 0
    Private Const DLL_RET_ALREADY_START_SVC As Integer = 1
    Private Const DLL_RET_CONNECT As Integer = 2
    Private Const DLL_RET_DISCONNECT As Integer = 3
    Private Const DLL_RET_CONNECT_SPP_DEV_A As Integer = 4
    Private Const DLL_RET_CONNECT_DUN_DT As Integer = 5
    Private Const DLL_RET_ERROR As Integer = -1
    Private Const DLL_RET_ERR_INDEX As Integer = -2
    Private Const DLL_RET_ERR_BUFF_SIZE As Integer = -3
    Private Const DLL_RET_ERR_INFR_MODE As Integer = -4
    Private Const DLL_RET_ERR_AUTH_MODE As Integer = -5
    Private Const DLL_RET_ERR_WEP_KEY As Integer = -6
    Private Const DLL_RET_ERR_WEP_STATUS As Integer = -7
    Private Const DLL_RET_ERR_ESSID As Integer = -8
    Private Const DLL_RET_ERR_ADDR_BUFF_SIZE As Integer = -9
    Private Const DLL_RET_ERR_NAME_BUFF_SIZE As Integer = -10
    Private Const DLL_RET_ERR_PROFILE As Integer = -11
    Private Const DLL_RET_ERR_PORT As Integer = -12

    ''' <summary>
    ''' Declare Auto lets the runtime pick ANSI or Unicode marshalling for strings. Each
    ''' StringBuilder argument is an output buffer whose capacity is passed in the size argument
    ''' that follows it.
    ''' </summary>
    Public Declare Auto Function BTH_Initialize Lib "BthUtil.dll" As Integer
    Public Declare Auto Function BTH_SearchDevice Lib "BthUtil.dll" As Integer
    Public Declare Auto Function BTH_GetDeviceCount Lib "BthUtil.dll" As Integer
    Public Declare Auto Function BTH_GetDeviceInfo Lib "BthUtil.dll" (ByVal nIndex As Integer, ByVal lpszAddress As System.Text.StringBuilder, ByVal nAddrBuffSize As Integer, ByVal lpszName As System.Text.StringBuilder, ByVal nNameBuffSize As Integer) As Integer
    Public Declare Auto Function BTH_SetPINCode Lib "BthUtil.dll" (ByVal lpszPINCode As String) As Integer
    Public Declare Auto Function BTH_Connect Lib "BthUtil.dll" (ByVal nIndex As Integer, ByVal nProfile As Integer, ByVal nPort As Integer, ByVal bEncryption As Boolean) As Integer
    Public Declare Auto Function BTH_GetPortNameClient Lib "BthUtil.dll" (ByVal lpszPortName As System.Text.StringBuilder, ByVal nBuffSize As Integer) As Integer
    Public Declare Auto Function BTH_Disconnect Lib "BthUtil.dll" (ByVal nIndex As Integer) As Integer
    Public Declare Auto Function BTH_ConnectStatus Lib "BthUtil.dll" (ByVal nIndex As Integer) As Integer
#End Region


#Region " Gestione Bluetooth: Connessione alla Stampante "
    ''' <summary>
    ''' Passes an empty name and PIN to the full overload. No PIN is set then, and the device dialog
    ''' opens unless exactly one found device has an empty name.
    ''' </summary>
    Public Function CollegaStampante(ByRef PortaSeriale As String, _
                                    ByRef StampanteTrovata As Integer, _
                                    ByRef NomeStampanteFisico As String) As Boolean
        Return CollegaStampante(PortaSeriale, StampanteTrovata, NomeStampanteFisico, "", "")
    End Function
    ''' <summary>
    ''' Each native step runs only while rBool is still True. A failed step shows its return code,
    ''' with the step name as the caption, and ends the connection attempt. The ByRef outputs are
    ''' written only when the port name is obtained, so on failure the caller's values stay
    ''' unchanged.
    ''' </summary>
    Public Function CollegaStampante(ByRef PortaSeriale As String, _
                                    ByRef StampanteTrovata As Integer, _
                                    ByRef NomeStampanteFisico As String, _
                                    ByVal NomeStampante As String, _
                                    ByVal PinStampante As String) As Boolean
        Dim rBool As Boolean = True
        Dim nNumDevice As Integer = 0
        Dim lstDevAddress As List(Of String) = New List(Of String)()
        Dim lstDevName As List(Of String) = New List(Of String)()
        Dim nReturn As Integer
        Dim i As Integer
        Dim strDevAddress As System.Text.StringBuilder = New System.Text.StringBuilder(64)  '  64 Byte BD addr(ADR_SIZE=64)
        Dim strDevName As System.Text.StringBuilder = New System.Text.StringBuilder(256)    ' 256 Byte BD name
        Dim strPortName As System.Text.StringBuilder = New System.Text.StringBuilder(256)
        Dim nIndex As Integer
        Dim nStampanteID As Integer
        Dim nNumStampante As Integer

        ' Any exception thrown in the steps below, including one from the native calls, is caught
        ' and turned into a False result.
        Try
            '' Searching the BT device
            nReturn = BTH_Initialize()
            If 0 <> nReturn Then
                MessageBox.Show("Errore nel collegamento BLUETOOTH: " & nReturn.ToString, "BTH_Initialize")
                rBool = False
            End If
            If rBool Then
                nReturn = BTH_SearchDevice()
                If 0 <> nReturn Then
                    MessageBox.Show("Errore nel collegamento BLUETOOTH: " & nReturn.ToString, "BTH_SearchDevice")
                    rBool = False
                End If
            End If
            ' -1 stays as the "no device chosen" marker until a name match or the dialog sets an
            ' index.
            nIndex = -1
            If rBool Then
                '' Get count of found BT devices
                nNumDevice = BTH_GetDeviceCount()
                If nNumDevice = 0 Then
                    MessageBox.Show("Errore nel collegamento BLUETOOTH: " & nReturn.ToString, "BTH_GetDeviceCount")
                    rBool = False
                End If
            End If
            If rBool Then
                ' List (ID, Name)
                For i = 0 To nNumDevice - 1
                    ' The buffer sizes passed here must match the StringBuilder capacities set
                    ' above. The loop stops at the first failing index, so the lists can hold
                    ' fewer entries than nNumDevice.
                    nReturn = BTH_GetDeviceInfo(i, strDevAddress, 64, strDevName, 256)
                    If 0 <> nReturn Then
                        Exit For
                    End If
                    '' For BTH sample applications
                    lstDevAddress.Add(strDevName.ToString())
                    '' For custom application
                    lstDevName.Add(strDevName.ToString & " - " & strDevAddress.ToString)
                Next i
                ' nIndex ends on the last matching device and nNumStampante counts the matches.
                ' For example, found names P1, P2, P1 with NomeStampante P1 give nIndex 2 and a
                ' count of 2, which sends the user to the dialog.
                nIndex = -1
                nNumStampante = 0
                For i = 0 To lstDevAddress.Count - 1
                    If lstDevAddress(i) = NomeStampante Then
                        nIndex = i
                        nNumStampante = nNumStampante + 1
                    End If
                Next i

                ' The dialog lists "name - address" entries from lstDevName, which has the same
                ' order as lstDevAddress, so the index it returns points into both lists.
                If nIndex = -1 Or nNumStampante > 1 Then
                    '' Custom Form
                    Using frm As New frmSceltaStampante
                        frm.ListaStampanti = lstDevName
                        frm.ShowDialog()
                        nIndex = frm.StampanteSelezionata
                    End Using
                End If

                '' Set PIN Code
                If PinStampante <> "" Then
                    nReturn = BTH_SetPINCode(PinStampante)
                    If 0 <> nReturn Then
                        MessageBox.Show("Errore nel collegamento BLUETOOTH: " & nReturn.ToString, "BTH_SetPINCode")
                        rBool = False
                    End If
                End If

                '' Connect to SPP or DUN profile and try to use CommApi, KitlPort, COMx
                If rBool Then
                    ' Uses nIndex as chosen above, whether it came from a unique name match or
                    ' from the dialog.
                    nReturn = BTH_Connect(nIndex, 0, -1, True) ' -1 = Profile Auto-Select
                    If 0 <> nReturn Then
                        MessageBox.Show("Errore nel collegamento BLUETOOTH: " & nReturn.ToString, "BTH_Connect")
                        rBool = False
                    End If
                End If
            End If
            ''''
            '''' Connessione effettuata:
            ''''

            If rBool Then
                ' Get Port name and Open with CommAPI :
                nReturn = BTH_GetPortNameClient(strPortName, 256) '' 256 Byte Port name 
                ' Once the port name cannot be read, the connection just opened is closed again
                ' before the error is reported.
                If 0 <> nReturn Then
                    Call BTH_Disconnect(nIndex)
                    MessageBox.Show("Errore nel collegamento BLUETOOTH: " & nReturn.ToString, "BTH_GetPortNameClient")
                    rBool = False
                Else
                    StampanteTrovata = nIndex
                    PortaSeriale = strPortName.ToString
                    ' The name is recorded so the caller can tell which physical printer was
                    ' linked.
                    NomeStampanteFisico = lstDevAddress(nIndex)
                    rBool = True
                End If
            End If
        Catch ex As System.Exception
            MessageBox.Show("Errore nel collegamento BLUETOOTH", "DENSO BHT")
            rBool = False
        End Try

        Return rBool
    End Function
#End Region

#Region " Verifica che la Stampante sia ancora collegata "
    ''' <summary>
    ''' Maps the native link status to True or False. Connected states 0, 4 and 5 count as success.
    ''' State 3 (disconnected) tries one reconnect with the same arguments CollegaStampante uses.
    ''' Any other code, including negative errors, shows a message and returns False.
    ''' </summary>
    Public Function VerificaStampante(ByVal pStampante As Integer, _
                                      ByRef NomeStampanteFisico As String) As Boolean
        Dim nReturn As Integer
        Dim rBool As Boolean = False
        Try
            nReturn = BTH_ConnectStatus(pStampante)
            If 0 = nReturn Then
                '' Connected to the SPP or DUN service.
                rBool = True
            ElseIf 5 = nReturn Then
                '' DUN connection (Dial-Up networking) connected to remote DT
                rBool = True
            ElseIf 4 = nReturn Then
                '' SPP is logical connected to SerialPort A device.
                rBool = True
            ElseIf 3 = nReturn Then
                '' Disconnect
                nReturn = BTH_Connect(pStampante, 0, -1, True) ' -1 = Profile Auto-Select
                If 0 = nReturn Then
                    rBool = True
                Else
                    rBool = False
                End If
            Else
                MessageBox.Show("Errore nel collegamento BLUETOOTH: " & nReturn.ToString, "BTH_ConnectStatus")
                rBool = False
            End If
        Catch ex As System.Exception
            ' nReturn may still be 0 here when the native call itself threw, so the code shown is
            ' not always a status code.
            MessageBox.Show("Errore nel collegamento BLUETOOTH: " & nReturn.ToString, "BTH_ConnectStatus")
            rBool = False
        End Try
        Return rBool
    End Function
#End Region

#Region " Stampa: gestione stampa documento "
    ''' <summary>
    ''' Order: load the layout, choose the printer wrapper commands, load the data, build and write
    ''' the temp file (first copy only), send it, then set the printed flags. The return value is
    ''' the send result, so False also means no database flag was changed.
    ''' </summary>
    Public Function Stampa(ByVal Tipo As String, _
                                ByVal Documento As Integer, _
                                ByVal Cliente As Integer, _
                                ByVal PrimaCopia As Boolean) As Boolean
        Dim rBool, rBool2 As Boolean
        Dim pFile, pPathNameFileTemp As String
        Dim tw As System.IO.StreamWriter
        Dim sr As System.IO.StreamReader
        Dim s As String
        Dim contenuto As String

        ' Tipo is trimmed before it is used both in the layout file name and in every comparison
        ' with the type codes.
        Tipo = Tipo.Trim

        ' This printer type uses no layout file. All five layout sections become empty text and
        ' the file lookup is skipped.
        If Main.gTipoStampa = Main.gSTAMPANTE.Intermec Then
            pLayoutTESTA = ""
            pLayoutCORPO = ""
            pLayoutPIEDE = ""
            pLayoutEC = ""
            pLayoutSC = ""
        Else
            ' For Tipo "F" the file is LayoutF.txt in gPathLayout. If that file is missing,
            ' LayoutB.txt is used, and when neither exists the print stops before any data is
            ' loaded.
            pFile = Path.Combine(Main.gPathLayout, "Layout" & Tipo & ".txt")
            If Not File.Exists(pFile) Then
                pFile = Path.Combine(Main.gPathLayout, "LayoutB.txt")
                If Not File.Exists(pFile) Then
                    MessageBox.Show("Layout di stampa non presente!", "STAMPA DOCUMENTO", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End If

            sr = File.OpenText(pFile)
            contenuto = sr.ReadToEnd()
            sr.Close()
            sr.Dispose()

            'il contenuto del file diventa variabile globale del modulo
            pLayoutTESTA = Mid(contenuto, 1, InStr(contenuto, "&CORPOSTART") - 1)

            pLayoutCORPO = Mid(contenuto, InStr(contenuto, "&CORPOSTART"))
            ' &CORPOEND has 9 characters, so InStr+8 is its last character. For "&CORPOSTART" CRLF
            ' "X" CRLF "&CORPOEND" the marker starts at 17 and the cut ends at 25. After the
            ' markers are removed and the end is trimmed, CRLF "X" is left, and the leading CRLF
            ' stays.
            pLayoutCORPO = Mid(pLayoutCORPO, 1, InStr(pLayoutCORPO, "&CORPOEND") + 8)
            pLayoutCORPO = Replace(pLayoutCORPO, "&CORPOSTART", "")
            pLayoutCORPO = Replace(pLayoutCORPO, "&CORPOEND", "")
            pLayoutCORPO = pLayoutCORPO.TrimEnd(CRLF)

            ' +11 skips the 9 marker characters and the 2-character CRLF after them. A marker at
            ' position 100 makes the footer start at 111.
            pLayoutPIEDE = Mid(contenuto, InStr(contenuto, "&CORPOEND") + 11)
            pLayoutPIEDE = pLayoutPIEDE.TrimEnd(CRLF)

            pPosEC_Start = -1
            pLayoutEC = GetSubText(pLayoutPIEDE, "&ECSTART", "&ECEND", pPosEC_Start)

            pPosSC_Start = -1
            pLayoutSC = GetSubText(pLayoutPIEDE, "&SCSTART", "&SCEND", pPosSC_Start)

        End If

        ' Only two printer types wrap the document in %CMD:...% command lines. All the others send
        ' the composed text with nothing added before or after.
        Select Case Main.gTipoStampa
            Case Main.gSTAMPANTE.Intermec
                pINITDoc = ""
                pENDDoc = ""
            Case Main.gSTAMPANTE.RW420
                pINITDoc = ""
                pENDDoc = ""
            Case Main.gSTAMPANTE.DACOM
                pINITDoc = "%CMD:LP%" & vbCrLf & _
                           "%CMD:XON%" & vbCrLf & _
                           "%CMD:SI%" & vbCrLf

                pENDDoc = "%CMD:FF%" & vbCrLf & _
                            "%CMD:XOFF%"
            Case Main.gSTAMPANTE.Custom_SPrint
                pINITDoc = ""
                pENDDoc = ""
            Case Main.gSTAMPANTE.Krell_KI_80
                pINITDoc = "%CMD:LP%" & vbCrLf & _
                           "%CMD:XON%" & vbCrLf & _
                           "%CMD:SI%" & vbCrLf & _
                           "%CMD:FC%" & vbCrLf

                pENDDoc = "%CMD:FF%" & vbCrLf & _
                            "%CMD:XOFF%"
            Case Else
                pINITDoc = ""
                pENDDoc = ""
        End Select

        ' The line counter is reset before each document is built.
        pRighe = 0

        pPathNameFileTemp = Path.Combine(gAppPath, "StampaTemp.txt")

        ' Without at least one record row there is nothing to print. The return happens before any
        ' file is written, so an earlier StampaTemp.txt stays as it was.
        If Not LoadDS_Stampa(Tipo, Documento, Cliente) Then
            Return False
        End If

        'Compila moduli per la stampa
        If PrimaCopia Then
            ' These two printer types are filled through Compila_ModuloPrefincato and every other
            ' type through Compila_ModuloBianco.
            If (Main.gTipoStampa = Main.gSTAMPANTE.DACOM) Or (Main.gTipoStampa = Main.gSTAMPANTE.Krell_KI_80) Then
                rBool = Compila_ModuloPrefincato(Tipo, Documento, Cliente)
            Else
                rBool = Compila_ModuloBianco(Tipo, Documento, Cliente)
            End If

            If rBool Then
                ' False opens the file for overwrite, so it holds only this document: init
                ' commands, header, body, footer, end commands and a final CRLF.
                tw = New System.IO.StreamWriter(pPathNameFileTemp, False)
                s = pINITDoc & _
                    pTesta & _
                    pCorpo & _
                    pPiede & _
                    pENDDoc & _
                    vbCrLf

                tw.Write(s)
                tw.Close()
                tw.Dispose()
            Else
                ' A later copy of this document finds no file to send.
                File.Delete(pPathNameFileTemp)
            End If
        Else
            'RITARDO MI SERVE PER DARE IL TEMPO ALLA 730X DI FARE IL FLUSCH DEL BUFFER
            If Main.gRitardoTraLeCopie > 0 Then
                ' Thread.Sleep takes milliseconds. A value of 0 or less skips the pause.
                Threading.Thread.Sleep(Main.gRitardoTraLeCopie)
            End If
        End If
        'mando in stampa il file che ho creato
        If rBool OrElse Not PrimaCopia Then
            rBool2 = InviaSuSERIALE(pPathNameFileTemp, True)
        End If
        'Ora se tutto va bene devo settare il flag stampato
        If rBool2 Then
            If Tipo = pTDIncasso Then
                ' These WHERE conditions are the same ones LoadDS_Stampa used to select the
                ' payments, so the rows marked printed are the ones just printed. Setting
                ' DocumentoTestaStampa away from -1 also keeps them out of the next payment print.
                EseguiSQL("UPDATE Incassi SET Stampato = 1, DocumentoTestaStampa = -999999 WHERE Annullato = 0 AND Cliente = " & Cliente & " AND DocumentoTestaStampa = -1 AND Stampato = 0", True)
            Else
                EseguiSQL("UPDATE DocumentiTeste SET Stampato = 1 WHERE DocumentoTesta = " & Documento, True)
                ' The payments tied to this document are flagged only for the print modes 1 and 2
                ' of gStampaIncassi.
                If (Main.gStampaIncassi = 1) Or (Main.gStampaIncassi = 2) Then
                    'Segno che ho stampato gi incassi non incassati nel DOCUMENTO
                    EseguiSQL("UPDATE Incassi SET Stampato = 1 WHERE Annullato = 0 AND Cliente = " & Cliente & " AND DocumentoTestaStampa = " & Documento, True)
                End If
            End If
        End If

        'Pulisco il dataset, anche se verrà ricreatoo svuotato all'ingresso della funzione
        ChiudiDS_Stampa()

        Return rBool2
    End Function

    ''' <summary>
    ''' Clear empties a table but keeps its columns, while IncassoDOC is removed altogether, so its
    ''' next load builds that table from scratch.
    ''' </summary>
    Private Sub ChiudiDS_Stampa()
        '************SVUOTO I DS
        If pDS.Tables.Contains("DocumentiTeste") Then
            pDS.Tables("DocumentiTeste").Clear()
        End If
        If pDS.Tables.Contains("DocumentiTesteAltro") Then
            pDS.Tables("DocumentiTesteAltro").Clear()
        End If
        If pDS.Tables.Contains("DocumentiRighe") Then
            pDS.Tables("DocumentiRighe").Clear()
        End If
        If pDS.Tables.Contains("Incassi") Then
            pDS.Tables("Incassi").Clear()
        End If
        If pDS.Tables.Contains("IncassoDOC") Then
            pDS.Tables.Remove("IncassoDOC")
        End If
        '*******************
    End Sub

    ''' <summary>
    ''' Fills pDS for one print: header rows always go into the table DocumentiTeste, even for
    ''' payment or open-item records, followed by the item rows, the payments tied to the document
    ''' and the document's own payment. Returns True only when at least one header row was found.
    ''' The tables are emptied first, as ChiudiDS_Stampa does, so the load does not depend on the
    ''' previous print having been closed.
    ''' </summary>
    Private Function LoadDS_Stampa(ByVal TipoDoc As String, ByVal DocID As Integer, Optional ByVal CliID As Integer = 0) As Boolean
        Dim rBool As Boolean
        Dim pSQL As String

        rBool = False

        '************SVUOTO I DS
        If pDS.Tables.Contains("DocumentiTeste") Then
            pDS.Tables("DocumentiTeste").Clear()
        End If
        If pDS.Tables.Contains("DocumentiTesteAltro") Then
            pDS.Tables("DocumentiTesteAltro").Clear()
        End If
        If pDS.Tables.Contains("DocumentiRighe") Then
            pDS.Tables("DocumentiRighe").Clear()
        End If
        If pDS.Tables.Contains("Incassi") Then
            pDS.Tables("Incassi").Clear()
        End If
        If pDS.Tables.Contains("IncassoDOC") Then
            pDS.Tables.Remove("IncassoDOC")
        End If
        '*******************

        'CARICO LE TESTE
        Select Case TipoDoc
            Case pTDIncasso
                pSQL = "SELECT * FROM Incassi WHERE Annullato = 0 AND Cliente = " & CliID & " AND DocumentoTestaStampa = -1 AND Stampato = 0 ORDER BY DataDocumento"

            Case pTDSospeso
                pSQL = "SELECT * FROM Sospesi WHERE Cliente = " & CliID & " order by DataDocumento"

            Case gTipoDocumento(10).Sigla ' gIncassoCliente
                pSQL = "SELECT * FROM DocumentiTeste WHERE TipoDocumento = '" & gTipoDocumento(10).Sigla & "'"

            Case Else
                pSQL = "SELECT * FROM DocumentiTeste WHERE DocumentoTesta = " & DocID
        End Select

        FillDataSet(pDS, pSQL, "DocumentiTeste")

        ' If returns the Integer 1 or 0 here, which converts to True or False.
        rBool = If(pDS.Tables.Contains("DocumentiTeste") AndAlso pDS.Tables("DocumentiTeste").Rows.Count > 0, 1, 0)

        If rBool Then
            'Nel caso di BolleConferma, recupera dati aggiuntivi da DocumentiTesteAltro
            If TipoDoc = gTipoDocumento(12).Sigla Then
                pSQL = "SELECT DTA.*, CMM.Descrizione CausaleMMDes, CMM.Segno, A.RagioneSociale AgenteDes " & _
                        "FROM DocumentiTesteAltro DTA LEFT OUTER JOIN CausaliMM CMM ON CMM.CausaleMM = DTA.CausaleMM " & _
                        "LEFT OUTER JOIN Agenti A ON A.Agente = DTA.AgenteScambio " & _
                        "WHERE DTA.DocumentoTesta = " & DocID & _
                        " AND DTA.Annullato = 0"
                FillDataSet(pDS, pSQL, "DocumentiTesteAltro")

            End If

            'CARICO LE RIGHE
            pSQL = "SELECT DocumentiRighe.DocumentoRiga, DocumentiRighe.NumeroRiga, DocumentiRighe.TipoRiga, " _
                    & "DocumentiRighe.TipoOmaggio, DocumentiRighe.Articolo AS ArtID, DocumentiRighe.Lotto, " _
                    & "DocumentiRighe.AliquotaIVA, DocumentiRighe.Quantita1, DocumentiRighe.Quantita2, " _
                    & "DocumentiRighe.PrezzoCliente, DocumentiRighe.PrezzoUnitario, DocumentiRighe.CausaleSconto1, " _
                    & "DocumentiRighe.CausaleSconto2, DocumentiRighe.CausaleSconto3, DocumentiRighe.PercSconto1, " _
                    & "DocumentiRighe.PercSconto2, DocumentiRighe.PercSconto3, DocumentiRighe.TipoSconto1, " _
                    & "DocumentiRighe.TipoSconto2, DocumentiRighe.TipoSconto3, DocumentiRighe.CampagnaOmaggio, DocumentiRighe.CampagnaSconto, DocumentiRighe.QtaMinCampagna, " _
                    & "DocumentiRighe.PrendiXperY, DocumentiRighe.QtaVenditaXperY, DocumentiRighe.QtaOmaggioXperY, " _
                    & "DocumentiRighe.DocRigaLegameXperY, DocumentiRighe.Importo, DocumentiRighe.ImportoIvato, " _
                    & "DocumentiRighe.CodiceFornitore, DocumentiRighe.ScontoValore, Articoli.Codice AS CodArticolo, " _
                    & "Articoli.Descrizione AS DesArticolo, Articoli.Barcode, Articoli.PrezzoNetto, " _
                    & "Articoli.PrezzoUFF1, Articoli.TipoArticolo, Articoli.UnitaMisura AS UM, " _
                    & "Articoli.NumDecimali AS NDEC, Articoli.UnitaMisura2 AS UM2, " _
                    & "Articoli.NumDecimali2 AS NDEC2 " _
                    & "FROM DocumentiRighe LEFT OUTER JOIN " _
                    & "Articoli ON Articoli.Articolo = DocumentiRighe.Articolo "

            If TipoDoc = pTDIncasso Or TipoDoc = pTDSospeso Then
                ' "1 = 0" returns the same columns with no rows, so payment and open-item prints
                ' get an empty item table of the usual shape.
                pSQL = pSQL & "WHERE 1 = 0"
            Else
                ' Rows are ordered by row type, not by row number.
                pSQL = pSQL & "WHERE DocumentiRighe.Annullato = 0  AND DocumentiRighe.DocumentoTesta = " & DocID & " ORDER BY DocumentiRighe.Tiporiga"
            End If

            FillDataSet(pDS, pSQL, "DocumentiRighe")

            ' For the record type at index 11 in INTEGRALE mode, and only above gBollaXEIniziale,
            ' the rows just loaded are replaced by running totals.
            If TipoDoc = gTipoDocumento(11).Sigla Then   'gBollaXE
                'Se sono qui, la Bolla X/E è già rientrata.
                'Leggi le Integrazioni e caricale come righe di conferma
                If gGestioneBollaXE = gBollaXE.INTEGRALE Then
                    'Se bolla XE con integrale le quantità riconsegnate erroneamente devono essere tornate
                    If DocID > gBollaXEIniziale Then
                        RigheBollaXE_INTEGRALE(DocID, True)
                    End If
                End If
            End If

            'CARICO GLI INCASSI SE è UN SOSPESO
            If Not TipoDoc = pTDIncasso And Not TipoDoc = pTDSospeso Then
                'qui trovo gli sospesi che sono collegati a un successivo incasso
                'cioè sono incassati quindi non pendenti
                If CliID = 0 Then
                    If pDS.Tables.Contains("DocumentiTeste") AndAlso pDS.Tables("DocumentiTeste").Rows.Count > 0 Then
                        CliID = ChkNull(pDS.Tables("DocumentiTeste").Rows(0)("Cliente"), 0D)
                    End If
                End If
                If CliID > 0 Then
                    ' Only payments that point to an open item (RifSospeso <> 0) and are recorded
                    ' against this document are loaded.
                    pSQL = "SELECT * FROM Incassi WHERE Annullato = 0 AND Cliente = " & CliID & " AND RifSospeso <> 0 AND DocumentoTestaStampa = " & DocID & " ORDER BY DataDocumento"
                    FillDataSet(pDS, pSQL, "Incassi")
                End If
            End If

            '**********CERCO SE IL DOCUMENTO STA INCASSANDO UN SOSPESO
            pSQL = "SELECT D.Incassato, D.Incasso, I.Importo " _
                    & "FROM DocumentiTeste AS D LEFT JOIN Incassi AS I ON I.Incasso = D.Incasso "
            ' For payment and open-item records, "1 = 0" again keeps the columns of IncassoDOC but
            ' returns no rows.
            If Not TipoDoc = pTDIncasso And Not TipoDoc = pTDSospeso Then
                pSQL = pSQL & "WHERE D.DocumentoTesta = " & DocID & " ORDER BY D.DataDocumento"
            Else
                pSQL = pSQL & "WHERE 1 = 0 ORDER BY D.DataDocumento"
            End If
            LoadData.LoadDSTable(pDS, pSQL, "IncassoDOC")
            '*********************************
        End If

        Return rBool

    End Function

    ''' <summary>
    ''' Sums Quantita1 over the rows of every record of type 11 up to and including DocID, grouped
    ''' by article and, when the flag is set, by lot, and keeps only positive totals. For example,
    ''' +10 in record 3 and -4 in record 7 of the same article and lot give one row of 6 for DocID
    ''' 7, while +10 and -10 give no row at all. The totals replace the loaded rows in
    ''' DocumentiRighe. Returns True when at least one row results.
    ''' </summary>
    Private Function RigheBollaXE_INTEGRALE(ByVal DocID As Integer, Optional ByVal GroupBy_ArtLotto As Boolean = True) As Boolean
        Dim rBool As Boolean = False
        Dim pSQL As String
        Dim Riga As DataRow

        pSQL = "SELECT SUM(DR.Quantita1) as Quantita1, DR.Articolo as ArtID, "
        If GroupBy_ArtLotto = True Then
            pSQL &= "DR.Lotto, "
        End If
        pSQL &= "A.Codice AS CodArticolo, A.Descrizione AS DesArticolo, " _
                    & "A.UnitaMisura AS UM, A.NumDecimali AS NDEC, " _
                    & "A.UnitaMisura2 AS UM2, A.NumDecimali2 AS NDEC2 " _
                & "FROM DocumentiRighe DR LEFT OUTER JOIN Articoli A ON A.Articolo = DR.Articolo " _
                & "INNER JOIN DocumentiTeste DT ON DT.DocumentoTesta = DR.DocumentoTesta " _
                & "WHERE DT.TipoDocumento = '" & Main.gTipoDocumento(11).Sigla & "' " _
                & "AND DT.DocumentoTesta <= " & DocID
        pSQL &= " GROUP BY DR.Articolo, "
        If GroupBy_ArtLotto = True Then
            pSQL &= "DR.Lotto, "
        End If
        pSQL &= "A.Codice, A.Descrizione, A.UnitaMisura, A.NumDecimali, A.UnitaMisura2, A.NumDecimali2 " _
                & "HAVING SUM(DR.Quantita1) > 0"
        ' The totals go into the temporary table RigheIntegrazioni, which is removed before the
        ' function returns.
        Main.FillDataSet(pDS, pSQL, "RigheIntegrazioni")

        If pDS IsNot Nothing AndAlso pDS.Tables.Contains("DocumentiRighe") Then
            pDS.Tables("DocumentiRighe").Rows.Clear() 'Questo potrebbe essere commentato. Per ora lo lascio, serve solo quanto ho tipo bolla XE
            'per stampa di un documento diverso da bolla XE. In quel caso devo rimuovere le righe inserite (integrazione)
            'Perchè poi verranno ricollegate alle righe originali.
            '--- DA PROBLEMA A INTEGRAZ. ESTERNA (X) --
            For i As Integer = 0 To pDS.Tables("RigheIntegrazioni").Rows.Count - 1
                Try
                    ' A row that throws while it is being built is reported and skipped, and the
                    ' loop goes on with the next total.
                    Riga = pDS.Tables("DocumentiRighe").NewRow
                    With pDS.Tables("RigheIntegrazioni").Rows(i)
                        Riga("Quantita1") = ChkNull(.Item("Quantita1"), 0D)
                        Riga("ArtID") = ChkNull(.Item("ArtID"), 0D)
                        If GroupBy_ArtLotto = True Then
                            Riga("Lotto") = ChkNull(.Item("Lotto"), "")
                        Else
                            Riga("Lotto") = ""
                        End If
                        Riga("CodArticolo") = ChkNull(.Item("CodArticolo"), "")
                        Riga("DesArticolo") = ChkNull(.Item("DesArticolo"), "")
                        Riga("UM") = ChkNull(.Item("UM"), "")
                        Riga("NDEC") = ChkNull(.Item("NDEC"), 0D)
                        Riga("UM2") = ChkNull(.Item("UM2"), "")
                        Riga("NDEC2") = ChkNull(.Item("NDEC2"), 0D)

                        ' Every remaining column gets 0 or empty text, and TipoRiga a sale's row type
                        ' (the print reads it as one character), so no field of these built rows is
                        ' left DBNull.
                        Riga("DocumentoRiga") = 0
                        Riga("NumeroRiga") = 0
                        Riga("TipoRiga") = gCausaleRiga(1).TipoRiga
                        Riga("TipoOmaggio") = ""
                        Riga("AliquotaIVA") = 0
                        Riga("Quantita2") = 0
                        Riga("PrezzoCliente") = 0
                        Riga("PrezzoUnitario") = 0
                        Riga("CausaleSconto1") = ""
                        Riga("CausaleSconto2") = ""
                        Riga("CausaleSconto3") = ""
                        Riga("PercSconto1") = 0
                        Riga("PercSconto2") = 0
                        Riga("PercSconto3") = 0
                        Riga("TipoSconto1") = ""
                        Riga("TipoSconto2") = ""
                        Riga("TipoSconto3") = ""
                        Riga("CampagnaOmaggio") = ""
                        Riga("CampagnaSconto") = ""
                        Riga("QtaMinCampagna") = 0
                        Riga("PrendiXperY") = 0
                        Riga("QtaVenditaXperY") = 0
                        Riga("QtaOmaggioXperY") = 0
                        Riga("DocRigaLegameXperY") = 0
                        Riga("Importo") = 0
                        Riga("ImportoIvato") = 0
                        Riga("Barcode") = ""
                        Riga("PrezzoNetto") = 0
                        Riga("PrezzoUFF1") = 0
                        Riga("TipoArticolo") = ""
                        Riga("CodiceFornitore") = ""
                        Riga("ScontoValore") = 0
                    End With
                    pDS.Tables("DocumentiRighe").Rows.Add(Riga)

                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Next

            ' False when no positive total exists or every row failed to build.
            rBool = (pDS.Tables("DocumentiRighe").Rows.Count > 0)
        End If
        If pDS IsNot Nothing AndAlso pDS.Tables.Contains("RigheIntegrazioni") Then
            pDS.Tables.Remove("RigheIntegrazioni")
        End If
        Return rBool
    End Function

    ''' <summary>
    ''' Resets the VAT summary: the counter goes to 0 and all 11 slots of the three amount arrays
    ''' become 0D.
    ''' </summary>
    Private Sub Azzera_CastelletoIVA()
        pNumIVA = 0
        System.Array.Clear(pIVA, 0, pIVA.Length)
        System.Array.Clear(pImportiNonIvati, 0, pImportiNonIvati.Length)
        System.Array.Clear(pImponibiliIVA, 0, pImponibiliIVA.Length)
    End Sub

#End Region

End Module
