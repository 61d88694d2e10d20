''' <summary>
''' Lists customers with outstanding unpaid amounts (sospesi), one row per customer with the summed
''' total, and lets the user search, view only overdue items, collect payments and open customer
''' messages. LoadMe prepares the form: LoadSospesi_GroupByCliente queries and stores the grouped
''' table in gDS, SistemaDataGrid and ResizeColumns style the grid, and AttivaDisattivaCodice fixes
''' code or name search and calls BindList, which filters pDs by the search box. Searching is
''' deferred: Enter or the search button records the text and starts cTimer, whose tick binds only
''' if the text still matches. pDs is the view the grid shows and the source every row action reads
''' by the grid's current index; inBind mutes the grid's row-change handler during rebinding, and
''' button actions run between Disabilita and Abilita.
''' </summary>
Public Class frmCreditori

    ''' <summary>
    ''' Window handle of this form, obtained in the constructor through mouse capture and handed to
    ''' InitializeFullScreen.
    ''' </summary>
    Private hWndCreditori As IntPtr
    Private pProcessKey As Boolean
    ''' <summary>
    ''' True when the loaded table is the overdue-only one; changed only by a load that returned
    ''' rows, and it picks title and grid colour in SistemaDataGrid.
    ''' </summary>
    Private pSoloScaduti As Boolean
    ''' <summary>
    ''' Name of the gDS table the grid shows, SospesiTot or SospesiTot2; like pSoloScaduti it keeps
    ''' its old value when a load finds no rows.
    ''' </summary>
    Private pNomeTabella As String
    ''' <summary>
    ''' View currently bound to the grid; row actions index it with the grid's CurrentRowIndex, so
    ''' it must stay the grid's DataSource.
    ''' </summary>
    Private pDs As DataView
    ''' <summary>
    ''' Raised while the grid's DataSource is swapped, so dgSospesiTot_CurrentCellChanged ignores
    ''' the row changes the rebinding causes.
    ''' </summary>
    Private inBind As Boolean
    ''' <summary>
    ''' Raised around programmatic clearing of the search box; while set, Enter and the search
    ''' button do not start a search.
    ''' </summary>
    Private pDisattivaRicerca As Boolean
    ''' <summary>
    ''' Set once a search is armed; cTimer_Tick does nothing until it is True.
    ''' </summary>
    Private pInviato As Boolean
    ''' <summary>
    ''' Trimmed search text captured when the search was armed; the tick binds only if the box still
    ''' holds it.
    ''' </summary>
    Private pRicerca As String
    ''' <summary>
    ''' Column width multiplier, 2 when cApp(Me) returns 2 and 1 otherwise; every column width in
    ''' this form is scaled by it.
    ''' </summary>
    Private XdimColonne As Int16
    ''' <summary>
    ''' Sort expression that replaces the view's own sort in BindList when not empty.
    ''' </summary>
    Private pSort As String
    Private pFind As String
    ''' <summary>
    ''' True for search by customer code, False for search by name; it also picks the ORDER BY of
    ''' the query and the column layout.
    ''' </summary>
    Private pRicercaCodice As Boolean

    Friend Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Capturing the mouse makes GetCapture return this form's window handle; the capture is
        ' released right after, and the handle goes to InitializeFullScreen.
        Me.Capture = True
        hWndCreditori = GetCapture()
        Me.Capture = False
        InitializeFullScreen(hWndCreditori)

        dgSospesiTot.RowHeadersVisible = False

        ' Pale yellow background (255, 255, 192) for the label that shows the extra address line.
        LUlterioreDes.BackColor = Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))


        ' cApp(Me) is also passed to the button bar as CorrezioneDPI; a value of 2 doubles all
        ' column widths.
        If cApp(Me) = 2 Then
            XdimColonne = 2
        Else
            XdimColonne = 1
        End If
    End Sub

    ''' <summary>
    ''' Each activation refreshes the keyboard state in the title bar and labels the search button
    ''' by mode: ABC... for progressive search, Cerca otherwise.
    ''' </summary>
    Private Sub frmCreditori_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        cApp.InfoTastiera(LantaviaTitolo1)
        If gRicercaProgressiva Then
            btnCerca.Text = "ABC..."
        Else
            btnCerca.Text = "Cerca"
        End If
    End Sub

    ''' <summary>
    ''' AttivaTastiera works as a toggle: here and in the other handlers it is called only while the
    ''' keyboard is active, to close it, and btnCerca_Click calls it when inactive, to open it.
    ''' </summary>
    Private Sub frmCreditori_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        If LantaviaTitolo1.TastieraAttiva Then
            LantaviaTitolo1.AttivaTastiera()
        End If
    End Sub

    Private Sub frmCreditori_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    Private Sub frmCreditori_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        System.Windows.Forms.Application.DoEvents()

        ' Publishes this instance in the global formCreditori.
        formCreditori = Me

    End Sub

    Friend Sub LoadMe()
        ' Mono's DataGrid takes a current row only once it has its window, inside the form's, and
        ' this runs before the form is shown.
        Dim hForm As IntPtr = Handle
        Dim hGriglia As IntPtr = dgSospesiTot.Handle
        ' The form stays disabled until loading, binding and selection are done, so no input
        ' reaches a half-built state.
        Me.Enabled = False

        ' Search state is reset, so each call of LoadMe starts with an empty box and no pending
        ' search.
        pProcessKey = False
        inBind = False
        pDisattivaRicerca = False
        pInviato = False
        pRicerca = ""
        pSort = ""
        pFind = ""
        pRicercaCodice = False
        cRicerca.Text = ""

        ' Without gTastiera the on-screen keyboard is closed if it was left open.
        If Not gTastiera Then
            If LantaviaTitolo1.TastieraAttiva Then
                LantaviaTitolo1.AttivaTastiera()
            End If
        End If

        LantaviaPulsantiera1.CartellaApplicazione = gAppPath
        LantaviaPulsantiera1.CorrezioneDPI = cApp(Me)

        ' Five buttons: exit, collect, messages, overdue, and the search-mode toggle handled by
        ' EseguiPulsante05.
        LantaviaPulsantiera1.PulsantiAbilitati = 5

        LantaviaPulsantiera1.TestoPulsante01 = "Esci"
        LantaviaPulsantiera1.TestoPulsante02 = "Sospesi"
        LantaviaPulsantiera1.TestoPulsante03 = "Messag."
        LantaviaPulsantiera1.TestoPulsante04 = "Scaduti"
        LantaviaPulsantiera1.TestoPulsante05 = "R.Cod."

        MI3.Enabled = True

        ' Set before loading so the query orders by code when the default is C and by name
        ' otherwise.
        pRicercaCodice = gRicercaClientiDefault = "C"

        ' Loading always starts with all customers, not only overdue ones.
        pSoloScaduti = False
        LoadSospesi_GroupByCliente(pSoloScaduti)

        SistemaDataGrid()
        ResizeColumns()

        inBind = True
        ' Bound under inBind so the grid's row-change handler stays quiet; AttivaDisattivaCodice
        ' below rebinds through BindList.
        dgSospesiTot.DataSource = gDS.Tables("SospesiTot").DefaultView
        inBind = False

        ' AttivaDisattivaCodice reads this label back: "R.Cod." turns code search on, and then the
        ' label is swapped. So "C" ends in code search, as the list is ordered, "D" ends in name
        ' search, and the label always names the mode the next press selects.
        Select Case gRicercaClientiDefault
            Case "D"
                LantaviaPulsantiera1.TestoPulsante05 = "R.Nome"
            Case "C"
                LantaviaPulsantiera1.TestoPulsante05 = "R.Cod."
        End Select

        AttivaDisattivaCodice()

        ' An empty list has no row to select, so the first row is chosen only when there is one.
        If gDS.Tables("SospesiTot").DefaultView.Count > 0 Then
            SelezionaRiga(0)
        End If

        Me.Enabled = True
        cRicerca.Focus()

    End Sub

    ''' <summary>
    ''' Runs the grouped query, rebuilds the gDS table, adds a formatted total column and binds a
    ''' fresh view. Returns True only if at least one row came back; only then are pSoloScaduti and
    ''' pNomeTabella updated, while the grid is rebound in any case. Callers use False to fall back
    ''' to the full list.
    ''' </summary>
    Private Function LoadSospesi_GroupByCliente(ByVal SoloScaduti As Boolean) As Boolean
        Dim i As Int16
        Dim sSQL As String
        Dim UnaRiga As Boolean
        Dim Tabella As String
        Dim TotFormat As String
        Dim Ord As String

        UnaRiga = False

        ' One row per customer for sospesi not cancelled, with ImportoTot the sum of its amounts;
        ' the join is on the Cliente key.
        sSQL = "SELECT Clienti.Cliente, Clienti.Codice, Clienti.RagioneSociale1, Clienti.RagioneSociale2, Clienti.Indirizzo, Clienti.DESTIndirizzo, SUM(Sospesi.Importo) as ImportoTot " & _
                "FROM Sospesi, Clienti " & _
                "WHERE Sospesi.Annullato = 0 AND Sospesi.Cliente = Clienti.Cliente "

        ' Overdue mode keeps only rows whose TipoScaduto is '2' and stores them in a separate
        ' table, SospesiTot2.
        If SoloScaduti Then
            sSQL = sSQL & "AND Sospesi.TipoScaduto = '2' "
            Tabella = "SospesiTot2"
        Else
            Tabella = "SospesiTot"
        End If

        sSQL = sSQL & "GROUP BY Clienti.Cliente, Clienti.Codice, Clienti.RagioneSociale1, Clienti.RagioneSociale2, Clienti.Indirizzo, Clienti.DESTIndirizzo "

        ' Row order follows the search mode, so an unfiltered view lists customers by code or by
        ' name.
        If pRicercaCodice Then
            Ord = "Clienti.Codice"
        Else
            Ord = "Clienti.RagioneSociale1"
        End If
        sSQL = sSQL & "ORDER BY " & Ord
        ' Dropping the old table forces a fresh query on each call, so the check below always
        ' finds it absent.
        If Not IsNothing(gDS.Tables.Item(Tabella)) Then
            gDS.Tables.Remove(Tabella)
        End If

        If IsNothing(gDS.Tables.Item(Tabella)) Then
            LoadDSTable(gDS, sSQL, Tabella)

            If gDS.Tables.Contains(Tabella) Then
                If Not gDS.Tables(Tabella) Is Nothing Then
                    If gDS.Tables(Tabella).Rows.Count > 0 Then
                        UnaRiga = True
                        ' ImportoS is added only when rows exist; it holds the total as text for
                        ' the grid.
                        gDS.Tables(Tabella).Columns.Add("ImportoS", Type.GetType("System.String"))
                        With gDS.Tables(Tabella)
                            For i = 0 To .Rows.Count - 1
                                .Rows(i).BeginEdit()

                                ' Format uses the current culture with two decimals and grouping,
                                ' and PadLeft right-aligns the result in 10 characters; e.g.
                                ' 1234.5 becomes 1,234.50 in an English culture, with two leading
                                ' spaces. Longer text is not cut.
                                TotFormat = Format(.Rows(i).Item("ImportoTot"), "#,##0.00")
                                TotFormat = TotFormat.PadLeft(10, " "c)
                                .Rows(i).Item("ImportoS") = TotFormat
                                .Rows(i).EndEdit()
                            Next
                        End With
                    End If
                End If
            End If
        End If

        ' A new view on the table with no sort, so rows keep the query order.
        pDs = New DataView(gDS.Tables(Tabella))
        inBind = True
        dgSospesiTot.DataSource = pDs
        inBind = False

        ' On an empty result the previous mode and table name are kept.
        If UnaRiga Then
            pSoloScaduti = SoloScaduti
            pNomeTabella = Tabella
        End If
        Return UnaRiga
    End Function
    ''' <summary>
    ''' Rebuilds the grid's only table style for pNomeTabella with three columns: Codice,
    ''' RagioneSociale1 shown as Cliente, and ImportoS shown as Sospeso. The style maps by table
    ''' name, so it must be rebuilt whenever the table changes. Title and background show whether
    ''' the list is overdue only.
    ''' </summary>
    Private Sub SistemaDataGrid()
        Dim newTableStyle As New DataGridTableStyle
        Dim newColumn As New DataGridTextBoxColumn

        If pSoloScaduti Then
            Me.Text = "Solo sospesi scaduti"
            dgSospesiTot.BackColor = Color.Orange
        Else
            Me.Text = "Tutti i sospesi"
            dgSospesiTot.BackColor = Color.White
        End If
        dgSospesiTot.TableStyles.Clear()

        If gDS.Tables.Contains(pNomeTabella) Then
            If Not gDS.Tables.Item(pNomeTabella) Is Nothing Then
                newTableStyle.MappingName = pNomeTabella

                newColumn = New DataGridTextBoxColumn
                newColumn.MappingName = "Codice"
                newColumn.HeaderText = "Codice"
                newColumn.Width = 60 * XdimColonne
                newColumn.NullText = ""
                newTableStyle.GridColumnStyles.Add(newColumn)

                'Ricerca 
                newColumn = New DataGridTextBoxColumn
                With newColumn
                    .MappingName = "RagioneSociale1"
                    .HeaderText = "Cliente"
                    ' The name column takes the width left after the code (60) and total (70)
                    ' columns plus 20 of margin, all times XdimColonne; e.g. grid width 600 with
                    ' XdimColonne 1 gives 600 - 130 - 20 = 450.
                    .Width = dgSospesiTot.Width - (70 * XdimColonne + 60 * XdimColonne) - (10 * XdimColonne) - (10 * XdimColonne)
                    .NullText = ""
                End With
                newTableStyle.GridColumnStyles.Add(newColumn)

                newColumn = New DataGridTextBoxColumn
                With newColumn
                    .MappingName = "ImportoS"
                    .HeaderText = "Sospeso"
                    .Width = 70 * XdimColonne
                    .NullText = ""
                End With
                newTableStyle.GridColumnStyles.Add(newColumn)

                dgSospesiTot.TableStyles.Add(newTableStyle)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adjusts the first two column widths of the style built by SistemaDataGrid to the search
    ''' mode; any error is shown in a message box.
    ''' </summary>
    Private Sub ResizeColumns()
        Try
            If gDS.Tables.Contains(pNomeTabella) Then
                If Not gDS.Tables.Item(pNomeTabella) Is Nothing Then

                    ' Code mode shows the code at 70; e.g. width 600 and XdimColonne 1 leave 600 -
                    ' 130 - 5 - 10 = 455 for the name. Name mode hides the code at width 0 and
                    ' leaves 600 - 75 = 525.
                    If pRicercaCodice Then
                        dgSospesiTot.TableStyles(0).GridColumnStyles(0).Width = 70 * XdimColonne
                        dgSospesiTot.TableStyles(0).GridColumnStyles(1).Width = dgSospesiTot.Width - (70 * XdimColonne + 60 * XdimColonne) - (5 * XdimColonne) - (10 * XdimColonne)
                    Else
                        dgSospesiTot.TableStyles(0).GridColumnStyles(0).Width = 0
                        dgSospesiTot.TableStyles(0).GridColumnStyles(1).Width = dgSospesiTot.Width - (60 * XdimColonne + 15 * XdimColonne)
                    End If

                    ' With 11 rows or fewer, the name column gets 15 more pixels.
                    If gDS.Tables.Item(pNomeTabella).DefaultView.Count <= 11 Then
                        dgSospesiTot.TableStyles(0).GridColumnStyles(1).Width += 15
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("ResizeColumns. Errore: " & ex.Message)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Sets pRicercaCodice from the fifth button's label, sizes the code and name columns for that
    ''' mode, then swaps the label to the other mode. It always ends, even after an error, by
    ''' rebinding through BindList and focusing the search box.
    ''' </summary>
    Private Sub AttivaDisattivaCodice()
        Dim newTableStyle As New DataGridTableStyle
        Dim newColumn0 As New DataGridTextBoxColumn
        Dim newColumn1 As New DataGridTextBoxColumn

        Try
            pDisattivaRicerca = True
            ' The search text is cleared so an old code or name does not filter in the new mode.
            cRicerca.Text = ""
            pDisattivaRicerca = False

            pRicercaCodice = LantaviaPulsantiera1.TestoPulsante05 = "R.Cod."

            If gDS.Tables.Contains(pNomeTabella) Then
                If Not gDS.Tables.Item(pNomeTabella) Is Nothing Then

                    ' The style is fetched by table name, so SistemaDataGrid must have built it
                    ' for pNomeTabella first.
                    newTableStyle = dgSospesiTot.TableStyles(pNomeTabella)
                    newColumn0 = newTableStyle.GridColumnStyles(0)
                    newColumn1 = newTableStyle.GridColumnStyles(1)

                    If pRicercaCodice Then
                        If gCodCliLen > 0 Then

                        End If
                        newColumn0.Width = 70 * XdimColonne
                        ' More than 11 rows takes 20 more units off the name column. Code mode
                        ' with width 600 and XdimColonne 1 gives 430 with more than 11 rows and
                        ' 450 otherwise.
                        If Not pDs Is Nothing AndAlso pDs.Count > 11 Then
                            newColumn1.Width = dgSospesiTot.Width - (70 * XdimColonne + 60 * XdimColonne) - (10 * XdimColonne) - (30 * XdimColonne)
                        Else
                            newColumn1.Width = dgSospesiTot.Width - (70 * XdimColonne + 60 * XdimColonne) - (10 * XdimColonne) - (10 * XdimColonne)
                        End If

                        LantaviaPulsantiera1.TestoPulsante05 = "R.Nome"
                    Else
                        newColumn0.Width = 0
                        ' Name mode, same example: 500 with more than 11 rows, 520 otherwise.
                        If Not pDs Is Nothing AndAlso pDs.Count > 11 Then
                            newColumn1.Width = dgSospesiTot.Width - (60 * XdimColonne) - (40 * XdimColonne)
                        Else
                            newColumn1.Width = dgSospesiTot.Width - (60 * XdimColonne) - (20 * XdimColonne)
                        End If

                        LantaviaPulsantiera1.TestoPulsante05 = "R.Cod."
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Creditori-AttivaDisattivaCodice. Errore:" & ex.Message)
        Finally
            BindList()
            cRicerca.Focus()
        End Try


    End Sub

    ''' <summary>
    ''' Makes Idx the current row, highlights it and refreshes the extra description label.
    ''' </summary>
    Private Sub SelezionaRiga(ByVal Idx As Integer)
        dgSospesiTot.CurrentRowIndex = Idx
        dgSospesiTot.Select(Idx)
        UlterioreDescrizione()
    End Sub

    ''' <summary>
    ''' Fills LUlterioreDes from the current row of pDs with the first non-blank of delivery
    ''' address, address and second business name. The text is always exactly 35 characters, padded
    ''' or cut; e.g. a 50-character address shows its first 35. An empty list or a missing table
    ''' blanks the label.
    ''' </summary>
    Private Sub UlterioreDescrizione()
        Dim DESTIndirizzo As String
        Dim Indirizzo As String
        Dim RagioneSociale2 As String

        If gDS.Tables.Contains(pNomeTabella) Then
            If Not gDS.Tables.Item(pNomeTabella) Is Nothing Then
                If Me.dgSospesiTot.BindingContext.Item(dgSospesiTot.DataSource).Count > 0 Then

                    ' Reads pDs by the grid's row index, which matches only while pDs is the
                    ' grid's DataSource.
                    RagioneSociale2 = Trim(ChkNull(pDs.Item(dgSospesiTot.CurrentRowIndex)("RagioneSociale2"), ""))
                    Indirizzo = Trim(ChkNull(pDs.Item(dgSospesiTot.CurrentRowIndex)("Indirizzo"), ""))
                    DESTIndirizzo = Trim(ChkNull(pDs.Item(dgSospesiTot.CurrentRowIndex)("DESTIndirizzo"), ""))

                    If DESTIndirizzo <> "" Then
                        LUlterioreDes.Text = DESTIndirizzo.PadRight(35).Substring(0, 35)
                    ElseIf Indirizzo <> "" Then
                        LUlterioreDes.Text = Indirizzo.PadRight(35).Substring(0, 35)
                    Else
                        LUlterioreDes.Text = RagioneSociale2.PadRight(35).Substring(0, 35)
                    End If

                Else
                    LUlterioreDes.Text = ""
                End If
            Else
                LUlterioreDes.Text = ""
            End If
        Else
            LUlterioreDes.Text = ""
        End If
    End Sub

    Private Sub CloseMe()
        ' The on-screen keyboard is closed before the form.
        If LantaviaTitolo1.TastieraAttiva Then
            LantaviaTitolo1.AttivaTastiera()
        End If

        Me.Close()
    End Sub

    Private Sub dgSospesiTot_CurrentCellChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgSospesiTot.CurrentCellChanged
        ' Row changes caused by rebinding are skipped; for user moves, errors from selecting or
        ' reading the row are ignored.
        If Not inBind Then
            On Error Resume Next
            SelezionaRiga(dgSospesiTot.CurrentRowIndex)
            On Error GoTo 0
        End If
    End Sub

    Private Sub dgSospesiTot_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgSospesiTot.Click
        ' Focus goes back to the search box, so keys keep reaching it after a click on the grid.
        cRicerca.Focus()
    End Sub

    Private Sub cRicerca_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cRicerca.LostFocus
        If LantaviaTitolo1.TastieraAttiva Then
            LantaviaTitolo1.AttivaTastiera()
        End If

    End Sub

    ''' <summary>
    ''' In code search with a fixed code length, the box behaves like a right-aligned numeric field.
    ''' With gCodCliLen 6, typing 12 becomes 000012; typing 3 next gives 0000123, seven characters,
    ''' and the first is dropped to give 000123. Six zeros clear the box. Setting Text fires this
    ''' handler again, and that stops once the length equals gCodCliLen.
    ''' </summary>
    Private Sub cRicerca_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cRicerca.TextChanged
        If pRicercaCodice And gCodCliLen > 0 Then
            If cRicerca.Text = "".PadLeft(gCodCliLen, "0"c) Then cRicerca.Text = ""
            If cRicerca.TextLength > 0 Then
                ' Text made only of zeros is not padded, so leading zeros can be typed until they
                ' fill the length and clear the box.
                If cRicerca.TextLength < gCodCliLen And cRicerca.Text <> "".PadLeft(cRicerca.TextLength, "0"c) Then
                    cRicerca.Text = cRicerca.Text.Trim.PadLeft(gCodCliLen, "0"c)
                ElseIf cRicerca.TextLength > gCodCliLen Then
                    cRicerca.Text = cRicerca.Text.Substring(1)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Binds only once a search is armed and the box still holds the text captured then; BindList
    ''' turns the timer off. If the text changed, the timer keeps running without binding.
    ''' </summary>
    Private Sub cTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cTimer.Tick
        System.Windows.Forms.Application.DoEvents()
        If pInviato Then
            If pRicerca = cRicerca.Text.Trim Then BindList()
        Else
            Exit Sub
        End If

    End Sub

    Private Sub cRicerca_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cRicerca.KeyUp
    End Sub

    ''' <summary>
    ''' Filters a new view of pNomeTabella by the search box, binds it as pDs and selects its first
    ''' row; an empty box rebinds the unfiltered view. inBind is held and the timer stopped for the
    ''' whole run.
    ''' </summary>
    Private Sub BindList()
        Dim dtv As DataView

        inBind = True
        cTimer.Enabled = False
        Cursor.Current = Cursors.WaitCursor

        If gDS.Tables.Contains(pNomeTabella) Then
            If Not gDS.Tables.Item(pNomeTabella) Is Nothing Then

                If cRicerca.Text.Trim <> "" Then
                    dtv = New DataView((gDS.Tables.Item(pNomeTabella)))
                    ' The grid is detached before the new view is built and attached.
                    dgSospesiTot.DataSource = Nothing
                    If pRicercaCodice Then
                        ' Code search shows every code at or after the typed one, sorted by code,
                        ' so the list starts at the nearest match; single quotes are doubled for
                        ' the filter expression.
                        dtv.RowFilter = "Codice >= '" & cRicerca.Text.Trim.Replace("'", "''") & "'"
                        dtv.Sort = "Codice"
                    Else
                        Dim Errore As Boolean
                        Try
                            Errore = False
                            ' The expression is RagioneSociale1 followed by the gRicercaDesCLI
                            ' pattern, with the result of PreparaRICERCA filled into it; a filter
                            ' the DataView cannot parse throws here.
                            dtv.RowFilter = String.Format("RagioneSociale1 " & gRicercaDesCLI, PreparaRICERCA(cRicerca.Text))
                        Catch ex As Exception
                            Errore = True
                            MessageBox.Show("Campo ricerca non valido", "Ricerca Cliente", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        Finally
                            ' A rejected filter clears the box and the view's filter, so all rows
                            ' show.
                            If Errore Then
                                cRicerca.Text = ""
                                dtv.RowFilter = ""
                            End If
                        End Try
                        dtv.Sort = "RagioneSociale1"
                    End If
                    pDs = dtv

                    dgSospesiTot.DataSource = pDs

                    ' A non-empty pSort replaces the sort set above.
                    If pSort <> "" Then
                        pDs.Sort = pSort
                    End If

                    If pDs.Count > 0 Then
                        SelezionaRiga(0)
                    End If
                Else
                    ' Empty search: if pSort is set and differs from the current sort, the
                    ' unfiltered view is sorted by it; otherwise the view keeps the query order
                    ' and its first row is selected.
                    If pSort <> "" AndAlso pDs.Sort <> pSort Then

                        dtv = New DataView((gDS.Tables.Item(pNomeTabella)))
                        dtv.RowFilter = ""
                        pDs = dtv
                        pDs.Sort = pSort
                        dgSospesiTot.DataSource = pDs
                    Else
                        ' The old view is checked for rows before its first row is selected, ahead
                        ' of the rebinding.
                        If pDs.Count <> 0 Then
                            SelezionaRiga(0)
                        End If
                        dtv = New DataView((gDS.Tables.Item(pNomeTabella)))
                        dtv.RowFilter = ""
                        pDs = dtv
                        dgSospesiTot.DataSource = pDs
                        SelezionaRiga(0)
                    End If

                End If
                dgSospesiTot.Refresh()
            End If

        End If

        Cursor.Current = Cursors.Default
        inBind = False
    End Sub
    ''' <summary>
    ''' Handles keys for the grid and the search box. The shortcut key, when set, starts collection.
    ''' In the search box, Enter with the on-screen keyboard hidden opens the context menu if the
    ''' box is blank and otherwise arms the timed search; with the keyboard shown, Enter closes it.
    ''' Other keys pass through unchanged.
    ''' </summary>
    Private Sub TastoPremuto(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dgSospesiTot.KeyPress, _
                                                                                                                       cRicerca.KeyPress
        If Not Me.Visible Then Exit Sub
        If gTastoSceltaRapida > 0 AndAlso Asc(e.KeyChar) = gTastoSceltaRapida Then
            MI1_Click(Nothing, System.EventArgs.Empty)
            Exit Sub
        End If
        If cRicerca.Focused Then
            Select Case Asc(e.KeyChar)
                Case 13
                    If Not LantaviaTitolo1.pbTastiera.Visible Then
                        e.Handled = True
                        If cRicerca.Text.Trim = "" Then
                            Dim c As Point
                            c.X = 0
                            c.Y = 0
                            CM.Show(cRicerca, c)
                        Else
                            ' pInviato is cleared first so a tick during DoEvents finds no search;
                            ' focus moves to the grid, and only then is the timer restarted and
                            ' the search armed.
                            If Not pDisattivaRicerca Then
                                pInviato = False
                                pRicerca = cRicerca.Text.Trim
                                cTimer.Enabled = False
                                dgSospesiTot.Focus()
                                System.Windows.Forms.Application.DoEvents()
                                cTimer.Enabled = True
                                pInviato = True
                            End If

                        End If
                    Else
                        e.Handled = True
                        If LantaviaTitolo1.TastieraAttiva Then
                            LantaviaTitolo1.AttivaTastiera()
                        End If
                    End If
            End Select
        Else
            ' Outside the search box, Enter opens the context menu only while the button bar is
            ' enabled, that is, not during an action.
            If Not LantaviaTitolo1.pbTastiera.Visible Then
                If Asc(e.KeyChar) = 13 And LantaviaPulsantiera1.pnPulsanti.Enabled Then
                    e.Handled = True
                    Dim c As Point
                    c.X = 0
                    c.Y = 0
                    CM.Show(cRicerca, c)
                End If
            Else
                e.Handled = True
                If LantaviaTitolo1.TastieraAttiva Then
                    LantaviaTitolo1.AttivaTastiera()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Context menu items run the same actions as the button bar.
    ''' </summary>
    Private Sub MI1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI1.Click
        IncassoSospesi()
    End Sub

    Private Sub MI2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI2.Click
        MessaggiCliente()
    End Sub

    Private Sub MI3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI3.Click
        VisuaSospesiScaduti()
    End Sub

    Private Sub MI4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI4.Click
        AttivaDisattivaCodice()
    End Sub

    Private Sub MI5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI5.Click
        Esci()
    End Sub

    Private Sub btnCerca_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCerca.Click
        ' Progressive search opens the keyboard and focuses the box; otherwise the current text is
        ' captured and the timed search is armed as for Enter.
        If gRicercaProgressiva Then
            If Not LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
            cRicerca.Focus()
        Else
            If Not pDisattivaRicerca Then
                pInviato = False
                pRicerca = cRicerca.Text.Trim
                cTimer.Enabled = False
                System.Windows.Forms.Application.DoEvents()
                cTimer.Enabled = True
                pInviato = True
            End If
        End If
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante01(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante01
        'Esci dalla finestra di ricerca
        Esci()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante02(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante02
        IncassoSospesi()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante03(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante03
        MessaggiCliente()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante04(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante04
        VisuaSospesiScaduti()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante05(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante05
        AttivaDisattivaCodice()
    End Sub

    Private Sub Esci()
        CloseMe()
    End Sub

    ''' <summary>
    ''' Loads only overdue totals; if there are none, it reloads all customers and warns. Each call
    ''' loads the overdue set again rather than toggling. The grid style is rebuilt because the
    ''' table name may have changed, and the search box is cleared without starting a search.
    ''' </summary>
    Private Sub VisuaSospesiScaduti()
        LantaviaPulsantiera1.Disabilita()
        If Not LoadSospesi_GroupByCliente(True) Then
            LoadSospesi_GroupByCliente(False)
            MessageBox.Show("Nessun sospeso SCADUTO!", "SOSPESI SCADUTI", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        Else
            System.Windows.Forms.Application.DoEvents()
        End If
        SistemaDataGrid()
        ResizeColumns()
        If pDs.Count > 0 Then
            SelezionaRiga(0)
        End If
        pDisattivaRicerca = True
        cRicerca.Text = ""
        pDisattivaRicerca = False

        LantaviaPulsantiera1.Abilita()
    End Sub

    ''' <summary>
    ''' Collects payment for the customer on the current row. Returns early on an empty list or when
    ''' no row is current; the button bar stays disabled while it runs.
    ''' </summary>
    Private Sub IncassoSospesi()

        Dim XCliente As Integer
        Dim XRagioneSocialeCliente As String
        Dim Rc As Boolean

        If pDs.Count <= 0 Then
            Exit Sub
        End If

        If dgSospesiTot.CurrentRowIndex < 0 Then
            Exit Sub
        End If
        LantaviaPulsantiera1.Disabilita()

        Dim idx As Int16
        idx = dgSospesiTot.CurrentRowIndex

        ' In code search, CTRLCodiceScelto checks the typed text against the row's code and name
        ' cells; if it returns False, the action is abandoned.
        If pRicercaCodice Then
            If Not CTRLCodiceScelto(cRicerca.Text, _
                                    dgSospesiTot.Item(idx, 0), dgSospesiTot.Item(idx, 1), _
                                    "Cliente", gCodCliLen > 0) Then
                LantaviaPulsantiera1.Abilita()
                Exit Sub
            End If
        End If

        ' With open-item management, the customer's sospesi dialog opens and the totals are then
        ' reloaded in the same mode, falling back to all customers if the overdue list is now
        ' empty. Otherwise the collection and its print routine run, and the list is not reloaded.
        If gGestionePartiteAperte Then
            formSospesi_ShowDialog(pDs(idx)("Cliente"), False)
            Rc = LoadSospesi_GroupByCliente(pSoloScaduti)
            If Not Rc And pSoloScaduti Then
                LoadSospesi_GroupByCliente(False)
            End If

            SistemaDataGrid()
            ResizeColumns()
        Else
            XCliente = pDs(idx)("Cliente")
            XRagioneSocialeCliente = pDs(idx)("RagioneSociale1")

            GestioneINCASSO(-1, XCliente, XRagioneSocialeCliente, 0)
            GestioneStampaINCASSI(XCliente, XRagioneSocialeCliente, False)
        End If
        ' Selection goes back to the first row and the search box is cleared.
        If pDs.Count > 0 Then
            SelezionaRiga(0)
        End If
        pDisattivaRicerca = True
        cRicerca.Text = ""
        pDisattivaRicerca = False

        LantaviaPulsantiera1.Abilita()
    End Sub

    ''' <summary>
    ''' Opens the messages dialog for the current row's customer, then reselects the same row and
    ''' clears the search box. Does nothing on an empty list or when no row is current.
    ''' </summary>
    Private Sub MessaggiCliente()
        If pDs.Count <= 0 Then
            Exit Sub
        End If

        If dgSospesiTot.CurrentRowIndex < 0 Then
            Exit Sub
        End If
        LantaviaPulsantiera1.Disabilita()
        Dim f As frmMessaggiClienti
        Dim Riga As Int16
        Riga = dgSospesiTot.CurrentRowIndex
        f = New frmMessaggiClienti(pDs(Riga)("Cliente"))
        f.ShowDialog()
        f.Dispose()
        SelezionaRiga(Riga)
        pDisattivaRicerca = True
        cRicerca.Text = ""
        pDisattivaRicerca = False

        LantaviaPulsantiera1.Abilita()
    End Sub
End Class
