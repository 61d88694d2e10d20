''' <summary>
''' Lets the user browse the non-cancelled merchandise-movement documents, pick a movement reason
''' (causale) and, when that reason's RichiediAgente flag is set, pick a counterpart agent. The
''' choice is read back through CausaleID, CausaleDes, Segno and AgenteID. LoadMe fills three tables
''' in the shared gDS, binds them to the three grids, styles the grids and opens the document list,
''' or the reason list when there are no documents. ViewAttuale holds the current view. Refresh_View
''' changes it and reconfigures the button bar, menu items, title and panels. SelezionaRiga, the key
''' and button handlers, Gestione_ESC and Gestione_CONFERMA all branch on it. Confirming a reason
''' either moves on to the agent view or closes the form, while ESC from the agent view steps back
''' to the reasons.
''' </summary>
Public Class frmMovMerce
    Inherits System.Windows.Forms.Form

#Region " Variabili "
    Dim hWndMovMerce As IntPtr                        ' Handle della form
    Private pCausaleID As Integer               ' id della causale
    Private pCausaleDes As String               ' Descrizione della causale
    Private pSegno As String                    ' Segno del movimento
    Private pAgenteID As Integer                ' id dell'agente di scambio
    ''' <summary>
    ''' Scale factor applied to every grid column width: 2 when cApp(Me) returns 2, otherwise 1, so
    ''' the 45-pixel "Doc." column becomes 90.
    ''' </summary>
    Dim XdimColonne As Int16
    ''' <summary>
    ''' True only while LoadMe binds the grids, so the CurrentCellChanged events raised by binding
    ''' do not reach SelezionaRiga before ViewAttuale is set.
    ''' </summary>
    Dim pInLoad As Boolean              ' flag al caricamento della form
    Dim pProcessKey As Boolean          ' flag abilita/disabilita gestione tasti
    ''' <summary>
    ''' Current view; decides which table SelezionaRiga reads, which grid gets focus and what button
    ''' 2 and MI1 do.
    ''' </summary>
    Dim ViewAttuale As TipoView
#End Region

#Region " Proprietà "

    ' proprieta di tipo funzionale

    Public Property CausaleID() As Integer
        Get
            Return pCausaleID
        End Get
        Set(ByVal Value As Integer)
            pCausaleID = Value
        End Set
    End Property

    ''' <summary>
    ''' Text of the chosen reason; empty after LoadMe or after ESC closes the form.
    ''' </summary>
    Public Property CausaleDes() As String
        Get
            Return pCausaleDes
        End Get
        Set(ByVal Value As String)
            pCausaleDes = Value
        End Set
    End Property

    ''' <summary>
    ''' Copied from the chosen reason row's Segno column; empty string when that column is null.
    ''' </summary>
    Public Property Segno() As String
        Get
            Return pSegno
        End Get
        Set(ByVal Value As String)
            pSegno = Value
        End Set
    End Property

    ''' <summary>
    ''' Left at 0 when the chosen reason does not require an agent.
    ''' </summary>
    Public Property AgenteID() As Integer
        Get
            Return pAgenteID
        End Get
        Set(ByVal Value As Integer)
            pAgenteID = Value
        End Set
    End Property

#End Region

    ' Costruttore
    Sub New()
        MyBase.New()
        '
        InitializeComponent()


        dgDocMM.RowHeadersVisible = False
        dgCMM.RowHeadersVisible = False
        dgAgenti.RowHeadersVisible = False

        ' A result of 2 doubles all column widths set in SettaGrid; any other value keeps them as
        ' written.
        If cApp(Me) = 2 Then
            XdimColonne = 2
        Else
            XdimColonne = 1
        End If

    End Sub

    Private Sub frmMovMerce_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Runs each time the form becomes active; the same call is repeated on every KeyDown.
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    Private Sub frmMovMerce_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cApp.PosizionaControlliCE(Me, "dgCMM", False)
        Application.DoEvents()
        ' Publishes this instance through the global formMovMerce.
        formMovMerce = Me
    End Sub

    Friend Sub LoadMe()
        ' Mono's DataGrid takes a current row only once it has its window, inside the form's, and
        ' this runs before the form is shown.
        Dim hForm As IntPtr = Handle
        Dim hGriglie() As IntPtr = {dgDocMM.Handle, dgCMM.Handle, dgAgenti.Handle}
        ' The form stays disabled until every table is bound and a row is selected, and is
        ' re-enabled as the last step.
        Me.Enabled = False
        pProcessKey = False
        ' Must be set before the DataSource assignments below, which raise CurrentCellChanged.
        pInLoad = True

        If gDS IsNot Nothing Then
            If gDS.Tables.Contains("DocMM") Then
                ' DocMM is dropped on every call so the list is rebuilt from the database;
                ' CausaliMM and Agenti are loaded only once and reused on later calls.
                gDS.Tables.Remove("DocMM")
            End If
        End If

        If IsNothing(gDS.Tables("DocMM")) Then
            ' The left outer joins keep every document head even when it has no extra row, reason
            ' or agent; those columns then come back null and the grid shows them as "". Only
            ' non-cancelled documents of type gTipoDocumento(12).Sigla are read, in DocumentoTesta
            ' order.
            LoadDSTable(gDS, "SELECT DT.*, DTA.CausaleMM, DTA.AgenteScambio, CMM.Descrizione CausaleMMDes, CMM.Segno, A.RagioneSociale AgenteDes FROM DocumentiTeste DT LEFT OUTER JOIN DocumentiTesteAltro DTA ON DTA.DocumentoTesta = DT.DocumentoTesta LEFT OUTER JOIN CausaliMM CMM ON CMM.CausaleMM = DTA.CausaleMM LEFT OUTER JOIN Agenti A ON A.Agente = DTA.AgenteScambio WHERE DT.TipoDocumento = '" & gTipoDocumento(12).Sigla & "' AND DT.Annullato = 0 ORDER BY DT.DocumentoTesta", "DocMM")
        End If

        If IsNothing(gDS.Tables("CausaliMM")) Then
            LoadDSTable(gDS, "SELECT * FROM CausaliMM ORDER BY Descrizione", "CausaliMM")
        End If

        If IsNothing(gDS.Tables("Agenti")) Then
            ' Excludes the agent held in gAgente, so it can never be picked as the counterpart.
            LoadDSTable(gDS, "SELECT Agente, Codice, RagioneSociale FROM Agenti WHERE Agente <> " & gAgente & " ORDER BY RagioneSociale", "Agenti")
        End If

        ' Binding the DefaultView keeps the grid row indices equal to the DefaultView.Item indices
        ' used by SelezionaRiga, Gestione_Stampa and Gestione_CONFERMA.
        dgDocMM.DataSource = gDS.Tables("DocMM").DefaultView
        dgCMM.DataSource = gDS.Tables("CausaliMM").DefaultView
        dgAgenti.DataSource = gDS.Tables("Agenti").DefaultView

        ' Runs after binding because SettaGrid reads the row counts of the bound views.
        SettaGrid()

        ' Cleared before Refresh_View and SelezionaRiga so later cell changes are handled
        ' normally.
        pInLoad = False
        ' Clears every output property; a caller that reads them after ESC sees 0 and "".
        pCausaleID = 0
        pCausaleDes = ""
        pSegno = ""
        pAgenteID = 0
        lDesCausaleMM.Text = ""
        ' With at least one document the list opens first; with none the user goes straight to
        ' choosing a reason.
        If gDS.Tables("DocMM").DefaultView.Count > 0 Then
            Refresh_View(TipoView.ElencoMovimenti)
        Else
            Refresh_View(TipoView.Causali)
        End If
        ' Selects the first row of whichever view was just opened.
        SelezionaRiga(0)

        Application.DoEvents()
        Me.Enabled = True
    End Sub


    ''' <summary>
    ''' Each grid gets a table style only while it has none, so repeated LoadMe calls add no
    ''' duplicate columns and keep the widths fixed on the first call.
    ''' </summary>
    Private Sub SettaGrid()
        Dim dgStyleMMT As New DataGridTableStyle
        Dim dgStyleC As New DataGridTableStyle
        Dim dgStyleA As New DataGridTableStyle
        Dim dgst As DataGridTextBoxColumn = New DataGridTextBoxColumn

        If dgDocMM.TableStyles.Count = 0 Then
            ' MappingName must equal the DataTable name bound to the grid, or the style is not
            ' applied.
            dgStyleMMT.MappingName = "DocMM"
            dgst = New DataGridTextBoxColumn
            dgst.MappingName = "NumeratoreDocumento"
            dgst.HeaderText = ""
            ' Widths sum to 20+45+60+140 = 265 pixels at scale 1 and 530 at scale 2.
            dgst.Width = 20 * XdimColonne
            dgst.NullText = ""
            dgStyleMMT.GridColumnStyles.Add(dgst)
            dgst = New DataGridTextBoxColumn
            dgst.MappingName = "NumeroDocumento"
            dgst.HeaderText = "Doc."
            dgst.Width = 45 * XdimColonne
            dgst.NullText = ""
            dgStyleMMT.GridColumnStyles.Add(dgst)
            dgst = New DataGridTextBoxColumn
            dgst.MappingName = "DataDocumento"
            dgst.HeaderText = "Data"
            dgst.Width = 60 * XdimColonne
            dgst.NullText = ""
            dgStyleMMT.GridColumnStyles.Add(dgst)
            dgst = New DataGridTextBoxColumn
            dgst.MappingName = "CausaleMMDes"
            dgst.HeaderText = "Causale"
            ' With more than 11 documents the reason column loses 16 pixels per scale unit: 140
            ' becomes 124 at scale 1, and 280 becomes 248 at scale 2.
            If gDS.Tables("DocMM").DefaultView.Count > 11 Then
                dgst.Width = (140 * XdimColonne) - (16 * XdimColonne)
            Else
                dgst.Width = 140 * XdimColonne
            End If
            dgst.NullText = ""
            dgStyleMMT.GridColumnStyles.Add(dgst)
            dgDocMM.TableStyles.Add(dgStyleMMT)
        End If

        If dgCMM.TableStyles.Count = 0 Then
            dgStyleC.MappingName = "CausaliMM"
            dgst = New DataGridTextBoxColumn
            dgst.MappingName = "Descrizione"
            dgst.HeaderText = "CAUSALI MOVIMENTI MERCE"
            If gDS.Tables("CausaliMM").DefaultView.Count > 11 Then
                ' The single column fills the grid width, less 16 pixels per scale unit above 11
                ' rows: a 240-pixel grid gives 224 at scale 1.
                dgst.Width = dgCMM.Width - (16 * XdimColonne)
            Else
                dgst.Width = dgCMM.Width
            End If
            dgst.NullText = ""
            dgStyleC.GridColumnStyles.Add(dgst)
            dgCMM.TableStyles.Add(dgStyleC)
        End If


        If dgAgenti.TableStyles.Count = 0 Then
            dgStyleA.MappingName = "Agenti"
            dgst = New DataGridTextBoxColumn
            dgst.MappingName = "RagioneSociale"
            dgst.HeaderText = "AGENTI"
            If gDS.Tables("Agenti").DefaultView.Count > 11 Then
                dgst.Width = dgAgenti.Width - (16 * XdimColonne)
            Else
                dgst.Width = dgAgenti.Width
            End If
            dgst.NullText = ""
            dgStyleA.GridColumnStyles.Add(dgst)
            dgAgenti.TableStyles.Add(dgStyleA)
        End If


    End Sub


    ''' <summary>
    ''' The three screens the form switches between; Refresh_View and SelezionaRiga branch on them.
    ''' </summary>
    Private Enum TipoView
        ElencoMovimenti = 0
        Causali = 1
        Agenti = 2
    End Enum

    Private Sub Refresh_View(ByVal Tipo As TipoView)
        ' Stored first so that every handler running after the switch sees the new view.
        ViewAttuale = Tipo
        Select Case ViewAttuale
            Case TipoView.ElencoMovimenti
                LantaviaPulsantiera1.CartellaApplicazione = gAppPath

                LantaviaPulsantiera1.CorrezioneDPI = cApp(Me)

                ' Three buttons in this view; they map to EseguiPulsante01 to 03 (exit, new
                ' movement, print).
                LantaviaPulsantiera1.PulsantiAbilitati = 3
                LantaviaPulsantiera1.TestoPulsante01 = "Esci"
                LantaviaPulsantiera1.TestoPulsante02 = "Nuovo"
                LantaviaPulsantiera1.TestoPulsante03 = "Stampa"

                MI1.Text = "Nuovo Movimento"
                MI1.Enabled = True
                MI2.Text = "Stampa"
                MI2.Enabled = True
                MI3.Text = "Esci"
                MI3.Enabled = True

                LantaviaTitolo1.Titolo = "Movimenti Merce"

                panelAgenti.Visible = False
                panelAgenti.SendToBack()
                panelDocMM.Visible = True
                panelDocMM.BringToFront()
                dgDocMM.Focus()

            Case TipoView.Causali
                LantaviaPulsantiera1.CartellaApplicazione = gAppPath

                LantaviaPulsantiera1.CorrezioneDPI = cApp(Me)

                ' Only two buttons here, so print cannot be reached. Button 2, "Conf.", goes to
                ' Gestione_CONFERMA because ViewAttuale is no longer ElencoMovimenti.
                LantaviaPulsantiera1.PulsantiAbilitati = 2
                LantaviaPulsantiera1.TestoPulsante01 = "Esci"
                LantaviaPulsantiera1.TestoPulsante02 = "Conf."

                MI1.Text = "Conferma"
                MI1.Enabled = True
                MI2.Text = "_____________"
                ' A disabled MI2 raises no Click, so Gestione_Stampa cannot run from the menu in
                ' this view.
                MI2.Enabled = False
                MI3.Text = "Esci"
                MI3.Enabled = True

                LantaviaTitolo1.Titolo = "Causale Movimento Merce"

                panelDocMM.Visible = False
                panelDocMM.SendToBack()
                panelAgenti.Visible = False
                panelAgenti.SendToBack()
                dgCMM.Focus()

            Case TipoView.Agenti
                LantaviaPulsantiera1.CartellaApplicazione = gAppPath

                LantaviaPulsantiera1.CorrezioneDPI = cApp(Me)

                ' Same bar as the reason view; ESC and button 1 return to the reasons instead of
                ' closing.
                LantaviaPulsantiera1.PulsantiAbilitati = 2
                LantaviaPulsantiera1.TestoPulsante01 = "Esci"
                LantaviaPulsantiera1.TestoPulsante02 = "Conf."

                MI1.Text = "Conferma"
                MI1.Enabled = True
                MI2.Text = "_____________"
                MI2.Enabled = False
                MI3.Text = "Esci"
                MI3.Enabled = True

                LantaviaTitolo1.Titolo = "Agenti"

                panelDocMM.Visible = False
                panelDocMM.SendToBack()
                panelAgenti.Visible = True
                panelAgenti.BringToFront()
                dgAgenti.Focus()

        End Select

    End Sub

    Private Sub CloseMe()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Maps the view to its table and clamps an out-of-range index to 0. For example, -1, or 5 in a
    ''' 5-row view, both become 0. It then unhighlights the previous current row, selects and makes
    ''' current the new one, and refreshes the side label for that view.
    ''' </summary>
    Private Sub SelezionaRiga(ByVal Idx As Integer)
        Dim dStr As String
        Select Case ViewAttuale
            Case TipoView.ElencoMovimenti
                dStr = "DocMM"
            Case TipoView.Causali
                dStr = "CausaliMM"
            Case TipoView.Agenti
                dStr = "Agenti"
        End Select

        If gDS.Tables(dStr).DefaultView.Count > 0 Then

            ' Or evaluates both sides; a row count of zero never gets here because of the check
            ' above.
            If Idx < 0 Or Idx > gDS.Tables(dStr).DefaultView.Count - 1 Then
                Idx = 0
            End If
            Select Case ViewAttuale
                Case TipoView.ElencoMovimenti
                    ' controllo se la riga precedente era selezionata
                    If dgDocMM.CurrentRowIndex >= 0 Then
                        dgDocMM.UnSelect(dgDocMM.CurrentRowIndex)
                    End If
                    dgDocMM.Select(Idx)
                    dgDocMM.CurrentRowIndex = Idx
                    ' The agent name gets a leading space, and the label turns pale yellow only
                    ' when an agent is present.
                    lblAgenteScambio.Text = " " & Trim(ChkNull(gDS.Tables(dStr).DefaultView.Item(Idx).Item("AgenteDes"), ""))
                    If lblAgenteScambio.Text.Trim <> "" Then
                        lblAgenteScambio.BackColor = Color.FromArgb(255, 255, 192)
                    Else
                        lblAgenteScambio.BackColor = SystemColors.Window
                    End If
                Case TipoView.Causali
                    ' controllo se la riga precedente era selezionata
                    If dgCMM.CurrentRowIndex >= 0 Then
                        dgCMM.UnSelect(dgCMM.CurrentRowIndex)
                    End If
                    dgCMM.Select(Idx)
                    dgCMM.CurrentRowIndex = Idx
                    ' Column 0 of dgCMM is Descrizione, the only column its style defines.
                    lDesCausaleMM.Text = Trim(ChkNull(dgCMM.Item(Idx, 0), ""))
                Case TipoView.Agenti
                    ' controllo se la riga precedente era selezionata
                    If dgAgenti.CurrentRowIndex >= 0 Then
                        dgAgenti.UnSelect(dgAgenti.CurrentRowIndex)
                    End If
                    dgAgenti.Select(Idx)
                    dgAgenti.CurrentRowIndex = Idx
            End Select
        Else
            ' With an empty view only the label is cleared; no row is selected.
            Select Case ViewAttuale
                Case TipoView.ElencoMovimenti
                    lblAgenteScambio.Text = ""
                Case TipoView.Causali
                    lDesCausaleMM.Text = ""
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Forwards focus to the current view's grid, so key presses reach the grid KeyPress handlers.
    ''' </summary>
    Private Sub frmMovMerce_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ' Se sul form c'e un controllo "dg..." selezionalo.
        Select Case ViewAttuale
            Case TipoView.ElencoMovimenti
                dgDocMM.Focus()
            Case TipoView.Causali
                dgCMM.Focus()
            Case TipoView.Agenti
                dgAgenti.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' One handler serves all three grids. Errors raised while following the new current row are
    ''' suppressed, so a cell change never surfaces an exception.
    ''' </summary>
    Private Sub dgObject_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgDocMM.CurrentCellChanged, dgCMM.CurrentCellChanged, dgAgenti.CurrentCellChanged
        If pInLoad Then
            Exit Sub
        End If
        On Error Resume Next
        SelezionaRiga(CType(sender, DataGrid).CurrentRowIndex)
        On Error GoTo 0
    End Sub

    ' Gestione KeyPress
    Private Sub dgDocMM_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles dgDocMM.KeyPress, dgCMM.KeyPress, dgAgenti.KeyPress
        ' Keys arriving while the form is hidden are ignored.
        If Not (Me.Visible) Then
            Exit Sub
        End If
        TastoPremuto(e)
    End Sub

    ''' <summary>
    ''' Does nothing unless gTastiera is set. The character code is compared with Keys values:
    ''' Escape is 27 and Enter is 13, the same as the ESC and CR characters.
    ''' </summary>
    Private Sub TastoPremuto(ByRef e As KeyPressEventArgs)
        Dim Key As Keys
        Dim punto As Point

        If gTastiera = False Then
            Exit Sub
        End If
        Key = Asc(e.KeyChar)
        Select Case Key

            Case Keys.Escape
                ' While an action has disabled the button bar, Escape is left unhandled and cannot
                ' close or step back.
                If LantaviaPulsantiera1.pnPulsanti.Enabled Then
                    e.Handled = True
                    Gestione_ESC()
                End If
            Case Keys.Enter
                If Not LantaviaTitolo1.pbTastiera.Visible Then
                    e.Handled = True
                    punto = New Point
                    punto.X = 0
                    punto.Y = 0
                    ' Shows CM at the top-left corner of dgCMM.
                    CM.Show(dgCMM, punto)
                Else
                    e.Handled = True
                    ' When pbTastiera is visible, Enter goes to LantaviaTitolo1.AttivaTastiera
                    ' instead.
                    LantaviaTitolo1.AttivaTastiera()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' MI1 mirrors button 2: new movement in the list view, confirm in the other two.
    ''' </summary>
    Private Sub MI1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI1.Click
        If ViewAttuale = TipoView.ElencoMovimenti Then
            Gestione_NuovoMovimento()
        Else
            Gestione_CONFERMA()
        End If
    End Sub

    Private Sub MI2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI2.Click
        Gestione_Stampa()
    End Sub

    Private Sub MI3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI3.Click
        Esci()
    End Sub

#Region " Gestione Pulsanti "

    ''' <summary>
    ''' From the agent view it returns to the reasons and keeps the reason already chosen. From any
    ''' other view it clears all four outputs and closes the form.
    ''' </summary>
    Private Sub Gestione_ESC()
        If ViewAttuale = TipoView.Agenti Then
            Refresh_View(TipoView.Causali)
        Else
            pCausaleID = 0
            pCausaleDes = ""
            pSegno = ""
            pAgenteID = 0
            CloseMe()
        End If
    End Sub


    ''' <summary>
    ''' The bar is disabled while the reason view opens, and the first reason is preselected.
    ''' </summary>
    Private Sub Gestione_NuovoMovimento()
        LantaviaPulsantiera1.Disabilita()
        Refresh_View(TipoView.Causali)
        SelezionaRiga(0)
        LantaviaPulsantiera1.Abilita()
    End Sub

    Private Sub Gestione_Stampa()
        ' The early Exit Sub calls below still run Finally, so the bar is always re-enabled.
        Try
            LantaviaPulsantiera1.Disabilita()

            Dim MMTid As Integer
            Dim rowIdx As Integer
            Dim DocStampato As Boolean
            Dim msg As String

            rowIdx = dgDocMM.CurrentRowIndex

            If rowIdx < 0 Or rowIdx > gDS.Tables("DocMM").DefaultView.Count - 1 Then
                Exit Sub
            End If

            ' A null DocumentoTesta gives 0 and stops printing.
            MMTid = ChkNull(gDS.Tables("DocMM").DefaultView.Item(rowIdx).Item("DocumentoTesta"), Decimal.Zero)
            If MMTid <= 0 Then
                Exit Sub
            End If

            ' The Stampato flag chooses between the print and reprint prompts.
            DocStampato = ChkNull(gDS.Tables("DocMM").DefaultView.Item(rowIdx).Item("Stampato"), False)
            If DocStampato Then
                msg = "Ristampare il documento?"
            Else
                msg = "Stampare il documento?"
            End If

            If MessageBox.Show(msg, LantaviaTitolo1.Titolo, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                ' Stampato is set only when the print dialog returns True and the row was not
                ' already flagged; this updates the in-memory row, so the next attempt asks to
                ' reprint.
                If formSTAMPA_ShowDialog(gTipoDocumento(12).Sigla, MMTid, 0) Then
                    If Not DocStampato Then
                        gDS.Tables("DocMM").DefaultView.Item(rowIdx).BeginEdit()
                        gDS.Tables("DocMM").DefaultView.Item(rowIdx).Item("Stampato") = True
                        gDS.Tables("DocMM").DefaultView.Item(rowIdx).EndEdit()
                    End If
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            LantaviaPulsantiera1.Abilita()
        End Try
    End Sub

    ''' <summary>
    ''' CloseForm is decided inside Try and acted on in Finally after the bar is re-enabled, so the
    ''' form closes only after Abilita has run.
    ''' </summary>
    Private Sub Gestione_CONFERMA()
        Dim CloseForm As Boolean
        Try
            Dim nRigaCMM As Integer
            Dim nRigaAgente As Integer

            Dim dvRow As DataRowView
            Dim RichiediAgente As Boolean

            LantaviaPulsantiera1.Disabilita()

            CloseForm = False

            Select Case ViewAttuale
                Case TipoView.Causali
                    nRigaCMM = dgCMM.CurrentRowIndex
                    If nRigaCMM >= 0 Then

                        dvRow = gDS.Tables("CausaliMM").DefaultView.Item(nRigaCMM)

                        ' Null columns become 0, "" or False, so a reason with a null id fails the
                        ' check below.
                        pCausaleID = ChkNull(dvRow.Item("CausaleMM"), Decimal.Zero)
                        pCausaleDes = ChkNull(dvRow.Item("Descrizione"), "")
                        pSegno = ChkNull(dvRow.Item("Segno"), "")
                        RichiediAgente = ChkNull(dvRow.Item("RichiediAgente"), False)

                        dvRow = Nothing

                    End If

                    ' A valid reason either opens the agent list, when RichiediAgente is set, or
                    ' sets the agent to 0 and closes the form.
                    If pCausaleID > 0 Then
                        If RichiediAgente Then
                            Refresh_View(TipoView.Agenti)
                            SelezionaRiga(0)
                        Else
                            pAgenteID = 0
                            CloseForm = True
                        End If
                    Else
                        MessageBox.Show("Occorre specificare una causale!", LantaviaTitolo1.Titolo, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        dgCMM.Focus()
                    End If


                Case TipoView.Agenti
                    ' An empty list has no current row (Mono's grid gives 0 where the handheld's gives -1).
                    nRigaAgente = If(gDS.Tables("Agenti").DefaultView.Count = 0, -1, dgAgenti.CurrentRowIndex)
                    If nRigaAgente >= 0 Then
                        pAgenteID = ChkNull(gDS.Tables("Agenti").DefaultView.Item(nRigaAgente).Item("Agente"), Decimal.Zero)

                        ' A null or zero Agente value counts as no agent chosen.
                        If pAgenteID > 0 Then
                            ' Agent 999 combined with reason 1 is refused with a warning, and the
                            ' form stays open.
                            If pAgenteID = 999 And pCausaleID = 1 Then
                                MessageBox.Show("Carico da sede non permesso!", LantaviaTitolo1.Titolo, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                                dgAgenti.Focus()
                            Else
                                CloseForm = True
                            End If
                        Else
                            MessageBox.Show("Occorre specificare un Agente!", LantaviaTitolo1.Titolo, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                            dgAgenti.Focus()
                        End If
                    Else
                        MessageBox.Show("Occorre specificare un Agente!", LantaviaTitolo1.Titolo, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        dgAgenti.Focus()
                    End If
            End Select
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            LantaviaPulsantiera1.Abilita()
            If CloseForm Then
                CloseMe()
            End If
        End Try
    End Sub


#Region " refresh Pulsantiera "

    ''' <summary>
    ''' Button 1 always goes through Gestione_ESC, so in the agent view it steps back rather than
    ''' closing.
    ''' </summary>
    Private Sub LantaviaPulsantiera1_EseguiPulsante01(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante01
        Esci()
    End Sub

    ''' <summary>
    ''' Same dispatch as MI1_Click.
    ''' </summary>
    Private Sub LantaviaPulsantiera1_EseguiPulsante02(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante02
        If ViewAttuale = TipoView.ElencoMovimenti Then
            Gestione_NuovoMovimento()
        Else
            Gestione_CONFERMA()
        End If
    End Sub

    ''' <summary>
    ''' Only reachable in the list view, the one view with three enabled buttons.
    ''' </summary>
    Private Sub LantaviaPulsantiera1_EseguiPulsante03(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante03
        Gestione_Stampa()
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Shared by MI3 and button 1.
    ''' </summary>
    Private Sub Esci()
        Gestione_ESC()
    End Sub

    Private Sub frmMovMerce_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

End Class
