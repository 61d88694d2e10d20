''' <summary>
''' Shows a full-screen list of first-level article categories for a document being edited, and
''' sends the user's choice on to the next screen. Load rebuilds the shared gDS table
''' CategorieArticolo1 from the database and narrows it by document type and global flags. It then
''' binds the table's sorted DefaultView to the grid, may preselect and open the customer's last
''' category, and may open the gift campaign dialog. SceltaCategoria handles a choice: by the row's
''' CategoriaArticolo1 value it opens a special list, a second-level category form or the article
''' search. Grid clicks, the first menu item and the shortcut key all reach SceltaCategoria;
''' TuttiArticoli, reached from the second button and menu item, skips categories. The pInLoad flag
''' keeps grid clicks from handling a choice while Load is still running.
''' </summary>
Public Class frmCatArt1

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Window handle obtained in the constructor and passed to FullScreen.InitializeFullScreen.
    ''' </summary>
    Friend hWndCatArt1 As IntPtr
    Private pTipoDocumento As String
    Private pNumDoc As Integer
    Private pCliente As Integer
    Private pRagioneSociale As String
    ''' <summary>
    ''' Scale factor for the grid: 2 when cApp returns 2 for this form, otherwise 1. It multiplies
    ''' the 18-pixel unit used in SettaGrid and in the row hit test of dgCatArt1_MouseDown.
    ''' </summary>
    Private XdimColonna As Short
    ''' <summary>
    ''' Screen width seen at the last layout; Paint compares against it so the grid column is
    ''' resized only when the width changes.
    ''' </summary>
    Private mWidth As Integer = 0
    ''' <summary>
    ''' True from early in Load until the data is bound, so grid clicks fired meanwhile do not open
    ''' a category.
    ''' </summary>
    Private pInLoad As Boolean
    Private pOnRows As Boolean = True
    Private pSegno As Char
    Private pClDocumento As clDocumento

    ''' <summary>
    ''' Private, so callers must use the parameterised constructor, which chains here before storing
    ''' the document data.
    ''' </summary>
    Private Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Capture = True
        ' Setting Capture on the form and reading FullScreen.GetCapture yields the handle used for
        ' full-screen setup; capture is released right after so the form does not keep mouse
        ' input.
        hWndCatArt1 = FullScreen.GetCapture
        Capture = False
        FullScreen.InitializeFullScreen(hWndCatArt1)

        Me.dgCatArt1.RowHeadersVisible = False

        'MENU CONTESTUALE x PULSANTE DESTRO
        CM = New ContextMenu
        MI1 = New MenuItem
        MI2 = New MenuItem
        MI3 = New MenuItem
        CM.MenuItems.Add(MI1)
        CM.MenuItems.Add(MI2)
        CM.MenuItems.Add(MI3)
        MI1.Text = "Seleziona"
        MI2.Text = "Tutti gli articoli"
        MI3.Text = "Esci"

        ' The same cApp value is handed to the button bar as CorrezioneDPI in Load.
        If cApp(Me) = 2 Then
            XdimColonna = 2
        Else
            XdimColonna = 1
        End If

    End Sub

    ''' <summary>
    ''' Stores the document type, document number, customer, company name and sign. The type drives
    ''' which categories are listed, and the sign is passed to the article search for ordinary
    ''' articles.
    ''' </summary>
    Public Sub New(ByVal aTipoDocumento As String, ByVal aNumDoc As Integer, ByVal aCliente As Integer, ByVal aRagioneSociale As String, ByVal aSegno As Char)
        Me.New()

        pTipoDocumento = aTipoDocumento
        pNumDoc = aNumDoc
        pCliente = aCliente
        pRagioneSociale = aRagioneSociale
        pSegno = aSegno

    End Sub

    Private Sub frmCatArt1_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    '*********************************************************************************
    '*** Gestione apertura form: aggiusta grid e carica dati (vedi routine sotto) ** 
    '*********************************************************************************
    Private Sub frmCatArt1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Load stores the current width first, so the first Paint does nothing unless the screen
        ' width has changed since. For example, a width going from 240 to 320 triggers one
        ' SettaGrid call that widens the column.
        If mWidth <> Screen.PrimaryScreen.Bounds.Width Then
            mWidth = Screen.PrimaryScreen.Bounds.Width
            Call SettaGrid()
        End If
    End Sub

    Private Sub frmCatArt1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim inT As Integer
        Dim pTesto As String

        mWidth = Screen.PrimaryScreen.Bounds.Width

        ' Lets pending messages be processed before the heavier setup and database work.
        Application.DoEvents()

        Me.LantaviaPulsantiera1.CartellaApplicazione = gAppPath
        Me.LantaviaPulsantiera1.CorrezioneDPI = cApp(Me)
        'so che ci sono questi pulsanti
        LantaviaPulsantiera1.PulsantiAbilitati = 2
        Me.LantaviaPulsantiera1.TestoPulsante01 = "Esci"
        Me.LantaviaPulsantiera1.TestoPulsante02 = "Tutti"

        ' Set before the grid is bound and a row is selected programmatically, so dgCatArt1_Click
        ' ignores those events.
        pInLoad = True

        If Not gTastiera AndAlso LantaviaTitolo1.TastieraAttiva = True Then

            Call LantaviaTitolo1.AttivaTastiera()

        End If

        '*****************************************
        '***             Setta Grid            ***
        '*****************************************
        dgCatArt1.Visible = False

        ' The grid stays hidden while its style is built and data is loaded, and is shown again at
        ' the end of Load.
        Call SettaGrid()

        ' Any existing copy is removed, so the following IsNothing test is always true and every
        ' opening reads fresh categories from the database.
        If Not IsNothing(gDS.Tables("CategorieArticolo1")) Then
            gDS.Tables.Remove("CategorieArticolo1")
        End If

        If IsNothing(gDS.Tables("CategorieArticolo1")) Then
            '*************************************
            ' Carica categprie Articolo 1
            '*************************************

            LoadData.LoadDSTable(gDS, "SELECT CategoriaArticolo1, Codice, Descrizione FROM CategorieArticolo1 ORDER BY CategoriaArticolo1", "CategorieArticolo1")
        End If


        ' For types E and O, unless gNoAssortimentoNomeConto is set, the list is replaced by the
        ' special rows only: Codice -99 and -98 when gArticoliFrequenti is on, otherwise just -98.
        ' This branch and the next test opposite type conditions, so at most one of them runs.
        If (pTipoDocumento = "E" Or pTipoDocumento = "O") And gNoAssortimentoNomeConto = False Then
            gDS.Tables.Remove("CategorieArticolo1")
            If gArticoliFrequenti Then
                LoadData.LoadDSTable(gDS, "SELECT CategoriaArticolo1, Codice, Descrizione FROM CategorieArticolo1 where codice=" & -99 & " or codice=" & -98 & " ORDER BY CategoriaArticolo1", "CategorieArticolo1")
            Else
                LoadData.LoadDSTable(gDS, "SELECT CategoriaArticolo1, Codice, Descrizione FROM CategorieArticolo1 where codice=" & -98 & " ORDER BY CategoriaArticolo1", "CategorieArticolo1")
            End If

        End If

        ' For other types with gNoAssortimentoCampagne set, the special rows -96, -97 and -98 are
        ' dropped, and -99 is dropped too when gArticoliFrequenti is off.
        If pTipoDocumento <> "E" And pTipoDocumento <> "O" And gNoAssortimentoCampagne = True Then
            gDS.Tables.Remove("CategorieArticolo1")
            If gArticoliFrequenti Then
                LoadData.LoadDSTable(gDS, "SELECT CategoriaArticolo1, Codice, Descrizione FROM CategorieArticolo1 where codice<>" & -96 & " and codice<>" & -97 & " and codice<>" & -98 & " ORDER BY CategoriaArticolo1", "CategorieArticolo1")
            Else
                LoadData.LoadDSTable(gDS, "SELECT CategoriaArticolo1, Codice, Descrizione FROM CategorieArticolo1 where codice<>" & -99 & " and codice<>" & -96 & " and codice<>" & -97 & " and codice<>" & -98 & " ORDER BY CategoriaArticolo1", "CategorieArticolo1")
            End If


        End If

        ' The grid is bound to this sorted view, so a grid row index is also an index into
        ' DefaultView. SceltaCategoria and the preselection loop rely on that.
        gDS.Tables("CategorieArticolo1").DefaultView.Sort = "CategoriaArticolo1"
        dgCatArt1.DataSource = gDS.Tables("CategorieArticolo1").DefaultView


        'Posizionamento sull'ultima categoria utilizzata in questo cliente 
        If gCliente.CatArt1 > 0 Then

            ' Linear scan for the customer's last used category. If it is found, that row becomes
            ' current and is opened at once through SceltaCategoria.
            For inT = 0 To gDS.Tables("CategorieArticolo1").DefaultView.Count - 1
                If Convert.ToInt32(gDS.Tables("CategorieArticolo1").DefaultView(inT).Item("CategoriaArticolo1")) = gCliente.CatArt1 Then
                    dgCatArt1.CurrentRowIndex = inT
                    dgCatArt1.Select(inT)
                    Exit For
                End If
            Next

            Call SceltaCategoria()

        End If


        ' Built after the preselection, yet SceltaCategoria uses it in the -97 and -96 cases.
        pClDocumento = New clDocumento(pTipoDocumento)
        '*************************************
        ' Campagna Omaggi 1^ livello
        '*************************************
        If pClDocumento.pSegnoScarico > 0 Then
            pTesto = "SELECT COUNT(*) AS Num FROM CampagneOmaggiTeste " & _
                               "WHERE Annullato = 0 AND (Cliente = 0 OR Cliente = " & pCliente & ") AND Disponibile <> 0"
            ' Continues only when at least one live campaign with availability exists for this
            ' customer or for all customers (Cliente = 0).
            If ChkNull(EseguiSQL(pTesto, True), Decimal.Zero) <> Decimal.Zero Then
                Dim pCont As Integer = 0

                Dim gDVRows As New DataView(gDS.Tables("DocumentiRighe"))
                gDVRows.RowFilter = "DocumentoTesta = " & pNumDoc
                ' Looks for a gift campaign line in the in-memory rows of this document. It stops
                ' at the first hit, so pCont becomes 0 or 1.
                For inT = 0 To gDVRows.Count - 1
                    If Convert.ToString(gDVRows(inT).Item("CampagnaOmaggio")) <> "" Then
                        pCont = pCont + 1
                        Exit For
                    End If
                Next inT

                pTesto = "SELECT COUNT(*) AS Num FROM DocumentiTeste " & _
                               "LEFT OUTER JOIN DocumentiRighe ON DocumentiTeste.DocumentoTesta = DocumentiRighe.DocumentoTesta " & _
                               "WHERE DocumentiTeste.Annullato = 0 AND DocumentiTeste.DocumentoTesta = " & pNumDoc & " AND DocumentiTeste.Cliente = " & pCliente & " " & _
                               "AND DocumentiRighe.CampagnaOmaggio <> '      '"
                ' Adds the database count of saved lines with a campaign code. The dialog opens
                ' only when both sources report none, for example 0 local plus 0 saved.
                pCont = Convert.ToInt32(Decimal.Add(pCont, ChkNull(EseguiSQL(pTesto, True), Decimal.Zero)))

                If pCont = 0 Then
                    Dim formCampOmagg As New frmCampagneOmaggiTeste(pTipoDocumento, pNumDoc, pCliente, pRagioneSociale)

                    formCampOmagg.ShowDialog()
                    ' The grid inside the dialog is disposed explicitly before the form itself,
                    ' the same pattern used after every child form in this class.
                    Call formCampOmagg.dgCampagneOmaggiTeste.Dispose()
                    Call formCampOmagg.Dispose()

                End If
            End If
        End If

        dgCatArt1.Visible = True
        ' Loading is over: clicks may now open categories, and focus goes to the grid for keyboard
        ' use.
        pInLoad = False
        Enabled = True
        dgCatArt1.Focus()
    End Sub

    ''' <summary>
    ''' Creates the single-column table style on the first call, and on later calls only resizes
    ''' that column to the grid's current client width.
    ''' </summary>
    Private Sub SettaGrid()
        '*** Set Grid ***
        '* -------------- *
        ' Crea tableColumnStile per category articolo 1
        If dgCatArt1.TableStyles.Count = 0 Then

            '*** Grid per categorie articolo 1
            Dim dgTableStyle1Tmp As New DataGridTableStyle
            Dim dgTextBoxColumn1Tmp As New DataGridTextBoxColumn
            ' Must equal the DataTable name bound in Load, or the grid ignores this style and
            ' shows its default columns.
            dgTableStyle1Tmp.MappingName = "CategorieArticolo1"
            dgTextBoxColumn1Tmp = New DataGridTextBoxColumn
            dgTextBoxColumn1Tmp.MappingName = "Descrizione"
            dgTextBoxColumn1Tmp.HeaderText = "Descrizione"
            ' Width is the client width less 18 pixels per scale unit. For example, 240 with
            ' XdimColonna 1 gives 222, and 480 with XdimColonna 2 gives 444.
            dgTextBoxColumn1Tmp.Width = CInt((Me.dgCatArt1.ClientSize.Width - (18 * XdimColonna)))
            dgTextBoxColumn1Tmp.NullText = ""
            dgTableStyle1Tmp.GridColumnStyles.Add(dgTextBoxColumn1Tmp)
            dgCatArt1.TableStyles.Add(dgTableStyle1Tmp)
        Else
            dgCatArt1.TableStyles(0).GridColumnStyles(0).Width = CInt((Me.dgCatArt1.ClientSize.Width - (18 * XdimColonna)))

        End If
        '*** Fine Set Grid ***
        '* -------------------- *
    End Sub

    '******************************************************
    '*** Gestione uscita form: ripristino barra tastiera **
    '******************************************************
    Private Sub frmCatArt1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Calls AttivaTastiera again when TastieraAttiva is set, mirroring the call Load makes
        ' when gTastiera is off.
        If LantaviaTitolo1.TastieraAttiva = True Then
            Call LantaviaTitolo1.AttivaTastiera()

        End If
    End Sub


    Private Sub dgCatArt1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgCatArt1.Click
        ' Ignored while loading or when no row is current (index -1). In either case pOnRows is
        ' still reset.
        If Not pInLoad AndAlso dgCatArt1.CurrentRowIndex > -1 Then Call SceltaCategoria()
        pOnRows = True

    End Sub

    '*************************
    '*** Routine Utilities ***
    '*------*----------------*
    Private Sub SceltaCategoria()
        Dim pNumRecord As Integer
        Dim pTesto As String
        Dim pCat1 As Int16
        Dim pCodCat1 As String
        Dim pDesCat1 As String

        ' All three values come from the view row at the grid's current index. A null category
        ' becomes 0, which falls into Case Else like any ordinary category.
        pCat1 = ChkNull(gDS.Tables("CategorieArticolo1").DefaultView(dgCatArt1.CurrentRowIndex).Item("CategoriaArticolo1"), Convert.ToInt16(0))
        pCodCat1 = Trim(Convert.ToString(gDS.Tables("CategorieArticolo1").DefaultView(dgCatArt1.CurrentRowIndex).Item("Codice")))
        pDesCat1 = Trim(Convert.ToString(gDS.Tables("CategorieArticolo1").DefaultView(dgCatArt1.CurrentRowIndex).Item("Descrizione")))

        ' Negative values mark special rows. Each branch opens a modal form, or shows a message
        ' when there is nothing to show.
        Select Case pCat1
            Case -99
                '*****************************************
                '*** Frequenti ***
                '*****************************************
                pTesto = "SELECT COUNT(*) AS Num FROM Frequenti WHERE Cliente = " & pCliente
                pNumRecord = Convert.ToInt32(ChkNull(EseguiSQL(pTesto, True), Decimal.Zero))
                If pNumRecord <> 0 Then
                    ' Special lists pass the sign "+" instead of pSegno.
                    formRicArticoli_ShowDialog(pTipoDocumento, pNumDoc, pCliente, "PRIORITARI", 0, 0, "", "", "", "+"c)
                Else
                    MsgBox("Nessun frequente per il cliente selezionato!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Attenzione")
                End If
            Case -98
                '*****************************************
                '*** Assortimenti ***
                '*****************************************
                pTesto = "SELECT COUNT(*) AS Num FROM Assortimenti WHERE Cliente = " & pCliente
                pNumRecord = Convert.ToInt32(ChkNull(EseguiSQL(pTesto, True), Decimal.Zero))
                If pNumRecord <> 0 Then
                    formRicArticoli_ShowDialog(pTipoDocumento, pNumDoc, pCliente, "ASSORTIMENTI", 0, 0, "", "", "", "+"c)
                Else
                    MsgBox("Nessun assortimento per il cliente selezionato!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Attenzione")
                End If

            Case -97
                '*****************************************
                '*** Campagne omaggio
                '*****************************************
                If pClDocumento.pSegnoScarico > 0 Then
                    pTesto = "SELECT COUNT(*) AS Num FROM CampagneOmaggiTeste " & _
                             "WHERE Annullato = 0 AND (Cliente = 0 OR Cliente = " & pCliente & ") AND Disponibile <> 0"
                    If ChkNull(EseguiSQL(pTesto, True), Decimal.Zero) <> Decimal.Zero Then
                        Dim formCampOmagg As New frmCampagneOmaggiTeste(pTipoDocumento, pNumDoc, pCliente, pRagioneSociale)

                        formCampOmagg.ShowDialog()
                        Call formCampOmagg.dgCampagneOmaggiTeste.Dispose()
                        Call formCampOmagg.Dispose()
                    Else
                        MsgBox("Non ci sono campagne omaggi per il cliente!", MsgBoxStyle.Exclamation, "Attenzione")
                    End If
                Else
                    MsgBox("Tipo di documento non abilitato alle campagne omaggi!", MsgBoxStyle.Exclamation, "Attenzione")
                End If
            Case -96
                If pClDocumento.pSegnoScarico > 0 Then
                    ' Checks run in order: a new customer is refused unless gPromoClienteNUOVO is
                    ' set, then an accentrato customer is refused, and only then is the promo list
                    ' checked.
                    If gCliente.Nuovo = True And gPromoClienteNUOVO = False Then
                        MsgBox("Il cliente NUOVO non può usufruire delle CAMPAGNE PROMOZIONALI SCONTI!", MsgBoxStyle.Exclamation, "Attenzione")
                    Else
                        If gCliente.Accentrato = True Then
                            MsgBox("Il cliente ACCENTRATO non può usufruire delle CAMPAGNE PROMOZIONALI SCONTI!", MsgBoxStyle.Exclamation, "Attenzione")
                        Else
                            '*****************************************
                            '*** PROMO Sconti Cliente
                            '*****************************************
                            If gCliente.EsistePromoScontiCliente Then
                                formRicArticoli_ShowDialog(pTipoDocumento, pNumDoc, pCliente, "PromoScontiCliente", 0, 0, "", "", "", "+"c)
                            Else
                                MsgBox("Non ci sono CAMPAGNE PROMOZIONALI SCONTI per il cliente!", MsgBoxStyle.Exclamation, "Attenzione")
                            End If
                        End If
                    End If
                Else
                    MsgBox("Tipo di documento non abilitato alle CAMPAGNE PROMOZIONALI SCONTI!", MsgBoxStyle.Exclamation, "Attenzione")
                End If
            Case -95
                ' Opens the full article search with the document's own sign and no category
                ' filter.
                formRicArticoli_ShowDialog(pTipoDocumento, pNumDoc, pCliente, "ARTICOLI", 0, 0, "", "", "", pSegno)
            Case Else
                '*****************************************
                '*** Livello 1 ***
                '*****************************************
                If dgCatArt1.CurrentRowIndex >= 0 Then
                    ' If the category has second-level children, frmCatArt2 is opened. Otherwise
                    ' the search opens filtered by this category's number and code.
                    pTesto = "SELECT COUNT(*) AS Num FROM CategorieArticolo2 WHERE CategoriaArticolo1 = " & Convert.ToString(gDS.Tables("CategorieArticolo1").DefaultView(dgCatArt1.CurrentRowIndex).Item("CategoriaArticolo1"))
                    pNumRecord = Convert.ToInt32(ChkNull(EseguiSQL(pTesto, True), Decimal.Zero))
                    If pNumRecord > 0 Then
                        Dim formCatArt2 As New frmCatArt2(pTipoDocumento, pNumDoc, pCliente, pCat1, pCodCat1, pDesCat1)
                        formCatArt2.ShowDialog()
                        Call formCatArt2.dgCatArt2.Dispose()
                        Call formCatArt2.Dispose()
                    Else
                        formRicArticoli_ShowDialog(pTipoDocumento, pNumDoc, pCliente, "ARTICOLI", pCat1, 0, pCodCat1, "", "", pSegno)
                    End If
                End If

        End Select
        ' Selects the current row again once the modal child closes, so the highlight is back on
        ' the chosen category.
        dgCatArt1.Select(dgCatArt1.CurrentRowIndex)

    End Sub

    '******************************************************
    '*** Gestione pulsante destro del mouse (solo pocket)**
    '******************************************************
    Private Sub dgCatArt1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgCatArt1.MouseDown
        ' Hit test in scaled units. With XdimColonna 1 and 10 visible rows, Y must lie strictly
        ' between 18 and 18*11+4 = 202. Anything above counts as the header, and anything below as
        ' empty space.
        If XdimColonna = 2 Then

            If e.Y > 36 AndAlso e.Y < (36 * (1 + dgCatArt1.VisibleRowCount)) + 4 Then
                pOnRows = True
            Else
                pOnRows = False
            End If
        Else
            If e.Y > 18 AndAlso e.Y < (18 * (1 + dgCatArt1.VisibleRowCount)) + 4 Then
                pOnRows = True
            Else
                pOnRows = False
            End If
        End If
    End Sub
    '*************************
    '*** Routine tastiera ***
    '*--------------------*--*
    Private Sub dgCatArt1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dgCatArt1.KeyPress
        Call TastoPremuto(e)
    End Sub

    ''' <summary>
    ''' Key codes come from the character code. Escape (27) and Enter (13) match the Keys values of
    ''' the same number.
    ''' </summary>
    Private Sub TastoPremuto(ByRef e As KeyPressEventArgs)
        Dim pKey As Keys = CType(Asc(e.KeyChar), Keys)

        'Verificare se tasto premuto è uno di quelli di scelta rapida
        If gTastoSceltaRapida > 0 AndAlso pKey = gTastoSceltaRapida Then
            MI1_Click(Nothing, EventArgs.Empty)
            Exit Sub
        End If

        Select Case pKey
            Case Keys.Escape
                e.Handled = True
                Me.Close()
                Exit Sub
            Case Keys.Enter
                ' With the keyboard panel hidden, Enter opens the context menu at the grid's
                ' top-left corner. With it visible, Enter calls AttivaTastiera instead.
                If Not Me.LantaviaTitolo1.pbTastiera.Visible Then
                    e.Handled = True
                    Dim pPunto As New Point
                    pPunto.X = 0 : pPunto.Y = 0
                    CM.Show(dgCatArt1, pPunto)
                    Exit Sub
                Else
                    e.Handled = True
                    LantaviaTitolo1.AttivaTastiera()
                End If
        End Select
    End Sub

    '*************************
    '*** Routine Menu  GRID **
    '*** Barra comandi     **

    Private Sub MI1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI1.Click
        '**********************
        '*** Seleziona Home ***
        '**********************
        Call SceltaCategoria()
    End Sub
    Private Sub MI2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI2.Click
        Call TuttiArticoli()
    End Sub

    Private Sub MI3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI3.Click
        '***************
        '*** Escape ***
        '***********
        Call Esci()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante01(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante01
        Call Esci()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante02(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante02
        Call TuttiArticoli()
    End Sub

    '************************
    '*** ROUTINE ESCI *****
    '**********************
    Private Sub Esci()
        Me.Close()
    End Sub

    '**********************
    '***  ARTICOLI *****
    '**********************
    Private Sub TuttiArticoli()
        ' The button bar is disabled while the modal search is open and enabled again once it
        ' returns.
        Call LantaviaPulsantiera1.Disabilita()

        ' Types E and O open the assortment list instead of all articles, matching the category
        ' narrowing done for them in Load.
        If pTipoDocumento = "E" Or pTipoDocumento = "O" Then
            formRicArticoli_ShowDialog(pTipoDocumento, pNumDoc, pCliente, "ASSORTIMENTI", 0, 0, "", "", "", pSegno)
        Else
            formRicArticoli_ShowDialog(pTipoDocumento, pNumDoc, pCliente, "ARTICOLI", 0, 0, "", "", "", pSegno)
        End If

        Call LantaviaPulsantiera1.Abilita()
    End Sub

    ''' <summary>
    ''' Runs the same InfoTastiera call as Activated on every key press on the form.
    ''' </summary>
    Private Sub frmCatArt1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        cApp.InfoTastiera(LantaviaTitolo1)

    End Sub
End Class
