' Lets an operator pick a document type for the current customer, start a new document of that
' type, and work on the customer's existing documents listed in a grid: edit, delete, reprint,
' totals and open balances. Callers set Cliente, CodCliente, RagCliente and From, then call
' LoadMe. LoadMe builds or reuses a document-type table in the shared gDS dataset, fills the
' combo, the context menu and the button bar, and binds the grid to a DataView over gDS's
' DocumentiTeste table. Menu items and button-bar events all lead into a few private actions.
' Actions that open another form set pAltraForm while it runs, which blocks Escape and Esci, and
' CloseMe records the form to go to next in ToForm.
Option Explicit On

Imports System.Data

Public Class frmTipoDocumento
    Inherits System.Windows.Forms.Form

#Region " Codice generato da Progettazione Windows Form "

    ''' <summary>
    ''' Handle returned by FullScreen.GetCapture while this form briefly holds mouse capture in the
    ''' constructor.
    ''' </summary>
    Friend hWndTipoDocumento As IntPtr
    ''' <summary>
    ''' Multiplier applied to every grid column width, 1 or 2. For example, the N.Doc. column is 53
    ''' wide, or 106 when the factor is 2.
    ''' </summary>
    Private XdimColonne As Short

#End Region

#Region " Codice aggiunto - Cliente e From "

    Private pCliente As Integer
    Private pCodCliente As String
    Private pRagCliente As String
    ''' <summary>
    ''' Compared with formSospesi in LoadMe and SospesiCliente. When they match, those paths hand
    ''' control back to that form instead of opening a new open-balance dialog.
    ''' </summary>
    Private pFrom As Object
    ''' <summary>
    ''' Set by CloseMe from its VaiA argument, and by LoadMe's failure path when the form was opened
    ''' from formSospesi.
    ''' </summary>
    Private pToForm As Object

    Friend Property Cliente() As Integer
        Get
            Return pCliente
        End Get
        Set(ByVal Value As Integer)
            pCliente = Value
        End Set
    End Property

    Friend Property CodCliente() As String
        Get
            Return pCodCliente
        End Get
        Set(ByVal Value As String)
            pCodCliente = Value
        End Set
    End Property

    Friend Property RagCliente() As String
        Get
            Return pRagCliente
        End Get
        Set(ByVal Value As String)
            pRagCliente = Value
        End Set
    End Property

    Friend Property From() As Object
        Get
            Return pFrom
        End Get
        Set(ByVal Value As Object)
            pFrom = Value
        End Set
    End Property

    Friend Property ToForm() As Object
        Get
            Return pToForm
        End Get
        Set(ByVal Value As Object)
            pToForm = Value
        End Set
    End Property

#End Region

    Friend Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Capture is taken only long enough to read the handle through GetCapture, then released
        ' at once so the mouse is not held.
        Me.Capture = True
        hWndTipoDocumento = FullScreen.GetCapture()
        Me.Capture = False

        dgDocumenti.RowHeadersVisible = False

        lSospeso.BackColor = Color.FromArgb(255, 255, 192)

        'Aggiunta manualmente la gestione del dpi per risoluzioni diverse 
        If (cApp.dpiX(Me) = 2) Then
            XdimColonne = 2
        Else
            XdimColonne = 1
        End If
    End Sub

    Private Sub frmTipoDocumento_KeyDown(ByVal sender As System.Object, ByVal e As _
        System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    Private Sub frmTipoDocumento_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles MyBase.Load
        ' Lets pending window messages run before this instance is published in the global
        ' formTipoDocumento.
        Application.DoEvents()

        formTipoDocumento = Me
    End Sub

#Region " Proprieta' e Variabili Private"

    Private pDS As DataView
    ''' <summary>
    ''' Flags reset at the start of each LoadMe.
    ''' </summary>
    Private pProcessKey As Boolean
    ''' <summary>
    ''' Re-entrancy guard for CloseMe. It stays True while Me.Close runs, so a second close request
    ''' arriving from close events is ignored.
    ''' </summary>
    Private pInChiusura As Boolean
    ''' <summary>
    ''' True while a document editor or dialog runs on top of this form. Escape, Esci and CloseMe do
    ''' nothing then.
    ''' </summary>
    Private pAltraForm As Boolean
    ''' <summary>
    ''' Combo index chosen by LoadMe and reapplied on every activation, because another form may
    ''' have changed the selection in the meantime.
    ''' </summary>
    Private pSelectedIndex As Integer

#End Region


    Private Sub frmTipoDocumento_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated

        ' Out-of-range values fall back to the first item, and an empty combo is left untouched.
        If pSelectedIndex >= 0 And pSelectedIndex <= cTipoDocumento.Items.Count - 1 Then
            cTipoDocumento.SelectedIndex = pSelectedIndex
        ElseIf cTipoDocumento.Items.Count > 0 Then
            cTipoDocumento.SelectedIndex = 0
        End If

        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    ''' <summary>
    ''' Returns False, after a warning, when no document type is enabled for the customer; in that
    ''' case nothing is bound. Otherwise it fills every control from the globals and returns True
    ''' with the grid focused.
    ''' </summary>
    Friend Function LoadMe() As Boolean
        ' Mono's DataGrid takes a current row only once it has its window, inside the form's, and
        ' this runs before the form is shown.
        Dim hForm As IntPtr = Handle
        Dim hGriglia As IntPtr = dgDocumenti.Handle

        Dim DGT As New DataGridTableStyle
        Me.Enabled = False

        If (gTastiera = False) Then
            If (LantaviaTitolo1.TastieraAttiva = True) Then
                LantaviaTitolo1.AttivaTastiera()
            End If
        End If

        pProcessKey = False
        pInChiusura = False
        pAltraForm = False

        lMsg.Visible = False

        cCodice.Text = pCodCliente
        ' Ampersands are doubled so the label shows them literally instead of treating them as
        ' mnemonic prefixes.
        cRagioneSociale1.Text = pRagCliente.Replace("&", "&&").Trim
        If gCliente.CliID > 0 Then
            gCliente.GetDatiGenerali()
            If gCliente.DESTIndirizzo <> "" Then
                ' PadRight followed by Substring always yields exactly 35 characters. A
                ' 40-character address keeps its first 35, and a 10-character one gets 25 trailing
                ' spaces. The destination address wins over the main address, which wins over the
                ' shop name.
                cUlterioreDes.Text = gCliente.DESTIndirizzo.PadRight(35).Substring(0, 35)
            ElseIf gCliente.Indirizzo <> "" Then
                cUlterioreDes.Text = gCliente.Indirizzo.PadRight(35).Substring(0, 35)
            ElseIf gCliente.NomeEsercizio <> "" Then
                cUlterioreDes.Text = gCliente.NomeEsercizio.PadRight(35).Substring(0, 35)
            Else
                cUlterioreDes.Text = ""
            End If
            lTipoPag.Visible = True
            cTipoPag.Visible = True
            ' Same fixed-width trick as above, with 25 characters.
            cTipoPag.Text = gCliente.DesPagamento.PadRight(25).Substring(0, 25)
        Else
            cUlterioreDes.Text = ""
            lTipoPag.Visible = False
            cTipoPag.Visible = False

        End If


        Dim sSQL As String
        Dim FiltroDOC As String
        Dim c As Integer


        ' New and existing customers use separate cache tables, because the set of allowed types
        ' differs between them.
        If Not gCliente.Nuovo Then 'cliente NUOVO
            pTabellaTD = "TipiDocumento"
        Else
            pTabellaTD = "TipiDocumentoCN"
        End If


        ' The query runs only when gDS does not yet hold the table. Later calls reuse the cached
        ' rows, so later changes to the gTipoDocumento flags are not seen while that table exists.
        If IsNothing(gDS.Tables(pTabellaTD)) Then

            'modalita elenco cliente
            FiltroDOC = ""
            ' Entries 0 to 13 are scanned, skipping entry 10. A type qualifies if it is enabled
            ' and, for a new customer, also enabled for new customers; each qualifying type
            ' appends "OR TipoDocumento = 'X' ".
            For c = 0 To 13
                If c <> 10 Then
                    If gTipoDocumento(c).Abilitato = True _
                    And (Not gCliente.Nuovo Or (gCliente.Nuovo And gTipoDocumento(c).AbilitatoNuovoCliente = True)) Then
                        FiltroDOC = FiltroDOC & "OR TipoDocumento = '" & gTipoDocumento(c).Sigla & "' "
                    End If
                End If
            Next
            ' Drops the leading "OR". For sigle A and B, "OR TipoDocumento = 'A' OR TipoDocumento
            ' = 'B' " becomes " TipoDocumento = 'A' OR TipoDocumento = 'B' ", and it is trimmed
            ' when appended.
            If FiltroDOC <> "" Then FiltroDOC = FiltroDOC.Substring(2)
            If FiltroDOC = "" Then
                MessageBox.Show("Nessun tipo documento abilitato per il cliente", "TIPI DOCUMENTO", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                ' When the form was opened from formSospesi, ToForm points back there so the
                ' caller can return to it.
                If Not formSospesi Is Nothing AndAlso pFrom.Equals(formSospesi) Then
                    pToForm = formSospesi
                End If
                Return False
            End If

            sSQL = "SELECT * FROM TipiDocumento WHERE VisibileInElenco <> 0 "
            If FiltroDOC.Trim <> "" Then
                sSQL = sSQL & "AND (" & FiltroDOC.Trim & ") "
            End If
            ' Default types sort first, then by description. Row 0 is therefore a default type
            ' whenever one exists, and this order also decides which rows MI1 to MI5 show.
            sSQL = sSQL & "ORDER BY " & "TipoDefault DESC, Descrizione ASC"

            LoadData.LoadDSTable(gDS, sSQL, pTabellaTD)
        End If

        cTipoDocumento.DataSource = gDS.Tables(pTabellaTD)
        cTipoDocumento.DisplayMember = "Descrizione"
        cTipoDocumento.ValueMember = "TipoDocumento"
        ' When the table is empty, pSelectedIndex keeps its previous value, and the range check
        ' below then skips the assignment.
        If (cTipoDocumento.Items.Count > 0) Then pSelectedIndex = 0

        ' A customer with an assigned type preselects the matching row, and
        ' SceltaDocumentoAbilitata decides whether the combo can change it. Otherwise the first
        ' TipoDefault row is chosen and the combo stays free. With no match, index 0 remains.
        If gCliente.CliID > 0 And gCliente.TipoDocumento <> "" Then
            Dim i As Integer
            For i = 0 To gDS.Tables(pTabellaTD).Rows.Count - 1
                If (Convert.ToString(gDS.Tables(pTabellaTD).Rows(i).Item("TipoDocumento")) = gCliente.TipoDocumento) Then
                    pSelectedIndex = i
                    Exit For
                End If
            Next
            cTipoDocumento.Enabled = SceltaDocumentoAbilitata()
        Else
            Dim i As Integer
            For i = 0 To gDS.Tables(pTabellaTD).Rows.Count - 1
                If (Convert.ToBoolean(gDS.Tables(pTabellaTD).Rows(i).Item("TipoDefault")) = True) Then
                    pSelectedIndex = i
                    Exit For
                End If
            Next
            cTipoDocumento.Enabled = True
        End If

        If (pSelectedIndex >= 0 And pSelectedIndex <= cTipoDocumento.Items.Count - 1) Then cTipoDocumento.SelectedIndex = pSelectedIndex

        Dim Descrizione As String
        Dim Abilitato As Boolean


        ' Only the first five rows get a menu entry; rows from the sixth on are reachable only
        ' through the combo.
        MI1.Text = "" : MI1.Enabled = False
        MI2.Text = "" : MI2.Enabled = False
        MI3.Text = "" : MI3.Enabled = False
        MI4.Text = "" : MI4.Enabled = False
        MI5.Text = "" : MI5.Enabled = False

        For c = 0 To gDS.Tables(pTabellaTD).Rows.Count - 1

            Descrizione = ChkNull(gDS.Tables(pTabellaTD).Rows(c).Item("Descrizione"), "")
            Descrizione = Convert.ToString(Descrizione).Trim


            Abilitato = True
            ' With an assigned customer type, only that row's entry is enabled. Rows whose code
            ' matches gTipoDocumento entries 4, 5, 6 or 7 are re-enabled regardless.
            If gCliente.CliID > 0 And gCliente.TipoDocumento <> "" Then
                If Convert.ToString(gDS.Tables(pTabellaTD).Rows(c).Item("TipoDocumento")) <> gCliente.TipoDocumento Then Abilitato = False
            End If
            If Convert.ToString(gDS.Tables(pTabellaTD).Rows(c).Item("TipoDocumento")) = gTipoDocumento(5).Sigla Or _
               Convert.ToString(gDS.Tables(pTabellaTD).Rows(c).Item("TipoDocumento")) = gTipoDocumento(6).Sigla Or _
               Convert.ToString(gDS.Tables(pTabellaTD).Rows(c).Item("TipoDocumento")) = gTipoDocumento(7).Sigla Or _
               Convert.ToString(gDS.Tables(pTabellaTD).Rows(c).Item("TipoDocumento")) = gTipoDocumento(4).Sigla Then Abilitato = True


            ' Row c maps to menu item MI(c+1). Each MI click handler sets the combo to index c,
            ' which picks the same type because the combo is bound to the same table in the same
            ' order.
            Select Case c
                Case 0
                    MI1.Text = Descrizione : MI1.Enabled = Abilitato
                Case 1
                    MI2.Text = Descrizione : MI2.Enabled = Abilitato
                Case 2
                    MI3.Text = Descrizione : MI3.Enabled = Abilitato
                Case 3
                    MI4.Text = Descrizione : MI4.Enabled = Abilitato
                Case 4
                    MI5.Text = Descrizione : MI5.Enabled = Abilitato
            End Select

        Next

        If gTipoGestione = "P" Then
            MI9.Text = "Totali" : MI9.Enabled = True
        Else
            MI9.Text = "" : MI9.Enabled = False
        End If


        LantaviaPulsantiera1.CartellaApplicazione = gAppPath
        LantaviaPulsantiera1.CorrezioneDPI = cApp.dpiX(Me)
        ' Five buttons by default. Management mode "P" adds a sixth, labelled Totali below and
        ' handled by EseguiPulsante06.
        LantaviaPulsantiera1.PulsantiAbilitati = 5

        If gTipoGestione = "P" Then
            MI9.Text = "Totali" : MI9.Enabled = True
            LantaviaPulsantiera1.PulsantiAbilitati += 1
        End If

        LantaviaPulsantiera1.TestoPulsante01 = "Esci"
        LantaviaPulsantiera1.TestoPulsante02 = "Sospesi"
        LantaviaPulsantiera1.TestoPulsante03 = "Mod.D."
        LantaviaPulsantiera1.btnTre.Enabled = gAbilitaTastoModificaDocumento
        LantaviaPulsantiera1.TestoPulsante04 = "Ann.D."
        LantaviaPulsantiera1.TestoPulsante05 = "Stampa"

        If gTipoGestione = "P" Then LantaviaPulsantiera1.TestoPulsante06 = "Totali"

        ' A fresh view is made on every LoadMe and left unsorted here; Documento later replaces it
        ' with a view sorted by DocumentoTesta.
        pDS = New DataView(gDS.Tables("DocumentiTeste"))

        dgDocumenti.DataSource = pDS

        ' Column styles are added only on the first load. Their order matters, because
        ' UpdateColumnWidth addresses the Totale column as index 3.
        If dgDocumenti.TableStyles.Count() = 0 Then

            DGT.MappingName = "DocumentiTeste"
            Dim gtc As DataGridTextBoxColumn
            gtc = New DataGridTextBoxColumn
            With gtc
                .MappingName = "NumeroDocumento"
                .HeaderText = "N.Doc."
                .Width = 53 * XdimColonne
                .NullText = ""
            End With
            DGT.GridColumnStyles.Add(gtc)

            gtc = New DataGridTextBoxColumn
            With gtc
                .MappingName = "DataDocumento"
                .HeaderText = "Data Doc."
                .Width = 87 * XdimColonne
                .NullText = ""
            End With
            DGT.GridColumnStyles.Add(gtc)

            gtc = New DataGridTextBoxColumn
            With gtc
                .MappingName = "TipoDocumento"
                .HeaderText = "T."
                .Width = 17 * XdimColonne
                .NullText = ""
            End With
            DGT.GridColumnStyles.Add(gtc)
            gtc = New DataGridTextBoxColumn
            With gtc
                .MappingName = "ImportoS"
                .HeaderText = "Totale"
                .Width = 77 * XdimColonne
                .NullText = ""
            End With
            DGT.GridColumnStyles.Add(gtc)
            dgDocumenti.TableStyles.Add(DGT)
        End If

        UpdateColumnWidth()

        If pDS.Count <> 0 Then
            dgDocumenti.CurrentRowIndex = 0
            dgDocumenti.Select(0)
        End If

        ' CtrlSOSPESI refreshes MI6 and the balance label. The second count, restricted to
        ' TipoScaduto '2', disables every new-document menu entry when it is non-zero, and
        ' cmdNew_Click repeats the same check before creating a document.
        CtrlSOSPESI()
        sSQL = "SELECT COUNT(*) AS Num FROM Sospesi WHERE Cliente = " & pCliente & " AND Annullato = 0 AND TipoScaduto = '2'"
        Dim NumSOSP As Integer
        NumSOSP = ChkNull(EseguiSQL(sSQL, True), 0)
        If (NumSOSP > 0) Then
            MI1.Enabled = False
            MI2.Enabled = False
            MI3.Enabled = False
            MI4.Enabled = False
            MI5.Enabled = False
        End If


        Me.Enabled = True

        dgDocumenti.Focus()

        Return True
    End Function

    ''' <summary>
    ''' Recomputed after every change in row count. More than 8 rows narrows the Totale column from
    ''' 77 to 62 units; with factor 2 that is 154 down to 124.
    ''' </summary>
    Private Sub UpdateColumnWidth()

        If pDS.Count > 8 Then
            dgDocumenti.TableStyles(0).GridColumnStyles(3).Width = 62 * XdimColonne
        Else
            dgDocumenti.TableStyles(0).GridColumnStyles(3).Width = 77 * XdimColonne
        End If

    End Sub

    ''' <summary>
    ''' Counts the customer's non-cancelled records and enables MI6 only when there are any. The sum
    ''' is queried only in that case, so with no records the label shows "€ 0.00". With the format
    ''' used, 1234.5 prints as 1,234.50, with separators following the current culture.
    ''' </summary>
    Private Sub CtrlSOSPESI()

        Dim NumSOSP As Integer
        Dim ImportoTot As Double = 0
        Dim sSQL As String

        sSQL = "SELECT COUNT(*) AS Num FROM Sospesi WHERE Cliente = " & pCliente & " AND Annullato = 0"
        NumSOSP = ChkNull(EseguiSQL(sSQL, True), 0)
        If NumSOSP = 0 Then
            MI6.Enabled = False
        Else
            MI6.Enabled = True
            sSQL = "SELECT SUM(Importo) as ImportoTot FROM Sospesi WHERE Cliente = " & pCliente & " AND Annullato = 0"
            ImportoTot = ChkNull(EseguiSQL(sSQL, True), 0)
        End If
        lSospeso.Text = "€ " & ImportoTot.ToString("##,##0.00")


    End Sub


    ''' <summary>
    ''' Runs only when no close is in progress and no other form is open on top. The receipt print
    ''' routine runs first with False. Disposal touches only this form's DataView, not the gDS table
    ''' behind it. VaiA is stored in ToForm before Close is called, so it is already set while the
    ''' form closes.
    ''' </summary>
    Private Sub CloseMe(Optional ByVal pDSDispose As Boolean = False, Optional ByVal VaiA As Object = Nothing)

        If Not pInChiusura And Not pAltraForm Then
            pInChiusura = True

            GestioneStampaINCASSI(pCliente, cRagioneSociale1.Text, False)

            If pDSDispose AndAlso Not pDS Is Nothing Then pDS.Dispose()
            If (LantaviaTitolo1.TastieraAttiva = True) Then
                LantaviaTitolo1.AttivaTastiera()
            End If

            pToForm = VaiA

            Me.Close()

            pInChiusura = False
        End If

    End Sub

    ''' <summary>
    ''' Name of the cached document-type table chosen by LoadMe, either TipiDocumento or
    ''' TipiDocumentoCN.
    ''' </summary>
    Private pTabellaTD As String

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click
        Try

            ' Disabled for the whole handler. The Finally block re-enables it even after the Exit
            ' Sub below or an exception.
            cmdNew.Enabled = False

            Dim cTD As New clDocumento(Convert.ToString(cTipoDocumento.SelectedValue))

            ' With record type "2", a new customer whose listino index is 0 cannot receive a
            ' document type that prints prices.
            If gTipoRecord = "2" And gCliente.Nuovo And gCliente.IdxListinoUFF = 0 _
            And cTD.pStampaPrezzi Then
                MessageBox.Show("ATTENZIONE!" & vbCrLf & "Per il NUOVO Cliente non è stato specificato il listino." & vbCrLf & "Impossibile emettere " & cTD.pDescrizione, "CLIENTE NUOVO", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            Dim sSQL As String
            Dim NumSOSP As Integer
            sSQL = "SELECT COUNT(*) AS Num FROM Sospesi WHERE Cliente = " & pCliente & " AND Annullato = 0 AND TipoScaduto = '2'"
            NumSOSP = ChkNull(EseguiSQL(sSQL, True), 0)
            ' The block applies only when open records with TipoScaduto '2' exist and the type's
            ' pSegnoScarico is zero or positive. A type with sign -1 still opens even with such
            ' records pending.
            If NumSOSP = 0 Or cTD.pSegnoScarico < 0 Then
                Documento(Convert.ToString(cTipoDocumento.SelectedValue))
            Else
                MsgBox("Per il cliente in esame ci sono dei sospesi di tipo '2'. " & "Prima di effettuare altri documenti occorre incassare i sospesi!", MsgBoxStyle.OkOnly Or MsgBoxStyle.ApplicationModal Or MsgBoxStyle.Exclamation, "Attenzione")
            End If
            ' The global flag is cleared here, so the close happens once for each time the flag is
            ' set.
            If gCancSospesi = True Then
                gCancSospesi = False
                ' Non torno ad inconto all'uscita dal tipo documento
                CloseMe(False, Nothing)
            End If

        Catch ex As Exception
            MsgBox("Errore:" & ex.Message, MsgBoxStyle.ApplicationModal Or MsgBoxStyle.OkOnly)
        Finally
            cmdNew.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Runs the document editor for a new document while this form stays open. The grid is detached
    ''' for the duration, and every child control is hidden behind lMsg.
    ''' </summary>
    Private Sub Documento(ByVal Tipo As String)

        Dim vCurrentRowIndex As Integer = (dgDocumenti.CurrentRowIndex)

        pAltraForm = True
        Application.DoEvents()

        Dim vds As DataView = CType(dgDocumenti.DataSource, DataView)
        dgDocumenti.DataSource = Nothing

        Try
            FormAbilitata(False)
            ' True with number -1 requests a new document; ModificaDocumento passes False with the
            ' existing numbers instead.
            InsMod_Documento(True, Tipo, -1, 0, pCliente, cRagioneSociale1.Text, True, 0, 0, "+")

        Catch ex As Exception
            MessageBox.Show("Nuovo Documento. Errore: " & ex.Message, "TIPO DOCUMENTO")

        Finally
            FormAbilitata(True)

        End Try
        dgDocumenti.DataSource = vds
        pAltraForm = False
        Application.DoEvents()
        ' The view, not the grid: Mono's DataGrid counts its new-row line among the visible rows.
        If vds.Count > 0 Then
            ' The rebuilt view replaces pDS, so later row lookups by grid index use the sorted
            ' order.
            Dim dv_DocTest2 As DataView = New DataView(gDS.Tables("DocumentiTeste"))
            ' devo aggiornare lo sort perchè cambia la posizione del documento !!!
            dv_DocTest2.Sort = "DocumentoTesta ASC"
            vds = dv_DocTest2
            pDS = vds
            dgDocumenti.DataSource = vds
            ' DataGrid.Select adds to the selection, so the previously highlighted row is cleared
            ' first.
            If vCurrentRowIndex > -1 Then dgDocumenti.UnSelect(vCurrentRowIndex)
            ' The last row in DocumentoTesta order is treated as the document just created.
            Dim NewRowIndex As Integer = vds.Count - 1
            dgDocumenti.CurrentRowIndex = NewRowIndex
            dgDocumenti.Select(NewRowIndex)
        End If

        UpdateColumnWidth()
        If gTastiera = False Then
            If LantaviaTitolo1.TastieraAttiva = True Then LantaviaTitolo1.AttivaTastiera()
        End If
        dgDocumenti.Focus()
    End Sub

    ''' <summary>
    ''' Shows or hides every direct child control; nested controls follow their parent. lMsg is set
    ''' after the loop because the loop also changes it, so it always ends opposite to the rest.
    ''' </summary>
    Private Sub FormAbilitata(ByVal Abilitata As Boolean)

        Dim c As Control

        If Abilitata = True Then
            For Each c In Me.Controls
                c.Visible = True
            Next
            lMsg.Visible = False
        Else
            For Each c In Me.Controls
                c.Visible = False
            Next
            lMsg.Visible = True
        End If

    End Sub

    Private Sub dgDocumenti_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dgDocumenti.KeyPress, _
                                                                                                                        cTipoDocumento.KeyPress, _
                                                                                                                        cmdNew.KeyPress
        TastoPremuto(e)
    End Sub

    ''' <summary>
    ''' KeyChar is mapped to Keys through its character code. Character 27 equals Keys.Escape and
    ''' character 13 equals Keys.Enter.
    ''' </summary>
    Private Sub TastoPremuto(ByRef e As System.Windows.Forms.KeyPressEventArgs)

        Dim KCode As Keys = Asc(e.KeyChar)

        Dim p As Point

        Select Case KCode

            Case Keys.Escape
                e.Handled = True
                If pAltraForm = False Then
                    ' Escape closes the form only while the button panel is enabled; the actions
                    ' disable that panel while they run.
                    If LantaviaPulsantiera1.pnPulsanti.Enabled = True Then CloseMe(True)
                End If

            Case Keys.Enter

                ' When the keyboard picture is hidden, Enter opens the context menu at the grid's
                ' top-left corner. Otherwise it calls AttivaTastiera.
                If LantaviaTitolo1.pbTastiera.Visible = False Then
                    e.Handled = True
                    p.X = 0 : p.Y = 0
                    CM.Show(dgDocumenti, p)
                Else
                    e.Handled = True
                    LantaviaTitolo1.AttivaTastiera()
                End If

        End Select

    End Sub

    ''' <summary>
    ''' MI1 to MI5 reuse cmdNew_Click, so they get its listino and TipoScaduto '2' checks.
    ''' </summary>
    Private Sub MI1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI1.Click
        Dim e1 As New System.EventArgs
        cTipoDocumento.SelectedIndex = 0
        cmdNew_Click(Me, e1)
    End Sub

    Private Sub MI2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI2.Click
        Dim e1 As New System.EventArgs
        cTipoDocumento.SelectedIndex = 1
        cmdNew_Click(Me, e1)
    End Sub

    Private Sub MI3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI3.Click
        Dim e1 As New System.EventArgs
        cTipoDocumento.SelectedIndex = 2
        cmdNew_Click(Me, e1)
    End Sub

    Private Sub MI4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI4.Click
        Dim e1 As New System.EventArgs
        cTipoDocumento.SelectedIndex = 3
        cmdNew_Click(Me, e1)
    End Sub

    Private Sub MI5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI5.Click
        Dim e1 As New System.EventArgs
        cTipoDocumento.SelectedIndex = 4
        cmdNew_Click(Me, e1)
    End Sub

    Private Sub MI6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI6.Click
        SospesiCliente()
    End Sub
    Private Sub MI7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI7.Click
        ModificaDocumento()
    End Sub
    Private Sub MI8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI8.Click
        EliminaDocumento()
    End Sub
    Private Sub MI9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI9.Click
        VisuaTotali()
    End Sub

    Private Sub MI10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI10.Click
        RistampaDoc()
    End Sub

    Private Sub MI11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI11.Click
        Esci()
    End Sub
    Private Sub LantaviaPulsantiera1_EseguiPulsante01(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante01
        Esci()
    End Sub
    Private Sub LantaviaPulsantiera1_EseguiPulsante02(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante02
        SospesiCliente()
    End Sub
    Private Sub LantaviaPulsantiera1_EseguiPulsante03(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante03
        ModificaDocumento()
    End Sub
    Private Sub LantaviaPulsantiera1_EseguiPulsante04(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante04
        EliminaDocumento()
    End Sub
    Private Sub LantaviaPulsantiera1_EseguiPulsante05(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante05
        RistampaDoc()
    End Sub
    Private Sub LantaviaPulsantiera1_EseguiPulsante06(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante06
        VisuaTotali()
    End Sub

    Private Sub Esci()
        If pAltraForm = False Then CloseMe(True)
    End Sub

    ''' <summary>
    ''' When this form was opened from formSospesi, it closes with that form as the target instead
    ''' of stacking another dialog. Otherwise it shows the dialog modally and recomputes the balance
    ''' afterwards.
    ''' </summary>
    Private Sub SospesiCliente()
        LantaviaPulsantiera1.Disabilita()
        If Not formSospesi Is Nothing AndAlso pFrom.Equals(formSospesi) Then
            CloseMe(True, formSospesi)
        Else
            pAltraForm = True
            formSospesi_ShowDialog(pCliente, False)
            pAltraForm = False
            CtrlSOSPESI()
        End If
        LantaviaPulsantiera1.Abilita()
    End Sub

    ''' <summary>
    ''' Edits the document under the grid's current row, provided the view has rows. Afterwards it
    ''' restores a sensible row selection and the button bar.
    ''' </summary>
    Private Sub ModificaDocumento()

        LantaviaPulsantiera1.Disabilita()

        If pDS.Count > 0 Then

            Dim vRowIndex As Integer = (dgDocumenti.CurrentRowIndex)
            Dim vNumDoc As Integer

            Dim AggiornaDOCS As Boolean = False

            Dim vTDoc As String = Trim(Convert.ToString(pDS(vRowIndex).Item("TipoDocumento")))
            vNumDoc = Convert.ToInt32(pDS(vRowIndex).Item("DocumentoTesta"))
            Dim vNumFattura As Integer = Convert.ToInt32(pDS(vRowIndex).Item("NumeroDocumento"))

            ' b_abilita che decide se accedere o meno al docs
            Dim B_ABILITA As Boolean
            Dim cTD As New clDocumento(vTDoc)


            B_ABILITA = (Not ChkNull(pDS(vRowIndex).Item("InHost"), False))
            If (B_ABILITA) Then
                If gTipoGestione <> "P" Then B_ABILITA = (Not ChkNull(pDS(vRowIndex).Item("Stampato"), False))
            End If

            B_ABILITA = (gModificaDocumentoStampato And (Not ChkNull(pDS(vRowIndex).Item("InHost"), False)))

            ' Documents whose type manages payments and whose Incassato flag is set are refused
            ' even when the flags above allow editing.
            If B_ABILITA And Not (cTD.pGestionePagamenti And Convert.ToBoolean(pDS(vRowIndex).Item("Incassato"))) Then

                pAltraForm = True
                Application.DoEvents()

                Try
                    FormAbilitata(False)
                    AggiornaDOCS = InsMod_Documento(False, vTDoc, vNumDoc, vNumFattura, pCliente, cRagioneSociale1.Text, True, 0, 0, "+")

                Catch ex As Exception
                    MessageBox.Show("Modifica Documento. Errore: " & ex.Message)

                Finally
                    FormAbilitata(True)

                End Try
                pAltraForm = False
                Application.DoEvents()

            Else
                MsgBox("Impossibile accedere ad un documento già incassato, stampato o trasmesso!" _
                    , MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation Or MsgBoxStyle.ApplicationModal, "Attenzione")
            End If

            ' After a successful edit the last row is selected; otherwise the previous row is
            ' reselected if it still exists.
            If Not AggiornaDOCS Then
                If pDS.Count > vRowIndex Then
                    dgDocumenti.CurrentRowIndex = vRowIndex
                    dgDocumenti.Select(vRowIndex)
                End If
            Else
                If pDS.Count > 0 Then
                    dgDocumenti.CurrentRowIndex = pDS.Count - 1
                    dgDocumenti.Select(dgDocumenti.CurrentRowIndex)
                End If
            End If

            dgDocumenti.Refresh()

        End If

        If (gTastiera = False) Then
            If (LantaviaTitolo1.TastieraAttiva = True) Then
                LantaviaTitolo1.AttivaTastiera()
            End If
        End If

        LantaviaPulsantiera1.Abilita()

    End Sub

    ''' <summary>
    ''' Deletes the current document through EliminazioneDocumento, then removes its row from the
    ''' view. Outside mode "P", the form then closes.
    ''' </summary>
    Private Sub EliminaDocumento()
        Dim vRowIndex As Integer = (dgDocumenti.CurrentRowIndex)
        Dim risp As Boolean
        LantaviaPulsantiera1.Disabilita()

        ' The row count checked here is the table's, not the view's; the view count is checked
        ' separately before the delete.
        If vRowIndex >= 0 And gDS.Tables("DocumentiTeste").Rows.Count > 0 Then
            risp = EliminazioneDocumento(Convert.ToString(pDS(vRowIndex).Item("TipoDocumento")), Convert.ToInt32(pDS(vRowIndex).Item("NumeroDocumento")), Convert.ToInt32(pDS(vRowIndex).Item("DocumentoTesta")), pCliente, ChkNull(pDS(vRowIndex).Item("InHost"), False), True)
            If risp = True Then

                If pDS.Count > 0 Then
                    ' The grid is detached while the row is marked deleted, then reattached. The
                    ' deleted row then drops out of the view and the grid is redrawn from the new
                    ' count.
                    dgDocumenti.DataSource = Nothing
                    pDS(vRowIndex).Delete()
                    dgDocumenti.DataSource = pDS
                    dgDocumenti.Refresh()
                End If


                UpdateColumnWidth()

                If pDS.Count > 0 Then
                    dgDocumenti.CurrentRowIndex = 0
                    dgDocumenti.Select(0)
                End If

                ' Outside mode "P", a successful delete closes the form. The button bar is
                ' re-enabled before the early exit, because the normal path that does it at the
                ' end is skipped.
                If gTipoGestione <> "P" Then
                    If pAltraForm = False Then
                        CloseMe(True)
                        LantaviaPulsantiera1.Abilita()
                        Exit Sub
                    End If
                Else
                    If (gTastiera = False) Then
                        If (LantaviaTitolo1.TastieraAttiva = True) Then
                            LantaviaTitolo1.AttivaTastiera()
                        End If
                    End If
                End If

            End If

        End If

        dgDocumenti.Focus()

        LantaviaPulsantiera1.Abilita()

    End Sub

    ''' <summary>
    ''' Opens the totals dialog only when the grid has documents, with pAltraForm set for its
    ''' duration.
    ''' </summary>
    Private Sub VisuaTotali()

        LantaviaPulsantiera1.Disabilita()

        If pDS.Count > 0 Then
            pAltraForm = True
            formTotali_ShowDialog(pCliente, 0, 0)
            pAltraForm = False

            If (gTastiera = False) Then
                If (LantaviaTitolo1.TastieraAttiva = True) Then
                    LantaviaTitolo1.AttivaTastiera()
                End If
            End If

        End If

        LantaviaPulsantiera1.Abilita()

    End Sub

    ''' <summary>
    ''' With a valid current row, reprints that document and marks the row Stampato in the in-memory
    ''' table. With no valid row, for example an empty grid, it runs the receipt print with True and
    ''' no name; CloseMe runs the same routine with False.
    ''' </summary>
    Private Sub RistampaDoc()

        LantaviaPulsantiera1.Disabilita()

        If dgDocumenti.CurrentRowIndex >= 0 AndAlso dgDocumenti.CurrentRowIndex < pDS.Count Then
            Dim NumDoc As Long = pDS.Item(dgDocumenti.CurrentRowIndex).Item("DocumentoTesta")
            Dim TipoDoc As String = Trim(Convert.ToString(pDS.Item(dgDocumenti.CurrentRowIndex).Item("TipoDocumento")))

            formSTAMPA_ShowDialog(TipoDoc, NumDoc, 0)
            pDS.Item(dgDocumenti.CurrentRowIndex).Item("Stampato") = True
        Else
            GestioneStampaINCASSI(pCliente, "", True)
        End If

        LantaviaPulsantiera1.Abilita()

    End Sub

End Class
