''' <summary>
''' Lists the current agent's selectable customers in a grid, narrows them with a search box, and
''' runs per-customer actions on the selected row. LoadMe must run before the form is used: it
''' reloads the "Clienti" table into gDS, binds pDs, builds the column styles in SettaGrid, then
''' lets AttivaDisattivaCodice set the search mode and call BindList. BindList rebuilds pDs from the
''' box text, filtering by code or by name, and selects row 0, which refreshes the extra-description
''' label. The inBind and pDisattivaRicerca flags keep grid events and text changes from rebinding
''' while code itself rebinds or clears the box. Each action disables the button bar, opens a dialog
''' for the current row of pDs, re-enables the bar and, for edits, rebuilds the view.
''' </summary>
Public Class frmClienti
    ''' <summary>
    ''' Filled in the constructor from FullScreen.GetCapture, read while this form briefly holds the
    ''' mouse capture.
    ''' </summary>
    Friend hWndClienti As IntPtr
    Dim pProcessKey As Boolean
    ''' <summary>
    ''' View the grid shows; BindList, NuovoCliente and ModificaCliente replace it.
    ''' dgClienti.CurrentRowIndex is used as an index into this view, so it has to be the grid's
    ''' current DataSource whenever a row is read.
    ''' </summary>
    Dim pDs As DataView
    ''' <summary>
    ''' True while a DataSource is being swapped, so dgClienti_CurrentCellChanged skips
    ''' SelezionaRiga on a view that is only half bound.
    ''' </summary>
    Dim inBind As Boolean
    ''' <summary>
    ''' Set around code that empties cRicerca so that TextChanged does not run BindList; while it is
    ''' set, Enter and btnCerca also submit nothing.
    ''' </summary>
    Dim pDisattivaRicerca As Boolean
    ''' <summary>
    ''' Together with pRicerca it is the pending submit that cTimer_Tick checks: the flag is set
    ''' last, after the text has been stored and the timer started.
    ''' </summary>
    Dim pInviato As Boolean
    Dim pRicerca As String
    ''' <summary>
    ''' Multiplier of 1 or 2 for the fixed pixel widths in SettaGrid and AttivaDisattivaCodice,
    ''' chosen in LoadMe from cApp(Me).
    ''' </summary>
    Dim XdimColonna As Int16
    ''' <summary>
    ''' When not empty, BindList applies it over the default sort.
    ''' </summary>
    Dim pSort As String
    Dim pFind As String
    ''' <summary>
    ''' True means the box searches by Codice and the code column is visible; AttivaDisattivaCodice
    ''' flips it each time it runs.
    ''' </summary>
    Dim pRicercaCodice As Boolean
    ''' <summary>
    ''' Primary screen width at the last check; Paint compares it with the current width to resize
    ''' the name column.
    ''' </summary>
    Dim mWidth As Integer = 0

    Public Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent
        Me.Capture = True
        ' Capture is set only so that FullScreen.GetCapture can be read, and is released on the
        ' next line.
        Me.hWndClienti = FullScreen.GetCapture
        Me.Capture = False

        dgClienti.RowHeadersVisible = False
        LUlterioreDes.BackColor = Color.FromArgb(255, 255, 192)
    End Sub

    ''' <summary>
    ''' Same keyboard handling as CloseMe and the search box's LostFocus, skipped when gTastiera is
    ''' set.
    ''' </summary>
    Private Sub frmClienti_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        If Not gTastiera Then
            If LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
        End If
    End Sub

    Private Sub frmClienti_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        cApp.InfoTastiera(Me.LantaviaTitolo1)
        If e.KeyCode = Keys.Escape Then
            Esci()
            Return
        End If
    End Sub

    Private Sub frmClienti_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mWidth = Screen.PrimaryScreen.Bounds.Width
        Me.LantaviaPulsantiera1.CartellaApplicazione = gAppPath
        Me.LantaviaPulsantiera1.CorrezioneDPI = cApp(Me)
        ' Six buttons always, plus two for new-customer handling and one for cheques. With both
        ' flags set the count is 9, with slots 7 "Nuo.Cl.", 8 "Eli.Cl." and 9 "Assegni"; with
        ' cheques only it is 7, and "Assegni" moves to slot 7. EseguiPulsante07 follows the same
        ' rule.
        Me.LantaviaPulsantiera1.PulsantiAbilitati = 6
        If gGestioneClienteNuovo Then Me.LantaviaPulsantiera1.PulsantiAbilitati += 2
        If gGestioneAssegni Then Me.LantaviaPulsantiera1.PulsantiAbilitati += 1
        Me.LantaviaPulsantiera1.TestoPulsante01 = "Esci"
        Me.LantaviaPulsantiera1.TestoPulsante02 = "Docum."
        Me.LantaviaPulsantiera1.TestoPulsante03 = "Sospesi"
        Me.LantaviaPulsantiera1.TestoPulsante04 = "Note"
        Me.LantaviaPulsantiera1.TestoPulsante05 = "R.Cod."
        Me.LantaviaPulsantiera1.TestoPulsante06 = "Mod.Cl."
        If gGestioneClienteNuovo Then
            Me.LantaviaPulsantiera1.TestoPulsante07 = "Nuo.Cl."
            Me.LantaviaPulsantiera1.TestoPulsante08 = "Eli.Cl."
            If gGestioneAssegni Then Me.LantaviaPulsantiera1.TestoPulsante09 = "Assegni"
        Else
            If gGestioneAssegni Then Me.LantaviaPulsantiera1.TestoPulsante07 = "Assegni"
        End If

        ' MI7, MI3 and MI5 are given no text and disabled when their feature is off, matching the
        ' buttons that are left out above.
        If gGestioneAssegni Then
            MI7.Text = "Assegni emessi"
            MI7.Enabled = True
        Else
            MI7.Text = ""
            MI7.Enabled = False
        End If
        If gGestioneClienteNuovo Then
            MI3.Text = "Nuovo Cliente"
            MI5.Text = "Elimina Nuovo Cliente"
            MI3.Enabled = True
            MI5.Enabled = True
        Else
            MI3.Text = ""
            MI5.Text = ""
            MI3.Enabled = False
            MI5.Enabled = False
        End If
        System.Windows.Forms.Application.DoEvents()
        ' The instance is published in formClienti only after every control has been set up.
        formClienti = Me
    End Sub

    Private Sub frmClienti_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' mWidth is updated before SettaGrid runs, because SettaGrid calls Me.Refresh, which
        ' paints again; the second Paint then finds equal widths and does not recurse.
        If mWidth <> Screen.PrimaryScreen.Bounds.Width Then
            mWidth = Screen.PrimaryScreen.Bounds.Width
            SettaGrid()
        End If
    End Sub
    ''' <summary>
    ''' The button text shows the search mode: in progressive mode btnCerca opens the keyboard,
    ''' otherwise it submits the box.
    ''' </summary>
    Private Sub frmClienti_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        cApp.InfoTastiera(LantaviaTitolo1)
        If gRicercaProgressiva Then
            btnCerca.Text = "ABC..."
        Else
            btnCerca.Text = "Cerca"
        End If
        cRicerca.Focus()
    End Sub
    ''' <summary>
    ''' Resets all search state, reloads the customer list from the database and binds it. Each call
    ''' drops the cached table, so the list is rebuilt every time the form is loaded.
    ''' </summary>
    Friend Sub LoadMe()
        ' Mono's DataGrid takes a current row only once it has its window, inside the form's, and
        ' this runs before the form is shown.
        Dim hForm As IntPtr = Handle
        Dim hGriglia As IntPtr = dgClienti.Handle
        If cApp(Me) = 2 Then
            XdimColonna = 2
        Else
            XdimColonna = 1
        End If
        ' The form stays disabled until binding is done, so no key or click reaches the handlers
        ' while pDs and the styles are inconsistent.
        Me.Enabled = False
        pProcessKey = False
        pInviato = False
        inBind = False
        pDisattivaRicerca = False
        pRicerca = ""
        pRicercaCodice = False
        pSort = ""
        pFind = ""
        cRicerca.Text = ""
        ' Removing the table first means the check below is always true, so the query runs on
        ' every call.
        If Not IsNothing(gDS.Tables("Clienti")) Then gDS.Tables.Remove("Clienti")
        If IsNothing(gDS.Tables("Clienti")) Then
            Dim mOrder As String
            ' pRicercaCodice is set to the opposite of the wanted mode because
            ' AttivaDisattivaCodice flips it once below. "C" therefore ends with code search and a
            ' visible Codice column; "D" ends with name search and the code hidden.
            Select Case gRicercaClientiDefault
                Case "C"
                    ' Chiave
                    mOrder = "Codice"
                    pRicercaCodice = False
                Case "D"
                    ' Descrizione
                    mOrder = "RagioneSociale1"
                    pRicercaCodice = True
            End Select
            ' RagioneSociale1 shows the destination name unless DESTRagSoc is a single space. The
            ' left join keeps customers that have no ClientiAltro row, with null TipoDocumento and
            ' Note. Only customers that are selectable and belong to gAgente are returned, in the
            ' order chosen above.
            LoadData.LoadDSTable(gDS, "SELECT Clienti.Cliente, Clienti.Codice, case when clienti.DESTRagSoc=' ' then Clienti.RagioneSociale1 else clienti.DESTRagSoc  end as RagioneSociale1, Clienti.RagioneSociale2, Clienti.Indirizzo, Clienti.DESTIndirizzo, ClientiAltro.TipoDocumento, ClientiAltro.Note, clienti.DestComune, Clienti.Comune FROM Clienti LEFT OUTER JOIN ClientiAltro ON ClientiAltro.Cliente = Clienti.Cliente WHERE Clienti.Selezionabile <> 0 AND Clienti.Agente = " & gAgente & " ORDER BY " & mOrder, "Clienti")
        End If
        pDs = New DataView(gDS.Tables("Clienti"))
        ' inBind stops dgClienti_CurrentCellChanged from selecting rows while the new source is
        ' attached.
        inBind = True
        dgClienti.DataSource = pDs
        inBind = False
        SettaGrid()
        ' Needs the table style from SettaGrid. It also empties the box and runs BindList, which
        ' binds a fresh unfiltered view and selects row 0.
        AttivaDisattivaCodice()
        If dgClienti.BindingContext(dgClienti.DataSource).Count > 0 Then
            SelezionaRiga(0)
        End If
        dgClienti.Refresh()
        Me.Enabled = True
        Me.cRicerca.Focus()
    End Sub
    ''' <summary>
    ''' Builds the two-column style once: Codice starts with width 0 (hidden), and RagioneSociale1
    ''' fills the grid minus 53×XdimColonna pixels, e.g. 400 − 53 = 347 with a factor of 1. Later
    ''' calls only resize the name column and leave the code column's width as it is.
    ''' </summary>
    Private Sub SettaGrid()
        Me.Refresh()
        If dgClienti.TableStyles.Count = 0 Then
            Dim mTableStyle As New DataGridTableStyle
            Dim mColumnStyle As New DataGridTextBoxColumn

            ' The style applies only because this name equals the bound table's name; the views in
            ' pDs all sit over gDS.Tables("Clienti").
            mTableStyle.MappingName = "Clienti"

            mColumnStyle = New DataGridTextBoxColumn
            mColumnStyle.MappingName = "Codice"
            mColumnStyle.HeaderText = "Codice"
            mColumnStyle.Width = 0
            mColumnStyle.NullText = ""
            mTableStyle.GridColumnStyles.Add(mColumnStyle)
            mColumnStyle = New DataGridTextBoxColumn
            mColumnStyle.MappingName = "RagioneSociale1"
            mColumnStyle.HeaderText = "Ragione Sociale"
            mColumnStyle.Width = dgClienti.ClientSize.Width - (53 * XdimColonna)
            mColumnStyle.NullText = ""
            mTableStyle.GridColumnStyles.Add(mColumnStyle)
            dgClienti.TableStyles.Add(mTableStyle)
        Else
            dgClienti.TableStyles(0).GridColumnStyles(1).Width = dgClienti.ClientSize.Width - (53 * XdimColonna)
        End If
    End Sub

    ''' <summary>
    ''' Switches between code and name search. With a factor of 1 and a 400-pixel grid, code mode
    ''' gives Codice 70 and name 312 (400 − 70 − 18), while name mode gives Codice 0 and name 382.
    ''' Button 5's text names the mode that the next press switches to. The box is emptied quietly,
    ''' and BindList runs in Finally even when the style lookup fails.
    ''' </summary>
    Private Sub AttivaDisattivaCodice()
        Dim mTableStyle As New DataGridTableStyle
        Dim mColumnCodice As New DataGridTextBoxColumn
        Dim mColumnNome As New DataGridTextBoxColumn
        Try
            pDisattivaRicerca = True
            cRicerca.Text = ""
            pDisattivaRicerca = False

            mTableStyle = dgClienti.TableStyles("Clienti")
            mColumnCodice = CType(mTableStyle.GridColumnStyles(0), DataGridTextBoxColumn)
            mColumnNome = CType(mTableStyle.GridColumnStyles(1), DataGridTextBoxColumn)

            If pRicercaCodice = False Then
                mColumnCodice.Width = 70 * XdimColonna
                mColumnNome.Width = dgClienti.ClientSize.Width - mColumnCodice.Width - (18 * XdimColonna)
                pRicercaCodice = True
                Me.LantaviaPulsantiera1.TestoPulsante05 = "R.Nome"
            Else
                mColumnCodice.Width = 0
                mColumnNome.Width = dgClienti.ClientSize.Width - mColumnCodice.Width - (18 * XdimColonna)
                pRicercaCodice = False
                Me.LantaviaPulsantiera1.TestoPulsante05 = "R.Cod."
            End If
        Catch ex As Exception
            MessageBox.Show("Clienti-AttivaDisattivaCodice. Errore:" & ex.Message)
        Finally
            BindList()
            Me.cRicerca.Focus()
        End Try
    End Sub
    ''' <summary>
    ''' Idx must be a valid row of pDs; the label is refreshed from that same row.
    ''' </summary>
    Private Sub SelezionaRiga(ByVal Idx As Integer)
        dgClienti.CurrentRowIndex = Idx
        dgClienti.Select(Idx)
        UlterioreDescrizione()
    End Sub
    ''' <summary>
    ''' Fills LUlterioreDes from the current row. The destination address and town come first, then
    ''' the main address and town, and last RagioneSociale2. mCOMUNE reads DESTComune and
    ''' mDESTCOMUNE reads Comune, so each address is paired with the town from its own source.
    ''' </summary>
    Private Sub UlterioreDescrizione()
        If dgClienti.BindingContext(dgClienti.DataSource).Count > 0 Then
            Dim mDestRagSoc As String = Trim(ChkNull(pDs.Item(dgClienti.CurrentRowIndex)("RagioneSociale2"), ""))
            Dim mDestIndirizzo As String = Trim(ChkNull(pDs.Item(dgClienti.CurrentRowIndex)("Indirizzo"), ""))
            Dim mDestDestIndirizzo As String = Trim(ChkNull(pDs.Item(dgClienti.CurrentRowIndex)("DESTIndirizzo"), ""))
            Dim mDESTCOMUNE As String = Trim(ChkNull(pDs.Item(dgClienti.CurrentRowIndex)("Comune"), ""))
            Dim mCOMUNE As String = Trim(ChkNull(pDs.Item(dgClienti.CurrentRowIndex)("DESTComune"), ""))
            If mDestDestIndirizzo <> "" Then
                ' PadRight(35).Substring(0, 35) cuts each part to 35 characters and pads shorter
                ' ones; Trim then removes the padding. A 40-character street keeps its first 35,
                ' and "Via Roma 1" stays as it is.
                LUlterioreDes.Text = mDestDestIndirizzo.PadRight(35).Substring(0, 35).Trim & " - " & mCOMUNE.PadRight(35).Substring(0, 35).Trim
            Else
                If mDestIndirizzo <> "" Then
                    LUlterioreDes.Text = mDestIndirizzo.PadRight(35).Substring(0, 35).Trim & " - " & mDESTCOMUNE.PadRight(35).Substring(0, 35).Trim
                Else
                    ' This branch is not trimmed, so the label always gets exactly 35 characters,
                    ' padded with spaces.
                    LUlterioreDes.Text = mDestRagSoc.PadRight(35).Substring(0, 35)
                End If

            End If

        Else
            LUlterioreDes.Text = ""
        End If
    End Sub
    Private Sub CloseMe()
        If LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
        Me.Close()
    End Sub

    Private Sub dgClienti_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgClienti.CurrentCellChanged
        ' Row changes made by BindList, LoadMe or the actions are ignored here. Any error from
        ' selecting the row is dropped by On Error Resume Next.
        If Not inBind Then
            On Error Resume Next
            SelezionaRiga(dgClienti.CurrentRowIndex)
            On Error GoTo 0
        End If
    End Sub

    Private Sub cRicerca_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cRicerca.GotFocus
        If Not gTastiera Then
            Application.DoEvents()
        End If
    End Sub

    Private Sub cRicerca_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cRicerca.LostFocus
        If LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
    End Sub
    Private Sub cRicerca_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cRicerca.TextChanged
        ' In code mode, entries are zero-padded to gCodCliLen. With a length of 6, typing "1"
        ' gives "000001"; typing "2" after it gives "0000012", which is longer than 6, so its
        ' first character is dropped and the result is "000012". A text of all zeros at full
        ' length empties the box, while a lone "0" is left alone. Each assignment raises
        ' TextChanged again, and the nested call finds a length of exactly 6 and stops there.
        If pRicercaCodice And gCodCliLen > 0 Then
            If cRicerca.Text = "".PadLeft(gCodCliLen, "0"c) Then cRicerca.Text = ""
            If cRicerca.TextLength > 0 Then
                If cRicerca.TextLength < gCodCliLen And cRicerca.Text <> "".PadLeft(cRicerca.TextLength, "0"c) Then
                    cRicerca.Text = cRicerca.Text.Trim.PadLeft(gCodCliLen, "0"c)
                ElseIf cRicerca.TextLength > gCodCliLen Then
                    cRicerca.Text = cRicerca.Text.Substring(1)
                End If
                ' A text set by code leaves the caret at its start: the next digit goes after the
                ' last one.
                cRicerca.SelectionStart = cRicerca.TextLength
            End If
        End If
        ' Progressive search rebinds on every change, including the nested changes caused by
        ' padding; code that clears the box sets pDisattivaRicerca to avoid this.
        If gRicercaProgressiva AndAlso Not pDisattivaRicerca Then
            BindList()
            ' Mono's DataGrid takes the focus into its cell when the current row is set: typing
            ' goes on in the box.
            cRicerca.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Rebinds only if the box still holds the text that was submitted. BindList turns the timer
    ''' off, so each submit binds at most once; if the text was edited in the meantime, the timer
    ''' keeps ticking without binding.
    ''' </summary>
    Private Sub cTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cTimer.Tick
        System.Windows.Forms.Application.DoEvents()
        If pInviato Then
            If pRicerca = Me.cRicerca.Text.Trim Then
                BindList()
            End If
        End If
    End Sub

    Private Sub BindList()
        Dim mViewDs As DataView
        Dim mErr As Boolean
        inBind = True

        ' Stops any pending submit, so a timer tick cannot rebind again after this call.
        cTimer.Enabled = False

        Cursor.Current = Cursors.WaitCursor

        If Me.cRicerca.Text.Trim <> "" Then
            mViewDs = New DataView(gDS.Tables("Clienti"))
            dgClienti.DataSource = Nothing
            If pRicercaCodice Then
                ' Text comparison with >=, so the list starts at the first code not below the
                ' entry and runs to the end of the table; "000120" shows 000120, 000121 and so on.
                ' Quotes are doubled to keep the filter expression valid.
                mViewDs.RowFilter = "Codice >= '" & cRicerca.Text.Trim().Replace("'", "''") & "'"
                mViewDs.Sort = "Codice"
            Else
                Try
                    mErr = False
                    ' The operator and pattern come from gRicercaDesCLI, a format string whose
                    ' placeholder receives PreparaRICERCA's result. A filter that cannot be parsed
                    ' throws, and then both the filter and the box are cleared. In progressive
                    ' mode, clearing the box runs BindList again with empty text.
                    mViewDs.RowFilter = String.Format("RagioneSociale1 " & gRicercaDesCLI, PreparaRICERCA(cRicerca.Text))
                Catch ex As Exception
                    mErr = True
                    MessageBox.Show("Campo ricerca non valido", "Ricerca Cliente", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Finally
                    If mErr Then
                        cRicerca.Text = ""
                        mViewDs.RowFilter = ""
                    End If
                End Try
                mViewDs.Sort = "RagioneSociale1"
            End If
            pDs = mViewDs
            dgClienti.DataSource = pDs
            If pSort <> "" Then pDs.Sort = pSort
            ' Any count other than zero counts as True, so row 0 is selected only in a view that
            ' is not empty.
            If pDs.Count Then
                SelezionaRiga(0)
            End If
        Else
            ' Empty box: if pSort is set and not yet applied, an unfiltered view sorted by pSort
            ' is bound without selecting a row. Otherwise the whole table is bound in table order
            ' and row 0 is selected.
            If pSort <> "" AndAlso pDs.Sort <> pSort Then
                mViewDs = New DataView(gDS.Tables("Clienti"))
                mViewDs.RowFilter = ""

                pDs = mViewDs
                pDs.Sort = pSort
                dgClienti.DataSource = pDs
            Else
                If pDs.Count Then
                    SelezionaRiga(0)
                End If
                mViewDs = New DataView(gDS.Tables("Clienti"))
                mViewDs.RowFilter = ""

                pDs = mViewDs
                dgClienti.DataSource = pDs
                SelezionaRiga(0)
            End If
        End If

        dgClienti.Refresh()

        Cursor.Current = Cursors.Default
        inBind = False
    End Sub

    ''' <summary>
    ''' Handles keys for both the box and the grid. Escape closes the form only while the button
    ''' panel is enabled, which it is not while an action dialog is open. Enter toggles the keyboard
    ''' when pbTastiera is visible; otherwise, from the grid or from an empty box, it shows CM at
    ''' the box's top-left corner.
    ''' </summary>
    Private Sub TastoPremuto(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cRicerca.KeyPress, dgClienti.KeyPress
        If Not Me.Visible Then Return
        If Me.cRicerca.Focused Then
            If Asc(e.KeyChar) = 27 And LantaviaPulsantiera1.pnPulsanti.Enabled Then
                e.Handled = True
                CloseMe()
            ElseIf Asc(e.KeyChar) = 13 Then
                If Not LantaviaTitolo1.pbTastiera.Visible Then
                    e.Handled = True
                    If Me.cRicerca.Text.Trim = "" Then
                        Dim p As New Point
                        p.X = 0
                        p.Y = 0
                        CM.Show(cRicerca, p)
                    Else
                        If pDisattivaRicerca Then Return
                        ' Order matters: pInviato is cleared and the timer stopped before
                        ' DoEvents, so a tick left over from an earlier submit sees no pending
                        ' search; pInviato is set again only after the timer restarts.
                        pInviato = False
                        pRicerca = Me.cRicerca.Text.Trim
                        cTimer.Enabled = False

                        dgClienti.Focus()
                        System.Windows.Forms.Application.DoEvents()
                        Me.cTimer.Enabled = True
                        pInviato = True
                    End If
                Else
                    e.Handled = True
                    If LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
                End If
            End If
        Else
            If (Asc(e.KeyChar) = 27 And LantaviaPulsantiera1.pnPulsanti.Enabled) Then
                e.Handled = True
                CloseMe()
            ElseIf Asc(e.KeyChar) = 13 Then
                If Not LantaviaTitolo1.pbTastiera.Visible Then
                    e.Handled = True
                    Dim p As New Point
                    p.X = 0
                    p.Y = 0
                    CM.Show(cRicerca, p)
                Else
                    e.Handled = True
                    If LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
                End If
            End If
        End If
    End Sub
    Private Sub cRicerca_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cRicerca.KeyUp
    End Sub
    ''' <summary>
    ''' A click picks a row directly, so the search text is emptied quietly rather than left out of
    ''' step with the list.
    ''' </summary>
    Private Sub dgClienti_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgClienti.Click
        pDisattivaRicerca = True
        cRicerca.Text = ""
        pDisattivaRicerca = False
    End Sub
    Private Sub MI1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI1.Click
        GestioneDocumento()
    End Sub
    Private Sub MI2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI2.Click
        SospesiCliente()
    End Sub
    Private Sub MI3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI3.Click
        NuovoCliente()
    End Sub
    Private Sub MI4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI4.Click
        ModificaCliente()
    End Sub
    Private Sub MI5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI5.Click
        EliminaCliente()
    End Sub
    Private Sub MI6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI6.Click
        MessaggiCliente()
    End Sub
    Private Sub MI7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI7.Click
        GestioneAssegni()
    End Sub
    ''' <summary>
    ''' Same toggle as button 5.
    ''' </summary>
    Private Sub MI8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI8.Click
        AttivaDisattivaCodice()
    End Sub

    Private Sub MI9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI9.Click
        Esci()
    End Sub

#Region "Gestione Documenti"
    ''' <summary>
    ''' Passes the current row's id, code, name, document type and trimmed note to
    ''' modDocumenti.GestioneDocumenti. It returns early when the view is empty or no row is
    ''' current.
    ''' </summary>
    Private Sub GestDoc()
        Dim mCliente As Integer
        Dim mCodClie As String
        Dim mDes As String
        Dim mDoc As String
        Dim mNote As String
        Dim mIDX As Integer = dgClienti.CurrentRowIndex
        If pDs.Count <= 0 Then Return
        If mIDX < 0 Then Return
        mCliente = pDs.Item(mIDX)("Cliente")
        mCodClie = pDs.Item(mIDX)("Codice")
        mDes = pDs.Item(mIDX)("RagioneSociale1")
        mDoc = ChkNull(pDs.Item(mIDX)("TipoDocumento"), "")
        mNote = Trim(ChkNull(pDs.Item(mIDX)("Note"), ""))
        modDocumenti.GestioneDocumenti(mCliente, mCodClie, mDes, mDoc, mNote, Me)
        ' When the note is still empty after the call, the row's Note becomes an empty string
        ' instead of null.
        If mNote = "" Then pDs(mIDX)("Note") = ""
        ' For codes starting with "999", the box is set to "0" and then emptied, so TextChanged
        ' fires with search enabled even when the box was already empty; in progressive mode this
        ' rebuilds the list. Other codes are cleared quietly.
        If mCodClie.StartsWith("999") Then
            cRicerca.Text = "0"
            cRicerca.Text = ""
        Else
            pDisattivaRicerca = True
            cRicerca.Text = ""
            pDisattivaRicerca = False
        End If
    End Sub
#End Region
    Private Sub btnCerca_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCerca.Click
        ' In progressive mode the button only opens the keyboard, because typing already searches.
        If gRicercaProgressiva Then
            LantaviaTitolo1.AttivaTastiera()
            cRicerca.Focus()
            Return
        End If
        ' Same deferred submit as Enter in TastoPremuto, with the same order of flag, timer and
        ' DoEvents.
        If pDisattivaRicerca Then Return
        If Me.cRicerca.Text.Trim = "" Then Return
        pInviato = False
        pRicerca = Me.cRicerca.Text.Trim
        cTimer.Enabled = False

        dgClienti.Focus()
        System.Windows.Forms.Application.DoEvents()
        Me.cTimer.Enabled = True
        pInviato = True
    End Sub
    Private Sub LantaviaPulsantiera1_EseguiPulsante01(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante01
        Esci()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante02(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante02
        If Not pDs.Count > 0 Then Return
        If Not dgClienti.CurrentRowIndex >= 0 Then Return
        GestioneDocumento()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante03(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante03
        SospesiCliente()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante04(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante04
        MessaggiCliente()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante05(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante05
        AttivaDisattivaCodice()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante06(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante06
        ModificaCliente()
    End Sub

    ''' <summary>
    ''' Slot 7 means "new customer" when that feature is on, otherwise "cheques", following the
    ''' button layout set in Load.
    ''' </summary>
    Private Sub LantaviaPulsantiera1_EseguiPulsante07(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante07
        If gGestioneClienteNuovo Then
            NuovoCliente()
        ElseIf gGestioneAssegni Then
            If Not pDs.Count > 0 Then Return
            If Not dgClienti.CurrentRowIndex >= 0 Then Return
            Dim mIDX As Integer = dgClienti.CurrentRowIndex
            Dim mCliente As Integer = CType(pDs.Item(mIDX)("Cliente"), Integer)
            modDocumenti.Assegni(mCliente, CType(pDs.Item(mIDX)("RagioneSociale1"), String), True)
        End If
    End Sub

    ''' <summary>
    ''' Slots 8 and 9 act only when their feature gave them a label in Load.
    ''' </summary>
    Private Sub LantaviaPulsantiera1_EseguiPulsante08(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante08
        If gGestioneClienteNuovo Then EliminaCliente()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante09(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante09
        If gGestioneAssegni Then GestioneAssegni()
    End Sub

    Private Sub Esci()
        CloseMe()
    End Sub

    ''' <summary>
    ''' After the edit dialog closes, the whole table is rebound sorted by name; this ignores pSort
    ''' and the search box. On success, the row with the largest Cliente value is selected: with ids
    ''' 12, 40 and 7 in rows 0–2, row 1 is chosen. When the dialog is cancelled, row 0 is selected.
    ''' </summary>
    Private Sub NuovoCliente()
        LantaviaPulsantiera1.Disabilita()
        Dim F As New frmClienteMod(0)
        F.ShowDialog()
        F.Dispose()
        Dim mData As New DataView(gDS.Tables("Clienti"))
        mData.Sort = "RagioneSociale1 ASC"
        pDs = mData
        dgClienti.DataSource = pDs
        Dim mIDX As Integer
        Dim mIDXAUTOINCr As Integer
        Dim mIDXAUTOINCrINDEX As Integer
        If gResult Then
            mIDXAUTOINCr = -1
            mIDXAUTOINCrINDEX = 0
            For mIDX = 0 To pDs.Count - 1
                Dim mTmp As Integer = CType(pDs.Item(mIDX)("Cliente"), Integer)
                If mTmp > mIDXAUTOINCrINDEX Then
                    mIDXAUTOINCrINDEX = mTmp
                    mIDXAUTOINCr = mIDX
                End If
            Next
            mIDX = mIDXAUTOINCr
        Else
            mIDX = 0
        End If
        If pDs.Count > mIDX Then
            SelezionaRiga(mIDX)
        End If
        dgClienti.Refresh()
        ' The search text no longer matches the rebound list, so it is cleared without triggering
        ' a search.
        pDisattivaRicerca = True
        cRicerca.Text = ""
        pDisattivaRicerca = False
        LantaviaPulsantiera1.Abilita()
    End Sub

    ''' <summary>
    ''' Only customers whose Nuovo flag is set and that have no documents that are not cancelled can
    ''' be deleted, and only after a Yes to the prompt. The row is removed from Clienti,
    ''' ClientiAltro and the in-memory table; then row 0 is selected and the "0"-then-empty sequence
    ''' forces one search pass, as in GestDoc.
    ''' </summary>
    Private Sub EliminaCliente()
        LantaviaPulsantiera1.Disabilita()
        If pDs.Count > 0 AndAlso dgClienti.CurrentRowIndex >= 0 Then
            Dim mCliente As Integer
            Dim mIDX As Integer
            Dim mNum As Integer
            Dim mSQL As String
            mIDX = dgClienti.CurrentRowIndex
            mCliente = CType(pDs.Item(mIDX)("Cliente"), Integer)
            mSQL = "SELECT COUNT(*) as Num FROM DocumentiTeste WHERE Cliente = " & mCliente & " AND Annullato = 0"
            ' The document count is read through ChkNull with a zero default, so a null result
            ' counts as no documents.
            mNum = ChkNull(EseguiSQL(mSQL, True), 0D)
            mSQL = "SELECT Nuovo FROM Clienti WHERE Cliente = " & mCliente
            If ChkNull(EseguiSQL(mSQL, True), False) Then
                If mNum > 0 Then
                    MsgBox("Non si possono cancellare nuovi Clienti a cui sono associati dei documenti!")
                Else
                    Select Case MsgBox("Sei sicuro di voler cancellare il cliente selezionato? Azione non reversibile!", MsgBoxStyle.YesNo)
                        Case MsgBoxResult.Yes
                            mSQL = "DELETE FROM Clienti WHERE Cliente = " & mCliente
                            EseguiSQL(mSQL, True)
                            mSQL = "DELETE FROM ClientiAltro WHERE Cliente = " & mCliente
                            EseguiSQL(mSQL, True)
                            pDs.Item(dgClienti.CurrentRowIndex).Delete()
                            dgClienti.DataSource = pDs
                            dgClienti.Refresh()
                            If pDs.Count > 0 Then
                                SelezionaRiga(0)
                            End If
                            cRicerca.Text = "0"
                            cRicerca.Text = ""
                    End Select
                End If
            Else
                MsgBox("Si possono cancellare solo i NUOVI clienti inseriti!")
            End If
        End If
        LantaviaPulsantiera1.Abilita()
    End Sub

    ''' <summary>
    ''' Reopens the same filter and sort after editing. If the row at the old index is still the
    ''' same customer, it is selected again. Otherwise, for example when a rename moved it, the
    ''' customer is found in the full table, the view is filtered to names not below its name, and
    ''' the box is filled quietly with its code or name so that row 0 is the edited customer.
    ''' </summary>
    Private Sub ModificaCliente()
        LantaviaPulsantiera1.Disabilita()
        If pDs.Count > 0 AndAlso dgClienti.CurrentRowIndex >= 0 Then
            Dim mCliente As Integer
            Dim mIDX As Integer
            mIDX = dgClienti.CurrentRowIndex
            mCliente = CType(pDs.Item(mIDX)("Cliente"), Integer)
            Dim F As New frmClienteMod(mCliente)
            F.ShowDialog()
            F.Dispose()
            Dim mData As New DataView(gDS.Tables("Clienti"))
            mData.Sort = pDs.Sort
            mData.RowFilter = pDs.RowFilter
            pDs = mData
            dgClienti.DataSource = pDs
            Dim n As Integer
            Dim mDs As DataView
            If mIDX < pDs.Count AndAlso mCliente = CType(pDs.Item(mIDX)("Cliente"), Integer) Then
                SelezionaRiga(mIDX)
            Else
                mDs = New DataView(gDS.Tables("Clienti"))
                mDs.Sort = pDs.Sort
                mData = New DataView(gDS.Tables("Clienti"))
                mData.Sort = pDs.Sort
                For n = 0 To mDs.Count - 1
                    If CType(mDs.Item(n)("Cliente"), Integer) = mCliente Then
                        ' Quotes in the name are doubled so the filter expression stays valid.
                        mData.RowFilter = "RagioneSociale1 >= '" & CType(mDs.Item(n)("RagioneSociale1"), String).Replace("'", "''") & "'"
                        pDs = mData
                        dgClienti.DataSource = pDs
                        Exit For
                    End If
                Next
                pDisattivaRicerca = True
                If pRicercaCodice Then
                    cRicerca.Text = CType(mDs.Item(n)("Codice"), String)
                Else
                    cRicerca.Text = CType(mDs.Item(n)("RagioneSociale1"), String)
                End If
                pDisattivaRicerca = False
                SelezionaRiga(0)
            End If
        End If
        LantaviaPulsantiera1.Abilita()
    End Sub

    ''' <summary>
    ''' The bar stays disabled while the cheques window is open, so no second action can start
    ''' meanwhile; MessaggiCliente, SospesiCliente and GestioneDocumento follow the same pattern.
    ''' </summary>
    Private Sub GestioneAssegni()
        LantaviaPulsantiera1.Disabilita()
        If pDs.Count > 0 AndAlso dgClienti.CurrentRowIndex >= 0 Then
            Dim mCliente As Integer
            Dim mIDX As Integer
            mIDX = dgClienti.CurrentRowIndex
            mCliente = CType(pDs.Item(mIDX)("Cliente"), Integer)
            modDocumenti.Assegni(mCliente, CType(pDs.Item(mIDX)("RagioneSociale1"), String), True)
        End If
        LantaviaPulsantiera1.Abilita()
    End Sub

    Private Sub MessaggiCliente()
        LantaviaPulsantiera1.Disabilita()
        If pDs.Count > 0 AndAlso dgClienti.CurrentRowIndex >= 0 Then
            Dim mCliente As Integer
            Dim mIDX As Integer
            mIDX = dgClienti.CurrentRowIndex
            mCliente = CType(pDs.Item(mIDX)("Cliente"), Integer)
            Dim F As New frmMessaggiClienti(mCliente)
            F.ShowDialog()
            F.Dispose()
        End If
        LantaviaPulsantiera1.Abilita()
    End Sub

    Private Sub SospesiCliente()
        LantaviaPulsantiera1.Disabilita()
        If pDs.Count > 0 AndAlso dgClienti.CurrentRowIndex >= 0 Then
            Dim mCliente As Integer
            Dim mIDX As Integer
            mIDX = dgClienti.CurrentRowIndex
            mCliente = CType(pDs.Item(mIDX)("Cliente"), Integer)
            modForms.formSospesi_ShowDialog(mCliente, True)
        End If
        LantaviaPulsantiera1.Abilita()
    End Sub

    ''' <summary>
    ''' The empty-view and no-row checks are repeated inside GestDoc, so this path and button 2 are
    ''' guarded in the same way.
    ''' </summary>
    Private Sub GestioneDocumento()
        LantaviaPulsantiera1.Disabilita()
        If pDs.Count > 0 AndAlso dgClienti.CurrentRowIndex >= 0 Then GestDoc()
        LantaviaPulsantiera1.Abilita()
    End Sub
End Class
