''' <summary>
''' Shows one customer's open balances (Sospesi rows) in a grid and lets the user collect one row,
''' collect the whole balance, print, or start a new document, through a context menu, a five-button
''' bar and keys. The caller sets Cliente and GeneraDocumenti and then calls LoadMe, which reads the
''' customer record, filters the shared gDS Sospesi table into pDs, and builds the grid style and
''' the totals label. Both collection paths set the pInIncasso flag, and CloseMe sets pInChiusura;
''' while either is set, ESC and further collections are ignored. After a successful collection the
''' grid, totals and menu are rebuilt from pDs. When nothing is left and documents are enabled, the
''' document flow starts, subject to the credit-limit check in ChiamaDocumenti.
''' </summary>
Public Class frmSospesi

    ''' <summary>
    ''' Builds the context menu in code. The order of the Add calls puts the print item before exit,
    ''' so the menu reads Documento, Incassa Monte, Incassa Singola, Stampa, Esci whatever the MI
    ''' numbering.
    ''' </summary>
    Friend Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        Me.Capture = True       'Cattura della maniglia della form
        hWndSospesi = FullScreen.GetCapture() ' Salva la maniglia della form
        ' Capture must be released right after reading the handle, otherwise mouse input would
        ' stay routed to this form.
        Me.Capture = False      'Rilascia la cattura

        Me.dgSospesi.RowHeadersVisible = False
        ' IMPOSTAZIONE MENU CONTESTUALE   
        Me.CM = New ContextMenu
        Me.MI1 = New MenuItem
        Me.MI2 = New MenuItem
        Me.MI3 = New MenuItem
        Me.MI4 = New MenuItem
        Me.MI5 = New MenuItem
        Me.CM.MenuItems.Add(Me.MI1)
        Me.CM.MenuItems.Add(Me.MI2)
        Me.CM.MenuItems.Add(Me.MI3)
        Me.CM.MenuItems.Add(Me.MI5)
        Me.CM.MenuItems.Add(Me.MI4)
        Me.MI1.Text = "Documento"
        Me.MI2.Text = "Incassa Monte sosp."
        Me.MI3.Text = "Incassa Singola"
        Me.MI4.Text = "Esci"
        Me.MI5.Text = "Stampa sospesi"

        Me.ContextMenu = Me.CM
        'Aggiunta gestione Dpi
        If cApp(Me) = 2 Then
            XdimColonne = 2
        Else : XdimColonne = 1
        End If

    End Sub

    Friend WithEvents CM As System.Windows.Forms.ContextMenu
    Friend WithEvents MI1 As System.Windows.Forms.MenuItem
    Friend WithEvents MI2 As System.Windows.Forms.MenuItem
    Friend WithEvents MI3 As System.Windows.Forms.MenuItem
    Friend WithEvents MI4 As System.Windows.Forms.MenuItem
    Friend WithEvents MI5 As System.Windows.Forms.MenuItem

    Dim XdimColonne As Int16
    Private hWndSospesi As IntPtr

    ''' <summary>
    ''' Customer id used in the grid filter and in every SQL query of this form; it must be set
    ''' before LoadMe.
    ''' </summary>
    Private pCliente As Integer
    Friend Property Cliente() As Integer
        Get
            Return pCliente
        End Get
        Set(ByVal Value As Integer)
            pCliente = Value
        End Set
    End Property

    ''' <summary>
    ''' When True, the Documento menu item can be enabled, and an emptied list leads straight to
    ''' ChiamaDocumenti after a collection.
    ''' </summary>
    Private pGeneraDocumenti As Boolean
    Friend Property GeneraDocumenti() As Boolean
        Get
            Return pGeneraDocumenti
        End Get
        Set(ByVal Value As Boolean)
            pGeneraDocumenti = Value
        End Set
    End Property

    ''' <summary>
    ''' Fido holds the customer's credit limit copied in LoadMe, pDs is the filtered view the grid
    ''' is bound to, and pInChiusura is set by CloseMe so keys and collections stop once closing
    ''' starts.
    ''' </summary>
    Private Fido As Decimal
    Private pDs As DataView
    Private pInChiusura As Boolean

    ''' <summary>
    ''' Activation and any key press both refresh the keyboard indicator on the title control.
    ''' </summary>
    Private Sub frmSospesi_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    Private Sub frmSospesi_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    ''' <summary>
    ''' Publishes this instance through formSospesi, which Documenti compares with the form the
    ''' document-type dialog wants to return to.
    ''' </summary>
    Private Sub frmSospesi_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Application.DoEvents()
        formSospesi = Me
    End Sub

    ''' <summary>
    ''' Entry point after Cliente and GeneraDocumenti are set: it disables the form while it fills
    ''' the header fields, grid and totals, then re-enables it and gives the grid focus.
    ''' </summary>
    Friend Sub LoadMe()
        ' Mono's DataGrid takes a current row only once it has its window, inside the form's, and
        ' this runs before the form is shown.
        Dim hForm As IntPtr = Handle
        Dim hGriglia As IntPtr = dgSospesi.Handle
        Me.Enabled = False
        pInChiusura = False
        pInIncasso = False
        lMsg.Visible = False
        cApp.PosizionaControlliCE(Me, "dgSospesi", False)
        LantaviaPulsantiera1.CartellaApplicazione = Main.gAppPath
        LantaviaPulsantiera1.CorrezioneDPI = cApp(Me)
        ' Five buttons are enabled and labelled in the same order as the EseguiPulsante handlers
        ' below.
        LantaviaPulsantiera1.PulsantiAbilitati = 5
        LantaviaPulsantiera1.TestoPulsante01 = "Esci"
        LantaviaPulsantiera1.TestoPulsante02 = "Docum."
        LantaviaPulsantiera1.TestoPulsante03 = "Monte"
        LantaviaPulsantiera1.TestoPulsante04 = "Incasso"
        LantaviaPulsantiera1.TestoPulsante05 = "Stampa"

        ' Loading general and accounting data for this id fills the shared gCliente fields read
        ' just below.
        Main.gCliente.CliID = pCliente
        Main.gCliente.GetDatiGenerali()
        Main.gCliente.GetDatiContabili()
        cCodice.Text = Main.gCliente.Codice
        cRagioneSociale1.Text = Main.gCliente.RagSoc
        cFido.Text = Main.gCliente.Fido.ToString("N2")
        Fido = Main.gCliente.Fido
        ' Takes the first non-empty of delivery address, address and business name. PadRight then
        ' Substring forces exactly 35 characters, so a 10-character address gets 25 trailing
        ' spaces and a 50-character one is cut to its first 35.
        If Main.gCliente.DESTIndirizzo <> "" Then
            cUlterioreDes.Text = Main.gCliente.DESTIndirizzo.PadRight(35).Substring(0, 35)
        ElseIf Main.gCliente.Indirizzo <> "" Then
            cUlterioreDes.Text = Main.gCliente.Indirizzo.PadRight(35).Substring(0, 35)
        ElseIf Main.gCliente.NomeEsercizio <> "" Then
            cUlterioreDes.Text = Main.gCliente.NomeEsercizio.PadRight(35).Substring(0, 35)
        Else
            cUlterioreDes.Text = ""
        End If
        cTipoPag.Text = Main.gCliente.DESPagamento.PadRight(25).Substring(0, 25)

        LoadSOSPESI()
        ' The view filters the shared table by customer, so the grid shows only this customer's
        ' rows even if the table holds others.
        pDs = New DataView(gDS.Tables("Sospesi"))
        pDs.RowFilter = "Cliente = " & pCliente
        dgSospesi.DataSource = pDs
        ' SettaGrid needs pDs already set because its widths depend on the row count; ColumsWidth
        ' then applies the same count rule.
        SettaGrid()
        ColumsWidth()
        ' The first row is made current and selected only when the filter leaves at least one row.
        If pDs.Count <> 0 Then
            dgSospesi.CurrentRowIndex = 0
            dgSospesi.Select(0)
        End If
        ' Called here for its effect on lTotSospesi; the returned total is discarded.
        TotSospesi()
        SetTB()
        Me.Enabled = True
        dgSospesi.Focus()
    End Sub

    ''' <summary>
    ''' Creates one table style with six columns, only when the grid has none yet, so later loads
    ''' reuse it and only ColumsWidth changes widths. The mapping name must match the view's table
    ''' name for the style to apply.
    ''' </summary>
    Private Sub SettaGrid()
        Dim arrStyle As New DataGridTableStyle
        Dim colTextStyle As New DataGridTextBoxColumn
        If dgSospesi.TableStyles.Count = 0 Then
            arrStyle.MappingName = "Sospesi"
            colTextStyle = New DataGridTextBoxColumn
            colTextStyle.MappingName = "AnnoDocumento"
            colTextStyle.HeaderText = "Anno"
            ' Width zero keeps the year column bound but not visible.
            colTextStyle.Width = 0
            colTextStyle.NullText = ""
            arrStyle.GridColumnStyles.Add(colTextStyle)
            colTextStyle = New DataGridTextBoxColumn
            colTextStyle.MappingName = "NumeroDocumento"
            colTextStyle.HeaderText = "N.Doc."
            colTextStyle.NullText = ""
            ' More than three rows narrows this column from 47 to 42 units, times XdimColonne.
            If pDs.Count > 3 Then
                colTextStyle.Width = 42 * XdimColonne
            Else : colTextStyle.Width = 47 * XdimColonne
            End If
            arrStyle.GridColumnStyles.Add(colTextStyle)
            colTextStyle = New DataGridTextBoxColumn
            colTextStyle.MappingName = "NumeratoreDocumento"
            colTextStyle.HeaderText = "S"
            colTextStyle.Width = 15 * XdimColonne
            colTextStyle.NullText = ""
            arrStyle.GridColumnStyles.Add(colTextStyle)
            colTextStyle = New DataGridTextBoxColumn
            colTextStyle.MappingName = "TipoDocumento"
            colTextStyle.HeaderText = "Tipo"
            colTextStyle.Width = 32 * XdimColonne
            colTextStyle.NullText = ""
            arrStyle.GridColumnStyles.Add(colTextStyle)
            colTextStyle = New DataGridTextBoxColumn
            colTextStyle.MappingName = "DataDocumento"
            colTextStyle.HeaderText = "Data"
            colTextStyle.Width = 60 * XdimColonne
            colTextStyle.NullText = ""
            arrStyle.GridColumnStyles.Add(colTextStyle)
            colTextStyle = New DataGridTextBoxColumn
            colTextStyle.MappingName = "ImportoS"
            colTextStyle.HeaderText = "Sospeso"
            If pDs.Count > 3 Then
                colTextStyle.Width = 60 * XdimColonne
            Else : colTextStyle.Width = 67 * XdimColonne
            End If
            colTextStyle.NullText = ""
            arrStyle.GridColumnStyles.Add(colTextStyle)
            dgSospesi.TableStyles.Add(arrStyle)
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the widths of column 1 (N.Doc.) and column 5 (Sospeso) from the current row count
    ''' after rows are removed or reloaded; the indexes follow the Add order in SettaGrid. With four
    ''' rows and XdimColonne 2 they become 84 and 116; with two rows they become 94 and 134.
    ''' </summary>
    Private Sub ColumsWidth()
        If pDs.Count > 3 Then
            dgSospesi.TableStyles(0).GridColumnStyles(1).Width = 42 * XdimColonne
        Else : dgSospesi.TableStyles(0).GridColumnStyles(1).Width = 47 * XdimColonne
        End If
        If pDs.Count > 3 Then
            dgSospesi.TableStyles(0).GridColumnStyles(5).Width = 58 * XdimColonne
        Else : dgSospesi.TableStyles(0).GridColumnStyles(5).Width = 67 * XdimColonne
        End If

    End Sub

    ''' <summary>
    ''' Sums Importo of non-cancelled rows for the customer in two queries, type N and all other
    ''' types, and adds them. A null sum from either query counts as zero through ChkNull. Example:
    ''' 300 in other types and 50 in type N, with no collections, shows Totale sospesi 350 in
    ''' currency format.
    ''' </summary>
    Private Function TotSospesi() As Decimal
        Dim cSQL As String
        Dim TotaleSospesi As Decimal
        Dim SospesiFido As Decimal
        Dim Imp As Decimal
        TotSospesi = 0
        cSQL = "SELECT SUM(Importo) AS Tot " & _
                "FROM Sospesi " & _
                "WHERE TipoDocumento<>'N' and Cliente = " & pCliente.ToString & _
                " AND Annullato = 0"
        TotaleSospesi = ChkNull(EseguiSQL(cSQL, True), 0D)
        cSQL = "SELECT SUM(Importo) AS Tot " & _
                "FROM Sospesi " & _
                "WHERE TipoDocumento='N' and Cliente = " & pCliente.ToString & _
                " AND Annullato = 0"
        SospesiFido = ChkNull(EseguiSQL(cSQL, True), 0D)
        TotaleSospesi = TotaleSospesi + SospesiFido
        Imp = 0D
        cSQL = "SELECT SUM(Importo) AS Imp" & _
                " FROM Incassi" & _
                " WHERE Annullato = 0" & _
                " AND Cliente = " & pCliente.ToString
        ' The label switches to the collected amount plus the TotSospesiFido figure only when
        ' EseguiScalar returns True and Imp is above zero; otherwise it shows the plain total.
        If EseguiScalar(cSQL, Imp, True) Then
            If Imp > 0 Then
                lTotSospesi.Text = "Inc. " & Imp.ToString("C") & " Sosp. " & TotSospesiFido().ToString("C")
            Else
                lTotSospesi.Text = "Totale sospesi " & TotaleSospesi.ToString("C")
            End If
        Else
            lTotSospesi.Text = "Totale sospesi " & TotaleSospesi.ToString("C")
        End If
        TotSospesi = TotaleSospesi
    End Function

    ''' <summary>
    ''' Reloads every Sospesi row of the customer into a private DataSet ordered by date, without
    ''' the Annullato filter used in TotSospesi. Rows not flagged add their full Importo; flagged
    ''' rows add only what remains after non-cancelled Incassi with the same year, type, series and
    ''' number. Example: an open 100 plus a flagged 80 with 30 collected gives 150; with 90
    ''' collected, the flagged row adds nothing.
    ''' </summary>
    Private Function TotSospesiFido() As Decimal
        Dim Scd As DataRow
        Dim Ds As DataSet
        Dim S As Short
        Dim TotSospesi As Decimal = 0
        Dim cSQL As String
        Dim YYRes As Decimal
        YYRes = 0
        Dim sS As String
        Dim nnIN As Decimal
        Ds = New DataSet
        cSQL = "SELECT * FROM Sospesi WHERE Cliente = " & pCliente.ToString & " order by DataDocumento"
        LoadDSTable(Ds, cSQL, "Sospesi")
        ' A missing table or an empty one leaves the total at 0.
        If Ds.Tables.Contains("Sospesi") AndAlso Ds.Tables("Sospesi").Rows.Count > 0 Then
            For S = 0 To Ds.Tables("Sospesi").Rows.Count - 1
                Scd = Ds.Tables("Sospesi").Rows(S)
                If Convert.ToBoolean(Scd("Annullato")) Then
                    nnIN = 0
                    sS = "SELECT SUM(Importo)  " & _
                                "FROM Incassi " & _
                                "WHERE AnnoDocumento=" & Convert.ToString(Scd("AnnoDocumento")) & _
                                " and TipoDocumento='" & Convert.ToString(Scd("TipoDocumento")).Replace("'", "''") & "'" & _
                                " and NumeratoreDocumento='" & Convert.ToString(Scd("NumeratoreDocumento")).Replace("'", "''") & "'" & _
                                " and NumeroDocumento=" & Convert.ToString(Scd("NumeroDocumento")) & _
                                " and Annullato = 0" & _
                                " AND Cliente = " & pCliente.ToString
                    nnIN = ChkNull(EseguiSQL(sS, True), 0D)
                End If
                If Not Convert.ToBoolean(Scd("Annullato")) Then
                    TotSospesi = TotSospesi + Convert.ToDecimal(Scd("Importo"))
                End If
                If Convert.ToBoolean(Scd("Annullato")) Then
                    If Convert.ToDecimal(Scd("Importo")) - nnIN > 0 Then
                        TotSospesi = TotSospesi + (Convert.ToDecimal(Scd("Importo")) - nnIN)
                    End If
                End If
            Next
        End If
        YYRes = TotSospesi
        Return YYRes
    End Function

    ''' <summary>
    ''' Enables the document, monte, single and print actions; MI1 is enabled only when
    ''' GeneraDocumenti is on and no row has TipoScaduto 2. A disabled item gets empty text, so it
    ''' shows as a blank entry.
    ''' </summary>
    Private Sub SetTB()
        LantaviaPulsantiera1.btnDue.Enabled = True
        MI3.Enabled = True
        LantaviaPulsantiera1.btnTre.Enabled = True
        MI2.Enabled = True
        LantaviaPulsantiera1.btnCinque.Enabled = True
        MI1.Enabled = pGeneraDocumenti And Not nSospesiTipo2()
        If MI1.Enabled Then
            MI1.Text = "Documento"
        Else
            MI1.Text = ""
        End If
        If MI2.Enabled Then
            MI2.Text = "Incassa monte sosp."
        Else
            MI2.Text = ""
        End If
        If MI3.Enabled Then
            MI3.Text = "Incassa singola"
        Else
            MI3.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Scans the view for a row whose TipoScaduto reads "2", skipping rows marked deleted, and
    ''' stops at the first match. A DBNull value converts to an empty string and never matches.
    ''' </summary>
    Private Function nSospesiTipo2() As Boolean
        Dim Scd As DataRow
        Dim ir As Int32

        nSospesiTipo2 = False
        For ir = 0 To pDs.Count - 1
            Scd = pDs.Item(ir).Row
            If pDs.Item(ir).Row.RowState <> DataRowState.Deleted Then
                If Convert.ToString(Scd("TipoScaduto")) = "2" Then
                    nSospesiTipo2 = True
                    Exit For
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Sets pInChiusura first so ESC and both collection paths refuse to start while the incassi
    ''' print step runs, then closes.
    ''' </summary>
    Private Sub CloseMe()
        pInChiusura = True
        GestioneStampaINCASSI(pCliente, cRagioneSociale1.Text, False)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Keeps the whole current row highlighted as the current cell moves; any error is shown in a
    ''' message box instead of escaping the event.
    ''' </summary>
    Private Sub dgSospesi_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgSospesi.CurrentCellChanged
        Try
            If dgSospesi.CurrentRowIndex > -1 Then
                SelezionaRiga(dgSospesi.CurrentRowIndex)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub SelezionaRiga(ByVal Idx As Integer)
        dgSospesi.Select(Idx)
    End Sub

    Private Sub dgSospesi_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dgSospesi.KeyPress
        TastoPremuto(e)
    End Sub

    ''' <summary>
    ''' The configured shortcut key, when nonzero, runs the monte collection whatever gTastiera is.
    ''' Other keys are handled only when gTastiera is set. ESC closes unless closing or collecting
    ''' is under way or the button panel is disabled. Enter opens the context menu at the grid's
    ''' top-left corner, or calls AttivaTastiera when pbTastiera is visible.
    ''' </summary>
    Private Sub TastoPremuto(ByRef e As System.Windows.Forms.KeyPressEventArgs)
        Dim chkey As System.Windows.Forms.Keys
        Dim p As Point
        ' The character code is held in a Keys variable, so the cases below compare it with the
        ' ESC and Enter character codes 27 and 13.
        chkey = Asc(e.KeyChar)
        If gTastoSceltaRapida > 0 AndAlso CInt(chkey) = gTastoSceltaRapida Then
            e.Handled = True
            MI2_Click(Nothing, EventArgs.Empty)
            Exit Sub
        End If
        If gTastiera Then

            Select Case chkey
                Case 27 '   ESC
                    e.Handled = True
                    If Not pInChiusura And Not pInIncasso And LantaviaPulsantiera1.pnPulsanti.Enabled Then
                        CloseMe()
                    End If

                Case 13 '   Enter
                    If Not LantaviaTitolo1.pbTastiera.Visible Then
                        e.Handled = True
                        p = New Point
                        p.X = 0 : p.Y = 0
                        CM.Show(dgSospesi, p)
                    Else
                        e.Handled = True
                        LantaviaTitolo1.AttivaTastiera()
                    End If

            End Select
        End If

    End Sub

    ''' <summary>
    ''' Menu items and toolbar buttons route to the same actions, and each one returns focus to the
    ''' grid so key handling resumes there.
    ''' </summary>
    Private Sub MI1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI1.Click
        ChiamaDocumenti()
        dgSospesi.Focus()
    End Sub

    Private Sub MI2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI2.Click
        IncassoMonteSospesi()
        dgSospesi.Focus()
    End Sub

    Private Sub MI3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI3.Click
        IncassoSingolo()
        dgSospesi.Focus()
    End Sub

    Private Sub MI5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI5.Click
        GestioneStampaSospesi(pCliente)
        dgSospesi.Focus()
    End Sub

    Private Sub MI4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI4.Click
        Esci()
    End Sub

    ''' <summary>
    ''' Counts all Sospesi rows for the given customer, flagged ones included, and opens the print
    ''' dialog only if there is at least one; a null count is taken as 0.
    ''' </summary>
    Friend Sub GestioneStampaSospesi(ByVal CliID As Integer)
        Dim nCountSospesi As Decimal

        nCountSospesi = ChkNull(EseguiSQL("SELECT COUNT(*) AS Num" & _
                            " FROM Sospesi" & _
                            " WHERE  Cliente = " & CliID, True), 0D)
        If nCountSospesi <> 0 Then
            formSTAMPA_ShowDialog("A", -1, CliID)
        End If
    End Sub

    ''' <summary>
    ''' Hides the controls and shows lMsg while it loads the customer's documents. The type dialog
    ''' opens when documents exist, when the customer has no default type, or when
    ''' SceltaDocumentoAbilitata allows choosing; the form stays open only if the dialog's ToForm is
    ''' this form. Otherwise a document of the default type is created directly and the form closes.
    ''' Uscita starts False, so after an exception the form stays open.
    ''' </summary>
    Private Sub Documenti()
        Dim Uscita As Boolean
        Dim VariocliID As Integer
        Dim Err As Boolean
        Try

            FormAbilitata(False)

            LoadDocumentiCliente(pCliente, -1, "")
            VariocliID = gDS.Tables("DocumentiTeste").Rows.Count
            Err = False
            If VariocliID > 0 Or gCliente.TipoDocumento = "" Or SceltaDocumentoAbilitata() Then
                formTipoDocumento_ShowDialog(pCliente, cCodice.Text, cRagioneSociale1.Text, Me)
                If Not formTipoDocumento Is Nothing AndAlso Not formTipoDocumento.ToForm Is Nothing AndAlso formTipoDocumento.ToForm.Equals(formSospesi) Then
                    Uscita = False
                Else
                    Uscita = True
                End If
            Else

                InsMod_Documento(True, gCliente.TipoDocumento, -1, 0, pCliente, cRagioneSociale1.Text, True, 0, 0, "+")
                Uscita = True
            End If
        Catch ex As Exception
            MessageBox.Show("Nuovo Documento. Errore: " & ex.Message, "SOSPESI")
        Finally
            FormAbilitata(True)

            If Uscita Then
                CloseMe()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Toggles every top-level control together; lMsg is set after the loop so it ends opposite to
    ''' the others, visible only while disabled.
    ''' </summary>
    Private Sub FormAbilitata(ByVal Abilitata As Boolean)
        Dim C As Control
        If Abilitata Then
            For Each C In Me.Controls
                C.Visible = True
            Next
            Me.lMsg.Visible = False
        Else
            For Each C In Me.Controls
                C.Visible = False
            Next
            Me.lMsg.Visible = True
        End If
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante01(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante01
        Esci()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante02(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante02
        ChiamaDocumenti()
        dgSospesi.Focus()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante03(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante03
        IncassoMonteSospesi()
        dgSospesi.Focus()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante04(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante04
        IncassoSingolo()
        dgSospesi.Focus()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante05(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante05
        GestioneStampaSospesi(pCliente)
        dgSospesi.Focus()
    End Sub

    Private Sub Esci()
        CloseMe()
    End Sub

    ''' <summary>
    ''' Checks the credit limit before Documenti. With gGestioneFidoClienti 1 the user may go on
    ''' after a warning whose default answer is No; with 2 the user must collect first. Example:
    ''' Fido 500 and TotSospesiFido 600 triggers either check, while Fido 0 skips both. The button
    ''' bar is disabled on entry and re-enabled on every exit.
    ''' </summary>
    Private Sub ChiamaDocumenti()
        Dim YYRes As DialogResult

        Me.LantaviaPulsantiera1.Disabilita()

        If gGestioneFidoClienti = 1 Then
            If TotSospesiFido() >= Fido And Fido > 0 Then
                YYRes = MessageBox.Show("Sospeso cliente maggiore del Fido, proseguo?", "Gestione fido", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2)
                If YYRes <> DialogResult.Yes Then
                    Me.LantaviaPulsantiera1.Abilita()
                    Exit Sub
                End If
            End If
        End If
        If gGestioneFidoClienti = 2 Then
            If TotSospesiFido() >= Fido And Fido > 0 Then
                YYRes = MessageBox.Show("Sospeso cliente maggiore del Fido: Incasso obbligatorio", "Gestione fido", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Me.LantaviaPulsantiera1.Abilita()
                Exit Sub
            End If
        End If
        Documenti()
        Me.LantaviaPulsantiera1.Abilita()

    End Sub

    ''' <summary>
    ''' pInIncasso blocks a second collection, and ESC, while GestioneINCASSO is running; every exit
    ''' path below resets it.
    ''' </summary>
    Private pInIncasso As Boolean
    ''' <summary>
    ''' Settles only the current row by passing its Sospeso id, amount 0 and gIncassoTotDettPartite
    ''' False. The grid is bound to pDs, so the grid row index addresses the same view row.
    ''' </summary>
    Private Sub IncassoSingolo()
        Dim i As Integer
        Dim oK As Boolean

        Me.LantaviaPulsantiera1.Disabilita()

        If Not pInChiusura And Not pInIncasso Then
            pInIncasso = True
            'Gestire l'incasso
            If pDs.Count > 0 Then
                i = dgSospesi.CurrentRowIndex
                If i >= 0 Then
                    gIncassoTotDettPartite = False
                    oK = GestioneINCASSO(Convert.ToInt32(pDs(i)("Sospeso")), pCliente, cRagioneSociale1.Text, 0)
                    ' With gStampaIncassi 3, the incassi are printed right after a successful
                    ' collection.
                    If oK And gStampaIncassi = 3 Then
                        GestioneStampaINCASSI(pCliente, cRagioneSociale1.Text, False)
                    End If
                    ' When open items are managed, the row is removed locally: the grid is unbound
                    ' while the row is deleted, then rebound. AcceptChanges then drops the deleted
                    ' row from the table before totals, widths and menus are recomputed.
                    If oK And gGestionePartiteAperte Then
                        dgSospesi.DataSource = Nothing
                        pDs(i).Delete()
                        dgSospesi.DataSource = pDs
                        gDS.Tables("Sospesi").AcceptChanges()
                        TotSospesi()
                        dgSospesi.Refresh()
                        ColumsWidth()
                        SetTB()
                        If pDs.Count <> 0 Then
                            dgSospesi.Select(0)
                        Else
                            If pGeneraDocumenti Then
                                ' This path clears pInIncasso before returning, since the form
                                ' may stay open.
                                ChiamaDocumenti()
                                pInIncasso = False
                                Me.LantaviaPulsantiera1.Abilita()
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If
            pInIncasso = False
        End If
        Me.LantaviaPulsantiera1.Abilita()

    End Sub

    ''' <summary>
    ''' Collects on the whole balance by passing TotSospesi(), which also refreshes the label, as
    ''' the amount, with gIncassoTotDettPartite True. One collection may settle several rows, so on
    ''' success with open items managed the gDS Sospesi table is dropped, reloaded and given a fresh
    ''' filtered view, rather than having a single row deleted.
    ''' </summary>
    Private Sub IncassoMonteSospesi()
        Dim i As Integer
        Dim oK As Boolean

        Me.LantaviaPulsantiera1.Disabilita()

        If Not pInChiusura And Not pInIncasso Then
            pInIncasso = True
            'Gestire l'incasso
            If pDs.Count > 0 Then
                i = dgSospesi.CurrentRowIndex
                If i >= 0 Then
                    gIncassoTotDettPartite = True
                    oK = GestioneINCASSO(Convert.ToInt32(pDs(i)("Sospeso")), pCliente, cRagioneSociale1.Text, TotSospesi())
                    If oK And gStampaIncassi = 3 Then
                        GestioneStampaINCASSI(pCliente, cRagioneSociale1.Text, False)
                    End If
                    If oK And gGestionePartiteAperte Then
                        ' The grid is unbound before the table is removed from gDS, and rebound
                        ' only once the new view exists.
                        dgSospesi.DataSource = Nothing
                        gDS.Tables.Remove("Sospesi")
                        LoadSOSPESI() ' Per prendere il tracciato senza cliente
                        pDs = New DataView(gDS.Tables("Sospesi"))
                        pDs.RowFilter = "Cliente = " & pCliente
                        dgSospesi.DataSource = pDs
                        gDS.Tables("Sospesi").AcceptChanges()
                        TotSospesi()
                        dgSospesi.Refresh()
                        ColumsWidth()
                        SetTB()
                        If pDs.Count <> 0 Then
                            dgSospesi.Select(0)
                        Else
                            If pGeneraDocumenti Then ' Da documenti
                                ' This path also clears pInIncasso before returning.
                                ChiamaDocumenti()
                                pInIncasso = False
                                Me.LantaviaPulsantiera1.Abilita()
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If
            pInIncasso = False
        End If
        Me.LantaviaPulsantiera1.Abilita()
    End Sub

End Class
