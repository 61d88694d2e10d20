''' <summary>
''' Shows stock totals per article in a grid and lets the user filter between all articles, those
''' with available quantity, and those with a loaded quantity. On load, one grouped query fills the
''' "Giacenze" table of a DataSet, SettaGrid builds the column style, and the table's DefaultView is
''' bound to the grid. Context menu items and toolbar buttons all funnel into FiltraArticoli, which
''' changes the view's RowFilter. UpdateColumnWidth and UpdateContextMenu then resync the layout,
''' title and menu from it. The RowFilter string is the only record of the current filter mode, so
''' the literal filter strings must match exactly across these methods.
''' </summary>
Public Class frmQuantita

    Private hWndQuantita As System.IntPtr
    Private pDs As New DataSet
    Private pProcessKey As Boolean
    ''' <summary>
    ''' Scale factor for grid column widths, 1 or 2; at 2 the description column starts at 372 and
    ''' the quantity column at 100.
    ''' </summary>
    Private XdimColonne As Int16

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' The form is given mouse capture only long enough to read its window handle through
        ' FullScreen.GetCapture, then capture is released so input behaves normally.
        Me.Capture = True
        hWndQuantita = FullScreen.GetCapture()
        Me.Capture = False


        dgArticoli.RowHeadersVisible = False

    End Sub

    Private Sub frmQuantita_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    Private Sub frmQuantita_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim strSql As String

        cApp.PosizionaControlliCE(Me, "dgArticoli", False)
        ' Only a result of 2 doubles the widths; any other value from cApp(Me) leaves the factor
        ' at 1.
        If cApp(Me) = 2 Then
            XdimColonne = 2
        Else
            XdimColonne = 1
        End If

        LantaviaPulsantiera1.CartellaApplicazione = gAppPath
        LantaviaPulsantiera1.CorrezioneDPI = cApp(Me)
        LantaviaPulsantiera1.PulsantiAbilitati = 3
        LantaviaPulsantiera1.TestoPulsante01 = "Esci"
        LantaviaPulsantiera1.TestoPulsante02 = "Disp."
        LantaviaPulsantiera1.TestoPulsante03 = "Caric."

        ' Lets pending window messages be processed before the query runs.
        Application.DoEvents()

        MI1.Text = "Filtra disponibili"
        MI1.Enabled = True
        MI2.Text = "Filtra caricati"
        MI2.Enabled = True
        MI3.Text = "Esci"

        ' Produces one row per article, ordered by description. TotQtaIniziale sums the column
        ' named by gNomeCampo_FiltroArtCaricati and drives the "caricati" filter. TotDisponibile
        ' is the displayed quantity and drives the "disponibili" filter.
        strSql = "SELECT P.Articolo, A.Descrizione, SUM(P." & gNomeCampo_FiltroArtCaricati & ") AS TotQtaIniziale, " & _
                "SUM(P.QtaDisponibile) AS TotDisponibile " & _
                "FROM Progressivi as P INNER JOIN Articoli as A ON A.Articolo = P.Articolo " & _
                "GROUP BY P.Articolo, A.Descrizione " & _
                "ORDER BY A.Descrizione"

        LoadData.LoadDSTable(pDs, strSql, "Giacenze")
        SettaGrid()

        ' Must follow SettaGrid, because UpdateColumnWidth reads TableStyles(0), which exists only
        ' after the style is added.
        UpdateColumnWidth()
        dgArticoli.DataSource = pDs.Tables("Giacenze").DefaultView
        ' An empty filter puts UpdateContextMenu into its unfiltered branch.
        pDs.Tables("Giacenze").DefaultView.RowFilter = ""

        UpdateContextMenu()
        ' A row is selected only when the table has rows, so an empty result leaves nothing
        ' selected.
        If pDs.Tables("Giacenze").Rows.Count > 0 Then
            dgArticoli.Select(0)
            dgArticoli.CurrentRowIndex = 0
        End If
        dgArticoli.Focus()

        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' The style's MappingName must equal the table name "Giacenze" or the grid ignores it. Only
    ''' Descrizione and TotDisponibile are shown; Articolo and TotQtaIniziale stay in the data
    ''' without columns.
    ''' </summary>
    Private Sub SettaGrid()

        Dim s As DataGridTableStyle = New DataGridTableStyle
        Dim c As DataGridTextBoxColumn

        s.MappingName = "Giacenze"

        c = New DataGridTextBoxColumn
        c.MappingName = "Descrizione"
        c.HeaderText = "Descrizione"
        c.Width = (186 * XdimColonne)
        c.NullText = ""
        s.GridColumnStyles.Add(c)

        c = New DataGridTextBoxColumn
        c.MappingName = "TotDisponibile"
        c.HeaderText = "Q.tà"
        c.Width = (50 * XdimColonne)
        c.NullText = ""
        s.GridColumnStyles.Add(c)

        dgArticoli.TableStyles.Add(s)

    End Sub

    Private Sub UpdateColumnWidth()

        ' The description column takes the screen width minus space for the quantity column,
        ' reserving more when over 8 rows are visible. For example, on a 240-pixel screen with
        ' factor 1, 10 rows give 170 and 5 rows give 185.
        If pDs.Tables("Giacenze").DefaultView.Count > 8 Then
            dgArticoli.TableStyles(0).GridColumnStyles(0).Width = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - (70 * XdimColonne)
        Else
            dgArticoli.TableStyles(0).GridColumnStyles(0).Width = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - (55 * XdimColonne)
        End If

    End Sub

    ''' <summary>
    ''' Matches the exact RowFilter text, so any string other than "" or "TotDisponibile &gt; 0"
    ''' falls into the "caricati" branch.
    ''' </summary>
    Private Sub UpdateContextMenu()

        If pDs.Tables("Giacenze").DefaultView.RowFilter = "" Then
            LantaviaTitolo1.Titolo = "Disponibilità Articoli"
            MI1.Text = "Filtra disponibili"
            MI1.Enabled = True
            MI2.Text = "Filtra caricati"
            MI2.Enabled = True
        ElseIf pDs.Tables("Giacenze").DefaultView.RowFilter = "TotDisponibile > 0" Then
            LantaviaTitolo1.Titolo = "Articoli disponibili"
            MI1.Text = "Togli filtro"
            MI1.Enabled = True
            MI2.Text = "Filtra caricati"
            MI2.Enabled = True
        Else
            LantaviaTitolo1.Titolo = "Disponibilità Articoli caricati"
            MI1.Text = "Filtra disponibili"
            MI1.Enabled = True
            MI2.Text = "Togli filtro"
            MI2.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Empties and releases the DataSet and disposes the grid as the form closes.
    ''' </summary>
    Private Sub frmQuantita_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        pDs.Clear()
        pDs = Nothing
        dgArticoli.Dispose()

    End Sub

    Private Sub dgArticoli_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dgArticoli.KeyPress

        TastoPremuto(e)

    End Sub

    ''' <summary>
    ''' Acts only when gTastiera is set. Escape closes the form only while the button panel is
    ''' enabled, which FiltraArticoli turns off during a refilter. Enter opens the context menu at
    ''' the grid's top-left corner, or activates the keyboard when pbTastiera is visible.
    ''' </summary>
    Private Sub TastoPremuto(ByRef e As System.Windows.Forms.KeyPressEventArgs)

        Dim pKey As System.Windows.Forms.Keys
        Dim pPoint As Point

        If gTastiera Then

            ' The character code is compared with Keys values; Escape (27) and Enter (13) have the
            ' same codes in both.
            pKey = Asc(e.KeyChar)

            Select Case pKey

                Case System.Windows.Forms.Keys.Escape
                    e.Handled = True
                    If LantaviaPulsantiera1.pnPulsanti.Enabled Then
                        Me.Close()
                    Else
                        'Non esegue nessuna operazione
                    End If

                Case System.Windows.Forms.Keys.Enter

                    If LantaviaTitolo1.pbTastiera.Visible = False Then
                        e.Handled = True
                        pPoint.X = 0
                        pPoint.Y = 0
                        Me.CM.Show(Me.dgArticoli, pPoint)
                    Else
                        e.Handled = True
                        LantaviaTitolo1.AttivaTastiera()
                    End If

            End Select

        End If

    End Sub

    Private Sub MI1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI1.Click

        FiltraArticoli(1)

    End Sub

    Private Sub MI2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI2.Click

        FiltraArticoli(2)

    End Sub

    Private Sub MI3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI3.Click

        Esci()

    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante01(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante01

        Esci()

    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante02(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante02

        FiltraArticoli(1)

    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante03(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante03

        FiltraArticoli(2)

    End Sub

    Private Sub Esci()

        Me.Close()

    End Sub

    ''' <summary>
    ''' Each filter type toggles its own filter. From no filter, 1 selects available rows (green
    ''' tint 192,255,192) and 2 selects loaded rows (yellow tint 255,255,192). Repeating the active
    ''' type clears the filter, and choosing the other type switches directly. An unrecognised
    ''' current filter is reset, while a TipoFiltro other than 1 or 2 leaves it as it is but still
    ''' refreshes.
    ''' </summary>
    Private Sub FiltraArticoli(ByVal TipoFiltro As Integer)

        ' The buttons stay disabled until the refilter and refresh below finish.
        LantaviaPulsantiera1.Disabilita()

        If pDs.Tables("Giacenze").DefaultView.RowFilter = "" Then

            If TipoFiltro = 1 Then
                ' filtra disponibili
                pDs.Tables("Giacenze").DefaultView.RowFilter = "TotDisponibile > 0"
                dgArticoli.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
            ElseIf TipoFiltro = 2 Then
                ' filtra caricati
                pDs.Tables("Giacenze").DefaultView.RowFilter = "TotQtaIniziale > 0"
                dgArticoli.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
            End If

        ElseIf pDs.Tables("Giacenze").DefaultView.RowFilter = "TotDisponibile > 0" Then

            If TipoFiltro = 1 Then
                ' togli filtro
                pDs.Tables("Giacenze").DefaultView.RowFilter = ""
                dgArticoli.BackColor = SystemColors.Window
            ElseIf TipoFiltro = 2 Then
                ' filtra caricati
                pDs.Tables("Giacenze").DefaultView.RowFilter = "TotQtaIniziale > 0"
                dgArticoli.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
            End If

        ElseIf pDs.Tables("Giacenze").DefaultView.RowFilter = "TotQtaIniziale > 0" Then

            If TipoFiltro = 1 Then
                ' filtra disponibili
                pDs.Tables("Giacenze").DefaultView.RowFilter = "TotDisponibile > 0"
                dgArticoli.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
            ElseIf TipoFiltro = 2 Then
                ' togli filtro
                pDs.Tables("Giacenze").DefaultView.RowFilter = ""
                dgArticoli.BackColor = SystemColors.Window
            End If

        Else
            pDs.Tables("Giacenze").DefaultView.RowFilter = ""
            dgArticoli.BackColor = SystemColors.Window
        End If

        ' After rebinding, the visible row count may have changed, so the column width and menu
        ' are recalculated and the first remaining row is selected.
        dgArticoli.DataSource = pDs.Tables("Giacenze").DefaultView
        dgArticoli.Refresh()

        UpdateColumnWidth()
        UpdateContextMenu()
        If pDs.Tables("Giacenze").DefaultView.Count > 0 Then
            dgArticoli.Select(0)
            dgArticoli.CurrentRowIndex = 0
        End If
        dgArticoli.Focus()
        LantaviaPulsantiera1.Abilita()

    End Sub

    ''' <summary>
    ''' Refreshes the keyboard indicator on each key press, as Activated does.
    ''' </summary>
    Private Sub frmQuantita_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        cApp.InfoTastiera(LantaviaTitolo1)

    End Sub


End Class
