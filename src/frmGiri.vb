''' <summary>
''' Shows the current agent's visit rounds one day at a time in a DataGrid, and lets the user act on
''' the selected visit. LoadMe fills the shared dataset gDS with the clients, visit days and visits
''' tables the first time they are needed, binds the grid to a DataView (pDs) and selects a row.
''' Filtra replaces pDs whenever the day or the done/to-do choice changes, and SelezionaRiga then
''' picks the row and refreshes the address label. Each action (documents, open items, missed visit,
''' client edit, messages) reads the client from the current row of pDs, opens a modal dialog, then
''' re-filters and reselects. The inBind flag mutes grid cell events while the data source is
''' swapped, and pLoaded keeps filtering and selection idle until LoadMe has bound the grid.
''' </summary>
Public Class frmGiri

    ''' <summary>
    ''' Window handle read while this form holds mouse capture, then handed to
    ''' FullScreen.InitializeFullScreen.
    ''' </summary>
    Private hWndGiri As IntPtr
    ''' <summary>
    ''' False until LoadMe has bound the grid and built its style; Filtra and SelezionaRiga do
    ''' nothing while it is False.
    ''' </summary>
    Private pLoaded As Boolean
    ''' <summary>
    ''' True while the grid's DataSource is detached and rebound, so dgGiri_CurrentCellChanged
    ''' ignores the cell changes that rebinding raises.
    ''' </summary>
    Private inBind As Boolean
    Private pProcessKey As Boolean

    ''' <summary>
    ''' View over gDS "Giri" that is currently bound to the grid; Filtra replaces it on every filter
    ''' change, so a row index is only meaningful against the view current at that moment.
    ''' </summary>
    Private pDs As DataView

    ''' <summary>
    ''' Width multiplier for the fixed columns: 2 when cApp(Me) returns 2, else 1, so the code
    ''' column is 65 or 130 pixels.
    ''' </summary>
    Private XdimColonna As Short

    ''' <summary>
    ''' Primary screen width last used to size the columns; Paint compares against it to notice a
    ''' change.
    ''' </summary>
    Private mWidth As Integer = 0

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Acquisizione del Capture
        Me.Capture = True
        hWndGiri = FullScreen.GetCapture()
        ' Capture is dropped right after the handle is read, so the form does not keep grabbing
        ' mouse input.
        Me.Capture = False

        ' FullScreen
        FullScreen.InitializeFullScreen(hWndGiri)

        dgGiri.RowHeadersVisible = False
        LUlterioreDes.BackColor = Color.FromArgb(255, 255, 192)

        ' cApp(Me) is also passed to the button bar as CorrezioneDPI in LoadMe; only the value 2
        ' doubles column widths.
        If cApp(Me) = 2 Then
            XdimColonna = 2
        Else
            XdimColonna = 1
        End If

    End Sub

    ''' <summary>
    ''' Runs each time the form regains focus, including after the modal dialogs opened from it, so
    ''' the name column is resized to the current screen width and row count.
    ''' </summary>
    Private Sub frmGiri_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        mWidth = Screen.PrimaryScreen.Bounds.Width
        ColumsWidth()
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    Private Sub frmGiri_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles Me.KeyDown

        cApp.InfoTastiera(LantaviaTitolo1)

    End Sub

    ''' <summary>
    ''' Stores this instance in formGiri after positioning the controls around the grid.
    ''' </summary>
    Private Sub frmGiri_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Posizionamento dei Controlli
        cApp.PosizionaControlliCE(Me, "dgGiri", False)
        mWidth = Screen.PrimaryScreen.Bounds.Width
        formGiri = Me
    End Sub
    ''' <summary>
    ''' Rebuilds sizes only when the screen width differs from mWidth; SettaGrid then just resets
    ''' column 1 and ColumsWidth corrects it for the current row count.
    ''' </summary>
    Private Sub frmGiri_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        If mWidth <> Screen.PrimaryScreen.Bounds.Width Then
            mWidth = Screen.PrimaryScreen.Bounds.Width
            SettaGrid()
            ColumsWidth()
        End If
    End Sub
#End Region

#Region " Load "

    ''' <summary>
    ''' Order matters: disable the form, set up the button bar, load missing tables, fill the day
    ''' combo and pick a day, bind the unvisited visits of that day, build the grid style, set
    ''' pLoaded, select a row, then re-enable.
    ''' </summary>
    Friend Sub LoadMe()
        Dim i As Integer
        Dim dGiorno As Date

        Dim pSql As String
        Dim pOrd As String
        ' Mono's DataGrid takes a current row only once it has its window, inside the form's, and
        ' this runs before the form is shown.
        Dim hForm As IntPtr = Handle
        Dim hGriglia As IntPtr = dgGiri.Handle

        ' Keeps user input away from controls while they are half bound; it is turned back on only
        ' after DoEvents.
        Me.Enabled = False

        LantaviaPulsantiera1.CartellaApplicazione = gAppPath
        LantaviaPulsantiera1.CorrezioneDPI = cApp(Me)
        LantaviaPulsantiera1.PulsantiAbilitati = 6
        LantaviaPulsantiera1.TestoPulsante01 = "Esci"
        LantaviaPulsantiera1.TestoPulsante02 = "Docum."
        LantaviaPulsantiera1.TestoPulsante03 = "Sospes."
        LantaviaPulsantiera1.TestoPulsante04 = "Salta"
        LantaviaPulsantiera1.TestoPulsante05 = "Cliente"
        LantaviaPulsantiera1.TestoPulsante06 = "Messag."

        ' With pLoaded False, the SelectedIndexChanged raised below when the combo gets its data
        ' and index cannot filter or select before pDs exists.
        pLoaded = False
        inBind = False
        pProcessKey = False

        '==================================================================
        '                              Clienti
        '==================================================================
        If IsNothing(gDS.Tables("Clienti")) Then

            'Filtro Sql: per Giro Visite e Carico Automatico reso lo stesso
            pSql = "SELECT Clienti.Cliente, Clienti.Codice, " & _
                        "case when clienti.DESTRagSoc=' ' then Clienti.RagioneSociale1 else clienti.DESTRagSoc  end as RagioneSociale1, " & _
                        "Clienti.RagioneSociale2, Clienti.Indirizzo, Clienti.DESTIndirizzo, " & _
                        "ClientiAltro.TipoDocumento, ClientiAltro.Note " & _
                    "FROM Clienti LEFT OUTER JOIN ClientiAltro " & _
                    "ON ClientiAltro.Cliente = Clienti.Cliente " & _
                    "WHERE Clienti.Selezionabile <> 0 " & _
                    "AND Clienti.Agente = " & gAgente

            pOrd = "RagioneSociale1"

            pSql = pSql & " ORDER BY " & pOrd

            LoadData.LoadDSTable(gDS, pSql, "Clienti")
        End If

        '==================================================================
        '                           Giorni Visita
        '==================================================================
        If IsNothing(gDS.Tables("Giorni")) Then

            LoadData.LoadDSTable(gDS, "SELECT Giorno FROM Giri " & _
                    "WHERE Agente = " & gAgente & " " & _
                    "GROUP BY Giorno " & _
                    "ORDER BY Giorno", "Giorni")

            ' The extra Descrizione column holds each date formatted as "ddd dd MMMM yyyy" for
            ' display, while ValueMember keeps the raw date.
            gDS.Tables("Giorni").Columns.Add("Descrizione", Type.GetType("System.String"))

            For i = 0 To gDS.Tables("Giorni").Rows.Count - 1
                dGiorno = Convert.ToDateTime(gDS.Tables("Giorni").Rows(i).Item("Giorno"))
                gDS.Tables("Giorni").Rows(i).BeginEdit()
                gDS.Tables("Giorni").Rows(i).Item("Descrizione") = Format$(dGiorno, "ddd dd MMMM yyyy")
                gDS.Tables("Giorni").Rows(i).EndEdit()
            Next
        End If

        '==================================================================
        '                          Giri di visita
        '==================================================================
        If IsNothing(gDS.Tables("Giri")) Then
            ' One row per visit; the left joins keep a visit even if its client or reason is
            ' missing, with nulls in those columns. Fatto is 'No' when Visitato is 0 and 'Sì'
            ' otherwise, and Descrizione is the missed-visit reason, null when none is set.
            pSql = "SELECT Giri.Giorno, Giri.Cliente, Clienti.Codice, " & _
                    "case when clienti.DESTRagSoc=' ' then Clienti.RagioneSociale1 else clienti.DESTRagSoc  end as RagioneSociale1, " & _
                    "Clienti.RagioneSociale2, Clienti.Indirizzo, Clienti.DESTIndirizzo, " & _
                    "Clienti.Comune, Clienti.DESTcomune, " & _
                    "ClientiAltro.TipoDocumento, ClientiAltro.Note, " & _
                    "Giri.Visitato, (CASE Giri.Visitato WHEN 0 THEN 'No' ELSE 'Sì' END) AS Fatto, " & _
                    "Giri.Giro, CausaliMancataVisita.Descrizione " & _
                    "FROM Giri LEFT OUTER JOIN Clienti ON Giri.Cliente = Clienti.Cliente " & _
                    "LEFT OUTER JOIN ClientiAltro ON Clienti.Cliente = ClientiAltro.Cliente " & _
                    "LEFT OUTER JOIN CausaliMancataVisita " & _
                    "ON Giri.CausaleMancataVisita = CausaliMancataVisita.CausaleMancataVisita " & _
                    "WHERE Giri.Agente = " & gAgente & " " & _
                    "ORDER BY Giri.Giro, Giri.Giorno, Giri.Visitato"
            LoadData.LoadDSTable(gDS, pSql, "Giri")
        End If

        cGiorno.DataSource = gDS.Tables("Giorni").DefaultView
        cGiorno.DisplayMember = "Descrizione"
        cGiorno.ValueMember = "Giorno"

        If Check_DataeAnno() Then
            ' Items.Count is used as a Boolean, so the search runs only when the combo has at
            ' least one day; a match leaves i on that day's index.
            If cGiorno.Items.Count Then
                For i = 0 To gDS.Tables("Giorni").Rows.Count - 1
                    If Convert.ToDateTime(gDS.Tables("Giorni").Rows(i).Item("Giorno")) = gDataDocumenti.Date Then
                        Exit For
                    End If
                Next
            End If
        End If

        ' A search with no match leaves i equal to Rows.Count, one past the end, and this steps it
        ' back to the last day: with 3 days and no match, i = 3 and index 2 is selected. When
        ' Check_DataeAnno is false, i keeps what the earlier fill loop left: Rows.Count if Giorni
        ' was loaded in this call (last day), otherwise 0 (first day).
        If gDS.Tables("Giorni").Rows.Count - 1 < i Then
            cGiorno.SelectedIndex = i - 1
        Else
            cGiorno.SelectedIndex = i
        End If

        pDs = New DataView(gDS.Tables("Giri"))

        ' The grid is detached before the filter is set and rebound after, with inBind muting the
        ' cell events this raises.
        inBind = True
        dgGiri.DataSource = Nothing
        pDs.RowFilter = "Giorno = " & DSDate(Convert.ToDateTime(gDS.Tables("Giorni").Rows(cGiorno.SelectedIndex).Item("Giorno"))) & " AND Visitato = 0"
        pDs.Sort = "Giro ASC"
        dgGiri.DataSource = pDs
        inBind = False

        ' Must follow the binding, because SettaGrid reads pDs.Count to decide whether to leave
        ' room for the scrollbar.
        SettaGrid()

        ' Set before SelezionaRiga, which does nothing while pLoaded is False.
        pLoaded = True

        SelezionaRiga()

        Application.DoEvents()

        Me.Enabled = True
        dgGiri.Focus()

    End Sub

#End Region

#Region " Funzioni "

    ''' <summary>
    ''' Builds the grid style only once; MappingName "Giri" matches the bound view's table so the
    ''' style applies. The name column gets what is left of the screen after 95·X pixels (65 code +
    ''' 20 done + 10 spare), and 10·X more when over 6 rows show a vertical scrollbar: at 240 px and
    ''' X = 1 that is 145 px, or 135 px with 7 rows. Later calls only reset column 1 with the
    ''' scrollbar deduction; ColumsWidth refines it.
    ''' </summary>
    Private Sub SettaGrid()
        Dim acs As New DataGridTableStyle
        Dim tbcs As New DataGridTextBoxColumn

        If dgGiri.TableStyles.Count = 0 Then

            acs.MappingName = "Giri"

            tbcs = New DataGridTextBoxColumn
            tbcs.MappingName = "Codice"
            tbcs.HeaderText = "Codice"
            tbcs.Width = 65 * XdimColonna
            tbcs.NullText = ""
            acs.GridColumnStyles.Add(tbcs)

            'scroll verticale visibile
            If pDs.Count > 6 Then
                tbcs = New DataGridTextBoxColumn
                tbcs.MappingName = "RagioneSociale1"
                tbcs.HeaderText = "Ragione Sociale"
                tbcs.Width = mWidth - 95 * XdimColonna - 10 * XdimColonna
                tbcs.NullText = ""
                acs.GridColumnStyles.Add(tbcs)
            Else
                tbcs = New DataGridTextBoxColumn
                tbcs.MappingName = "RagioneSociale1"
                tbcs.HeaderText = "Ragione Sociale"
                tbcs.Width = mWidth - 95 * XdimColonna
                tbcs.NullText = ""
                acs.GridColumnStyles.Add(tbcs)
            End If

            tbcs = New DataGridTextBoxColumn
            tbcs.MappingName = "Fatto"
            tbcs.HeaderText = "V."
            tbcs.Width = 20 * XdimColonna
            tbcs.NullText = ""
            acs.GridColumnStyles.Add(tbcs)

            dgGiri.TableStyles.Add(acs)
        Else
            dgGiri.TableStyles(0).GridColumnStyles(1).Width = mWidth - 95 * XdimColonna - 10 * XdimColonna
        End If

    End Sub

    ''' <summary>
    ''' Recomputes the name column from the current row count with the same formula as SettaGrid;
    ''' the Nothing test covers Activated firing before LoadMe has created pDs. It expects the style
    ''' from SettaGrid to exist once pDs is set.
    ''' </summary>
    Private Sub ColumsWidth()
        If Not pDs Is Nothing Then
            'scroll verticale visibile
            If pDs.Count > 6 Then
                dgGiri.TableStyles(0).GridColumnStyles(1).Width = mWidth - 95 * XdimColonna - 10 * XdimColonna
            Else
                dgGiri.TableStyles(0).GridColumnStyles(1).Width = mWidth - 95 * XdimColonna
            End If
        End If
    End Sub

    ''' <summary>
    ''' The view is disposed and the grid unbound before the dataset tables are removed, so the grid
    ''' holds no reference to them when the form closes.
    ''' </summary>
    Private Sub CloseMe()

        If Not pDs Is Nothing Then pDs.Dispose()
        dgGiri.DataSource = Nothing

        ' Svuotamento del Dataset
        RemoveTabella_GiriVisita()

        Me.Close()

    End Sub

    ''' <summary>
    ''' With Idx = -1 it picks the first row whose Visitato reads False through ChkNull, or row 0 if
    ''' every row is visited: Visitato 1,1,0 gives row 2. A larger Idx is clamped to the last row (5
    ''' with 3 rows gives 2). The previous highlight is removed first so only one row stays
    ''' selected, and the label is refreshed even when the view is empty.
    ''' </summary>
    Private Sub SelezionaRiga(Optional ByVal Idx As Integer = -1)
        If pLoaded Then
            If pDs.Count > 0 Then
                If dgGiri.CurrentRowIndex >= 0 Then
                    dgGiri.UnSelect(dgGiri.CurrentRowIndex)
                End If
                If Idx = -1 Then
                    Dim ris As Integer = -1
                    Dim i As Integer
                    For i = 0 To pDs.Count - 1
                        If Not ChkNull(pDs(i)("Visitato"), False) Then
                            ris = i
                            Exit For
                        End If
                    Next
                    If ris = -1 Then
                        Idx = 0
                    Else
                        Idx = ris
                    End If
                End If
                If Idx > pDs.Count - 1 Then Idx = pDs.Count - 1
                dgGiri.CurrentRowIndex = Idx
                dgGiri.Select(Idx)
            End If
            UlterioreDescrizione()
        End If
    End Sub

    ''' <summary>
    ''' Label priority: missed-visit reason on a pink background; otherwise destination address and
    ''' town, else billing address and town, else RagioneSociale2, on yellow.
    ''' PadRight(35).Substring(0, 35) cuts each part to 35 characters and pads shorter ones, and the
    ''' trailing Trim removes that padding. It reads pDs at CurrentRowIndex, so pDs must be the view
    ''' bound to the grid.
    ''' </summary>
    Private Sub UlterioreDescrizione()
        If Me.dgGiri.BindingContext(Me.dgGiri.DataSource).Count > 0 Then
            Dim tULSComp As String = Trim(ChkNull(pDs(dgGiri.CurrentRowIndex)("Descrizione"), ""))
            If tULSComp <> "" Then
                Me.LUlterioreDes.Text = tULSComp.PadRight(35).Substring(0, 35)
                Me.LUlterioreDes.BackColor = Color.FromArgb(255, 192, 255)
            Else
                Dim tRagSoc2 As String = Trim(ChkNull(pDs(dgGiri.CurrentRowIndex)("RagioneSociale2"), ""))
                Dim tIndirizzo As String = Trim(ChkNull(pDs(dgGiri.CurrentRowIndex)("Indirizzo"), ""))
                Dim tDestIndirizzo As String = Trim(ChkNull(pDs(dgGiri.CurrentRowIndex)("DESTIndirizzo"), ""))
                Dim tCitta As String = Trim(ChkNull(pDs(dgGiri.CurrentRowIndex)("Comune"), ""))
                Dim tDestCitta As String = Trim(ChkNull(pDs(dgGiri.CurrentRowIndex)("DESTComune"), ""))
                If tDestIndirizzo <> "" Then
                    'indirizzo di destinazione
                    Me.LUlterioreDes.Text = tDestIndirizzo.PadRight(35).Substring(0, 35).Trim & " - " & _
                                            tDestCitta.PadRight(35).Substring(0, 35).Trim
                Else
                    If tIndirizzo <> "" Then
                        'indirizzo sede di fatturazione
                        Me.LUlterioreDes.Text = tIndirizzo.PadRight(35).Substring(0, 35).Trim & " - " & _
                                                tCitta.PadRight(35).Substring(0, 35).Trim
                    Else
                        'ragione sociale 2
                        Me.LUlterioreDes.Text = tRagSoc2.PadRight(35).Substring(0, 35)
                    End If
                End If
                Me.LUlterioreDes.BackColor = Color.FromArgb(255, 255, 192)
            End If
        Else
            ' An empty view clears the label back to the window colour.
            Me.LUlterioreDes.Text = ""
            Me.LUlterioreDes.BackColor = System.Drawing.SystemColors.Window
        End If
    End Sub

    ''' <summary>
    ''' Filters on the chosen day and adds Visitato &lt;&gt; 0 for done, Visitato = 0 for to-do,
    ''' nothing for all. A new DataView replaces pDs instead of changing the bound one, so row
    ''' indexes taken before the call no longer apply and callers look the row up again.
    ''' </summary>
    Private Sub Filtra()
        If pLoaded Then
            Dim pFiltro As String = "Giorno = " & DSDate(Convert.ToDateTime(gDS.Tables("Giorni").Rows(cGiorno.SelectedIndex).Item("Giorno")))
            If Not rbTutti.Checked Then
                If rbFatti.Checked Then
                    pFiltro += " AND Visitato <> 0"
                Else
                    pFiltro += " AND Visitato = 0"
                End If
            End If
            inBind = True
            Dim fDV As New DataView(gDS.Tables("Giri"))
            dgGiri.DataSource = Nothing
            fDV.RowFilter = pFiltro
            fDV.Sort = "Giro ASC"
            pDs = fDV
            dgGiri.DataSource = pDs
            inBind = False
        End If
        ' Runs even before loading, when the Nothing check on pDs makes it do nothing; after
        ' filtering it resizes for a row count that may have crossed the 6-row threshold.
        ColumsWidth()
    End Sub

#End Region

#Region " Eventi dei Controlli "

    ''' <summary>
    ''' Changing the day, from the combo or from MI9/MI10, re-filters and selects the first
    ''' unvisited visit of the new day.
    ''' </summary>
    Private Sub cGiorno_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles cGiorno.SelectedIndexChanged

        Filtra()
        SelezionaRiga()
        dgGiri.Focus()

    End Sub

    Private Sub radiobutton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles rbFatti.CheckedChanged, rbDaFare.CheckedChanged, rbTutti.CheckedChanged

        Dim pRB As RadioButton

        pRB = CType(sender, RadioButton)
        ' e' anche il checked false, quindi verifichiamo di chi e' lo scambio
        If pRB.Checked Then
            Filtra()
            SelezionaRiga()
        End If

    End Sub

#End Region

#Region " Private Sub Tastiera "

    Private Sub dgGiri_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles dgGiri.CurrentCellChanged

        If inBind = False Then
            ' Any error raised while selecting the clicked row is ignored, and normal error
            ' handling is restored right after.
            On Error Resume Next
            SelezionaRiga(dgGiri.CurrentRowIndex)
            On Error GoTo 0
        End If

    End Sub

    ''' <summary>
    ''' Focus is handed back to the grid so that arrow keys and Enter keep acting on the visit list.
    ''' </summary>
    Private Sub object_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbTutti.GotFocus, rbFatti.GotFocus, rbDaFare.GotFocus
        dgGiri.Focus()
    End Sub

    Private Sub dgGiri_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dgGiri.KeyPress, cGiorno.KeyPress, rbTutti.KeyPress, rbFatti.KeyPress, rbDaFare.KeyPress
        TastoPremuto(e)
    End Sub

    ''' <summary>
    ''' Acts only when gTastiera is set; KeyChar 27 maps to Keys.Escape and 13 to Keys.Enter, and
    ''' all other keys pass through.
    ''' </summary>
    Private Sub TastoPremuto(ByRef e As System.Windows.Forms.KeyPressEventArgs)

        Dim pCodice As Integer
        Dim pTasto As Keys

        If gTastiera Then

            pCodice = Asc(e.KeyChar)
            pTasto = CType(pCodice, Keys)

            Select Case pTasto

                Case Keys.Escape
                    ' Uscita dalla procedura
                    e.Handled = True
                    ' Escape closes only while the button bar's pnPulsanti panel is enabled.
                    If LantaviaPulsantiera1.pnPulsanti.Enabled Then
                        CloseMe()
                    End If

                Case Keys.Enter
                    ' Enter opens the CM context menu at the grid's top-left corner unless
                    ' LantaviaTitolo1.pbTastiera is visible, in which case it activates the
                    ' keyboard instead.
                    If Not LantaviaTitolo1.pbTastiera.Visible Then
                        e.Handled = True
                        Dim aPos As Point
                        aPos.X = 0 : aPos.Y = 0
                        CM.Show(dgGiri, aPos)
                    Else
                        e.Handled = True
                        LantaviaTitolo1.AttivaTastiera()
                    End If

            End Select

        End If

    End Sub

    ''' <summary>
    ''' MI1 to MI5 run the same actions as buttons 2 to 6.
    ''' </summary>
    Private Sub MI1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI1.Click
        ChiamaGestDoc()
    End Sub

    Private Sub MI2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI2.Click
        ChiamaGestSospesi()
    End Sub

    Private Sub MI3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI3.Click
        ChiamaMancataVisita()
    End Sub

    Private Sub MI4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI4.Click
        ChiamaModificaCliente()
    End Sub

    Private Sub MI5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI5.Click
        ChiamaMessaggioCliente()
    End Sub

    ''' <summary>
    ''' MI6 to MI8 only check a radio button; its CheckedChanged handler does the filtering.
    ''' </summary>
    Private Sub MI6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI6.Click
        rbDaFare.Checked = True
    End Sub

    Private Sub MI7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI7.Click
        rbFatti.Checked = True
    End Sub

    Private Sub MI8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI8.Click
        rbTutti.Checked = True
    End Sub

    ''' <summary>
    ''' MI9 and MI10 step the day back or forward and stop at the first or last entry; the combo's
    ''' SelectedIndexChanged then re-filters.
    ''' </summary>
    Private Sub MI9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI9.Click
        If cGiorno.SelectedIndex <> 0 Then
            cGiorno.SelectedIndex -= 1
        End If
    End Sub

    Private Sub MI10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI10.Click
        If cGiorno.SelectedIndex <> cGiorno.Items.Count - 1 Then
            cGiorno.SelectedIndex += 1
        End If
    End Sub

    Private Sub MI11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI11.Click
        Esci()
    End Sub

#End Region

#Region " Scelta Funzioni "

    ''' <summary>
    ''' Client fields are read from the row before the documents dialog runs; the grid is detached
    ''' during the dialog and rebound to the same view afterwards, with inBind muting the events. A
    ''' blank note is written back to the row as "", and the open-items dialog is shown only when
    ''' gMonteSospesiSuConfermaDocumento = 0 and gRiproponiIncassoFineDocumento = 1.
    ''' </summary>
    Private Sub GestDoc(ByVal IdxSel As Integer, ByVal CliID As Integer)

        Dim pCodiceCliente As String
        Dim pRagSoc As String
        Dim pNote As String
        Dim pDv As DataView
        Dim pTipoDocumento As String

        pCodiceCliente = Convert.ToString(pDs(IdxSel).Item("Codice"))
        pRagSoc = Convert.ToString(pDs(IdxSel).Item("RagioneSociale1"))
        pTipoDocumento = ChkNull(pDs(IdxSel).Item("TipoDocumento"), "")
        pNote = Trim(ChkNull(pDs(IdxSel).Item("Note"), ""))

        inBind = True
        pDv = CType(dgGiri.DataSource, DataView)
        dgGiri.DataSource = Nothing
        GestioneDocumenti(CliID, pCodiceCliente, pRagSoc, pTipoDocumento, pNote, Me)
        dgGiri.DataSource = pDv
        inBind = False

        If pNote = "" Then
            pDs(IdxSel)("Note") = ""
        End If

        'richiamo sospesi
        If gMonteSospesiSuConfermaDocumento = 0 And gRiproponiIncassoFineDocumento = 1 Then
            formSospesi_ShowDialog(CliID, True)
        End If

        PostVisita(IdxSel, CliID)

    End Sub

    Private Sub GestSospesi(ByVal IdxSel As Integer, ByVal CliID As Integer)
        formSospesi_ShowDialog(CliID, True)
        PostVisita(IdxSel, CliID)
    End Sub

    ''' <summary>
    ''' When Check_ClienteVisitato is true, the row is marked visited locally and its reason is
    ''' cleared, but only if the row at IdxSel is still the same client. After re-filtering, IdxSel
    ''' is clamped; it keeps that row if it still holds the same client, else the default row is
    ''' chosen. Example: in to-do mode with 4 rows, visiting row 3 leaves 3 rows, so IdxSel becomes
    ''' 2, which holds another client, and row 0 is selected.
    ''' </summary>
    Private Sub PostVisita(ByVal IdxSel As Integer, ByVal CliID As Integer)
        If Check_ClienteVisitato(CliID, False, 0) Then
            If pDs.Count > 0 AndAlso CliID = Convert.ToInt32(pDs(IdxSel).Item("Cliente")) Then
                pDs(IdxSel).BeginEdit()
                pDs(IdxSel)("Visitato") = 1
                pDs(IdxSel)("Fatto") = "Sì"
                pDs(IdxSel)("Descrizione") = ""
                pDs(IdxSel).EndEdit()
            End If
            dgGiri.Refresh()
        End If
        Filtra()
        If IdxSel > pDs.Count - 1 Then
            IdxSel = pDs.Count - 1
        End If
        If pDs.Count > 0 AndAlso CliID = Convert.ToInt32(pDs(IdxSel).Item("Cliente")) Then
            SelezionaRiga(IdxSel)
        Else
            SelezionaRiga()
        End If
    End Sub

    ''' <summary>
    ''' A missed-visit reason is refused once the client has documents or collections; otherwise the
    ''' dialog gets the underlying DataRow, so its edits land in the Giri table row itself before
    ''' the view is re-filtered.
    ''' </summary>
    Private Sub MancataVisita(ByVal IdxSel As Integer, ByVal CliID As Integer)
        If Check_ClienteVisitato(CliID, False, 0) Then
            MessageBox.Show("Sono presenti documenti e/o incassi per " & _
                            "questo cliente." & ControlChars.NewLine & ControlChars.NewLine & _
                            "Causale di Mancata Visita NON INSERIBILE!", "MANCATA VISITA", _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        formCMV_ShowDialog(pDs.Item(IdxSel).Row)
        dgGiri.Refresh()
        Filtra()
        If pDs.Count > 0 AndAlso CliID = Convert.ToInt32(pDs(IdxSel).Item("Cliente")) Then
            SelezionaRiga(IdxSel)
        Else
            SelezionaRiga()
        End If
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante01(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante01
        Esci()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante02(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante02
        ChiamaGestDoc()
        dgGiri.Focus()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante03(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante03
        ChiamaGestSospesi()
        dgGiri.Focus()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante04(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante04
        ChiamaMancataVisita()
        dgGiri.Focus()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante05(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante05
        ChiamaModificaCliente()
        dgGiri.Focus()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante06(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante06
        ChiamaMessaggioCliente()
        dgGiri.Focus()
    End Sub

    Private Sub Esci()
        CloseMe()
    End Sub

    ''' <summary>
    ''' Each Chiama routine disables the button bar, acts only when the view has rows and the grid
    ''' has a current row, resizes columns for the new row count, then re-enables the bar.
    ''' </summary>
    Private Sub ChiamaGestDoc()
        Dim pos As Integer
        Dim cliid As Integer

        LantaviaPulsantiera1.Disabilita()

        If pDs.Count > 0 AndAlso dgGiri.CurrentRowIndex >= 0 Then
            pos = dgGiri.CurrentRowIndex
            cliid = Convert.ToInt32(pDs(pos).Item("Cliente"))
            GestDoc(pos, cliid)
            ColumsWidth()
        End If

        LantaviaPulsantiera1.Abilita()

    End Sub

    Private Sub ChiamaGestSospesi()
        Dim pos As Integer
        Dim cliid As Integer

        LantaviaPulsantiera1.Disabilita()

        If pDs.Count > 0 AndAlso dgGiri.CurrentRowIndex >= 0 Then
            pos = dgGiri.CurrentRowIndex
            cliid = Convert.ToInt32(pDs(pos).Item("Cliente"))
            GestSospesi(pos, cliid)
            ColumsWidth()
        End If

        LantaviaPulsantiera1.Abilita()

    End Sub

    Private Sub ChiamaMancataVisita()
        Dim pos As Integer
        Dim cliid As Integer

        LantaviaPulsantiera1.Disabilita()

        If pDs.Count > 0 AndAlso dgGiri.CurrentRowIndex >= 0 Then
            pos = dgGiri.CurrentRowIndex
            cliid = Convert.ToInt32(pDs(pos).Item("Cliente"))
            MancataVisita(pos, cliid)
            ColumsWidth()
        End If

        LantaviaPulsantiera1.Abilita()

    End Sub

    ''' <summary>
    ''' The client edit form is modal and disposed on return; SelezionaRiga(pos) then restores the
    ''' highlight and label for the same row.
    ''' </summary>
    Private Sub ChiamaModificaCliente()
        Dim pos As Integer
        Dim cliid As Integer
        Dim pModificaCliente As frmClienteMod

        LantaviaPulsantiera1.Disabilita()

        If pDs.Count > 0 AndAlso dgGiri.CurrentRowIndex >= 0 Then
            pos = dgGiri.CurrentRowIndex
            cliid = Convert.ToInt32(pDs(pos).Item("Cliente"))

            pModificaCliente = New frmClienteMod(cliid)
            pModificaCliente.ShowDialog()
            pModificaCliente.Dispose()

            SelezionaRiga(pos)

            ColumsWidth()

        End If

        LantaviaPulsantiera1.Abilita()

    End Sub

    ''' <summary>
    ''' Same pattern as ChiamaModificaCliente, with the client messages form.
    ''' </summary>
    Private Sub ChiamaMessaggioCliente()
        Dim pos As Integer
        Dim cliid As Integer
        Dim pMessaggio As frmMessaggiClienti

        LantaviaPulsantiera1.Disabilita()

        If pDs.Count > 0 AndAlso dgGiri.CurrentRowIndex >= 0 Then
            pos = dgGiri.CurrentRowIndex
            cliid = Convert.ToInt32(pDs(pos).Item("Cliente"))

            pMessaggio = New frmMessaggiClienti(cliid)
            pMessaggio.ShowDialog()
            pMessaggio.Dispose()

            SelezionaRiga(pos)

            ColumsWidth()

        End If

        LantaviaPulsantiera1.Abilita()

    End Sub

#End Region

End Class
