' Exports the agent's local SQL Server CE data as fixed-width text files, compresses them into one
' .xip archive and can back up the archive and the database. The caller sets Trasmetti,
' Ritrasmetti and SoloRiordino, then calls LoadMe, which reads them to pick the archive name and
' the mode, and reads Result once the form has closed. An interactive send waits for the agent to
' type a comment and press start, while the other modes start on their own from TimerSTART.
' cmdStart_Click runs Trasfer, which backs up the database, calls EsportaDati to write the text
' files into gExportPath, zips that folder, deletes the text files and calls BackupExport. The
' shared sql field and the Sequenza counter carry state from one step to the next.
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.IO
Imports System.Data.SqlServerCe

Partial Public Class frmExport
    Private hWndEXPORT As IntPtr 'per riportare il focus sul programma anche dopo attivazione sportellino

    ''' <summary>
    ''' Send mode. With SoloRiordino false, it is the only mode that asks for a comment and waits
    ''' for cmdStart. It also turns on the InHost = 0 filters in EsportaDati and
    ''' EsportaDatiClientiNuovi when gExportMode is NON_TRASMESSO.
    ''' </summary>
    Private pTrasmetti As Boolean 'Invio
    ''' <summary>
    ''' Resend mode. It starts by itself from TimerSTART. Because the InHost filters depend on
    ''' pTrasmetti, it exports rows whether or not they were already sent, as long as pTrasmetti is
    ''' false.
    ''' </summary>
    Private pRitrasmetti As Boolean 'Ricevo
    ''' <summary>
    ''' Chooses the APR archive prefix instead of AP, and EsportaDati passes it to
    ''' PreparaQuery_Export.
    ''' </summary>
    Private pSoloRiordino As Boolean
    Private pRicevi As Boolean 'Ricevi

    ''' <summary>
    ''' Outcome of Trasfer, stored by cmdStart_Click. It is False when nothing was exported or when
    ''' BackupExport failed, and it keeps its earlier value when Trasfer throws.
    ''' </summary>
    Private pResult As Boolean
    ''' <summary>
    ''' Full path of the .xip archive, built by LoadMe from gExportPath, the AP or APR prefix and
    ''' gCodAgente. Trasfer writes the archive here and BackupExport copies it.
    ''' </summary>
    Private pFileExport As String

    ''' <summary>
    ''' Scratch SQL text shared by all the export methods. Each method assigns it before use, and
    ''' EsportaDatiDocumenti reassigns it for nested client and article lookups while its outer
    ''' result set is still open.
    ''' </summary>
    Private sql As String
    ''' <summary>
    ''' Number of progress steps expected, set to 21 by Trasfer. It is the divisor in
    ''' UpdateProgressBar.
    ''' </summary>
    Private TotOperazioni As Int16

    ''' <summary>
    ''' LoadMe checks Trasmetti before Ritrasmetti, so when both are true the send branches win. Set
    ''' all three flags before LoadMe runs.
    ''' </summary>
    Friend Property Trasmetti() As Boolean
        Get
            Return pTrasmetti
        End Get
        Set(value As Boolean)
            pTrasmetti = value
        End Set
    End Property

    Friend Property Ritrasmetti() As Boolean
        Get
            Return pRitrasmetti
        End Get
        Set(value As Boolean)
            pRitrasmetti = value
        End Set
    End Property

    Friend Property SoloRiordino() As Boolean
        Get
            Return pSoloRiordino
        End Get
        Set(value As Boolean)
            pSoloRiordino = value
        End Set
    End Property

    Friend Property Ricevi() As Boolean
        Get
            Return pRicevi
        End Get
        Set(value As Boolean)
            pRicevi = value
        End Set
    End Property

    ''' <summary>
    ''' Read by the caller after the form closes. cmdStart_Click ends by closing the form in its
    ''' Finally block, whatever the outcome.
    ''' </summary>
    Friend Property Result() As Boolean
        Get
            Return pResult
        End Get
        Set(value As Boolean)
            pResult = value
        End Set
    End Property

    ''' <summary>
    ''' LoadMe overwrites this value whenever one of its four branches applies, so a value set from
    ''' outside before LoadMe is replaced.
    ''' </summary>
    Friend Property FileExport() As String
        Get
            Return pFileExport
        End Get
        Set(value As String)
            pFileExport = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()

        ' The value FullScreen.GetCapture returns while this form holds mouse capture is stored in
        ' hWndEXPORT. Capture is released straight away so the form does not keep taking mouse
        ' input.
        Me.Capture = True
        hWndEXPORT = FullScreen.GetCapture()
        Me.Capture = False
    End Sub

    Private Sub frmExport_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    Private Sub frmExport_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' Lays out the controls through cApp.PosizionaControlliCE, passing cCommento by name.
        ' DoEvents then lets the layout paint before anything else runs.
        cApp.PosizionaControlliCE(Me, "cCommento", False)
        System.Windows.Forms.Application.DoEvents()

        ' Stores this instance in the global formExport once the form has loaded.
        formExport = Me
    End Sub

    ''' <summary>
    ''' Prepares the form for one export run. It hides the progress bar, restores the last TX and RX
    ''' choices, sets labels and buttons for the chosen mode, picks pFileExport and removes any
    ''' archive already at that path. The form stays disabled until the end, so nothing can start
    ''' the export halfway through setup.
    ''' </summary>
    Friend Sub LoadMe()
        Me.Enabled = False
        ' Stops any tick left over from an earlier run, so only the branches below can arm the
        ' timer again.
        Me.TimerSTART.Enabled = False

        Me.PB.Value = 0
        Me.PB.Visible = False
        System.Windows.Forms.Application.DoEvents()

        ' gTipoTX and gTipoRX hold combo indexes. cmdStart_Click writes the user's choice back
        ' into them, so the last selection is offered again next time.
        Me.cmbTX.SelectedIndex = gTipoTX
        Me.cmbRX.SelectedIndex = gTipoRX

        ' Interactive send. This is the only branch that shows the comment box, the start and exit
        ' buttons and the TX/RX selectors. Nothing runs until cmdStart or MI1 is used.
        If pTrasmetti And Not pSoloRiordino Then
            Me.lCommento.Text = "Commento agente"
            Me.cCommento.Visible = True
            Me.cmdStart.Visible = True
            Me.cmdStart.Enabled = True
            Me.btnEsci.Visible = True
            Me.btnEsci.Enabled = True

            Me.cmbRX.Enabled = True
            Me.cmbTX.Enabled = True
            Me.cmbRX.Visible = True
            Me.cmbTX.Visible = True

            Me.lbTX.Visible = True
            Me.lbRX.Visible = True

            ' Full send and resend write AP<agent>.xip, while reorder-only exports write
            ' APR<agent>.xip, so the two kinds of archive never overwrite each other.
            pFileExport = IO.Path.Combine(gExportPath, "AP" & gCodAgente & ".xip")

            ' Prefills the box with a stored comment; in NON_TRASMESSO mode only comments not yet
            ' sent count. ChkNull turns a null result into empty text before trimming.
            sql = "SELECT Commento FROM CommentiAgente"
            If gExportMode = gExpMode.NON_TRASMESSO Then sql &= " WHERE InHost = 0"
            cCommento.Text = Trim(ChkNull(EseguiSQL(sql, True), ""))

            ' Puts the caret at the end so the agent adds to the earlier comment instead of typing
            ' over it.
            cCommento.SelectionStart = cCommento.TextLength
            cCommento.Focus()

        ElseIf pTrasmetti And pSoloRiordino Then
            Me.lCommento.Text = "Esportazione Riordino"
            Me.cCommento.Visible = False
            Me.cmdStart.Visible = False
            Me.btnEsci.Visible = False

            pFileExport = IO.Path.Combine(gExportPath, "APR" & gCodAgente & ".xip")

            Me.TimerSTART.Interval = 1000
            Me.TimerSTART.Enabled = True

        ElseIf pRitrasmetti And Not pSoloRiordino Then
            Me.lCommento.Text = "Esportazione dati"
            Me.cCommento.Visible = False
            Me.cmdStart.Visible = False
            Me.btnEsci.Visible = False

            pFileExport = IO.Path.Combine(gExportPath, "AP" & gCodAgente & ".xip")

            Me.TimerSTART.Interval = 1000
            Me.TimerSTART.Enabled = True

        ElseIf pRitrasmetti And pSoloRiordino Then
            Me.lCommento.Text = "Esportazione Riordino"
            Me.cCommento.Visible = False
            Me.cmdStart.Visible = False
            Me.btnEsci.Visible = False

            pFileExport = IO.Path.Combine(gExportPath, "APR" & gCodAgente & ".xip")

            Me.TimerSTART.Interval = 1000
            Me.TimerSTART.Enabled = True
        End If

        ' Removes an archive left by an earlier run before a new one is built; File.Delete does
        ' not fail when the file is absent. One of the branches above must have set pFileExport by
        ' this point.
        File.Delete(pFileExport)

        Me.Enabled = True
    End Sub


    Private Sub frmExport_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        ' Refresh first so the form is fully painted before cApp.InfoTastiera updates
        ' LantaviaTitolo1, which also happens on every KeyDown.
        Me.Refresh()
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    Private Sub frmExport_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' AttivaTastiera is called only when TastieraAttiva reports the keyboard is up. LostFocus
        ' uses the same check, so the keyboard is not left active after the form closes.
        If LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
    End Sub

    Private Sub TimerSTART_Tick(sender As Object, e As System.EventArgs) Handles TimerSTART.Tick
        ' Disabled before anything else so the timer fires once only. cmdStart_Click runs for a
        ' long time and pumps messages through DoEvents, so a second tick could otherwise start
        ' another export.
        TimerSTART.Enabled = False
        ' This condition matches exactly the three LoadMe branches that arm the timer. The
        ' interactive send branch never enables it.
        If (pTrasmetti And pSoloRiordino) Or pRitrasmetti Then
            cmdStart_Click(Nothing, EventArgs.Empty)
        End If
    End Sub

    Private Sub cCommento_GotFocus(sender As Object, e As System.EventArgs) Handles cCommento.GotFocus
        ' When gTastiera is false, focusing the comment raises the on-screen keyboard if it is not
        ' already up. cCommento_LostFocus lowers it again.
        If Not gTastiera Then
            If Not LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
        End If
    End Sub

    Private Sub cCommento_LostFocus(sender As Object, e As System.EventArgs) Handles cCommento.LostFocus
        If LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
    End Sub

    Private Sub object_KeyDown(sender As Object, e As KeyEventArgs) Handles cCommento.KeyDown, cmdStart.KeyDown
        ' Ignores keys that arrive while the form is hidden.
        If Not Me.Visible Then Exit Sub
        
        Select Case e.KeyCode
            Case Keys.Escape 'ESCI
                ' Escape closes the form through the same handler as MI2, without exporting.
                MI2_Click(Me, EventArgs.Empty)
            Case Keys.Enter
                ' When gTastiera is set, Enter calls CM.Show at point (50, 50) of cCommento and
                ' then returns the caret to the end of the text. Otherwise Enter only lowers the
                ' on-screen keyboard if it is up.
                If gTastiera Then
                    Dim pos As New Point(50, 50)
                    CM.Show(cCommento, pos)
                    cCommento.SelectionStart = cCommento.TextLength
                    cCommento.Focus()
                Else
                    If LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
                End If
            ' Any other key, including one pressed on cmdStart, sends focus back to the comment
            ' with the caret at the end, so later typing goes to the text box.
            Case Else
                cCommento.SelectionStart = cCommento.TextLength
                cCommento.Focus()
        End Select
    End Sub

    Private Sub MI1_Click(sender As Object, e As EventArgs) Handles MI1.Click
        ' Same start path as the button, with a null sender.
        cmdStart_Click(Nothing, EventArgs.Empty)
    End Sub

    Private Sub MI2_Click(sender As Object, e As EventArgs) Handles MI2.Click
        Me.Close()
    End Sub

    Private Sub cmdStart_Click(sender As Object, e As System.EventArgs) Handles cmdStart.Click
        Try
            ' The chosen TX and RX indexes go back to the globals first, so they are kept even if
            ' the export fails.
            gTipoTX = cmbTX.SelectedIndex
            gTipoRX = cmbRX.SelectedIndex

            ' The selectors, comment box and buttons are disabled and hidden before the long
            ' export, so the user cannot start it twice or leave through btnEsci partway.
            Me.cmbRX.Enabled = False
            Me.cmbTX.Enabled = False
            Me.cmdStart.Enabled = False
            Me.cmdStart.Visible = False
            Me.btnEsci.Visible = False
            Me.btnEsci.Enabled = False
            Me.cCommento.Visible = False
            Me.cmbRX.Visible = False
            Me.cmbTX.Visible = False
            Me.lbTX.Visible = False
            Me.lbRX.Visible = False

            Me.lCommento.Text = "Esportazione in corso..."

            Me.btnEsci.Enabled = False
            ' Trasfer does the whole job synchronously on the UI thread. The screen stays
            ' responsive only through the DoEvents calls in UpdateProgressBar and elsewhere.
            pResult = Trasfer()

        Catch ex As Exception
            ' Any exception from Trasfer ends up here as a message; pResult then keeps its earlier
            ' value.
            MessageBox.Show("ERRORE in esportazione. Errore: " & ex.Message)
        Finally
            System.Windows.Forms.Application.DoEvents()
            ' The form closes whatever the outcome, so callers read Result afterwards.
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Runs the export steps in order. An interactive send first shows frmIncassi and saves the
    ''' comment; then come the database backup, the text export, compression into pFileExport,
    ''' removal of the text files and BackupExport. Returns False when nothing was exported,
    ''' otherwise the result of BackupExport.
    ''' </summary>
    Private Function Trasfer() As Boolean
        Dim NC, res As Boolean
        Dim frmT As frmIncassi
        Dim dirs As String()
        Dim dir As String

        ' Only an interactive send shows frmIncassi and saves the typed comment; the automatic
        ' modes go straight to the backup.
        If pTrasmetti And Not pSoloRiordino Then
            frmT = New frmIncassi()
            ' ShowDialog blocks until frmIncassi closes.

            frmT.ShowDialog()
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
            ' explicitly.
            frmT.Dispose()
            System.Windows.Forms.Application.DoEvents()

            ' CR and LF become spaces because the comment is later written as a single line of
            ' PACAG, and a line break would split the record. Example: "ok" CR LF "visto" becomes
            ' "ok  visto" with two spaces.
            Me.cCommento.Text = Me.cCommento.Text.Replace(vbCr, " ")
            Me.cCommento.Text = Me.cCommento.Text.Replace(vbLf, " ")
            ' Blank or whitespace-only comments are not stored.
            If Trim(Me.cCommento.Text) <> "" Then
                'INSERISCO L'EVENTUALE COMMENTO
                Dim vCommentoAgente As Integer
                ' The new key is the current maximum plus one. On an empty table MAX returns null,
                ' ChkNull gives zero and the first comment gets key 1; with keys 1 to 4 present
                ' the next is 5.
                vCommentoAgente = ChkNull(EseguiSQL("SELECT MAX(CommentoAgente) AS Num FROM CommentiAgente", True), Decimal.Zero) + 1
                ' The row is stored with InHost = 0, so EsportaDatiCommentiAgente picks it up
                ' later in this same run, even under the NON_TRASMESSO filter.
                Me.sql = "INSERT INTO CommentiAgente (CommentoAgente, Agente, Commento, InHost) VALUES (" & vCommentoAgente & ", " & gAgente & ", " &
                         DApice(Trim(Me.cCommento.Text)) & ", 0)"
                EseguiSQL(sql, True)
            End If
        End If

        ' Twenty-one is the divisor for UpdateProgressBar. Sequenza is reset so each run starts
        ' the bar from zero.
        TotOperazioni = 21
        Sequenza = 0
        Me.PB.Visible = True
        System.Windows.Forms.Application.DoEvents()

        UpdateProgressBar("Backup DB")
        ' The database is backed up through BackupDB before any export file is written.
        BackupDB()

        UpdateProgressBar("Progressivo vendita")
        BACKUP_ProxProgVENDITA()

        NC = EsportaDati()                 'Eseguo esportazione dati come file di testo
        ' EsportaDati returns True as soon as any exporter found rows, even if another exporter
        ' failed. With nothing to send, res stays False and no archive is built.
        If Not NC Then
            MessageBox.Show("Nessun dato da esportare!", "INVIO DATI", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        Else
            UpdateProgressBar()

            ' pFileExport sits inside gExportPath, so it is removed before ZipDirectory compresses
            ' that folder into it.
            File.Delete(pFileExport)
            UpdateProgressBar("Comprime cartella")
            CompressVB.ZipConstants.ZipDirectory(gExportPath, pFileExport, gCodAgente)

            UpdateProgressBar("Pulizia cartella")
            ' Every file in the folder whose name ends with the agent code is removed. The text
            ' files are named like PATE2.<code>, while the archive ends in .xip and is kept; with
            ' code 07, PAIN2.07 is deleted and AP07.xip stays.
            dirs = Directory.GetFiles(gExportPath)

            For Each dir In dirs
                If dir.EndsWith(gCodAgente) Then
                    ' A file that cannot be deleted only shows a message, and the loop goes on to
                    ' the next one.
                    Try
                        File.Delete(dir)
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                End If
            Next

            UpdateProgressBar("Fine esportazione")
            'BACKUP
            res = BackupExport()
        End If

        ' res is False when nothing was exported, otherwise it is whatever BackupExport returned.
        Trasfer = res
    End Function

#Region "ExportToHHT"
    ''' <summary>
    ''' Rebuilds the text export files in gExportPath. It clears the folder, then runs
    ''' EsportaDatiDocumenti through EsportaDatiClientiNuovi in a fixed order. An exporter that
    ''' fails only shows a message, and the next one still runs. Returns True when at least one
    ''' exporter found rows.
    ''' </summary>
    Private Function EsportaDati() As Boolean
        Dim ClauseWhere_Incassi As String = ""
        Dim ClauseWhere_Generico As String = ""
        ' Two forms of the same InHost = 0 filter: ClauseWhere_Incassi starts with WHERE for
        ' queries that have no condition, and ClauseWhere_Generico starts with AND for queries
        ' that already have one. Both stay empty unless this is a send in NON_TRASMESSO mode, so a
        ' resend exports all rows.
        If Me.pTrasmetti And gExportMode = gExpMode.NON_TRASMESSO Then 'Solo newOrder
            ClauseWhere_Incassi = " WHERE InHost = 0"
            ClauseWhere_Generico = " AND InHost = 0"
        End If

        Dim Sql_DocTeste As String
        Dim Sql_Incassi As String

        Dim SelectDoc As String = ""
        Dim DaEsportare As Boolean = False

        UpdateProgressBar("Preaparazione query")
        ' PreparaQuery_Export provides Sql_DocTeste and Sql_Incassi, the base queries for
        ' documents and payments, according to pSoloRiordino.
        PreparaQuery_Export(pSoloRiordino, "*", Sql_DocTeste, Sql_Incassi)

        'Cancello i file delle precedenti esportazioni
        Dim Dirs As String()
        UpdateProgressBar("Cancella file precedenti")
        ' Every file in the export folder is deleted, not only this agent's, so only files written
        ' in this run remain when Trasfer compresses the folder. A file that cannot be deleted
        ' throws out of EsportaDati into the handler in cmdStart_Click, which ends the export.
        Dirs = System.IO.Directory.GetFiles(gExportPath)
        For Each Dir As String In Dirs
            Dim file As New System.IO.FileInfo(Dir)
            file.Delete()
        Next

        'Preparazione file PaTe2 e PaRi2 (Testata Documenti)
        DaEsportare = False
        UpdateProgressBar("Documenti")
        If Not EsportaDatiDocumenti(Sql_DocTeste, ClauseWhere_Generico, DaEsportare) Then
            MessageBox.Show("Errore in preparazione file.", "Esportazione dati")
        End If

        'Preparazione file PaIn2 (Incassi Chiusi su Inserimento Print PDA)
        UpdateProgressBar("Incassi")
        ' A non-zero gInviaSoloDocumenti skips the payment, cheque, Giri, message, comment,
        ' Distinta and NotaSpese exporters. Documents and new clients are exported regardless.
        If gInviaSoloDocumenti = 0 Then
            If Not EsportaDatiIncassi(Sql_Incassi, ClauseWhere_Generico, DaEsportare) Then
                MessageBox.Show("Errore in preparazione file.", "Esportazione dati")
            End If
        End If

        'Preparazione file PaAsr (Assegni Rià)
        UpdateProgressBar("Assegni")
        If gInviaSoloDocumenti = 0 Then
            If Not EsportaDatiAssegni(ClauseWhere_Incassi, DaEsportare) Then
                MessageBox.Show("Errore in preparazione file.", "Esportazione dati")
            End If
        End If

        'Preparazione file PaGir (Giri)
        UpdateProgressBar("Giri")
        If gInviaSoloDocumenti = 0 Then
            If Not EsportaDatiGiri(ClauseWhere_Generico, DaEsportare) Then
                MessageBox.Show("Errore in preparazione file.", "Esportazione dati")
            End If
        End If

        'Preparazione file PaMcl (Messaggi Clienti)
        UpdateProgressBar("Messaggi clienti")
        If gInviaSoloDocumenti = 0 Then
            If Not EsportaDatiMessaggiClienti(ClauseWhere_Incassi, DaEsportare) Then
                MessageBox.Show("Errore in preparazione file.", "Esportazione dati")
            End If
        End If

        'Preparazione file PaCAg (Commenti Agente)
        UpdateProgressBar("Commenti agente")
        If gInviaSoloDocumenti = 0 Then
            If Not EsportaDatiCommentiAgente(ClauseWhere_Incassi, DaEsportare) Then
                MessageBox.Show("Errore in preparazione file.", "Esportazione dati")
            End If
        End If

        'Preparazione file PaDis (Distinta di Versamento)
        UpdateProgressBar("Distinta versamento")
        If gInviaSoloDocumenti = 0 Then
            If Not EsportaDatiDistinta(ClauseWhere_Incassi, DaEsportare) Then
                MessageBox.Show("Errore in preparazione file.", "Esportazione dati")
            End If
        End If

        'Preparazione file PaNot (Nota Spese)
        UpdateProgressBar("Nota spese")
        If gInviaSoloDocumenti = 0 Then
            If Not EsportaDatiNotaSpese(ClauseWhere_Incassi, DaEsportare) Then
                MessageBox.Show("Errore in preparazione file.", "Esportazione dati")
            End If
        End If

        'Preparazione file PaCli (Clienti Nuovi)
        UpdateProgressBar("Clienti nuovi")
        ' New and modified clients are exported in every mode, with no gInviaSoloDocumenti check.
        If Not EsportaDatiClientiNuovi(DaEsportare) Then
            MessageBox.Show("Errore in preparazione file.", "Esportazione dati")
        End If

        ' Final step of the data phase; the empty message hides the caption label.
        UpdateProgressBar()

        Return DaEsportare
    End Function

    ''' <summary>
    ''' Writes one fixed-width header line per document to PATE2.&lt;agent&gt; and one line per
    ''' document row to PARI2.&lt;agent&gt;; both files are created only when the query returns
    ''' rows. For each header it looks the client up in Clienti and ClientiAltro; for each row it
    ''' looks the article up in Articoli and computes totals through Calcola_TotaliRiga and
    ''' Calcola_ImportoIvato. Returns True unless an exception occurs; in that case a message is
    ''' shown and the remaining documents are not written.
    ''' </summary>
    Private Function EsportaDatiDocumenti(ByVal Sql_DocTeste As String, ByVal AND_NonTrasmesso As String, ByRef DaEsportare As Boolean) As Boolean
        Dim SelectDoc As String = ""
        Dim res As Boolean = False

        ' AND_NonTrasmesso is appended as is, so it only works when Sql_DocTeste ends in a
        ' condition that the AND can extend.
        sql = Sql_DocTeste & AND_NonTrasmesso

        Try

            Using rDoc As SqlCeResultSet = EseguiResultset(sql)
                ' DaEsportare is set as soon as rows exist, before any line is written, so a later
                ' exception still leaves it True.
                If rDoc.HasRows Then
                    DaEsportare = True

                    Using txtDoc As IO.TextWriter = System.IO.File.CreateText(gExportPath & "\PATE2." & gCodAgente)
                    Using txtRig As IO.TextWriter = System.IO.File.CreateText(gExportPath & "\PARI2." & gCodAgente)

                    While rDoc.Read
                        SelectDoc = rDoc.GetString(4)               'Tipo Documento: "OV", "ES", "VC"...
                        SelectDoc &= rDoc.GetString(5)              'Causale (Sigla): "",  "SC", "AC", "RC"..
                        ' Document number padded to 7 digits: 1234 gives 0001234.
                        SelectDoc &= Format(rDoc.GetInt32(6), "0000000")

                        Dim _valido As Boolean
                        ' A null Valido is written as not valid through StringBoolean.
                        If rDoc.IsDBNull(1) Then
                            _valido = False
                        Else : _valido = rDoc.GetBoolean(1)       'Valido
                        End If
                        SelectDoc &= StringBoolean(_valido)

                        SelectDoc &= gCodAgente

                        Dim lCliente As Integer = rDoc.GetInt32(3)
                        ' A client id of 0 or less means no client. The code is written as 00000,
                        ' the total as zeros, and the client lookups below are skipped, leaving
                        ' their default values.
                        If lCliente > 0 Then
                            SelectDoc &= Format(lCliente, "00000")   'CodiceCliente
                        Else
                            SelectDoc &= "00000"                     'ClienteGenerico
                        End If

                        'DestinatarioSigla
                        If rDoc.IsDBNull(7) Then SelectDoc &= "".PadRight(2) Else SelectDoc &= rDoc.GetString(7).Trim.PadRight(2)

                        ' Column 8 supplies both the date (yyyyMMdd) and the time (HHmmss); column
                        ' 9 supplies a second date.
                        SelectDoc &= Format(rDoc.GetDateTime(8), "yyyyMMdd")
                        SelectDoc &= Format(rDoc.GetDateTime(8), "HHmmss")
                        SelectDoc &= Format(rDoc.GetDateTime(9), "yyyyMMdd")

                        'ValoreTotale: Imponibile + IVA
                        If lCliente > 0 Then
                            ' Total times 100 in 15 digits: 123.45 gives 000000000012345.
                            Dim dValoreTotale = rDoc.GetDecimal(12)
                            SelectDoc &= Format(dValoreTotale * 100, "000000000000000")
                        Else
                            SelectDoc &= "000000000000000"
                        End If

                        'VALORE SCONTO INCONDIZIONATO
                        Dim dSconto_Valore As Decimal = 0D
                        If rDoc.IsDBNull(13) Then
                            dSconto_Valore = 0.0
                        Else
                            dSconto_Valore = rDoc.GetDecimal(13)
                        End If
                        ' Negative values use one digit fewer because the minus sign takes a
                        ' position, keeping the field 15 characters wide. Example: 1.5 gives
                        ' 000000000001500 and -1.5 gives -00000000001500.
                        If dSconto_Valore >= 0 Then
                            SelectDoc &= Format(dSconto_Valore * 1000, "000000000000000")
                        Else
                            SelectDoc &= Format(dSconto_Valore * 1000, "00000000000000")
                        End If

                        'FlagCodBarre
                        If rDoc.GetBoolean(16) Then SelectDoc &= "P" Else SelectDoc &= "N"

                        Dim dScontoTesta As Decimal = 0D
                        Dim dScontoMerce As Decimal = 0D
                        Dim _Codice As String = "0/0"
                        Dim _Pagamento_generico As String = "0"

                        If lCliente > 0 Then 'Se è 0 non c'è il cliente e quindi manca scontoTesta e scontoMerce
                            ' Client discounts and code come from Clienti. Without a matching row,
                            ' the defaults 0, 0 and "0/0" remain.
                            sql = "SELECT ScontoTesta, ScontoMerce, Codice FROM Clienti WHERE Cliente = " & lCliente
                            Using rCli As SqlCeDataReader = EseguiReader(sql)
                                If rCli.Read Then
                                    dScontoTesta = ChkNull(rCli("ScontoTesta"), Decimal.Zero)       'Sconto in testa
                                    dScontoMerce = ChkNull(rCli("ScontoMerce"), Decimal.Zero)       'Sconto a merce 
                                    _Codice = ChkNull(rCli("Codice"), "0/0")                        'Richiedo il Codice cliente x esportare solo il completamento
                                End If
                                rCli.Close()
                            End Using
                        End If
                        ' Discounts times 100 in 5 digits: 5.5 gives 00550.
                        SelectDoc &= Format(dScontoTesta * 100, "00000")
                        SelectDoc &= Format(dScontoMerce * 100, "00000")

                        Dim lListino As String = ""
                        Dim iZona As Integer = 0
                        Dim iAttivita As Integer = 0
                        Dim bEsenteIVA As Boolean = False
                        Dim IdxListinoUFF As Short = 1
                        Dim IdxListinoUFF_Esportare As String = "1"
                        If lCliente > 0 Then 'Se è 0 non c'è il cliente e quindi manca scontoTesta e scontoMerce
                            ' ClientiAltro gives the payment code, VAT exemption, price list
                            ' index, price list, usual agent (written as zone) and activity. A
                            ' missing row leaves payment "0", index "1" and the rest empty or
                            ' zero.
                            sql = "SELECT Pagamento, EsenteIVA, IdxListinoUFF, Listino, AgenteAbituale, Attivita FROM ClientiAltro WHERE Cliente = " & lCliente
                            Using rCli As SqlCeDataReader = EseguiReader(sql)
                                If rCli.Read Then
                                    _Pagamento_generico = ChkNull(rCli("Pagamento"), "0")          'Codice Pagamento 
                                    bEsenteIVA = ChkNull(rCli("EsenteIVA"), False)                 'Esente IVA: Iva dell'articolo a 0%
                                    IdxListinoUFF = ChkNull(rCli("IdxListinoUFF"), 0S)     'IdxListino
                                    ' Index 0 is exported as 1, so a client without a price list
                                    ' index reads PrezzoUFF1 later.
                                    IdxListinoUFF_Esportare = If(IdxListinoUFF = 0, "1", IdxListinoUFF.ToString)
                                    lListino = ChkNull(rCli("Listino"), "")                        'Listino
                                    iZona = ChkNull(rCli("AgenteAbituale"), Decimal.Zero)
                                    iAttivita = ChkNull(rCli("Attivita"), Decimal.Zero)
                                End If
                                rCli.Close()
                            End Using
                        End If

                        SelectDoc &= Format(iZona, "000")       'Zona preferita del cliente (è l'agente abituale)
                        SelectDoc &= Format(iAttivita, "00")    'Attività del cliente

                        Dim Sigla_TipoDoc = ""
                        If rDoc.IsDBNull(7) Then
                            Sigla_TipoDoc = ""
                        Else
                            Sigla_TipoDoc = rDoc.GetString(7).Trim
                        End If

                        ' Only documents whose destination sigla equals that of gTipoDocumento(12)
                        ' get three extra fields from DocumentiTesteAltro and CausaliMM. Those
                        ' headers are 6 characters longer, and every later field shifts. A
                        ' document without a DocumentiTesteAltro row gets no extra fields.
                        If Sigla_TipoDoc = CStr(gTipoDocumento(12).Sigla) Then
                            sql = "SELECT DTA.CausaleMM, DTA.AgenteScambio, " &
                                  "CMM.Segno " &
                                  "FROM DocumentiTesteAltro DTA " &
                                  "LEFT OUTER JOIN CausaliMM CMM ON CMM.CausaleMM = DTA.CausaleMM " &
                                  "WHERE DTA.DocumentoTesta = " & rDoc.GetInt32(0)

                            Using raa As SqlCeDataReader = EseguiReader(sql)
                                If raa.Read Then
                                    ' Example: CausaleMM 7 and AgenteScambio 15 with no matching
                                    ' CausaliMM row give 07+015. The sign defaults to + through
                                    ' ChkNull when the LEFT OUTER JOIN finds nothing.
                                    SelectDoc &= Format(ChkNull(raa("CausaleMM"), Decimal.Zero), "00")     'Causale MM
                                    SelectDoc &= ChkNull(raa("Segno"), "+")                                'Segno causale MM
                                    SelectDoc &= Format(ChkNull(raa("AgenteScambio"), Decimal.Zero), "000")   'Agente scambio
                                End If
                                raa.Close()
                            End Using
                        End If

                        ' Fixed values for every document: type 00, sign + and value 000.
                        SelectDoc &= "00" 'tipo sconto merce
                        SelectDoc &= "+" 'segno sconto merce
                        SelectDoc &= "000" 'valore sconto merce

                        ' The payment code must be numeric text: " 12" gives 012. A non-numeric
                        ' code makes CInt throw, which ends this exporter through the Catch below.
                        SelectDoc &= Format(CInt(Trim(_Pagamento_generico)), "000")    'Codice Pagamento numerico

                        ' The client code is expected as two numbers around a slash: "123/4" gives
                        ' 0000000123 and 00004, and the default "0/0" gives zeros.
                        Dim CodCliente() As String = _Codice.Split(CChar("/"))          'Completamento presente nel codice cliente
                        SelectDoc &= Format(CLng(CodCliente(0)), "0000000000")
                        SelectDoc &= Format(CLng(CodCliente(1)), "00000")

                        ' Column 20 in two digits: 3 gives 03.
                        SelectDoc &= Format(rDoc.GetInt16(20), "00") ' n° documento per distinta

                        ' The header is written before its rows are read, so PATE2 holds a header
                        ' even for a document without rows.
                        txtDoc.WriteLine(SelectDoc)

                        ' Rows are read in NumeroRiga order and renumbered from 1, so stored
                        ' numbers 10, 20, 30 are written as 001, 002, 003.
                        Using rigaRdr As SqlCeDataReader = EseguiReader("SELECT * FROM DocumentiRighe WHERE DocumentoTesta = " & rDoc.GetInt32(0).ToString & " ORDER BY NumeroRiga")
                            Dim _numeroRiga As Int32 = 0
                            Dim DocRig As clDocumento

                            While rigaRdr.Read
                                ' Each row line begins with the same type, causale and number as
                                ' its header line.
                                SelectDoc = rDoc.GetString(4)       'TipoDocumento: "OV", "ES", "VC"...
                                SelectDoc &= rDoc.GetString(5)      'Sigla causale.
                                SelectDoc &= Format(rDoc.GetInt32(6), "0000000")

                                'DestinatarioSigla
                                If rDoc.IsDBNull(7) Then SelectDoc &= "".PadRight(2) Else SelectDoc &= rDoc.GetString(7).PadRight(2)

                                _numeroRiga += 1
                                SelectDoc &= Format(_numeroRiga, "000")
                                SelectDoc &= rigaRdr.GetString(5)                       'TipoArticolo
                                SelectDoc &= gCodAgente                                 'Agente
                                SelectDoc &= Format(rigaRdr.GetInt32(7), "0000")        'ID_Opzioni
                                ' The article code is replaced by 20 spaces when the client
                                ' activity is 1 or gTipoGestione is P. Otherwise it is padded to
                                ' 20 characters.
                                If iAttivita = 1 Or gTipoGestione = "P" Then
                                    SelectDoc &= Space(20)                              'Codice Articolo non va inviato
                                Else
                                    SelectDoc &= rigaRdr.GetString(8).PadRight(20)      'Codice Articolo verrà sempre inviato se non gestito prezzi
                                End If

                                'Sconto Riga VALORE
                                Dim dScontoRiga_Valore As Decimal
                                ' Row discount value with an explicit sign, 16 characters either
                                ' way: 2.5 gives +000000000002500 and -2.5 gives -000000000002500.
                                If rigaRdr.IsDBNull(10) Then dScontoRiga_Valore = Decimal.Zero Else dScontoRiga_Valore = rigaRdr.GetDecimal(10)
                                If dScontoRiga_Valore >= 0 Then
                                    SelectDoc &= "+" & Format(dScontoRiga_Valore * 1000, "000000000000000")
                                Else
                                    SelectDoc &= Format(dScontoRiga_Valore * 1000, "000000000000000")
                                End If

                                ' PrezzoUFF8 is never read: index 8, and every index for BELVOLIA,
                                ' is mapped to 5. The result names a column of Articoli, so the
                                ' column PrezzoUFF<n> must exist for whatever index is left.
                                If gPersonalizzazione = "BELVOLIA" Then IdxListinoUFF_Esportare = "5"
                                If IdxListinoUFF_Esportare = "8" Then IdxListinoUFF_Esportare = "5"

                                Dim tArticoli_Codice As String = ""
                                Dim tArticoli_TipoArticolo As String = ""
                                Dim tArticoli_UnitaMisura As String = ""
                                Dim tArticoli_CodiceIVA As String = ""
                                Dim tArticoli_PrezzoUFF1 As Decimal = Decimal.Zero
                                Dim tArticoli_PrezzoUFFCli As Decimal = Decimal.Zero
                                Dim tArticoli_GruppoSconti As String = ""
                                ' The client's price column is picked by name: index 3 selects
                                ' PrezzoUFF3 as PrezzoUFFCli next to PrezzoUFF1. An article
                                ' missing from Articoli leaves empty strings and zero prices.
                                sql = "SELECT Codice, TipoArticolo, UnitaMisura, CodiceIVA, PrezzoUFF1, PrezzoUFF" & IdxListinoUFF_Esportare & " as PrezzoUFFCli, GruppoSconti "
                                sql &= "FROM Articoli "
                                sql &= "WHERE Articolo = " & rigaRdr.GetInt32(7)
                                Using rs As SqlCeDataReader = EseguiReader(sql)
                                    If rs.Read Then
                                        tArticoli_Codice = ChkNull(rs("Codice"), "")
                                        tArticoli_TipoArticolo = ChkNull(rs("TipoArticolo"), "") 'G
                                        tArticoli_UnitaMisura = ChkNull(rs("UnitaMisura"), "")
                                        tArticoli_CodiceIVA = ChkNull(rs("CodiceIVA"), "")
                                        tArticoli_PrezzoUFF1 = ChkNull(rs("PrezzoUFF1"), Decimal.Zero)
                                        tArticoli_PrezzoUFFCli = ChkNull(rs("PrezzoUFFCli"), Decimal.Zero)
                                        tArticoli_GruppoSconti = ChkNull(rs("GruppoSconti"), "")
                                    End If
                                    rs.Close()
                                End Using
                                Dim TipoArticolo = tArticoli_TipoArticolo
                                Dim UnitaMisura = tArticoli_UnitaMisura
                                Dim CodiceIVA = tArticoli_CodiceIVA

                                ' A second client price from gCliente.GetPrezzoListinoCliente,
                                ' using the client's Listino, the article and the document date
                                ' from column 8. It is written near the end of the row line.
                                Dim PrezzoUFFCli = gCliente.GetPrezzoListinoCliente(lListino, rigaRdr.GetInt32(7), rDoc.GetDateTime(8)) 'Prezzo UFF del Cliente
                                Dim ValoreLordoRiga As Decimal = 0
                                If rigaRdr.IsDBNull(13) Then ValoreLordoRiga = 0 Else ValoreLordoRiga = rigaRdr.GetDecimal(13)
                                Dim dPrezzoSconto2Ric As Decimal = 0
                                If rigaRdr.IsDBNull(30) Then dPrezzoSconto2Ric = 0 Else dPrezzoSconto2Ric = rigaRdr.GetDecimal(30)

                                'UNITÀ DI MISURA
                                SelectDoc &= UnitaMisura.PadRight(2).Substring(0, 2)   'Unità di misura

                                ' VAT-exempt clients get rate 0000. Otherwise the rate is
                                ' multiplied by 100: 22 gives 2200.
                                If bEsenteIVA Then
                                    SelectDoc &= Format(0, "0000")
                                Else
                                    SelectDoc &= Format(rigaRdr.GetDecimal(9) * 100, "0000")     'Percentuale aliquota IVA
                                End If
                                SelectDoc &= CodiceIVA.PadRight(4).Substring(0, 4)           'Codice IVA
                                ' Prices are scaled by 100000 into 17 digits: 1.23456 gives
                                ' 00000000000123456.
                                SelectDoc &= Format(tArticoli_PrezzoUFF1 * 100000, "00000000000000000")
                                SelectDoc &= Format(tArticoli_PrezzoUFFCli * 100000, "00000000000000000")
                                SelectDoc &= Format(ValoreLordoRiga * 100000, "00000000000000000")
                                SelectDoc &= tArticoli_GruppoSconti.PadRight(3).Substring(0, 3) 'GruppoSconti

                                Dim ScontoRiga_Perc1 As Decimal = 0
                                Dim ScontoRiga_Perc2 As Decimal = 0
                                Dim ScontoRiga_Perc3 As Decimal = 0
                                Dim ScontoRiga_Perc4 As Decimal = 0

                                If rigaRdr.IsDBNull(17) Then ScontoRiga_Perc1 = 0 Else ScontoRiga_Perc1 = rigaRdr.GetDecimal(17)
                                If rigaRdr.IsDBNull(18) Then ScontoRiga_Perc2 = 0 Else ScontoRiga_Perc2 = rigaRdr.GetDecimal(18)
                                If rigaRdr.IsDBNull(19) Then ScontoRiga_Perc3 = 0 Else ScontoRiga_Perc3 = rigaRdr.GetDecimal(19)
                                If rigaRdr.IsDBNull(36) Then ScontoRiga_Perc4 = 0 Else ScontoRiga_Perc4 = rigaRdr.GetDecimal(36)

                                Dim TipoDocRif As String
                                If rDoc.IsDBNull(7) Then TipoDocRif = "" Else TipoDocRif = rDoc.GetString(7)
                                ' DocRig is built from the destination sigla. When the sigla is
                                ' empty, no new clDocumento is created for this row.
                                If TipoDocRif <> "" Then DocRig = New clDocumento(TipoDocRif)
                                Dim TipoValorizzazione As String = ""
                                If DocRig Is Nothing Then
                                    TipoValorizzazione = ""
                                Else : TipoValorizzazione = DocRig.pTipoValorizzazione
                                End If

                                Dim ImponibileUFFRiga As Decimal = 0.0
                                Dim IVAUFFRiga As Decimal = 0.0
                                Dim TotaleUFFRiga As Decimal = 0.0
                                ' With gSconto1aValore = 1, the fourth percentage takes the place
                                ' of the first in Calcola_TotaliRiga. The taxable amount and VAT
                                ' come back in ImponibileUFFRiga and IVAUFFRiga.
                                If gSconto1aValore = 1 Then
                                    Calcola_TotaliRiga(TipoArticolo, rigaRdr.GetString(5), bEsenteIVA, ValoreLordoRiga, dScontoRiga_Valore, ScontoRiga_Perc4, ScontoRiga_Perc2, ScontoRiga_Perc3, TipoValorizzazione, 0D, ImponibileUFFRiga, IVAUFFRiga, 0D, 0D, 0D)
                                Else
                                    Calcola_TotaliRiga(TipoArticolo, rigaRdr.GetString(5), bEsenteIVA, ValoreLordoRiga, dScontoRiga_Valore, ScontoRiga_Perc1, ScontoRiga_Perc2, ScontoRiga_Perc3, TipoValorizzazione, 0D, ImponibileUFFRiga, IVAUFFRiga, 0D, 0D, 0D)
                                End If
                                ' Calcola_ImportoIvato gives the total with VAT, treating the VAT
                                ' flag as False when DocRig is Nothing. VAT is then recomputed as
                                ' total minus taxable, so the three exported amounts add up:
                                ' taxable 10.00 and total 12.20 give VAT 2.20.
                                TotaleUFFRiga = Calcola_ImportoIvato(ImponibileUFFRiga, IVAUFFRiga, rigaRdr.GetDecimal(9), DocRig IsNot Nothing AndAlso DocRig.pGestioneIVA)
                                IVAUFFRiga = TotaleUFFRiga - ImponibileUFFRiga

                                'AliquotaRitenuta
                                SelectDoc &= Format(ScontoRiga_Perc1 * 100, "00000")

                                'CodiceRitenuta è il tipo sconto1
                                Dim tipoSconto1 As String = rigaRdr.GetString(24)
                                ' The sconto1 type is blanked when column 25 is positive and the
                                ' row discount value in column 10 is below it. With 5 and 3, the
                                ' field becomes six spaces.
                                If Trim(tipoSconto1) <> "" Then
                                    If rigaRdr.GetDecimal(25) > 0 Then
                                        If rigaRdr.GetDecimal(10) < rigaRdr.GetDecimal(25) Then
                                            tipoSconto1 = ""
                                        End If
                                    End If
                                End If
                                SelectDoc &= tipoSconto1.PadRight(6)

                                'Sconto Riga Percentuale 1
                                SelectDoc &= Format(ScontoRiga_Perc2 * 100, "00000")

                                'Sconto Riga Percentuale 2
                                SelectDoc &= Format(ScontoRiga_Perc3 * 100, "00000")

                                'Imponibile UFF Riga
                                If ImponibileUFFRiga >= 0 Then
                                    ' Signed amounts keep 17 characters: 10 gives
                                    ' 00000000001000000 and -10 gives -0000000001000000. The VAT,
                                    ' total and dPrezzoSconto2Ric fields below follow the same
                                    ' rule.
                                    SelectDoc &= Format(ImponibileUFFRiga * 100000, "00000000000000000")
                                Else
                                    SelectDoc &= Format(ImponibileUFFRiga * 100000, "0000000000000000")
                                End If
                                'Iva UFF Riga
                                If IVAUFFRiga >= 0 Then
                                    SelectDoc &= Format(IVAUFFRiga * 100000, "00000000000000000")
                                Else
                                    SelectDoc &= Format(IVAUFFRiga * 100000, "0000000000000000")
                                End If
                                'Totale UFF Riga
                                If TotaleUFFRiga >= 0 Then
                                    SelectDoc &= Format(TotaleUFFRiga * 100000, "00000000000000000")
                                Else
                                    SelectDoc &= Format(TotaleUFFRiga * 100000, "0000000000000000")
                                End If

                                'Scontomerce è il CCLI dell'articolo se diverso dal classico al debito.
                                If dPrezzoSconto2Ric >= 0 Then
                                    SelectDoc &= Format(dPrezzoSconto2Ric * 100000, "00000000000000000")
                                Else
                                    SelectDoc &= Format(dPrezzoSconto2Ric * 100000, "0000000000000000")
                                End If

                                SelectDoc &= rigaRdr.GetString(23).PadRight(6) 'sconto merce 

                                ' Client price from GetPrezzoListinoCliente, unsigned, in 17
                                ' digits.
                                SelectDoc &= Format(PrezzoUFFCli * 100000, "00000000000000000")

                                ' Article code from Articoli, padded to 18, written even when the
                                ' code field above was blanked.
                                SelectDoc &= tArticoli_Codice.PadRight(18)  'CodiceOriginale dell'articolo

                                SelectDoc &= Format(ScontoRiga_Perc4 * 100, "00000")

                                txtRig.WriteLine(SelectDoc)
                                
                            End While
                            rigaRdr.Close()
                        End Using

                        'Vuotiamo la Ram alla fine di ogni Documento Testata.
                        System.GC.Collect()


                    End While
                    txtDoc.Close() : txtDoc.Dispose()
                    txtRig.Close() : txtRig.Dispose()
                    End Using
                    End Using
                End If
                rDoc.Close()
            End Using
            ' res becomes True only when the loop ends without an exception; an empty result set
            ' also counts as success.
            res = True
        Catch ex As Exception
            MessageBox.Show("Errore in preparazione file DOCUMENTI." & vbCrLf & ex.Message, "Esportazione DATI")
        End Try

        Return res
    End Function

    ''' <summary>
    ''' Writes one fixed-width line per payment to PAIN2.&lt;agent&gt;, ordered by client, from
    ''' Sql_Incassi plus the optional AND filter. Each line ends with the first part of the client
    ''' code from Clienti and two amounts. The file is created only when rows exist. Returns True
    ''' unless an exception stops the export after a message.
    ''' </summary>
    Private Function EsportaDatiIncassi(ByVal Sql_Incassi As String, ByVal AND_NonTrasmesso As String, ByRef DaEsportare As Boolean) As Boolean
        Dim SelectRig As String = ""
        Dim res As Boolean = False

        sql = Sql_Incassi & AND_NonTrasmesso
        sql &= " ORDER BY Cliente"

        Try
            Using rsIncassi As SqlCeResultSet = EseguiResultset(sql)
                If rsIncassi.HasRows Then
                    DaEsportare = True

                    Using txtRig As IO.TextWriter = System.IO.File.CreateText(gExportPath & "\PAIN2." & gCodAgente)

                    While rsIncassi.Read
                        Dim lNumInc As Long
                        If Not rsIncassi.IsDBNull(14) Then
                            lNumInc = rsIncassi.GetInt32(14)
                        Else
                            lNumInc = 0
                        End If
                        ' A payment without its HHT id shows a warning but is still written, with
                        ' 15 zeros as its id.
                        If lNumInc = 0 Then
                            MsgBox("incasso anomalo")
                        End If
                        SelectRig = Format(lNumInc, "000000000000000")    'Id Incasso HHT
                        If Not rsIncassi.IsDBNull(1) Then
                            SelectRig &= StringBoolean(ChkNull(rsIncassi.GetBoolean(1), False))    'Valido
                        Else
                            SelectRig &= StringBoolean(False)
                        End If
                        SelectRig &= gCodAgente
                        SelectRig &= Format(rsIncassi.GetInt32(3), "00000")         'CodiceCliente() 
                        'Zona associata al cliente (agente principale)
                        If Not rsIncassi.IsDBNull(4) Then
                            SelectRig &= Trim(ChkNull(rsIncassi.GetString(4), "")).PadRight(2)  'ZonaAgente
                        Else
                            SelectRig &= "  "
                        End If

                        SelectRig &= rsIncassi.GetString(5)        'TipoEffetto era tipo pagamento ma ora non più usato e anzi bisogna inviare sempre RIA (nuovo modulistica)
                        SelectRig &= rsIncassi.GetString(6)        'TipoCausale
                        ' Column 7 is text that must hold a whole number: "58" gives 0000058.
                        SelectRig &= Format(CLng(rsIncassi.GetString(7)), "0000000")
                        SelectRig &= Format(rsIncassi.GetDateTime(8), "yyyyMMdd")
                        SelectRig &= rsIncassi.GetString(9)
                        ' Amount times 100, 15 characters, with the minus sign taking one digit:
                        ' 12.5 gives 000000000001250 and -12.5 gives -00000000001250.
                        If rsIncassi.GetDecimal(10) >= 0 Then
                            SelectRig &= Format(rsIncassi.GetDecimal(10) * 100, "000000000000000")
                        Else
                            SelectRig &= Format(rsIncassi.GetDecimal(10) * 100, "00000000000000")
                        End If
                        ' A 5-digit number padded with spaces to 15, followed by one blank: 123
                        ' gives 00123 and ten spaces.
                        SelectRig &= Trim(Format(rsIncassi.GetInt32(11), "00000")).PadRight(15)
                        SelectRig &= " "
                        SelectRig &= Format(rsIncassi.GetDateTime(12), "yyyyMMdd")
                        If Not rsIncassi.IsDBNull(17) Then
                            ' Column 17 is written without padding, so a value from 0 to 9 takes
                            ' one character.
                            SelectRig &= Format(ChkNull(rsIncassi.GetInt16(17), 0D), "0")
                        Else
                            SelectRig &= "0"
                        End If
                        ' Host id in at least four digits: 12 gives 0012.
                        SelectRig &= Format(ChkNull(rsIncassi.GetInt32(0), 0D), "0000")           'IdIncassoHost

                        sql = "SELECT Codice FROM Clienti WHERE Cliente = " & rsIncassi.GetInt32(3).ToString
                        Dim _Codice As String = ""
                        ' If EseguiScalar returns False, the code falls back to "0/0". Only the
                        ' part before the slash is written, in 10 digits.
                        If Not EseguiScalar(sql, _Codice, False) Then _Codice = "0/0"     'Richiedo il Codice cliente x esportare solo il completamento
                        
                        Dim CodCliente() As String = _Codice.Split(CChar("/"))           'Completamento presente nel codice cliente
                        SelectRig &= Format(CLng(CodCliente(0)), "0000000000")           'SALDO RITORNO
                        ' Two more amounts times 100 in 14 digits: 3.2 gives 00000000000320.
                        SelectRig &= Format(rsIncassi.GetDecimal(20) * 100, "00000000000000")
                        SelectRig &= Format(rsIncassi.GetDecimal(21) * 100, "00000000000000")


                        txtRig.WriteLine(SelectRig)
                    End While
                    txtRig.Close() : txtRig.Dispose()
                    End Using
                End If
                rsIncassi.Close()
            End Using
            res = True
        Catch ex As Exception
            MessageBox.Show("Errore in preparazione file INCASSI." & vbCrLf & ex.Message, "Esportazione DATI")
        End Try

        Return res
    End Function

    ''' <summary>
    ''' Writes one line per row of Assegni to PAASR.&lt;agent&gt;, ordered by client, using the
    ''' WHERE form of the filter because the query has no condition of its own. Each line starts
    ''' with a constant 0 and holds the client, dates, agent, amount, the first part of the client
    ''' code and the bank text.
    ''' </summary>
    Private Function EsportaDatiAssegni(ByVal WHERE_NonTrasmesso As String, ByRef DaEsportare As Boolean) As Boolean
        Dim SelectRig As String = ""
        Dim res As Boolean = False

        sql = "SELECT * FROM Assegni" & WHERE_NonTrasmesso
        sql &= " ORDER BY Cliente"

        Try
            Using rsAssegni As SqlCeResultSet = EseguiResultset(sql)
                If rsAssegni.HasRows Then
                    DaEsportare = True

                    Dim txtRig As IO.TextWriter = System.IO.File.CreateText(gExportPath & "\PAASR." & gCodAgente)

                    While rsAssegni.Read
                        SelectRig = "0"
                        SelectRig &= rsAssegni.GetInt32(3).ToString("00000")               'CodiceCliente()
                        ' A due date equal to the DateSerial value is written as eight zeros
                        ' instead of yyyyMMdd.
                        If rsAssegni.GetDateTime(5) = DateSerial(2099, 1, 1) Then
                            SelectRig &= "00000000"
                        Else
                            SelectRig &= rsAssegni.GetDateTime(5).ToString("yyyyMMdd")     'DataScadenza
                        End If
                        SelectRig &= rsAssegni.GetDateTime(4).ToString("yyyyMMdd")          'DataEmissione
                        SelectRig &= gCodAgente                                             'CodiceAgente
                        ' Amount times 100 in 14 characters, with or without a sign: 7 gives
                        ' 00000000000700 and -7 gives -0000000000700.
                        If rsAssegni.GetDecimal(6) >= 0 Then                              'Importo
                            SelectRig &= (rsAssegni.GetDecimal(6) * 100).ToString("00000000000000")
                        Else
                            SelectRig &= (rsAssegni.GetDecimal(6) * 100).ToString("0000000000000")
                        End If

                        ' Client 0 skips the Clienti lookup and writes ten zeros.
                        If rsAssegni.GetInt32(3) <> 0 Then
                            sql = "SELECT Codice FROM Clienti WHERE Cliente = " & rsAssegni.GetInt32(3).ToString
                            Dim _Codice As String = ""
                            If Not EseguiScalar(sql, _Codice, False) Then _Codice = "0/0"     'Richiedo il Codice cliente x esportare solo il completamento
                            Dim CodCliente() As String = _Codice.Split(CChar("/"))           'Completamento presente nel codice cliente
                            SelectRig &= Format(CLng(CodCliente(0)), "0000000000")
                        Else
                            SelectRig &= Format(0, "0000000000")
                        End If

                        Dim Banca As String = ""
                        ' CR and LF in the bank text are replaced by spaces so the record stays on
                        ' one line, then the text is padded to 50. Longer text is not cut.
                        If Not rsAssegni.IsDBNull(8) Then
                            Banca = rsAssegni.GetString(8)
                            Banca = Banca.Replace(vbCr, " ")
                            Banca = Banca.Replace(vbLf, " ")
                        End If
                        SelectRig &= Banca.PadRight(50)

                        txtRig.WriteLine(SelectRig)
                    End While
                    txtRig.Close() : txtRig.Dispose()
                End If
                rsAssegni.Close()
            End Using
            res = True
        Catch ex As Exception
            MessageBox.Show("Errore in preparazione file ASSEGNI." & vbCrLf & ex.Message, "Esportazione DATI")
        End Try

        Return res
    End Function

    ''' <summary>
    ''' Writes this agent's rows of Giri to PAGIR.&lt;agent&gt;. The query already filters on
    ''' gAgente, so the AND form of the InHost filter is used. Each line starts with a constant 1,
    ''' and a constant 0 follows the 10-digit number.
    ''' </summary>
    Private Function EsportaDatiGiri(ByVal AND_NonTrasmesso As String, ByRef DaEsportare As Boolean) As Boolean
        Dim SelectRig As String = ""
        Dim res As Boolean = False

        sql = "SELECT * FROM Giri WHERE Agente = " & gAgente & AND_NonTrasmesso

        Try
            Using rsGiri As SqlCeResultSet = EseguiResultset(sql)
                If rsGiri.HasRows Then
                    DaEsportare = True

                    Dim txtRig As IO.TextWriter = System.IO.File.CreateText(gExportPath & "\PAGIR." & gCodAgente)
                    While rsGiri.Read
                        SelectRig = "1"
                        SelectRig &= rsGiri.GetInt32(0).ToString("0000000000")      'NumeroGiro
                        SelectRig &= "0"                                            'Incasso
                        SelectRig &= rsGiri.GetDateTime(2).ToString("yyyyMMdd")     'Data
                        SelectRig &= gCodAgente                                     'Codice Agente
                        SelectRig &= rsGiri.GetInt32(4).ToString("00000")           'Codice Cliente
                        ' Column 5 becomes 1 or 0.
                        If rsGiri.GetBoolean(5) Then
                            SelectRig &= "1"                                        'CodicePagamento
                        Else
                            SelectRig &= "0"
                        End If
                        ' Column 6 in two digits when positive; zero or a negative value gives 00.
                        If rsGiri.GetInt16(6) > 0 Then
                            SelectRig &= rsGiri.GetInt16(6).ToString("00")          'Progressivo
                        Else
                            SelectRig &= "00"                                       'Progressivo Iniziale
                        End If

                        txtRig.WriteLine(SelectRig)
                    End While
                    txtRig.Close() : txtRig.Dispose()
                End If
                rsGiri.Close()
            End Using
            res = True
        Catch ex As Exception
            MessageBox.Show("Errore in preparazione file GIRI." & vbCrLf & ex.Message, "Esportazione DATI")
        End Try

        Return res
    End Function

    ''' <summary>
    ''' Writes the agent code, the client, the message padded to 50 and both parts of the client
    ''' code to PAMCL.&lt;agent&gt;. CR and LF in a message become spaces so each record stays on
    ''' one line.
    ''' </summary>
    Private Function EsportaDatiMessaggiClienti(ByVal WHERE_NonTrasmesso As String, ByRef DaEsportare As Boolean) As Boolean
        Dim SelectRig As String = ""
        Dim res As Boolean = False

        sql = "SELECT * FROM MessaggiClienti" & WHERE_NonTrasmesso

        Try
            Using rsMC As SqlCeResultSet = EseguiResultset(sql)
                If rsMC.HasRows Then
                    DaEsportare = True

                    Dim txtRig As IO.TextWriter = System.IO.File.CreateText(gExportPath & "\PAMCL." & gCodAgente)
                    While rsMC.Read
                        SelectRig = gCodAgente
                        SelectRig &= rsMC.GetInt32(1).ToString("00000")            'Cliente
                        Dim MessaggioCliente As String = ""
                        If Not rsMC.IsDBNull(2) Then
                            MessaggioCliente = rsMC.GetString(2)
                            MessaggioCliente = MessaggioCliente.Replace(vbCr, " ")
                            MessaggioCliente = MessaggioCliente.Replace(vbLf, " ")
                        End If
                        SelectRig &= MessaggioCliente.PadRight(50)

                        If rsMC.GetInt32(1) <> 0 Then
                            sql = "SELECT Codice FROM Clienti WHERE Cliente = " & rsMC.GetInt32(1).ToString
                            Dim _Codice As String = ""
                            If Not EseguiScalar(sql, _Codice, False) Then _Codice = "0/0"     'Richiedo il Codice cliente x esportare solo il completamento
                            Dim CodCliente() As String = _Codice.Split(CChar("/"))           'Completamento presente nel codice cliente
                            ' Both parts of the code are converted with Convert.ToInt32: "123/4"
                            ' gives 0000000123 and 00004. Client 0 skips the lookup and writes
                            ' zeros.
                            SelectRig &= Convert.ToInt32(CodCliente(0)).ToString("0000000000") 'SaldoRitorno 
                            SelectRig &= Convert.ToInt32(CodCliente(1)).ToString("00000")
                        Else
                            SelectRig &= "0000000000" 'SaldoRitorno 
                            SelectRig &= "00000"
                        End If


                        txtRig.WriteLine(SelectRig)
                    End While
                    txtRig.Close() : txtRig.Dispose()
                End If
                rsMC.Close()
            End Using
            res = True
        Catch ex As Exception
            MessageBox.Show("Errore in preparazione file MESSAGGICLIENTI." & vbCrLf & ex.Message, "Esportazione DATI")
        End Try

        Return res
    End Function

    ''' <summary>
    ''' Writes one line per comment to PACAG.&lt;agent&gt;: the agent code, then the comment padded
    ''' to 200. This includes a comment Trasfer inserted in the same run, since that row has InHost
    ''' = 0.
    ''' </summary>
    Private Function EsportaDatiCommentiAgente(ByVal WHERE_NonTrasmesso As String, ByRef DaEsportare As Boolean) As Boolean
        Dim SelectRig As String = ""
        Dim res As Boolean = False

        sql = "SELECT * FROM CommentiAgente" & WHERE_NonTrasmesso

        Try
            Using rsCA As SqlCeResultSet = EseguiResultset(sql)

                If rsCA.HasRows Then
                    DaEsportare = True

                    Dim txtRig As IO.TextWriter = System.IO.File.CreateText(gExportPath & "\PACAG." & gCodAgente)

                    While rsCA.Read
                        SelectRig = gCodAgente

                        Dim CommentoAgente As String = ""
                        If Not rsCA.IsDBNull(2) Then
                            CommentoAgente = rsCA.GetString(2)
                            CommentoAgente = CommentoAgente.Replace(vbCr, " ")
                            CommentoAgente = CommentoAgente.Replace(vbLf, " ")
                        End If
                        ' Padded to 200 characters; a longer comment is not cut.
                        SelectRig &= CommentoAgente.PadRight(200)

                        txtRig.WriteLine(SelectRig)
                    End While
                    txtRig.Close() : txtRig.Dispose()
                End If
                rsCA.Close()
            End Using

            res = True
        Catch ex As Exception
            MessageBox.Show("Errore in preparazione file COMMENTIAGENTE." & vbCrLf & ex.Message, "Esportazione DATI")
        End Try

        Return res
    End Function

    ''' <summary>
    ''' Writes the Distinta rows to PADIS.&lt;agent&gt;. Each line holds the agent code, nine
    ''' 4-digit counts from columns 2 to 10, an amount times 100 in 15 digits and gNumeroDistinta in
    ''' 5 digits.
    ''' </summary>
    Private Function EsportaDatiDistinta(ByVal WHERE_NonTrasmesso As String, ByRef DaEsportare As Boolean) As Boolean
        Dim SelectRig As String = ""
        Dim res As Boolean = False

        sql = "SELECT * FROM Distinta" & WHERE_NonTrasmesso

        Try
            Using rsDistinta As SqlCeResultSet = EseguiResultset(sql)
                If rsDistinta.HasRows Then
                    DaEsportare = True

                    Dim txtRig As IO.TextWriter = System.IO.File.CreateText(gExportPath & "\PADIS." & gCodAgente)
                    While rsDistinta.Read
                        SelectRig = gCodAgente
                        ' Each count is padded to four digits: 3 gives 0003.
                        SelectRig &= rsDistinta.GetInt16(2).ToString("0000")     'Contanti
                        SelectRig &= rsDistinta.GetInt16(3).ToString("0000")     'Assegni
                        SelectRig &= rsDistinta.GetInt16(4).ToString("0000")     '5 banconote             
                        SelectRig &= rsDistinta.GetInt16(5).ToString("0000")     '10 banconote             
                        SelectRig &= rsDistinta.GetInt16(6).ToString("0000")     '20 banconote             
                        SelectRig &= rsDistinta.GetInt16(7).ToString("0000")     '50 banconote             
                        SelectRig &= rsDistinta.GetInt16(8).ToString("0000")     '100 banconote             
                        SelectRig &= rsDistinta.GetInt16(9).ToString("0000")     '200 banconote             
                        SelectRig &= rsDistinta.GetInt16(10).ToString("0000")    '500 banconote             
                        ' Amount times 100: 250.00 gives 000000000025000.
                        SelectRig &= (rsDistinta.GetDecimal(11) * 100).ToString("000000000000000")
                        SelectRig &= gNumeroDistinta.ToString("00000")

                        txtRig.WriteLine(SelectRig)
                    End While
                    txtRig.Close() : txtRig.Dispose()
                End If
                rsDistinta.Close()
            End Using
            res = True
        Catch ex As Exception
            MessageBox.Show("Errore in preparazione file DISTINTA." & vbCrLf & ex.Message, "Esportazione DATI")
        End Try

        Return res
    End Function

    ''' <summary>
    ''' Writes PANOT.&lt;agent&gt;. Each line holds the agent code, eight text columns (2 to 9)
    ''' padded to 30 each, eight amounts (10 to 17) times 100 in 15 digits, a signed amount from
    ''' column 18 and a final amount from column 19.
    ''' </summary>
    Private Function EsportaDatiNotaSpese(ByVal WHERE_NonTrasmesso As String, ByRef DaEsportare As Boolean) As Boolean
        Dim SelectRig As String = ""
        Dim res As Boolean = False

        sql = "SELECT * FROM NotaSpese" & WHERE_NonTrasmesso

        Try
            Using rsNotaSpese As SqlCeResultSet = EseguiResultset(sql)
                If rsNotaSpese.HasRows Then
                    DaEsportare = True

                    Dim txtRig As IO.TextWriter = System.IO.File.CreateText(gExportPath & "\PANOT." & gCodAgente)
                    While rsNotaSpese.Read
                        SelectRig = gCodAgente
                        ' Null text is written as 30 spaces; non-null text longer than 30 is not
                        ' cut.
                        For iCamp As Integer = 2 To 9
                            Dim CampoStringa As String = ""
                            If Not rsNotaSpese.IsDBNull(iCamp) Then
                                CampoStringa = rsNotaSpese.GetString(iCamp)
                            End If
                            SelectRig &= CampoStringa.PadRight(30)
                        Next
                        For iCamp As Integer = 10 To 17
                            SelectRig &= (rsNotaSpese.GetDecimal(iCamp) * 100).ToString("000000000000000")
                        Next
                        ' Column 18 may be negative and stays 15 characters: -4 gives
                        ' -00000000000400.
                        If rsNotaSpese.GetDecimal(18) >= 0 Then
                            SelectRig &= (rsNotaSpese.GetDecimal(18) * 100).ToString("000000000000000")
                        Else
                            SelectRig &= (rsNotaSpese.GetDecimal(18) * 100).ToString("00000000000000")
                        End If
                        SelectRig &= (rsNotaSpese.GetDecimal(19) * 100).ToString("000000000000000")
                        txtRig.WriteLine(SelectRig)
                    End While
                    txtRig.Close() : txtRig.Dispose()
                End If
                rsNotaSpese.Close()
            End Using
            res = True
        Catch ex As Exception
            MessageBox.Show("Errore in preparazione file NOTA SPESE." & vbCrLf & ex.Message, "Esportazione DATI")
        End Try

        Return res
    End Function

    ''' <summary>
    ''' Writes each new or modified client twice: a main record to PACLI.&lt;agent&gt;, and a second
    ''' record with contacts, balances and closing days to PACLA.&lt;agent&gt;. Columns are read by
    ''' name through ChkNull with defaults, so a missing ClientiAltro row yields spaces and zeros.
    ''' </summary>
    Private Function EsportaDatiClientiNuovi(ByRef DaEsportare As Boolean) As Boolean
        Dim SelectRig As String = ""
        Dim res As Boolean = False

        ' The client id is selected again under the alias ClienteID because C.* and CA.* both
        ' carry a Cliente column.
        sql = "SELECT C.Cliente AS ClienteID, C.*, CA.* FROM Clienti AS C "
        sql &= "LEFT OUTER JOIN ClientiAltro AS CA ON CA.Cliente = C.Cliente "
        sql &= "WHERE (C.Nuovo = 1 OR C.Modificato = 1)"
        ' Same InHost = 0 rule as in EsportaDati, applied to Clienti only.
        If pTrasmetti And gExportMode = gExpMode.NON_TRASMESSO Then 'solo newOrder
            sql &= " AND C.InHost = 0"
        End If

        Try
            Using rsCliNuovi As SqlCeResultSet = EseguiResultset(sql)
                If rsCliNuovi.HasRows Then
                    DaEsportare = True

                    Dim txtRig As IO.TextWriter = System.IO.File.CreateText(gExportPath & "\PACLI." & gCodAgente)
                    Dim txtRigPrinter As IO.TextWriter = System.IO.File.CreateText(gExportPath & "\PACLA." & gCodAgente)

                    While rsCliNuovi.Read
                        'RECORDINO CLIENTI
                        SelectRig = "1"
                        SelectRig &= gCodAgente
                        ' Local id in 5 digits: 42 gives 00042.
                        SelectRig &= ChkNull(rsCliNuovi("ClienteID"), Decimal.Zero).ToString("00000")       'ID locale 
                        SelectRig &= ChkNull(rsCliNuovi("TipoCliente"), "").Trim.PadRight(1)
                        SelectRig &= StringBoolean(ChkNull(rsCliNuovi("Annullato"), False))                 'Annullato          
                        SelectRig &= StringBoolean(ChkNull(rsCliNuovi("Selezionabile"), False))             'Selezionabile          
                        SelectRig &= ChkNull(rsCliNuovi("Codice"), "").Trim.PadRight(15)
                        SelectRig &= ChkNull(rsCliNuovi("RagioneSociale1"), "").Trim.PadRight(50)
                        SelectRig &= ChkNull(rsCliNuovi("RagioneSociale2"), "").Trim.PadRight(50)
                        SelectRig &= ChkNull(rsCliNuovi("Indirizzo"), "").Trim.PadRight(50)
                        SelectRig &= ChkNull(rsCliNuovi("Cap"), "").Trim.PadRight(9)
                        SelectRig &= ChkNull(rsCliNuovi("Localita"), "").Trim.PadRight(50)
                        SelectRig &= ChkNull(rsCliNuovi("Comune"), "").Trim.PadRight(50)
                        SelectRig &= ChkNull(rsCliNuovi("Provincia"), "").Trim.PadRight(2)
                        ' TipoPersona is written unpadded, and as G when null.
                        SelectRig &= ChkNull(rsCliNuovi("TipoPersona"), "G") 'G or F
                        SelectRig &= ChkNull(rsCliNuovi("CFParIVA"), "").Trim.PadRight(16)
                        SelectRig &= "00000"                                                                'ScontoA
                        SelectRig &= "00000"                                                                'ScontoB
                        SelectRig &= "0000000"                                                              'NumeroCarta
                        SelectRig &= "0000000"                                                              'NumeroFoglio
                        SelectRig &= StringBoolean(ChkNull(rsCliNuovi("Nuovo"), False))                     'Nuovo
                        SelectRig &= StringBoolean(ChkNull(rsCliNuovi("InHost"), False))                    'In Host
                        SelectRig &= ChkNull(rsCliNuovi("CliFatt"), Decimal.Zero).ToString("00000")         'Id_Opzione Cliente Fatturazione
                        ' Discounts times 100 in 5 digits: 10 gives 01000.
                        SelectRig &= (ChkNull(rsCliNuovi("ScontoTesta"), Decimal.Zero) * 100).ToString("00000")          'Sconto in testa
                        SelectRig &= (ChkNull(rsCliNuovi("ScontoMerce"), Decimal.Zero) * 100).ToString("00000")          'Sconto merce
                        SelectRig &= ChkNull(rsCliNuovi("TipoScontoMerce"), " ")                            'Tipo sconto merce
                        txtRig.WriteLine(SelectRig)

                        'RECORDINO PRINTERS
                        SelectRig = "1"
                        SelectRig &= gCodAgente
                        SelectRig &= ChkNull(rsCliNuovi("ClienteID"), Decimal.Zero).ToString("00000")       'IDClientePalmare 
                        SelectRig &= ChkNull(rsCliNuovi("Telefono1"), "").Trim.PadRight(15)
                        SelectRig &= ChkNull(rsCliNuovi("Telefono2"), "").Trim.PadRight(15)
                        SelectRig &= ChkNull(rsCliNuovi("Fax"), "").Trim.PadRight(15)
                        SelectRig &= ChkNull(rsCliNuovi("Cellulare"), "").Trim.PadRight(15)
                        SelectRig &= ChkNull(rsCliNuovi("EMail"), "").Trim.PadRight(25)
                        SelectRig &= Space(50)  'ConsegnaIndirizzo
                        SelectRig &= Space(15)  'ConsegnaTelefono
                        SelectRig &= ChkNull(rsCliNuovi("Listino"), "").Trim.PadRight(2)                'Listino
                        ' CategoriaArticolo1 is exported as the zone in three characters: 5 gives
                        ' 005 and -5 gives -05.
                        Dim _zona As Int16 = Convert.ToInt16(ChkNull(rsCliNuovi("CategoriaArticolo1"), Decimal.Zero))
                        If _zona >= 0 Then
                            SelectRig &= _zona.ToString("000")
                        Else
                            SelectRig &= _zona.ToString("00")
                        End If
                        SelectRig &= (ChkNull(rsCliNuovi("SaldoContabile"), Decimal.Zero) * 100).ToString("000000000000000")     'Saldo Contabile
                        SelectRig &= "0000000"  'Fido
                        SelectRig &= Space(1)   'FlagRiservatezza
                        SelectRig &= ChkNull(rsCliNuovi("Pagamento"), "").Trim.PadRight(3)              'Pagamento standard(Codice)
                        SelectRig &= "0000000"  'SaldoRitorno
                        SelectRig &= (ChkNull(rsCliNuovi("FatturatoAnnoPrec"), Decimal.Zero) * 100).ToString("000000000000000")      'Fatturato anno precedente
                        SelectRig &= (ChkNull(rsCliNuovi("FatturatoAnnoCorr"), Decimal.Zero) * 100).ToString("000000000000000")      'Fatturato anno corrente
                        ' Quantities are scaled by 1000 and amounts by 100, both in 15 digits.
                        SelectRig &= (ChkNull(rsCliNuovi("QtaAnnoPrec"), Decimal.Zero) * 1000).ToString("000000000000000")      'Acquisto anno precedente
                        SelectRig &= (ChkNull(rsCliNuovi("QtaAnnoCorr"), Decimal.Zero) * 1000).ToString("000000000000000")      'Acquisto anno corrente
                        SelectRig &= ChkNull(rsCliNuovi("NumFrigoriferi"), Decimal.Zero).ToString("0000000")             'Numero frigoriferi
                        SelectRig &= StringBoolean(ChkNull(rsCliNuovi("LunediChiuso"), False))          'Chiuso Lunedì
                        SelectRig &= StringBoolean(ChkNull(rsCliNuovi("MartediChiuso"), False))         'Chiuso Martedì
                        SelectRig &= StringBoolean(ChkNull(rsCliNuovi("MercolediChiuso"), False))       'Chiuso Mercoledì
                        SelectRig &= StringBoolean(ChkNull(rsCliNuovi("GiovediChiuso"), False))         'Chiuso Giovedì
                        SelectRig &= StringBoolean(ChkNull(rsCliNuovi("VenerdiChiuso"), False))         'Chiuso Venerdì
                        SelectRig &= StringBoolean(ChkNull(rsCliNuovi("SabatoChiuso"), False))          'Chiuso Sabato
                        SelectRig &= StringBoolean(ChkNull(rsCliNuovi("DomenicaChiuso"), False))        'Chiuso Domenica
                        ' Unlike the other text fields, Note is cut as well as padded, so it is
                        ' exactly 50 characters.
                        SelectRig &= (ChkNull(rsCliNuovi("Note"), "").Trim.PadRight(50)).Substring(0, 50)  'Note
                        SelectRig &= StringBoolean(ChkNull(rsCliNuovi("NoPrzDoc"), False))                        'Stampa Prezzi Sul Documento
                        txtRigPrinter.WriteLine(SelectRig)
                    End While

                    txtRig.Close() : txtRig.Dispose()
                    txtRigPrinter.Close() : txtRigPrinter.Dispose()
                End If
                rsCliNuovi.Close()
            End Using
            res = True
        Catch ex As Exception
            MessageBox.Show("Errore in preparazione file CLIENTI NUOVI." & vbCrLf & ex.Message, "Esportazione DATI")
        End Try

        Return res
    End Function

    ''' <summary>
    ''' Copies pFileExport and the database file into gBackUpPath, depending on gBackupExport. A
    ''' value of 0 skips the backup and succeeds; 2 shows a copy error and then continues as a
    ''' success; any other value fails on an error. A missing backup folder fails for every value
    ''' except 0. On failure it shows a message and returns False.
    ''' </summary>
    Private Function BackupExport() As Boolean
        If gBackupExport = 0 Then
            ' Nessun salvataggio
            Return True
        End If
        Dim esito As Boolean
        Dim sDBBak As String
        esito = False
        Try
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            System.Windows.Forms.Application.DoEvents()

            If IO.Directory.Exists(gBackUpPath) Then
                If IO.File.Exists(pFileExport) Then
                    Dim dbExportBak As String = IO.Path.Combine(gBackUpPath, IO.Path.GetFileName(pFileExport))
                    ' Any older copy is deleted first, and the archive is copied under the same
                    ' file name.
                    File.Delete(dbExportBak)
                    File.Copy(pFileExport, dbExportBak)
                End If

                'SALVA IL DATABASE di Pocket
                If IO.File.Exists(gDatabaseFile) Then
                    sDBBak = IO.Path.Combine(gBackUpPath, IO.Path.GetFileName(gDatabaseFile))
                    File.Delete(sDBBak)
                    ' The connection is closed so the database file can be copied. The Finally
                    ' reopens it even when the copy fails.
                    CloseDBConnection()
                    Try
                        File.Copy(gDatabaseFile, sDBBak, True)
                    Finally
                        OpenDBConnection("")
                    End Try
                End If

                esito = True
            End If


        Catch ex As Exception
            esito = False
            MsgBox(ex.Message)
            ' With gBackupExport = 2, the export continues without a backup after the error
            ' message.
            If gBackupExport = 2 Then
                ' continuare senza salvataggio
                esito = True
            End If
        Finally
            Cursor.Current = Cursors.Default
            Cursor.Show()

            System.Windows.Forms.Application.DoEvents()
        End Try
        If Not esito Then
            MessageBox.Show("Percorso di salvataggio non accessibile: " & gBackUpPath & " o spazio insufficiente. Impossibile proseguire!", "Backup Export", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
            System.Windows.Forms.Application.DoEvents()
        End If
        Return esito
    End Function

    ''' <summary>
    ''' Step counter for UpdateProgressBar, reset to 0 by Trasfer before the first step.
    ''' </summary>
    Dim Sequenza As Int32
#End Region

#Region "Progress Bar"
    ''' <summary>
    ''' Advances one step and sets the bar to Sequenza / TotOperazioni * 100, converted to the
    ''' integer Value: step 1 of 21 gives 5, and step 21 gives 100. Steps beyond TotOperazioni are
    ''' ignored, so the bar never passes 100. A non-empty message becomes the caption, and an empty
    ''' one hides it.
    ''' </summary>
    Private Sub UpdateProgressBar(ByVal Messaggio As String)
        Sequenza += 1
        If Sequenza > TotOperazioni Then Exit Sub

        Me.PB.Value = Sequenza / TotOperazioni * 100
        If Messaggio > "" Then
            Me.lCommento.Text = Messaggio
            Me.lCommento.Visible = True
        Else
            Me.lCommento.Visible = False
        End If
        ' Pumps messages so the bar and caption repaint during the synchronous export.
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub UpdateProgressBar()
        ' A step with no caption.
        UpdateProgressBar("")
    End Sub
#End Region

    Private Sub btnEsci_Click(sender As Object, e As System.EventArgs) Handles btnEsci.Click
        Me.Close()
    End Sub

    Private Sub Controls_KeyDown(sender As Object, e As KeyEventArgs)
        'gestione barra in basso
    End Sub
End Class
