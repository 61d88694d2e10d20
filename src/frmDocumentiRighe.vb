' Edits the lines of one document held in the shared table gDS "DocumentiRighe", showing them in a
' grid through the DataView pDs. The caller sets the properties and calls LoadMe, which lays the
' form out from the clDocumento flags of the document type and binds the grid. Adding, changing
' and deleting lines go through modal dialogs; the grid is detached meanwhile and rebound to a
' fresh filtered view afterwards. Leaving runs Esci, Chiudi, ConfermaDOCUMENTO, then
' SalvaDOCUMENTO or AnnullaDOCUMENTO, which write heads, lines, stock and receipts with SQL and
' then drop the lines table. The flags pInChiusura and pSalvataggioInCorso block re-entry, and
' pCambiamento records whether anything was edited.
Imports System.Data.SqlServerCe
Imports InTheHand.Net

Public Class frmDocumentiRighe

  ''' <summary>
  ''' Window handle read in the constructor while the form holds mouse capture, then passed to
  ''' FullScreen.InitializeFullScreen.
  ''' </summary>
  Friend hWndDocumentiRighe As IntPtr

  ''' <summary>
  ''' Multiplier for every grid column width: 2 when GetCorrDPI returns 2, otherwise 1. It is 0
  ''' until LoadMe sets it, so SettaGrid and UpdateColumnWidth must run after that point.
  ''' </summary>
  Dim XdimColonne As Int16

#Region " Dichiarazione Variabili Private "
  ''' <summary>
  ''' Client key used in the SQL filters on Incassi, Sospesi and Assegni; ChiamaTotali does nothing
  ''' unless it is above 0.
  ''' </summary>
  Private pCliente As Integer
  ''' <summary>
  ''' Document type code handed to clDocumento; the value "N" is tested on its own to reverse the
  ''' stock sign and to skip creating an open item.
  ''' </summary>
  Private pTipoDocumento As String
  ''' <summary>
  ''' DocumentoTesta key of the head; it filters the grid rows, appears in the DELETE and UPDATE
  ''' statements, and is the base for the head keys in gNumDocMultiBolla.
  ''' </summary>
  Private pDocumento As Integer
  ''' <summary>
  ''' True for a document not yet saved. It chooses between assigning a new number and keeping
  ''' pNDoc, and between delete-and-reinsert and a plain insert on save.
  ''' </summary>
  Private pIsNewDoc As Boolean
  Private pRagioneSociale As String
  ''' <summary>
  ''' Set to True only at the end of a save that stored every expected row.
  ''' </summary>
  Private pSaved As Boolean
  ''' <summary>
  ''' Document number; for a new document SalvaDOCUMENTO assigns the next number from clDocumento.
  ''' </summary>
  Private pNDoc As Integer
  ''' <summary>
  ''' Gates adding, deleting, changing and regenerating lines. AnnullaDOCUMENTO passes its negation
  ''' to EliminazioneDocumento.
  ''' </summary>
  Private pModificabile As Boolean
  ''' <summary>
  ''' Passed unchanged to the article search and category dialogs.
  ''' </summary>
  Private pSegno As Char

  ''' <summary>
  ''' View bound to the grid, sorted by NumeroRiga. It is replaced by a new view filtered on
  ''' pDocumento after every dialog that may change the table.
  ''' </summary>
  Private pDs As DataView

  ''' <summary>
  ''' Flags of the document type (customer, payments, stock, delivery date, value, warehouse,
  ''' restock). They decide the layout, the totals and the save steps.
  ''' </summary>
  Private pClDocumento As clDocumento

  ''' <summary>
  ''' Becomes True on any line edit, regeneration or typed delivery date. Chiudi saves an existing
  ''' document only when it is set, and ChiamaStampa refuses to print while it is set.
  ''' </summary>
  Private pCambiamento As Boolean

  ''' <summary>
  ''' Gross total last computed by Calcola_TotaleDocumento. It is recomputed in Refresh_View and,
  ''' per supplier, in ConfermaDOCUMENTO, and it is the amount offered for payment and written as
  ''' TotaleLordoDocumento.
  ''' </summary>
  Private pTotDocumento As Decimal

  ''' <summary>
  ''' Set by CtrPagamento and GestioneIncassoDoc. When it is True at save time, SalvaDOCUMENTO
  ''' records a receipt for gImportoIncassato.
  ''' </summary>
  Private pGeneraIncasso As Boolean

  ''' <summary>
  ''' True while Chiudi runs. A second Chiudi call returns False at once, and grid cell changes are
  ''' ignored during this time.
  ''' </summary>
  Private pInChiusura As Boolean

  ''' <summary>
  ''' Re-entry guard of SalvaDOCUMENTO; a call made while it is True saves nothing and returns
  ''' False.
  ''' </summary>
  Private pSalvataggioInCorso As Boolean

  ''' <summary>
  ''' When True, the next TextChanged of the delivery date box is ignored and the flag is cleared.
  ''' It is set before a programmatic assignment of the date and by some keys in TastoPremuto.
  ''' </summary>
  Private pStop_DataConsegna_TextChanged As Boolean

  ''' <summary>
  ''' Part of the date being edited, as passed to the Utility date helpers; LoadMe starts it at 1.
  ''' </summary>
  Private pDatePartFocused As Short

  ''' <summary>
  ''' Name of the consignee table in gDS; LoadMe loads it once and SalvaDOCUMENTO reads the selected
  ''' code from it.
  ''' </summary>
  Private pTabellaCN As String

#End Region

#Region " Properties Form "

  ''' <summary>
  ''' All the properties below simply pass values to and from their fields. LoadMe reads
  ''' TipoDocumento, Documento, IsNewDoc and RagioneSociale, so the caller must set them before
  ''' calling it.
  ''' </summary>
  Friend Property Cliente() As Integer
    Get
      Return pCliente
    End Get
    Set(ByVal Value As Integer)
      pCliente = Value
    End Set
  End Property

  Friend Property TipoDocumento() As String
    Get
      Return pTipoDocumento
    End Get
    Set(ByVal Value As String)
      pTipoDocumento = Value
    End Set
  End Property

  Friend Property Documento() As Integer
    Get
      Return pDocumento
    End Get
    Set(ByVal Value As Integer)
      pDocumento = Value
    End Set
  End Property

  Friend Property IsNewDoc() As Boolean
    Get
      Return pIsNewDoc
    End Get
    Set(ByVal Value As Boolean)
      pIsNewDoc = Value
    End Set
  End Property

  Friend Property RagioneSociale() As String
    Get
      Return pRagioneSociale
    End Get
    Set(ByVal Value As String)
      pRagioneSociale = Value
    End Set
  End Property

  Friend Property Saved() As Boolean
    Get
      Return pSaved
    End Get
    Set(ByVal Value As Boolean)
      pSaved = Value
    End Set
  End Property

  Friend Property NDoc() As Integer
    Get
      Return pNDoc
    End Get
    Set(ByVal Value As Integer)
      pNDoc = Value
    End Set
  End Property

  Friend Property Modificabile() As Boolean
    Get
      Return pModificabile
    End Get
    Set(ByVal Value As Boolean)
      pModificabile = Value
    End Set
  End Property

  Friend Property Segno() As Char
    Get
      Return pSegno
    End Get
    Set(ByVal Value As Char)
      pSegno = Value
    End Set
  End Property

#End Region

#Region " Form Events  "

  Friend Sub New()
    MyBase.New()

    'Chiamata richiesta da Progettazione Windows Form.
    InitializeComponent()

    ' Capturing the mouse makes this window the capture owner, so GetCapture returns its handle;
    ' capture is released on the next line.
    Me.Capture = True
    hWndDocumentiRighe = FullScreen.GetCapture()
    Me.Capture = False
    FullScreen.InitializeFullScreen(hWndDocumentiRighe)

    dgDocumentiRighe.RowHeadersVisible = False

    ' Eight context menu items in a fixed order, each wired by a Handles clause near the end of
    ' the class. LoadMe later changes the text and enabled state of MI4 to MI7 for each document
    ' type.
    CM = New ContextMenu
    MI1 = New MenuItem
    MI2 = New MenuItem
    MI3 = New MenuItem
    MI4 = New MenuItem
    MI5 = New MenuItem
    MI6 = New MenuItem
    MI7 = New MenuItem
    MI8 = New MenuItem

    CM.MenuItems.Add(MI1)
    CM.MenuItems.Add(MI2)
    CM.MenuItems.Add(MI3)
    CM.MenuItems.Add(MI4)
    CM.MenuItems.Add(MI5)
    CM.MenuItems.Add(MI6)
    CM.MenuItems.Add(MI7)
    CM.MenuItems.Add(MI8)

    ' The captions are padded with spaces to similar lengths so the menu keeps one width.
    MI1.Text = "Aggiungi        "
    MI2.Text = "Cancella        "
    MI3.Text = "Modifica        "
    MI4.Text = "Totali          "
    MI5.Text = "Rigenera da DOC."
    MI6.Text = "Stampa          "
    MI7.Text = "Data di Consegna"
    MI8.Text = "Esci            "

    ' Pale yellow (255, 255, 192) behind the label that shows the weekday of the delivery date.
    lblGiornoConsegna.BackColor = Color.FromArgb(&HFF, &HFF, &HC0)

  End Sub

  Private Sub frmDocumentiRighe_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
    ' Repaints on activation and updates the keyboard indicator in the title control, since a
    ' modal dialog may have changed it.
    Refresh()
    cApp.InfoTastiera(LantaviaTitolo1)
  End Sub

  Private Sub frmDocumentiRighe_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
    cApp.InfoTastiera(LantaviaTitolo1)
    ' Escape at form level takes the same exit path as the Esci button and menu item.
    If e.KeyCode = Keys.Escape Then
      Esci()
    End If
  End Sub

  Private Sub frmDocumentiRighe_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' Positions the controls around the grid, then publishes this instance in the global
    ' formDocumentiRighe.
    cApp.PosizionaControlliCE(Me, "dgDocumentiRighe", False)
    Application.DoEvents()
    formDocumentiRighe = Me
  End Sub

  Friend Sub LoadMe()
    ' Mono's DataGrid takes a current row only once it has its window, inside the form's, and
    ' this runs before the form is shown.
    Dim hForm As IntPtr = Handle
    Dim hGriglia As IntPtr = dgDocumentiRighe.Handle

    ' Pixel widths in SettaGrid are multiplied by this factor; for example the 176 wide article
    ' column becomes 352 when the correction is 2.
    If cApp.GetCorrDPI(Me) = 2 Then
      XdimColonne = 2
    Else
      XdimColonne = 1
    End If

    ' Seven buttons, handled in order by EseguiPulsante01 to 07 at the end of the class: exit,
    ' add, delete, modify, totals, restock, print.
    With LantaviaPulsantiera1
      .CartellaApplicazione = gAppPath
      .CorrezioneDPI = cApp.GetCorrDPI(Me)
      .PulsantiAbilitati = 7
      .TestoPulsante01 = "Esci"
      .TestoPulsante02 = "Agg."
      .TestoPulsante03 = "Elim."
      .TestoPulsante04 = "Modif."
      .TestoPulsante05 = "Totali"
      .TestoPulsante06 = "Riord."
      .TestoPulsante07 = "Stampa"
    End With

    ' Keeps input away from the handlers until pDs is bound and a first row is selected; the form
    ' is enabled again at the end of this method.
    Enabled = False

    ' Resets the change flag, the total, the receipt flag and the closing and saving guards before
    ' any handler can read them.
    pCambiamento = False

    pTotDocumento = 0

    pGeneraIncasso = False

    pInChiusura = False

    pSalvataggioInCorso = False

    panelElabora.Visible = False
    panelElabora.SendToBack()

    ' AttivaTastiera is used as a toggle throughout the form; here it switches the on-screen
    ' keyboard off when the global setting gTastiera is off but the keyboard is showing.
    If Not gTastiera And LantaviaTitolo1.TastieraAttiva Then
      LantaviaTitolo1.AttivaTastiera()
    End If

    ' Every later branch reads flags from this object, so it must exist before any layout or save
    ' step.
    pClDocumento = New clDocumento(pTipoDocumento)


    ' With no customer handling, all three discount values are zeroed. TipoScontoMerce 0 then
    ' matches neither branch in Calcola_TotaleDocumento, so no document discount applies.
    If Not pClDocumento.pGestioneCliente Then
      ' SCONTI
      gCliente.ScontoTesta = 0
      gCliente.ScontoMerce = 0
      gCliente.TipoScontoMerce = 0
    End If

    ' Without payment handling, the payment code is emptied, so the head is saved with an empty
    ' Pagamento.
    If Not pClDocumento.pGestionePagamenti Then
      gCliente.CodPagamento = ""
      gCliente.DesPagamento = ""
      gCliente.TipoRata = ""
    End If

    Dim S As String


    pDatePartFocused = 1

    '-----CONSEGNATARIO------------------------------------------------------------------------------
    pTabellaCN = "Consegnatari"
    '------------------------------------------------------------------------------------------
    Dim i As Integer = 0
    Dim CurrItmIdx As Integer
    ' The consignee table is queried only if gDS lacks it, so later openings reuse the cached
    ' rows. The trailing spaces in sFields and sTables keep the concatenation valid; with the
    ' empty sWhere the query is "SELECT Codice, Descrizione FROM Consegnatari ORDER BY Codice
    ' ASC".
    If IsNothing(gDS.Tables(pTabellaCN)) Then
      Dim sFields As String
      Dim sTables As String
      Dim sWhere As String
      sFields = "Codice, Descrizione "
      sTables = "Consegnatari "
      sWhere = ""
      S = "SELECT " + sFields + "FROM " + sTables
      If Trim(sWhere) <> "" Then
        S += "WHERE " + sWhere
      End If
      S += "ORDER BY Codice ASC"
      LoadData.LoadDSTable(gDS, S, pTabellaCN)
    End If
    cConsegnatario.DataSource = gDS.Tables(pTabellaCN)
    cConsegnatario.DisplayMember = "Descrizione"
    cConsegnatario.ValueMember = "Codice"
    ' Defaults the selection to the first consignee when the list has any items.
    If cConsegnatario.Items.Count > 0 Then
      CurrItmIdx = 0
    End If

    ' For a known client with a nonzero Attivita, the consignee whose Codice equals it is
    ' preselected. If no row matches, the index stays 0.
    If gCliente.CliID > 0 And gCliente.Attivita <> 0 Then
      For i = 0 To gDS.Tables(pTabellaCN).Rows.Count - 1
        If Convert.ToInt16(gDS.Tables(pTabellaCN).Rows(i).Item("Codice")) = gCliente.Attivita Then
          CurrItmIdx = i
          Exit For
        End If
      Next
    Else
      CurrItmIdx = 0
    End If

    ' With an empty list Items.Count - 1 is -1, so no selection is attempted.
    If CurrItmIdx >= 0 And CurrItmIdx <= cConsegnatario.Items.Count - 1 Then
      cConsegnatario.SelectedIndex = CurrItmIdx
    End If

    ' The stop flag keeps this programmatic text from counting as a user change. A new document
    ' proposes the day after gDataDocumenti; an existing one shows the DataConsegna stored in its
    ' head row.
    If pClDocumento.pGestioneDataConsegna Then
      pStop_DataConsegna_TextChanged = True
      If pIsNewDoc Then
        cDataConsegna.Text = Format(gDataDocumenti.AddDays(1), "dd/MM/yyyy")
      Else
        cDataConsegna.Text = Format(DataReale(Convert.ToDateTime(EseguiSQL("SELECT DataConsegna FROM DocumentiTeste WHERE DocumentoTesta = " & pDocumento, True)).ToShortDateString), "dd/MM/yyyy")
      End If
      cDataConsegna.Visible = True
      lDataConsegna.Visible = True
      cConsegnatario.Visible = True
      lblGiornoConsegna.Visible = True
      cDataConsegna.BringToFront()
      MI7.Text = "Data di Consegna"
      MI7.Enabled = True
    Else
      cDataConsegna.Visible = False
      lDataConsegna.Visible = False
      cConsegnatario.Visible = False
      lblGiornoConsegna.Visible = False
      MI7.Text = "-"
      MI7.Enabled = False
    End If

    ' Mode "P" shows the client name and enables totals but disables restock and print. Otherwise
    ' totals are off and the document flags choose the case: a restock document hides the name and
    ' enables restock and print; a warehouse document shows its reason when given and can print
    ' unless it is type 11; any other document shows the client name only.
    If gTipoGestione = "P" Then
      lRagioneSociale1.Text = "R.Sociale"
      cRagioneSociale1.Text = pRagioneSociale.Trim
      lRagioneSociale1.Visible = True
      cRagioneSociale1.Visible = True
      MI4.Text = "Totali"
      MI4.Enabled = True
      ' Each menu item is kept in step with a button: MI4 with btnCinque, MI5 with btnSei, MI6
      ' with btnSette.
      LantaviaPulsantiera1.btnCinque.Enabled = True
      MI5.Text = "-"
      MI5.Enabled = False
      LantaviaPulsantiera1.btnSei.Enabled = False
      MI6.Text = "-"
      MI6.Enabled = False
      LantaviaPulsantiera1.btnSette.Enabled = False
    Else
      MI4.Text = "-"
      MI4.Enabled = False
      LantaviaPulsantiera1.btnCinque.Enabled = False
      If pClDocumento.pRabboccoCamion Then
        cRagioneSociale1.Text = ""
        lRagioneSociale1.Visible = False
        cRagioneSociale1.Visible = False
        MI5.Text = "Rigenera da DOC."
        MI5.Enabled = True
        LantaviaPulsantiera1.btnSei.Enabled = True
        MI6.Text = "Stampa"
        MI6.Enabled = True
        LantaviaPulsantiera1.btnSette.Enabled = True
      ElseIf pClDocumento.pDocMagazzino Then
        If pRagioneSociale = "" Then
          cRagioneSociale1.Text = ""
          lRagioneSociale1.Visible = False
          cRagioneSociale1.Visible = False
        Else
          lRagioneSociale1.Text = "Causale"
          cRagioneSociale1.Text = pRagioneSociale.Trim
          lRagioneSociale1.Visible = True
          cRagioneSociale1.Visible = True
        End If
        MI5.Text = "-"
        MI5.Enabled = False
        LantaviaPulsantiera1.btnSei.Enabled = False
        If pTipoDocumento = gTipoDocumento(11).Sigla Then
          MI6.Text = "-"
          MI6.Enabled = False
          LantaviaPulsantiera1.btnSette.Enabled = False
        Else
          MI6.Text = "Stampa"
          MI6.Enabled = True
          LantaviaPulsantiera1.btnSette.Enabled = True
        End If
      Else
        lRagioneSociale1.Text = "R.Sociale"
        cRagioneSociale1.Text = pRagioneSociale.Trim
        lRagioneSociale1.Visible = True
        cRagioneSociale1.Visible = True
        MI5.Text = "-"
        MI5.Enabled = False
        LantaviaPulsantiera1.btnSei.Enabled = False
        MI6.Text = "-"
        MI6.Enabled = False
        LantaviaPulsantiera1.btnSette.Enabled = False
      End If
    End If

    ' The total label is shown only for document types that carry values.
    If Not pClDocumento.pGestioneValore Then
      lTotaleDocumento.Visible = False
    Else
      lTotaleDocumento.Visible = True
    End If

    cTipoDocumento.Text = pClDocumento.pDescrizione

    ' This first view has no RowFilter, only the NumeroRiga sort; every later view also filters on
    ' DocumentoTesta = pDocumento.
    pDs = New DataView(gDS.Tables("DocumentiRighe"))
    pDs.Sort = "NumeroRiga ASC"

    dgDocumentiRighe.Enabled = True
    dgDocumentiRighe.DataSource = pDs
    ' SettaGrid reads pDs.Count, so pDs must be assigned before it runs.
    SettaGrid()

    ' With category search on, these emptiness flags decide which search dialog RicercaArticolo
    ' opens.
    If gRicercaPerCategoria = 1 Then
      gCatArt1_Empty = CatArt1Empty(True)
      gCatArt1_Speciali_Empty = CatArt1Empty(False)
      gCatArt2_Empty = CatArt2Empty()
    End If

    ' Selects the first row, or -1 for an empty grid. A new document opens the article search at
    ' once and selects the last row it returns.
    Dim rowIndexSel As Integer
    If pDs.Count > 0 Then
      rowIndexSel = 0
    Else
      rowIndexSel = -1
    End If

    If pIsNewDoc Then
      rowIndexSel = RicercaArticolo()
    End If

    Refresh_View(rowIndexSel)

    Enabled = True

    dgDocumentiRighe.Focus()

  End Sub
#End Region

#Region " Form Methods "

  ''' <summary>
  ''' Builds one table style whose MappingName must equal the table name for the grid to apply it.
  ''' Article and quantity columns are always present; non-warehouse documents add the type column,
  ''' and outside mode "P" they also add price, amount and lot.
  ''' </summary>
  Private Sub SettaGrid()
    Dim LargRimastaInq As Integer
    Dim myDataGridTableStyle As New DataGridTableStyle
    Dim myColumnStyle As New DataGridTextBoxColumn

    ' Clearing first leaves this style at TableStyles(0) with the article column at
    ' GridColumnStyles(0), the positions UpdateColumnWidth writes to.
    dgDocumentiRighe.TableStyles.Clear()

    myDataGridTableStyle.MappingName = "DocumentiRighe"

    myColumnStyle = New DataGridTextBoxColumn
    myColumnStyle.MappingName = "DesArticolo"
    myColumnStyle.HeaderText = "Articolo"
    myColumnStyle.NullText = ""
    ' With 9 or more rows the article column is 13 narrower (166 to 153, 176 to 163).
    ' UpdateColumnWidth repeats the same rule as rows come and go.
    If pClDocumento.pDocMagazzino Then
      ' LARGHEZZA COLONNA ARTICOLO
      If pDs.Count < 9 Then
        myColumnStyle.Width = 166 * XdimColonne
      Else
        myColumnStyle.Width = 153 * XdimColonne
      End If
      ' LARGHEZZA COLONNA Q.TA'
      LargRimastaInq = 70 * XdimColonne
    Else
      If pDs.Count < 9 Then
        myColumnStyle.Width = 176 * XdimColonne
      Else
        myColumnStyle.Width = 163 * XdimColonne
      End If
      LargRimastaInq = 30 * XdimColonne
    End If
    myDataGridTableStyle.GridColumnStyles.Add(myColumnStyle)

    myColumnStyle = New DataGridTextBoxColumn
    myColumnStyle.MappingName = "Quantita1"
    myColumnStyle.HeaderText = "Q.tà"
    myColumnStyle.Width = LargRimastaInq
    myColumnStyle.NullText = ""
    myDataGridTableStyle.GridColumnStyles.Add(myColumnStyle)

    If Not pClDocumento.pDocMagazzino Then

      myColumnStyle = New DataGridTextBoxColumn
      myColumnStyle.MappingName = "DesTipoRiga"
      myColumnStyle.HeaderText = "T."
      myColumnStyle.Width = 30 * XdimColonne
      myColumnStyle.NullText = ""
      myDataGridTableStyle.GridColumnStyles.Add(myColumnStyle)

      If gTipoGestione <> "P" Then
        myColumnStyle = New DataGridTextBoxColumn
        myColumnStyle.MappingName = "PrezzoUnitario"
        myColumnStyle.HeaderText = "Prezzo"
        myColumnStyle.Width = 60 * XdimColonne
        myColumnStyle.NullText = ""
        myDataGridTableStyle.GridColumnStyles.Add(myColumnStyle)

        myColumnStyle = New DataGridTextBoxColumn
        myColumnStyle.MappingName = "Importo"
        myColumnStyle.HeaderText = "Importo"
        myColumnStyle.Width = 60 * XdimColonne
        ' "N2" shows the amount with two decimals and thousands grouping.
        myColumnStyle.Format = "N2"
        myColumnStyle.NullText = ""
        myDataGridTableStyle.GridColumnStyles.Add(myColumnStyle)

        myColumnStyle = New DataGridTextBoxColumn
        myColumnStyle.MappingName = "Lotto"
        myColumnStyle.HeaderText = "Lotto"
        myColumnStyle.Width = 170 * XdimColonne
        myColumnStyle.NullText = ""
        myDataGridTableStyle.GridColumnStyles.Add(myColumnStyle)

      End If
    End If

    dgDocumentiRighe.TableStyles.Add(myDataGridTableStyle)

  End Sub

  ''' <summary>
  ''' Recomputes the total, shows it with the document sign in currency format (a total of 100 with
  ''' pSegnoValore -1 shows as minus 100), and selects IdxSel when it is 0 or more.
  ''' </summary>
  Private Sub Refresh_View(Optional ByVal IdxSel As Integer = -1)
    Dim STot As String

    UpdateColumnWidth()

    ' The IVA flag decides whether VAT is added to the total; see Calcola_TotaleDocumento.
    pTotDocumento = Calcola_TotaleDocumento(Not pClDocumento Is Nothing AndAlso pClDocumento.pGestioneIVA)
    STot = (pTotDocumento * pClDocumento.pSegnoValore).ToString("C")
    lTotaleDocumento.Text = "Totale Documento: " & STot

    'UPDATE NUM ITEMS
    Dim NPez As String = Format(calc_npez, "#,##0")

    ' A value of -1 leaves the current selection alone; otherwise the row becomes current and its
    ' lot is shown below the grid.
    If IdxSel >= 0 Then
      dgDocumentiRighe.CurrentRowIndex = IdxSel
      dgDocumentiRighe.Select(IdxSel)
      VisualizzaLotto()
    End If

  End Sub

  ''' <summary>
  ''' Reapplies the article column width rule from SettaGrid after the row count changes, then
  ''' repaints the grid.
  ''' </summary>
  Private Sub UpdateColumnWidth()
    If pClDocumento.pDocMagazzino Then
      If pDs.Count < 9 Then
        dgDocumentiRighe.TableStyles(0).GridColumnStyles(0).Width = 166 * XdimColonne
      Else
        dgDocumentiRighe.TableStyles(0).GridColumnStyles(0).Width = 153 * XdimColonne
      End If
    Else
      If pDs.Count < 9 Then
        dgDocumentiRighe.TableStyles(0).GridColumnStyles(0).Width = 176 * XdimColonne
      Else
        dgDocumentiRighe.TableStyles(0).GridColumnStyles(0).Width = 163 * XdimColonne
      End If
    End If
    dgDocumentiRighe.Refresh()
  End Sub

  ''' <summary>
  ''' Applies only outside mode "P", where the lot column exists. It shows the Lotto of the current
  ''' row, with "" for null or when the grid has no rows.
  ''' </summary>
  Private Sub VisualizzaLotto()
    If gTipoGestione <> "P" Then
      If dgDocumentiRighe.BindingContext(dgDocumentiRighe.DataSource).Count > 0 Then
        cLotto.Text = ChkNull(pDs.Item(dgDocumentiRighe.CurrentRowIndex).Item("Lotto"), "")
      Else
        cLotto.Text = ""
      End If
    End If
  End Sub

  ''' <summary>
  ''' The grid is disabled first so no cell events run while the view is disposed and the document
  ''' object is released.
  ''' </summary>
  Private Sub CloseMe()
    dgDocumentiRighe.Enabled = False

    'DISPOSE DATASET
    If Not pDs Is Nothing Then
      pDs.Dispose()
    End If

    'DISPOSE CLASSI
    If Not pClDocumento Is Nothing Then
      pClDocumento = Nothing
    End If

    Try
      ' Switches the on-screen keyboard off before closing; an error here is shown but does not
      ' stop the close.
      If LantaviaTitolo1.TastieraAttiva Then
        LantaviaTitolo1.AttivaTastiera()
      End If
    Catch ex As Exception
      MsgBox(ex.Message)
    End Try

    Me.Close()

  End Sub

  Private Sub dgDocumentiRighe_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgDocumentiRighe.CurrentCellChanged
    ' While closing, the view and table may already be gone, so cell changes are ignored.
    If pInChiusura Then
      Exit Sub
    End If

    ' Errors from showing the lot, such as a stale row index during rebinding, are swallowed here.
    On Error Resume Next

    VisualizzaLotto()

    On Error GoTo 0

  End Sub

#End Region

#Region " Ricerca Aggiunge Modifica Elimina Righe "

  ''' <summary>
  ''' Detaches the grid, opens one article search dialog, then rebinds a fresh view filtered on this
  ''' document. It returns the index of the last row, or -1 when there are none, for the caller to
  ''' select.
  ''' </summary>
  Private Function RicercaArticolo() As Integer
    Dim NextDs As DataView

    dgDocumentiRighe.DataSource = Nothing

    ' First choice: a known client with a binding price list searches its own list.
    If gCliente.CliID > 0 And gCliente.ListinoClienteVincolante Then
      formRicArticoli_ShowDialog(pTipoDocumento, pDocumento, pCliente, "ListinoCliente",
                                 0, 0, "", "", "", pSegno)

    ElseIf pClDocumento.pDocMagazzino And _
           (gRicercaPerCategoria = 0 Or _
            gRicercaPerCategoria = 1 And gCatArt1_Empty) Then
      formRicArticoli_ShowDialog(pTipoDocumento, pDocumento, pCliente, "ARTICOLI",
                                 0, 0, "", "", "", pSegno)

    ElseIf gRicercaPerCategoria = 1 And (Not gCatArt1_Empty Or Not gCatArt1_Speciali_Empty) Then
      ' The category browser is used when category search is on and either category list has
      ' entries.
      Dim frmCatArt1 As New frmCatArt1(pTipoDocumento, pDocumento, pCliente,
                                       cRagioneSociale1.Text, pSegno)
      frmCatArt1.ShowDialog()
      ' The dialog's grid and the dialog itself are disposed explicitly after it closes.
      frmCatArt1.dgCatArt1.Dispose()
      frmCatArt1.Dispose()

    Else
      formRicArticoli_ShowDialog(pTipoDocumento, pDocumento, pCliente, "ARTICOLI",
                                 0, 0, "", "", "", pSegno)

    End If

    ' A new view is built rather than reusing the old one; for example pDocumento 42 gives the
    ' filter "DocumentoTesta = 42", sorted by NumeroRiga.
    NextDs = New DataView(gDS.Tables("DocumentiRighe"))
    NextDs.RowFilter = "DocumentoTesta = " & pDocumento
    NextDs.Sort = "NumeroRiga ASC"
    pDs = NextDs
    dgDocumentiRighe.DataSource = pDs

    If pDs.Count > 0 Then
      Return pDs.Count - 1
    Else
      Return -1
    End If

  End Function

  ''' <summary>
  ''' Opens the quantity dialog on the selected row and then reselects the same index in a rebuilt
  ''' view. Gift rows created by campaigns cannot be changed.
  ''' </summary>
  Private Sub ModRiga()
    Dim CampagnaOmaggio As String

    Dim IdxSel As Integer = dgDocumentiRighe.CurrentRowIndex

    ' Returns without action when no row is current or the index lies beyond the view.
    If IdxSel < 0 Or IdxSel > pDs.Count - 1 Then Exit Sub

    ' Convert.ToString turns DBNull into "", so a null campaign field counts as empty in the tests
    ' below.
    CampagnaOmaggio = Trim(Convert.ToString(pDs.Item(IdxSel).Item("CampagnaOmaggio")))

    ' A gift row of a gift campaign has both CampagnaOmaggio and TipoOmaggio filled.
    If CampagnaOmaggio <> "" And
        Trim(Convert.ToString(pDs.Item(IdxSel).Item("TipoOmaggio"))) <> "" Then

      MsgBox("Non è possibile variare la riga omaggio di una CAMPAGNA OMAGGI!",
             MsgBoxStyle.Exclamation, "Attenzione")
      Exit Sub

    ElseIf Trim(Convert.ToString(pDs.Item(IdxSel).Item("CampagnaSconto"))) <> "" And
        Trim(Convert.ToString(pDs.Item(IdxSel).Item("TipoOmaggio"))) <> "" And
        ChkNull(pDs.Item(IdxSel).Item("PrendiXperY"), False) Then

      MsgBox("Non è possibile variare la riga omaggio di una CAMPAGNA SCONTI 'Prendi X, paghi Y'!",
             MsgBoxStyle.Exclamation, "Attenzione")
      Exit Sub

    Else

      dgDocumentiRighe.DataSource = Nothing

      ' The dialog opens only if no quantity form is already in use, so a second request does not
      ' stack another dialog.
      If formQtaArticolo Is Nothing OrElse Not formQtaArticolo.FormCalled Then
        formQtaArticolo_ShowDialog(pTipoDocumento.Trim,
                                   Convert.ToInt32(pDs.Item(IdxSel).Item("DocumentoTesta")),
                                   pCliente,
                                   Convert.ToInt32(pDs.Item(IdxSel).Item("DocumentoRiga")),
                                   ChkNull(pDs.Item(IdxSel).Item("TipoRiga"), gCausaleRiga(1).TipoRiga),
                                   Convert.ToInt32(pDs.Item(IdxSel).Item("Articolo")),
                                   Convert.ToString(pDs.Item(IdxSel).Item("CodArticolo")),
                                   Convert.ToString(pDs.Item(IdxSel).Item("DesArticolo")),
                                   Convert.ToString(pDs.Item(IdxSel).Item("Lotto")),
                                   Convert.ToDouble(ChkNull(pDs.Item(IdxSel).Item("Quantita1"), 0)),
                                   True,
                                   CampagnaOmaggio)
      End If

      Dim NextDs As DataView

      NextDs = New DataView(gDS.Tables("DocumentiRighe"))
      NextDs.RowFilter = "DocumentoTesta = " & pDocumento
      NextDs.Sort = "NumeroRiga ASC"
      pDs = NextDs
      dgDocumentiRighe.DataSource = pDs

      Refresh_View(IdxSel)

    End If

  End Sub

  ''' <summary>
  ''' Clears the highlight on the current row first, because the search selects the last row
  ''' afterwards.
  ''' </summary>
  Private Sub AddRighe()
    If dgDocumentiRighe.VisibleRowCount > 0 Then
      dgDocumentiRighe.UnSelect(dgDocumentiRighe.CurrentRowIndex)
    End If
    Dim rowIndexSel As Integer = RicercaArticolo()
    Refresh_View(rowIndexSel)
  End Sub

  ''' <summary>
  ''' Deletes the selected row and renumbers NumeroRiga, then reselects the first row. Campaign rows
  ''' take their linked rows with them. Rows are only marked Deleted in the shared table, which
  ''' SalvaDOCUMENTO later skips.
  ''' </summary>
  Private Sub DelRiga()
    Dim CampagnaOmaggio As String
    Dim CampagnaSconto As String
    Dim PrendiXperY As Boolean

    Dim IdxSel As Integer = dgDocumentiRighe.CurrentRowIndex

    If IdxSel < 0 Or IdxSel > pDs.Count - 1 Then Exit Sub

    Dim td As clDocumento
    Dim frmElimina As Boolean
    Dim flagOK As Boolean = True

    'BLOCCA CANCELLAZIONE DOC ULTIMO
    If Not pIsNewDoc Then
      If pDs.Count = 1 Then
        td = New clDocumento(pTipoDocumento)
        If td.GetNumeroDoc = pNDoc Then
          frmElimina = True
        Else
          frmElimina = False
        End If
        If Not gCancellazioneLibera Then
          If Not frmElimina Then
            MsgBox("Impossibile eliminare tutte le righe di " +
                   "un documento già memorizzato che non sia l'ultimo emesso!",
                   MsgBoxStyle.Exclamation, "Attenzione")
            flagOK = False
          End If
        End If
      End If
    End If
    If Not flagOK Then Exit Sub

    CampagnaOmaggio = Trim(Convert.ToString(pDs.Item(IdxSel).Item("CampagnaOmaggio")))
    CampagnaSconto = Trim(Convert.ToString(pDs.Item(IdxSel).Item("CampagnaSconto")))
    PrendiXperY = ChkNull(pDs.Item(IdxSel).Item("PrendiXperY"), False)

    ' Each of the three prompts defaults to No (Button2), so pressing Enter does not delete.
    If CampagnaOmaggio <> "" Then 'è una riga omaggio della campagna

      Dim RispBtnElimRiga As DialogResult
      RispBtnElimRiga = MessageBox.Show("Eliminando questa riga verranno eliminate tutte le righe " +
                                        "della CAMPAGNA OMAGGI." + Chr(13) + Chr(10) +
                                        "Sei sicuro di voler procedere?", "Attenzione",
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Warning,
                                        MessageBoxDefaultButton.Button2)

      If RispBtnElimRiga = DialogResult.Yes Then

        dgDocumentiRighe.UnSelect(IdxSel)
        ' The grid is detached before deleting so it does not repaint half-changed data.
        dgDocumentiRighe.DataSource = Nothing

        'DELETE RIGHE OMAGGIO
        For i As Integer = pDs.Count - 1 To 0 Step -1
          If Trim(Convert.ToString(pDs.Item(i).Item("CampagnaOmaggio"))) = CampagnaOmaggio Then
            pDs.Item(i).Delete()
          End If
        Next

        'RENUMBERING
        For j As Integer = 0 To pDs.Count - 1
          pDs.Item(j).Item("NumeroRiga") = j + 1
        Next

      Else
        Exit Sub
      End If

    ElseIf CampagnaSconto <> "" And PrendiXperY Then 'è una riga della campagna sconti

      Dim RispBtnElimRiga As DialogResult
      RispBtnElimRiga = MessageBox.Show("Eliminando questa riga verranno eliminate le righe " +
                                        "della CAMPAGNA SCONTI 'Prendi X, paghi Y'." + Chr(13) + Chr(10) +
                                        "Sei sicuro di voler procedere?", "Attenzione",
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Warning,
                                        MessageBoxDefaultButton.Button2)

      If RispBtnElimRiga = DialogResult.Yes Then

        dgDocumentiRighe.UnSelect(IdxSel)
        dgDocumentiRighe.DataSource = Nothing

        'DELETE RIGHE OMAGGIO
        Dim MasterRow As Integer = Convert.ToInt32(pDs.Item(IdxSel).Item("DocRigaLegameXperY"))
        pDs.Item(IdxSel).Delete()
        For i As Integer = pDs.Count - 1 To 0 Step -1
          If Trim(Convert.ToString(pDs.Item(i).Item("CampagnaSconto"))) = CampagnaSconto And
             Convert.ToInt32(pDs.Item(i).Item("DocumentoRiga")) = MasterRow Then
            pDs.Item(i).Delete()
          End If
        Next

        'RENUMBERING
        For j As Integer = 0 To pDs.Count - 1
          pDs.Item(j).Item("NumeroRiga") = j + 1
        Next

      Else
        Exit Sub
      End If

    Else 'è una riga normale

      Dim RispBtnElimRiga As DialogResult
      RispBtnElimRiga = MessageBox.Show("Cancellare la voce selezionata?",
                                        "Attenzione",
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Warning,
                                        MessageBoxDefaultButton.Button2)

      If RispBtnElimRiga = DialogResult.Yes Then

        dgDocumentiRighe.UnSelect(IdxSel)
        dgDocumentiRighe.DataSource = Nothing

        ' Only the numbers above the deleted one shift down: deleting row 3 of 5 turns 4 and 5
        ' into 3 and 4.
        Dim DelRowNum As Integer = Convert.ToInt32(pDs.Item(IdxSel).Item("NumeroRiga"))
        pDs.Item(IdxSel).Delete()

        'RENUMBERING
        For j As Integer = 0 To pDs.Count - 1
          If Convert.ToInt32(pDs.Item(j).Item("NumeroRiga")) > DelRowNum Then
            pDs.Item(j).Item("NumeroRiga") = Convert.ToInt32(pDs.Item(j).Item("NumeroRiga")) - 1
          End If
        Next

      Else
        Exit Sub
      End If

    End If

    Dim NextDs As DataView

    NextDs = New DataView(gDS.Tables("DocumentiRighe"))
    NextDs.RowFilter = "DocumentoTesta = " & pDocumento
    NextDs.Sort = "NumeroRiga ASC"
    pDs = NextDs
    dgDocumentiRighe.DataSource = pDs

    If pDs.Count > 0 Then
      IdxSel = 0
    Else
      IdxSel = -1
    End If
    Refresh_View(IdxSel)

  End Sub

  ''' <summary>
  ''' Replaces every row in pDs with one row per stock record whose QtaRiordino is not zero. The
  ''' grid is not rebound here, so ChiamaRiordino adjusts the column width afterwards.
  ''' </summary>
  Private Sub RigeneraRiordino()
    Dim Rs As DataSet
    Dim RowMov As DataRow
    Dim Rs_Articoli As DataRow
    Dim S As String
    Dim LastDocNum As Integer

    Rs = New DataSet

    'DELETE RIGHE RIORDINO
    For i As Integer = pDs.Count - 1 To 0 Step -1
      pDs.Item(i).Delete()
    Next

    S = "SELECT P.Lotto, P.QtaRiordino, A.* " +
        "FROM Progressivi as P " +
        "INNER JOIN Articoli as A ON A.Articolo = P.Articolo " +
        "WHERE P.QtaRiordino <> 0"
    FillDataSet(Rs, S, "Articoli")

    'GENERATE RIGHE RIORDINO
    LastDocNum = Convert.ToInt32(ChkNull(EseguiSQL("SELECT MAX(DocumentoRiga) FROM DocumentiRighe WHERE DocumentoTesta <> " & pDocumento, True), 0))
    For i As Integer = 0 To Rs.Tables("Articoli").Rows.Count - 1

      Rs_Articoli = Rs.Tables("Articoli").Rows(i)

      LastDocNum += 1

      RowMov = gDS.Tables("DocumentiRighe").NewRow
      RowMov("DocumentoTesta") = pDocumento
      RowMov("DocumentoRiga") = LastDocNum
      RowMov("NumeroRiga") = i + 1
      ' A positive quantity takes row cause 7 and any other value takes row cause 8.
      If ChkNull(Rs_Articoli("QtaRiordino"), 0) > 0 Then
        RowMov("TipoRiga") = gCausaleRiga(7).TipoRiga
        RowMov("DesTipoRiga") = gCausaleRiga(7).DesTipoRiga
      Else
        RowMov("TipoRiga") = gCausaleRiga(8).TipoRiga
        RowMov("DesTipoRiga") = gCausaleRiga(8).DesTipoRiga
      End If
      RowMov("TipoOmaggio") = ""
      RowMov("Articolo") = Rs_Articoli("Articolo")
      RowMov("Lotto") = Rs_Articoli("Lotto")
      RowMov("AliquotaIva") = Rs_Articoli("AliquotaIVA")
      RowMov("Quantita1") = Rs_Articoli("QtaRiordino")
      RowMov("Quantita2") = 0
      ' All three prices take PrezzoUFF1, and Importo stays 0 until the totals are computed.
      RowMov("PrezzoCliente") = Rs_Articoli("PrezzoUFF1")
      RowMov("PrezzoUnitario") = Rs_Articoli("PrezzoUFF1")
      RowMov("PrezzoBase") = Rs_Articoli("PrezzoUFF1")
      RowMov("CausaleSconto1") = ""
      RowMov("CausaleSconto2") = ""
      RowMov("CausaleSconto3") = ""
      RowMov("PercSconto1") = 0
      RowMov("PercSconto2") = 0
      RowMov("PercSconto3") = 0
      RowMov("TipoSconto1") = ""
      RowMov("TipoSconto2") = ""
      RowMov("TipoSconto3") = ""
      RowMov("CampagnaOmaggio") = ""
      RowMov("CampagnaSconto") = ""
      RowMov("QtaMinCampagna") = 0
      RowMov("PrendiXperY") = False
      RowMov("QtaVenditaXperY") = 0
      RowMov("QtaOmaggioXperY") = 0
      RowMov("DocRigaLegameXperY") = 0
      RowMov("CodArticolo") = Rs_Articoli("Codice")
      RowMov("DesArticolo") = Rs_Articoli("Descrizione")
      RowMov("Barcode") = Rs_Articoli("Barcode")
      RowMov("TipoArticolo") = Rs_Articoli("TipoArticolo")
      RowMov("Importo") = 0
      RowMov("ImportoIvato") = 0
      ' New rows carry DocumentoTesta = pDocumento, so the filtered view bound to the grid shows
      ' them.
      gDS.Tables("DocumentiRighe").Rows.Add(RowMov)

    Next

    pCambiamento = True

  End Sub

#End Region

#Region " Chiusura Conferma Salvataggio Documento "

  ''' <summary>
  ''' Returns True when the form may close. It saves, splits by supplier or cancels the document as
  ''' needed; on any error it cancels the document without asking and still returns True.
  ''' </summary>
  Private Function Chiudi() As Boolean

    Dim RetVal As Boolean
    Dim FlagOk As Boolean
    Dim Errore1 As Boolean

    Try

      FlagOk = False
      Errore1 = False

      ' A nested call while closing returns False, and its Finally only hides the processing
      ' panel.
      If pInChiusura Then
        Return RetVal
      End If
      pInChiusura = True

      ' An existing document with no edits is left as it is.
      If Not pIsNewDoc And Not pCambiamento Then 'SE NON SONO STATE EFFETTUATE MODIFICHE
        FlagOk = True
      Else
        ' se sto annullando un doc emesso con zero righe
        If gDS.Tables("DocumentiRighe").Rows.Count = 0 Then
          FlagOk = SalvaDOCUMENTO("0")
        ElseIf gDS.Tables("DocumentiRighe").Rows.Count <> 0 Then
          If pClDocumento.pTipoDocumento = gTipoDocumento(1).Sigla _
          Or pClDocumento.pTipoDocumento = gTipoDocumento(5).Sigla Then

            'Ordini e  Spendite Vongole gestiscono ordini per fornitore
            '-----------------------------------------------------------
            Dim i As Integer = 0
            Dim Bacini As Integer = 0
            ' TmpBacini(0) stays empty; distinct CodiceFornitore values fill indexes 1 to n.
            Dim TmpBacini(0) As String
            Dim Bacino_Exists As Boolean = False
            Dim ActualBacino As String = ""
            ' Bacino è il Fornitore  ****************************************************
            For i = 0 To gDS.Tables("DocumentiRighe").Rows.Count - 1
              Bacino_Exists = False
              ActualBacino =
                Convert.ToString(gDS.Tables("DocumentiRighe").Rows(i).Item("CodiceFornitore"))
              ' After this loop the For variable ends one past UBound, so the ReDim below grows
              ' the array by exactly one slot for the new supplier.
              For Bacini = 1 To UBound(TmpBacini)
                If ActualBacino = TmpBacini(Bacini) Then Bacino_Exists = True
              Next
              If Not Bacino_Exists Then
                ReDim Preserve TmpBacini(Bacini)
                TmpBacini(Bacini) =
                  Convert.ToString(gDS.Tables("DocumentiRighe").Rows(i).Item("CodiceFornitore"))
              End If
            Next
            '****************************************************************************
            gNumDocMultiBolla = pDocumento - 1   'no 1 per operatore
            For i = 1 To UBound(TmpBacini)
              gNumDocMultiBolla += 1
              FlagOk = ConfermaDOCUMENTO(TmpBacini(i))
              ' SalvaDOCUMENTO drops the table once every supplier's rows are saved, and
              ' AnnullaDOCUMENTO drops it on cancel; either ends the split. FlagOk keeps only the
              ' last call's result.
              If IsNothing(gDS.Tables("Documentirighe")) Then
                Exit For
              End If
            Next


          Else
            ' Other types save one head keyed pDocumento; Fornitore "0" means no split.
            gNumDocMultiBolla = pDocumento
            FlagOk = ConfermaDOCUMENTO("0")  ' non utilizza il criterio di suddivisione per bacino
            '----------------------------------------------------------------------------------------
          End If
        End If
      End If

      pInChiusura = False

    Catch ex As Exception

      FlagOk = False
      Errore1 = True
      pInChiusura = False

      If gGestioneAssegni Then
        MessageBox.Show("CHIUSURA DOCUMENTO. Errore: " + ex.Message + Chr(13) + Chr(10) +
                        "Il documento, eventuali incassi abbinati e " +
                        "tutti gli assegni del cliente verranno eliminati!",
                        "ATTENZIONE", MessageBoxButtons.OK, MessageBoxIcon.Information,
                        MessageBoxDefaultButton.Button1)
      Else
        MessageBox.Show("CHIUSURA DOCUMENTO. Errore: " + ex.Message + Chr(13) + Chr(10) +
                        "Il documento ed eventuali incassi abbinati del cliente verranno eliminati!",
                        "ATTENZIONE", MessageBoxButtons.OK, MessageBoxIcon.Information,
                        MessageBoxDefaultButton.Button1)
      End If

    Finally

      ' After an error the document is cancelled without confirmation and FlagOk is forced True,
      ' so the form closes even if cancelling fails too.
      If Errore1 Then
        Try
          AnnullaDOCUMENTO(False)

        Catch ex As Exception
          MessageBox.Show("ANNULLAMENTO DOCUMENTO. Errore: " + ex.Message,
                          "ATTENZIONE", MessageBoxButtons.OK, MessageBoxIcon.Information,
                          MessageBoxDefaultButton.Button1)
        Finally
          FlagOk = True
        End Try
      End If
      ' When the form stays open, the processing panel is hidden so the grid shows again.
      If Not FlagOk Then
        ' rimette visibile la grid
        panelElabora_Visibile(False)
      End If
      RetVal = FlagOk
    End Try

    Return RetVal

  End Function

  ''' <summary>
  ''' Asks the user to save, cancel or keep editing, then runs date and payment checks and saves. It
  ''' returns False on Cancel or a failed check, throws when the save fails, and sets gStampaDoc and
  ''' gDocStampa for printing.
  ''' </summary>
  Private Function ConfermaDOCUMENTO(ByVal Fornitore As String) As Boolean

    Dim FlagOk As Boolean
    Dim sfx As String
    Dim TestoRS As System.Windows.Forms.DialogResult
    Dim Removed As Boolean
    Dim S As String
    Dim NDoc As Integer
    Dim DescTipoDoc As String

    FlagOk = False

    gIncassoDaStampare = 0

    ' Sums the client's receipts not yet tied to a head (DocumentoTestaStampa -1, not printed) for
    ' a new document, or those tied to this one; the confirmation dialog shows the sum.
    If pIsNewDoc Then
      S = "SELECT SUM(Importo) AS Tot " +
          "FROM Incassi " +
          "WHERE Cliente = " & pCliente & " " +
          "AND DocumentoTestaStampa = -1 " +
          "AND Stampato = 0 " +
          "AND Annullato = 0"
    Else
      S = "SELECT SUM(Importo) AS Tot " +
          "FROM Incassi " +
          "WHERE Cliente = " & pCliente & " " +
          "AND DocumentoTestaStampa = " & pDocumento & " " +
          "AND Annullato = 0"
    End If
    Dim StotIncasso As Double = Convert.ToDouble(ChkNull(EseguiSQL(S, True), 0))

    ' For warehouse documents, gRisposta comes from this box, and on Yes the type picks the print
    ' question; type 11 is never asked.
    If pClDocumento.pDocMagazzino Then
      gRisposta = MessageBox.Show("Vuoi uscire salvando il documento?",
                                  "Attenzione",
                                  MessageBoxButtons.YesNoCancel, MessageBoxIcon.None,
                                  MessageBoxDefaultButton.Button1)

      If gRisposta = Windows.Forms.DialogResult.Yes Then

        Select Case pClDocumento.pTipoDocumento
          Case gTipoDocumento(10).Sigla
            sfx = "Stampare il Riordino Merce?"
          Case gTipoDocumento(11).Sigla
            sfx = ""
          Case gTipoDocumento(12).Sigla
            sfx = "Stampare il Movimento Merce?"
          Case gTipoDocumento(13).Sigla
            sfx = "Stampare l'Inventario?"
        End Select

        If sfx <> "" Then
          TestoRS = MessageBox.Show(sfx, "Attenzione",
                                    MessageBoxButtons.YesNo, MessageBoxIcon.None,
                                    MessageBoxDefaultButton.Button1)
        Else
          TestoRS = DialogResult.No
        End If

      End If

    Else
      'TESTO MESSAGGIO DI RICONFERMA DOCUMENTO SE IS NEW DOC
      If Not pClDocumento Is Nothing Then
        DescTipoDoc = pClDocumento.pDescrizione
        ' A new document previews the next number, the last issued plus one, without reserving it.
        If pIsNewDoc Then
          NDoc = pClDocumento.GetNumeroDoc() + 1
        Else
          NDoc = pNDoc
        End If
      Else
        DescTipoDoc = ""
        NDoc = 0
      End If

      frmConfermaDocumento_ShowDialog(DescTipoDoc, NDoc, pCliente,
                                      cRagioneSociale1.Text,
                                      Format(pTotDocumento, "#,##0.00"),
                                      Format(StotIncasso, "#,##0.00"),
                                      pClDocumento.pGestionePagamenti)

      ' The Select below reads gRisposta. Nothing in this method sets it for non-warehouse
      ' documents, so its value after the confirmation dialog decides.
      TestoRS = DialogResult.Yes

    End If

    Application.DoEvents()

    Select Case gRisposta

      Case DialogResult.Yes

        panelElabora_Visibile(True)

        ' CONTROLLO DATA
        Removed = ChkData()

        If Not Removed Then
          panelElabora_Visibile(False)
          Return False
        End If

        If Not pClDocumento.pDocMagazzino Then
          ' RowFilter is narrowed to one supplier only for the total, then restored, because
          ' Calcola_TotaleDocumento sums whatever pDs shows.
          Dim FiltroRighe As String = pDs.RowFilter
          ' A supplier's document totals its own rows only.
          If Fornitore <> "0" Then pDs.RowFilter = "DocumentoTesta = " & pDocumento & " AND ISNULL(CodiceFornitore, '') = " & DApice(Fornitore)
          pTotDocumento = Calcola_TotaleDocumento(Not pClDocumento Is Nothing AndAlso pClDocumento.pGestioneIVA)
          pDs.RowFilter = FiltroRighe
        Else
          pTotDocumento = 0
        End If

        ' CONTROLLO PAGAMENTI
        Removed = CtrPagamento()

        ' The global amount gImportoMonteSospeso is spent on open items only when the setting is 1
        ' and payments are managed. It is reset to 0 in every case so it is not spent twice.
        If gMonteSospesiSuConfermaDocumento = 1 And pClDocumento.pGestionePagamenti Then
          If gImportoMonteSospeso > 0 Then
            MonteSospeso(gImportoMonteSospeso)
            gIncassoDaStampare = gImportoMonteSospeso
          End If
        End If
        gImportoMonteSospeso = 0

        'SE NON ANNULLATO ALLORA SALVA DOCUMENTO
        If Removed Then

          ' A False result turns into an exception, which Chiudi catches to cancel the whole
          ' document.
          FlagOk = SalvaDOCUMENTO(Fornitore)

          If FlagOk Then

            'AGGIORNAMENTO FLAGS DOCUMENTI PER CLIENTE (ULTIMO DOC)
            If pIsNewDoc And Not pClDocumento Is Nothing AndAlso Not pClDocumento.pDocMagazzino Then
              Aggiorna_Flags(AggiornaFlags.Dopo_Salva_Doc, True, pTipoDocumento, pNDoc, gDataDocumenti)
            End If

            'VISUALIZZAZIONE DELL'ANTEPRIMA DI STAMPA
            If gTipoGestione = "P" Then
              If gStampaOrdine = 1 Then
                TestoRS = MessageBox.Show("Stampare il documento?", "STAMPA DOCUMENTO",
                                          MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                                          MessageBoxDefaultButton.Button2)
              Else
                TestoRS = DialogResult.No
                gStampaDoc = False
                gDocStampa = Nothing
              End If
            End If

            If TestoRS = DialogResult.Yes Then
              gStampaDoc = True
              gDocStampa = pDocumento
            Else
              gStampaDoc = False
              gDocStampa = Nothing
            End If

          Else
            Throw New Exception("'Errore in SALVATAGGIO DOCUMENTO'")
          End If

        Else
          FlagOk = AnnullaDOCUMENTO(False)
        End If

      Case DialogResult.No

        ' No cancels without a second confirmation.
        FlagOk = AnnullaDOCUMENTO(False)

      Case DialogResult.Cancel

        FlagOk = False 'Cancel

    End Select

    Return FlagOk

  End Function

  ''' <summary>
  ''' Shows or hides the processing panel only when its state differs, then pumps messages so it
  ''' repaints before long work starts.
  ''' </summary>
  Private Sub panelElabora_Visibile(ByVal Visibile As Boolean)
    If Visibile Then
      If Not panelElabora.Visible Then
        panelElabora.Visible = True
        panelElabora.BringToFront()
      End If
    Else
      If panelElabora.Visible Then
        panelElabora.Visible = False
        panelElabora.SendToBack()
      End If
    End If
    Application.DoEvents()
  End Sub


  ''' <summary>
  ''' Writes one head and its rows, or one supplier's share when Fornitore is not "0". An existing
  ''' document is first deleted and reinserted. Returns True only if every expected row was
  ''' inserted; otherwise it deletes what it wrote and returns False, and errors are rethrown
  ''' wrapped.
  ''' </summary>
  Private Function SalvaDOCUMENTO(ByVal Fornitore As String) As Boolean

    Dim Saved As Boolean
    Dim RowMov As DataRow
    Dim S As String
    Dim Scadenza As DateTime
    Dim CodConsegnatario As Integer
    Dim CodPagamento As String
    Dim TotQta1 As Decimal
    Dim TotQta2 As Decimal
    Dim RetVal As Boolean
    Dim TotNettoDoc As Single
    Dim ImpNettoRiga As Decimal
    Dim TipoRiga As String
    Dim RigheOk As Integer
    Dim RA As Integer
    Dim TipoOmaggio As String
    Dim Articolo As String
    Dim Lotto As String
    Dim Quantita As String
    Dim SegnoScarico As Int16
    Dim TipoArticolo As String
    Dim ArtListSpeciali As Boolean
    Dim PrezzoUnitario As Decimal
    Dim TotQtaRiga As Decimal
    Dim Sconto1 As Decimal
    Dim Sconto2 As Decimal
    Dim Sconto3 As Decimal
    Dim i As Integer

    Try
      Saved = False

      TotNettoDoc = 0

      ' A call made while a save is running does nothing and returns False.
      If Not pSalvataggioInCorso Then
        pSalvataggioInCorso = True

        panelElabora_Visibile(True)

        ' Deletion runs once per save: with no split, or for the first supplier only, whose head
        ' key still equals pDocumento. Stock from the old rows is restored first, then its rows,
        ' head, receipts not tied to open items, and the cached head row are removed.
        If Not pIsNewDoc AndAlso (Fornitore = "0" OrElse gNumDocMultiBolla = pDocumento) Then ' SE NON SI TRATTA DI UN NUOVO DOCUMENTO

          'LEGGE LE GIACENZE RIPRISTINANDO LA MERCE
          If pClDocumento.pGestioneGiacenze Then
            If Trim(pClDocumento.pTipoDocumento) = "N" Then
              RipristinaGiacenze(pDocumento, pClDocumento.pSegnoScarico, "N")
            Else
              RipristinaGiacenze(pDocumento, pClDocumento.pSegnoScarico, "")
            End If
          End If

          ' CANCELLA DOCUMENTO E RITENTA IL SALVATAGGIO --------------------------------------
          ' CANCELLA RIGHE ----------------------------
          S = "DELETE FROM DocumentiRighe " +
              "WHERE DocumentoTesta = " & pDocumento
          EseguiSQL(S, True)

          ' CANCELLA TESTA ----------------------------
          S = "DELETE FROM DocumentiTeste " +
              "WHERE DocumentoTesta = " & pDocumento
          EseguiSQL(S, True)

          ' CANCELLA INCASSI --------------------------
          S = "DELETE FROM Incassi " +
              "WHERE RifSospeso = 0 " +
              "AND DocumentoTestaStampa = " & pDocumento
          EseguiSQL(S, True)

          ' CANCELLA DATATABLE ------------------------

          Dim DocList() As DataRow = gDS.Tables("DocumentiTeste").Select("DocumentoTesta =" & pDocumento.ToString())
          If DocList.GetUpperBound(0) >= 0 Then
            gDS.Tables("DocumentiTeste").Rows.Remove(DocList(0))
          End If

        End If

        ' RINNOVA DATAVIEW-----------------------------------------------------------------------
        Dim NextDs As DataView
        ' Takes the grid's own DataView, so the grid must be bound to a DataView here, and filters
        ' it to this document.
        NextDs = DirectCast(dgDocumentiRighe.DataSource, DataView)
        dgDocumentiRighe.DataSource = Nothing
        NextDs.RowFilter = "DocumentoTesta = " & pDocumento
        pDs = NextDs
        dgDocumentiRighe.DataSource = pDs
        ' With no rows left, the document is cancelled after asking.
        If pDs.Count = 0 Then
          Saved = AnnullaDOCUMENTO(True)
        Else

          ' CHECK NUMRIGHE RESIDUE--------------------------------------------
          RigheOk = Convert.ToInt32(ChkNull(EseguiSQL("SELECT MAX(DocumentoRiga) AS Num " +
                                                      "FROM DocumentiRighe", True), 0) + 1)

          '--------------------------------------
          Dim INC_ As Boolean = False
          Dim INC_Inc As Integer = 0
          Dim INC_STAMP As Boolean = False

          Dim DR_ As New DataView(gDS.Tables("DocumentiTeste"))

          ' The collected, receipt and printed flags of the old cached head are kept for the new
          ' head before that cached row is deleted.
          If DR_.Count > 0 Then
            DR_.RowFilter = "DocumentoTesta = " & pDocumento
            If DR_.Count > 0 Then
              INC_ = Convert.ToBoolean(DR_.Item(0).Item("Incassato"))
              INC_Inc = Convert.ToInt32(DR_.Item(0).Item("Incasso"))
              INC_STAMP = Convert.ToBoolean(DR_.Item(0).Item("Stampato"))
              DR_.Item(0).Delete()
            End If
          End If
          '----------------------------------------

          ' AGGIUNGI
          ' TESTA --------------------------------------------------
          '------------------------------------------------------------------------------------
          Dim NeedNoIvato As Boolean = gCliente.CliID > 0 AndAlso gCliente.EsenteIVA
          Dim TipoValorizzazione As String = If(pClDocumento Is Nothing, "", pClDocumento.pTipoValorizzazione)

          ' Totals cover every non-deleted row of this supplier, or of the whole table for "0".
          ' Quantita1, the price and the three discounts must be non-null or Convert.ToDecimal
          ' throws; a null Quantita2 is skipped.
          For i = 0 To gDS.Tables("DocumentiRighe").Rows.Count - 1
            If gDS.Tables("DocumentiRighe").Rows(i).RowState = DataRowState.Deleted Then
              Continue For
            End If
            If Fornitore <> "0" AndAlso Convert.ToString(gDS.Tables("DocumentiRighe").Rows(i).Item("CodiceFornitore")) <> Fornitore Then
              Continue For
            End If

            TotQta1 = TotQta1 + Convert.ToDecimal(gDS.Tables("DocumentiRighe").Rows(i).Item("Quantita1"))

            If Not IsDBNull(gDS.Tables("DocumentiRighe").Rows(i).Item("Quantita2")) Then
              TotQta2 = TotQta2 + Convert.ToDecimal(gDS.Tables("DocumentiRighe").Rows(i).Item("Quantita2"))
            End If

            'IMPORTO NETTO RIGA
            ImpNettoRiga = 0
            TipoArticolo = ChkNull(gDS.Tables("DocumentiRighe").Rows(i).Item("TipoArticolo"), "")
            TipoRiga = Convert.ToString(gDS.Tables("DocumentiRighe").Rows(i).Item("TipoRiga"))
            ArtListSpeciali = NeedNoIvato
            PrezzoUnitario = Convert.ToDecimal(gDS.Tables("DocumentiRighe").Rows(i).Item("PrezzoUnitario"))
            TotQtaRiga = Convert.ToDecimal(gDS.Tables("DocumentiRighe").Rows(i).Item("Quantita1"))
            Sconto1 = Convert.ToDecimal(gDS.Tables("DocumentiRighe").Rows(i).Item("PercSconto1"))
            Sconto2 = Convert.ToDecimal(gDS.Tables("DocumentiRighe").Rows(i).Item("PercSconto2"))
            Sconto3 = Convert.ToDecimal(gDS.Tables("DocumentiRighe").Rows(i).Item("PercSconto3"))
            Dim Totale_Non_Scontato As Decimal = 0
            Dim TotRiga As Decimal = 0
            Dim TotSconto1 As Decimal = 0
            Dim TotSconto2 As Decimal = 0
            Dim TotSconto3 As Decimal = 0

            Calcola_TotaliRiga(TipoArticolo, TipoRiga, ArtListSpeciali, PrezzoUnitario, TotQtaRiga,
                               Sconto1, Sconto2, Sconto3, TipoValorizzazione, Totale_Non_Scontato,
                               ImpNettoRiga, TotRiga, TotSconto1, TotSconto2, TotSconto3)

            TotNettoDoc += ImpNettoRiga
          Next

          'GENERAZIONE NUMERATORE -------------------------------------------
          If pIsNewDoc Then
            pNDoc = CInt(pClDocumento.GetNumeroDoc + 1)
            If pNDoc = 10000000 Then
              pNDoc = 9999999
            End If
          Else
            pClDocumento.GetNumeroDoc()
            pClDocumento.pNumero = pNDoc
          End If

          'DATA CONSEGNA
          If pClDocumento.pGestioneDataConsegna Then
            ' Requires a selected consignee, since SelectedIndex indexes the consignee rows
            ' directly. Without delivery date handling, the head gets the document date and the
            ' client's Attivita.
            Scadenza = DataReale(cDataConsegna.Text)
            CodConsegnatario = Convert.ToInt16(gDS.Tables(pTabellaCN).Rows(cConsegnatario.SelectedIndex).Item("Codice"))
          Else
            Scadenza = gDataDocumenti
            CodConsegnatario = gCliente.Attivita
          End If

          CodPagamento = gCliente.CodPagamento

          'SALVARE INCASSO
          If pGeneraIncasso Then 'ABBINA L'INCASSO ESEGUITO DA FORM CONFERMA A QUESTO DOC
            INC_Inc = SalvaIncassoDoc()
            INC_ = False
            If INC_Inc > 0 Then
              If gTipoRecord = "1" Then
                INC_ = True
              Else
                If CDbl(Format(gImportoIncassato, "###0.00")) = CDbl(Format(pTotDocumento, "###0.00")) Then
                  INC_ = True
                End If
              End If
            End If
          End If

          ' The head key is gNumDocMultiBolla, not pDocumento, so split documents get consecutive
          ' keys. The consignee code is the last value and goes into the Pagine column.
          S = "INSERT INTO DocumentiTeste (Agente, DocumentoTesta, Annullato, " +
              "Cliente, AnnoDocumento, NumeratoreDocumento, NumeroDocumento, " +
              "TipoDocumento, DataDocumento, DataConsegna, Pagamento, " +
              "TotaleNettoDocumento, TotaleLordoDocumento, " +
              "QtaTotale1, QtaTotale2, ScontoPagamento, " +
              "Incassato, Incasso, " +
              "Stampato, InHost, Pagine) " +
              "VALUES (" & gAgente & ", " & gNumDocMultiBolla & ", 0, " &
                           pCliente & ", " & DApice(pClDocumento.pAnno) & ", " &
                           DApice(pClDocumento.pNumeratore) & ", " &
                           DApice(pNDoc) & ", " & DApice(pTipoDocumento) & ", " &
                           DApice(Format(gDataDocumenti, "yyyyMMdd") & " " & Format(Now, "HH:mm:ss").Replace(".", ":")) & ", " &
                           DApice(Format(Scadenza, "yyyyMMdd")) & ", " & DApice(CodPagamento) & ", " &
                           SQLDoubleP(TotNettoDoc, 2) & ", " & SQLDoubleP(pTotDocumento, 2) & ", " &
                           SQLDoubleP(TotQta1, 3) & ", " & SQLDoubleP(TotQta2, 3) & ", 0, " &
                           SQLBoolean(INC_) & ", " & INC_Inc & ", " & SQLBoolean(INC_STAMP) & ", 0," & CodConsegnatario & ")"

          ' EseguiSQL with True returns the affected row count here; 0 means the head was not
          ' written.
          RA = Convert.ToInt32(EseguiSQL(S, True))

          If RA > 0 Then

            Dim NumRigheSalvateInTesta As Integer = 0

            ' Expected row count: this supplier's rows, or every row of the table with no split.
            If Fornitore <> "0" Then
              For i = 0 To gDS.Tables("DocumentiRighe").Rows.Count - 1
                If Convert.ToString(gDS.Tables("DocumentiRighe").Rows(i).Item("CodiceFornitore")) = Fornitore Then
                  NumRigheSalvateInTesta += 1
                End If
              Next
            Else
              NumRigheSalvateInTesta = gDS.Tables("DocumentiRighe").Rows.Count
            End If

            Dim ContaRigheSAVED As Integer = 0   'prime righe se new e id doc

            For i = 0 To gDS.Tables("DocumentiRighe").Rows.Count - 1

              If gDS.Tables("DocumentiRighe").Rows(i).RowState = DataRowState.Deleted Then Continue For

              ' AGGIUNGI RIGA ----------------------------------------
              Dim TotImponibileRiga As Single = ChkNull(gDS.Tables("DocumentiRighe").Rows(i).Item("Importo"), 0)
              Dim TotIvatoRiga As Single = ChkNull(gDS.Tables("DocumentiRighe").Rows(i).Item("ImportoIvato"), 0)

              ' With gSconto1aValore = 1 the first discount is stored as the amount in
              ' ScontoValore and PercSconto1 is written as 0. Every row is written with
              ' CodiceFornitore equal to Fornitore.
              S = "INSERT INTO DocumentiRighe " +
                  "(DocumentoTesta, DocumentoRiga, Annullato, Agente," + vbTab +
                  "NumeroRiga, TipoRiga, TipoOmaggio, Articolo," + vbTab +
                  "Lotto, AliquotaIva, Quantita1, Quantita2, " +
                  "PrezzoCliente, PrezzoUnitario, " +
                  "CausaleSconto1, CausaleSconto2, CausaleSconto3, " +
                  "PercSconto1, PercSconto2, PercSconto3, " +
                  "TipoSconto1, TipoSconto2, TipoSconto3, " +
                  "CampagnaOmaggio, CampagnaSconto, QtaMinCampagna, " +
                  "PrendiXperY, QtaVenditaXperY, QtaOmaggioXperY, " +
                  "DocRigaLegameXperY, Importo, ImportoIvato, Codicefornitore, " +
                  "PercSconto4, PercSconto5, PercSconto6, ScontoValore" +
                  " ) " +
                  "VALUES (" & gNumDocMultiBolla & ", " & RigheOk & ", 0, " & gAgente & ", " & RigheOk & ", " & DApice(ChkNull(gDS.Tables("DocumentiRighe").Rows(i).Item("TipoRiga"), gCausaleRiga(1).TipoRiga)) & ", " &
              DApice(ChkNull(gDS.Tables("DocumentiRighe").Rows(i).Item("TipoOmaggio"), "")) & ", " & Convert.ToString(gDS.Tables("DocumentiRighe").Rows(i).Item("Articolo")) & ", " &
              DApice(ChkNull(gDS.Tables("DocumentiRighe").Rows(i).Item("Lotto"), "")) & ", " & SQLDoubleP(gDS.Tables("DocumentiRighe").Rows(i).Item("AliquotaIVA"), 2) & ", " &
              SQLDoubleP(gDS.Tables("DocumentiRighe").Rows(i).Item("Quantita1"), 3) & ", " & SQLDoubleP(gDS.Tables("DocumentiRighe").Rows(i).Item("Quantita2"), 3) & ", " &
              SQLDoubleP(gDS.Tables("DocumentiRighe").Rows(i).Item("PrezzoCliente"), gNumDecimaliPrezzo) & ", " &
              SQLDoubleP(gDS.Tables("DocumentiRighe").Rows(i).Item("PrezzoUnitario"), gNumDecimaliPrezzo) & ", " &
              DApice(gDS.Tables("DocumentiRighe").Rows(i).Item("CausaleSconto1")) & ", " & DApice(gDS.Tables("DocumentiRighe").Rows(i).Item("CausaleSconto2")) & ", " & DApice(gDS.Tables("DocumentiRighe").Rows(i).Item("CausaleSconto3")) & ", " &
              IIf(gSconto1aValore = 1, "0", SQLDoubleP(gDS.Tables("DocumentiRighe").Rows(i).Item("PercSconto1"), 2)) & ", " & SQLDoubleP(gDS.Tables("DocumentiRighe").Rows(i).Item("PercSconto2"), 2) & ", " & SQLDoubleP(gDS.Tables("DocumentiRighe").Rows(i).Item("PercSconto3"), 2) & ", " &
              DApice(gDS.Tables("DocumentiRighe").Rows(i).Item("TipoSconto1")) & ", " & DApice(gDS.Tables("DocumentiRighe").Rows(i).Item("TipoSconto2")) & ", " & DApice(gDS.Tables("DocumentiRighe").Rows(i).Item("TipoSconto3")) & ", " &
              DApice(gDS.Tables("DocumentiRighe").Rows(i).Item("CampagnaOmaggio")) & ", " & DApice(gDS.Tables("DocumentiRighe").Rows(i).Item("CampagnaSconto")) & ", " & SQLDoubleP(gDS.Tables("DocumentiRighe").Rows(i).Item("QtaMinCampagna"), 3) & ", " &
              SQLBoolean(Convert.ToBoolean(gDS.Tables("DocumentiRighe").Rows(i).Item("PrendiXperY"))) & ", " & SQLDoubleP(gDS.Tables("DocumentiRighe").Rows(i).Item("QtaVenditaXperY"), 3) & ", " & SQLDoubleP(gDS.Tables("DocumentiRighe").Rows(i).Item("QtaOmaggioXperY"), 3) & ", " &
              Convert.ToString(gDS.Tables("DocumentiRighe").Rows(i).Item("DocRigaLegameXperY")) & ", " & SQLDoubleP(TotImponibileRiga, 2) & ", " & SQLDoubleP(TotIvatoRiga, 2) & ", " & DApice(Fornitore) & ", 0, 0, 0," & IIf(gSconto1aValore = 1, SQLDoubleP(gDS.Tables("DocumentiRighe").Rows(i).Item("PercSconto1"), 2), 0) & ")"

              Dim RB As Integer = 0
              ' Under a split only rows of this supplier are inserted; the others keep RB at 0 and
              ' are not counted.
              If Fornitore = "0" Then
                RB = Convert.ToInt32(EseguiSQL(S, True))
              Else
                If Convert.ToString(gDS.Tables("DocumentiRighe").Rows(i).Item("CodiceFornitore")) = Fornitore Then
                  RB = Convert.ToInt32(EseguiSQL(S, True))
                End If
              End If

              If RB > 0 Then
                ContaRigheSAVED += 1

                ' Stock moves right after each written row, with the sign reversed for type "N".
                If pClDocumento.pGestioneGiacenze Then
                  TipoRiga = ChkNull(gDS.Tables("DocumentiRighe").Rows(i).Item("TipoRiga"), gCausaleRiga(1).TipoRiga)
                  TipoOmaggio = ChkNull(gDS.Tables("DocumentiRighe").Rows(i).Item("TipoOmaggio"), "")
                  Articolo = ChkNull(gDS.Tables("DocumentiRighe").Rows(i).Item("Articolo"), "")
                  Lotto = ChkNull(gDS.Tables("DocumentiRighe").Rows(i).Item("Lotto"), "")
                  Quantita = SQLDoubleP(ChkNull(gDS.Tables("DocumentiRighe").Rows(i).Item("Quantita1"), 0), 3)
                  SegnoScarico = pClDocumento.pSegnoScarico
                  If pTipoDocumento = "N" Then
                    GiacenzaArticolo(TipoRiga, TipoOmaggio, Articolo, Lotto, Quantita, -1 * SegnoScarico, False)
                  Else
                    GiacenzaArticolo(TipoRiga, TipoOmaggio, Articolo, Lotto, Quantita, SegnoScarico, False)
                  End If
                End If

                RigheOk += 1
              End If
            Next

            'COMPLETED SAVING?
            If ContaRigheSAVED = NumRigheSalvateInTesta Then '     ok ELIMINA DALL'ORDINE TUTTI GLI ARTICOLI PER FORNITORE SCELTO -------------------

              If Fornitore <> "0" Then
Rep1:           For i = 0 To gDS.Tables("DocumentiRighe").Rows.Count - 1
                  If Convert.ToString(gDS.Tables("DocumentiRighe").Rows(i).Item("CodiceFornitore")) = Fornitore Then
                    gDS.Tables("DocumentiRighe").Rows(i).Delete()
                    GoTo Rep1
                  End If
                Next
                If gDS.Tables("DocumentiRighe").Rows.Count = 0 Then
                  gDS.Tables.Remove("DocumentiRighe")
                End If
              Else
                gDS.Tables.Remove("DocumentiRighe")
              End If

              ' The counter moves only after a complete save, so a failed save does not use up a
              ' number.
              If pIsNewDoc Then
                pClDocumento.IncrNumeroDoc()
              End If

              'UPDATE IMPORTI SU INCASSI
              S = "UPDATE Incassi " +
                  "SET DocumentoTestaStampa = " & pDocumento & " " +
                  "WHERE Cliente = " & pCliente & " " +
                  "AND DocumentoTestaStampa = -1 " + "AND Annullato = 0"

              RigheOk = Convert.ToInt32(EseguiSQL(S, True))

              'AGGIUNGI AL DATASET GLOBALE -----------------------------------------------------
              Try
                ' The cached heads are loaded for this client if missing, then get a row like the
                ' one inserted. A failure here is only shown and does not undo the save.
                If Not gDS.Tables.Contains("DocumentiTeste") Then
                  LoadDocumentiCliente(pCliente, -1, "")
                End If
                RowMov = gDS.Tables("DocumentiTeste").NewRow
                RowMov("DocumentoTesta") = gNumDocMultiBolla
                RowMov("Agente") = gAgente
                RowMov("Cliente") = pCliente
                RowMov("TipoDocumento") = pTipoDocumento
                RowMov("DataConsegna") = Scadenza
                RowMov("DataDocumento") = gDataDocumenti
                RowMov("TotaleNettoDocumento") = TotNettoDoc
                RowMov("TotaleLordoDocumento") = pTotDocumento
                RowMov("QtaTotale1") = TotQta1
                RowMov("QtaTotale2") = TotQta2
                RowMov("Pagamento") = CodPagamento
                ' The total as text with two decimals, left-padded to at least 8 characters.
                RowMov("ImportoS") = Format(pTotDocumento, "#,##0.00").PadLeft(8)
                RowMov("NumeroDocumento") = pNDoc
                RowMov("Incassato") = INC_
                RowMov("Incasso") = INC_Inc
                RowMov("Stampato") = INC_STAMP
                RowMov("InHost") = False
                gDS.Tables("DocumentiTeste").Rows.Add(RowMov)
              Catch ex As Exception
                MessageBox.Show("Aggiunge Testata al dataset. Errore: " + ex.Message)
              End Try

              pSaved = True
              Saved = True

            Else

              ' CANCELLA DOCUMENTO ----------------------------
              ' CANCELLA INCASSI ------------------------------
              S = "DELETE FROM Incassi " +
                  "WHERE Incasso = " & INC_Inc
              EseguiSQL(S, True)
              ' CANCELLA TESTA --------------------------------
              S = "DELETE FROM DocumentiTeste " +
                  "WHERE DocumentoTesta = " & gNumDocMultiBolla
              EseguiSQL(S, True)
              ' CANCELLA RIGHE --------------------------------
              S = "DELETE FROM DocumentiRighe " +
                  "WHERE DocumentoTesta = " & gNumDocMultiBolla
              EseguiSQL(S, True)

              Saved = False
            End If

          Else ' SALVATAGGIO FALLITO -------------------------

            ' CANCELLA INCASSI ------------------------------
            S = "DELETE FROM Incassi " +
                "WHERE Incasso = " & INC_Inc
            EseguiSQL(S, True)
            Saved = False

          End If

        End If

        pSalvataggioInCorso = False

      End If

    Catch ex As Exception
      ' The guard is released before the wrapped error reaches Chiudi.
      pSalvataggioInCorso = False
      Saved = False
      Throw New Exception("'Errore " + ex.Message + " in SALVATAGGIO DOCUMENTO'")

    Finally
      RetVal = Saved

    End Try

    Return RetVal

  End Function

  ''' <summary>
  ''' Inserts one receipt for gImportoIncassato tied to pDocumento, with key MAX(Incasso) + 1 (1 on
  ''' an empty table). Returns that key, or 0 when nothing was inserted.
  ''' </summary>
  Private Function SalvaIncassoDoc() As Integer

    Dim AttivaApertura As Boolean
    Dim SQLStatement As SqlCeCommand
    Dim GetDataReader As SqlCeDataReader
    Dim Importo As Double
    Dim NextIDC As Integer
    Dim Incasso As Integer
    Dim S As String
    Dim RA As Integer

    S = "SELECT MAX(Incasso) AS Num " +
        "FROM Incassi"
    NextIDC = Convert.ToInt32(ChkNull(EseguiSQL(S, True), 0) + 1)

    'INSERT
    S = "INSERT INTO Incassi " +
        "(Agente, Incasso, Annullato, Cliente, " +
        "TipoDocumento, AnnoDocumento, NumeratoreDocumento, " +
        "NumeroDocumento, DataDocumento," + vbTab +
        "TipoScaduto, Importo, ClienteRiferimento, " +
        "DataIncasso, DocumentoTestaStampa, RifSospeso, " +
        "Stampato, SiglaDocumento, Divisore, " +
        "ImportoOriginale, InHost, ImportoCommissione, ImportoTicket) " +
        "VALUES "
    S += "("
    S += gAgente & ", "
    S += NextIDC & ", "
    S += "0, "
    S += pCliente & ", "
    S += "'" & pTipoDocumento & "', "
    S += "'" & pClDocumento.pAnno & "', "
    S += "'" & pClDocumento.pNumeratore & "', "
    S += "'" & pNDoc & "', "
    S += "'" & Format(gDataDocumenti, "yyyyMMdd") & "', "
    ' TipoScaduto is written as '0' for receipts made on a document.
    S += "'0', " 'tipo scaduto non presente per anticipi su fatture ecc
    S += SQLDoubleP(gImportoIncassato, 2) & ", "
    S += "'', "
    S += "'" & Format(gDataDocumenti, "yyyyMMdd") & " " + Format(Now, "HH:mm:ss").Replace(".", ":") & "', "
    S += pDocumento & ", "
    S += "0, "
    S += "0, "
    S += "'', "
    S += "0, "
    S += "0, "
    S += "0, "
    S += SQLDoubleP(gImportoCommissione, 2) & ", "
    S += SQLDoubleP(gImportoTicket, 2)
    S += ")"

    RA = Convert.ToInt32(EseguiSQL(S, True))
    ' The commission and ticket amounts are used once and then zeroed so a later receipt does not
    ' repeat them.
    gImportoCommissione = 0
    gImportoTicket = 0

    If RA > 0 Then
      Return NextIDC
    Else
      Return RA '0
    End If

  End Function

  ''' <summary>
  ''' Deletes the document and drops the in-memory lines table, asking first unless RichiediConferma
  ''' is False. Returns True when deleted and False when the user declines.
  ''' </summary>
  Private Function AnnullaDOCUMENTO(Optional ByVal RichiediConferma As Boolean = True) As Boolean

    Dim FlagOk As Boolean
    Dim RispBtn As DialogResult
    Dim S As String
    Dim SS As String
    Dim CancellaIncassiSospesi As Boolean

    RispBtn = Nothing

    ' SE E' DISATTIVATA LA STAMPA DELL'INCASSO E NON E'
    ' ATTIVA LA GESTIONE ASSEGNI CHIEDO CMQ SE PROSEGUIRE .....
    If gStampaIncassi = 0 Or gStampaIncassi = 3 Then
      If gGestioneAssegni Then
        CancellaIncassiSospesi = False
      Else
        CancellaIncassiSospesi = True
      End If
    Else
      CancellaIncassiSospesi = False
    End If

    If RichiediConferma Then

      If gTipoGestione <> "P" Then

        If pClDocumento.pRabboccoCamion Then
          SS = "Riordino Merce SENZA RIGHE." & Chr(13) & Chr(10) +
               "Proseguendo, il documento verrà eliminato."
        ElseIf pClDocumento.pDocMagazzino Then
          If pTipoDocumento = gTipoDocumento(11).Sigla Then
            SS = "Integrazione CARICO"
          ElseIf pTipoDocumento = gTipoDocumento(12).Sigla Then
            SS = "Movimento MERCE"
          ElseIf pTipoDocumento = gTipoDocumento(13).Sigla Then
            SS = "Inventario"
          End If
          SS = SS + " SENZA RIGHE." & Chr(13) & Chr(10) +
                    "Proseguendo, il documento verrà eliminato."
        Else
          SS = "DOCUMENTO SENZA RIGHE." + Chr(13) + Chr(10)
          If Not CancellaIncassiSospesi Then
            If gGestioneAssegni Then
              SS += "Proseguendo, il documento, eventuali incassi abbinati e " +
                    "tutti gli assegni del cliente verranno eliminati!"
            Else
              SS += "Proseguendo, il documento ed eventuali incassi abbinati del cliente verranno eliminati!"
            End If
          Else
            SS += "Proseguendo, il documento verrà eliminato!"
          End If
        End If

      Else

        SS = "DOCUMENTO SENZA RIGHE." & Chr(13) & Chr(10) +
             "Proseguendo, il documento verrà eliminato."
      End If

      SS += Chr(13) & Chr(10) & "Proseguire?"

      ' Defaults to No, so Enter keeps the document.
      RispBtn = MessageBox.Show(SS, "ANNULLA DOCUMENTO",
                                MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                                MessageBoxDefaultButton.Button2)

    Else

      RispBtn = DialogResult.Yes

    End If

    Application.DoEvents()

    If RispBtn = DialogResult.Yes Then

      panelElabora_Visibile(True)

      If Not pClDocumento.pDocMagazzino Then

        ' A new document has nothing stored for itself; only the client's open items and cheques
        ' are reset.
        If pIsNewDoc Then 'ANNULLO NUOVO DOCUMENTO
          If Not CancellaIncassiSospesi Then
            RipristinaSospesi(pCliente)
            If gGestioneAssegni Then
              S = "DELETE FROM Assegni " +
                  "WHERE Cliente = " & pCliente
              EseguiSQL(S, True)
            End If
          End If
          FlagOk = True
        Else 'ANNULLO DA DOCUMENTO AGGIORNATO
          ' A saved document is removed through EliminazioneDocumento, and its cached head row is
          ' removed once that succeeds.
          FlagOk = EliminazioneDocumento(pTipoDocumento, pNDoc, pDocumento, pCliente, Not pModificabile, False)
          If FlagOk Then
            Dim DocList() As DataRow = gDS.Tables("DocumentiTeste").Select("DocumentoTesta =" & pDocumento.ToString())
            If DocList.GetUpperBound(0) >= 0 Then
              gDS.Tables("DocumentiTeste").Rows.Remove(DocList(0))
            End If
          End If
        End If

      Else

        ' Warehouse documents need no database step; dropping the lines table is enough.
        FlagOk = True

      End If

      If FlagOk Then
        ' Dropping the table discards unsaved rows and is also the signal that ends the
        ' per-supplier loop in Chiudi.
        gDS.Tables.Remove("DocumentiRighe")
      End If

    Else

      FlagOk = False

    End If

    Return FlagOk

  End Function

  ''' <summary>
  ''' Passes when the type has no delivery date. Otherwise the text must be a valid date not earlier
  ''' than the document date, with the time dropped by DateSerial, so a date equal to gDataDocumenti
  ''' is accepted.
  ''' </summary>
  Private Function ChkData() As Boolean
    Dim DataC As DateTime

    'VERIFICA DATA SCADENZA
    If pClDocumento.pGestioneDataConsegna Then
      If Not DataOk(cDataConsegna.Text) Then
        MsgBox("La data inserita non è valida!", MsgBoxStyle.Exclamation, "Attenzione")
        Return False
      Else
        DataC = DataReale(cDataConsegna.Text)
        If DataC < DateSerial(gDataDocumenti.Year,
                              gDataDocumenti.Month,
                              gDataDocumenti.Day) Then
          MsgBox("La data specificata deve essere superiore alla data odierna!",
                 MsgBoxStyle.Exclamation, "Attenzione")
          Return False
        End If
      End If
    End If

    Return True

  End Function

  ''' <summary>
  ''' Sums the rows visible in pDs, grouped by VAT rate, so the current RowFilter decides which rows
  ''' count. Null price, quantity or discount values make Convert.ToDecimal throw.
  ''' </summary>
  Private Function Calcola_TotaleDocumento(ByVal GestioneIVA As Boolean) As Decimal

    Dim riga As DataRowView
    Dim Totale As Decimal
    Dim j As Integer
    Dim i As Integer
    Dim Check As Boolean
    Dim NumAliquote As Integer
    ' The arrays hold 11 distinct rates, indexes 0 to 10.
    Dim ArrayAliquoteIva(10) As Decimal
    Dim ArrayImponibili(10) As Decimal
    Dim ArrayCalcoliIva(10) As Decimal
    Dim NeedNoIvato As Boolean = gCliente.CliID > 0 AndAlso gCliente.EsenteIVA
    Dim TipoValorizzazione As String = If(pClDocumento Is Nothing, "", pClDocumento.pTipoValorizzazione)

    NumAliquote = 0
    For i = 0 To pDs.Count - 1

      'CALCOLO IMPORTO DI RIGA
      riga = pDs.Item(i)

      Dim TotImponibileRiga As Decimal = 0
      Dim TotScontiTestaRiga As Decimal = 0

      Dim TipoArticolo As String = Convert.ToString(riga.Item("TipoArticolo"))
      Dim TipoRiga As String = Convert.ToString(riga.Item("TipoRiga"))
      Dim ArtListSpeciali As Boolean = NeedNoIvato
      Dim PrezzoUnitario As Decimal = Convert.ToDecimal(riga.Item("PrezzoUnitario"))
      Dim TotQtaRiga As Decimal = Convert.ToDecimal(riga.Item("Quantita1"))
      Dim Sconto1 As Decimal = Convert.ToDecimal(riga.Item("PercSconto1"))
      Dim Sconto2 As Decimal = Convert.ToDecimal(riga.Item("PercSconto2"))
      Dim Sconto3 As Decimal = Convert.ToDecimal(riga.Item("PercSconto3"))
      Dim TotImponibileRiga_PrimaDiSconti As Decimal = 0
      Dim TotSconto1 As Decimal = 0
      Dim TotSconto2 As Decimal = 0
      Dim TotSconto3 As Decimal = 0

      ' The 11th argument receives the row's taxable amount and the 12th the base VAT is computed
      ' on; both are added to the slot for the row's rate.
      Calcola_TotaliRiga(TipoArticolo, TipoRiga, ArtListSpeciali, PrezzoUnitario, TotQtaRiga,
                         Sconto1, Sconto2, Sconto3, TipoValorizzazione, TotImponibileRiga_PrimaDiSconti, TotImponibileRiga,
                         TotScontiTestaRiga, TotSconto1, TotSconto2, TotSconto3)

      Check = False
      For j = 0 To NumAliquote - 1
        If Convert.ToDecimal(riga.Item("AliquotaIVA")) = ArrayAliquoteIva(j) Then
          Check = True
          Exit For
        End If
      Next

      ' A rate not seen before takes the next free slot with zero sums.
      If Not Check Then
        j = NumAliquote
        ArrayAliquoteIva(j) = Convert.ToDecimal(riga.Item("AliquotaIVA"))
        ArrayImponibili(j) = 0
        ArrayCalcoliIva(j) = 0
        NumAliquote = NumAliquote + 1
      End If

      ArrayImponibili(j) += TotImponibileRiga
      ArrayCalcoliIva(j) += TotScontiTestaRiga

    Next i

    'TOTALE IMPONIBILE E IVA
    Dim Imponibile As Decimal = 0
    Dim TotIva As Decimal = 0
    For j = 0 To NumAliquote - 1
      Imponibile += ArrayImponibili(j)
      ' VAT is rounded per rate: a base of 100 at 22 gives 22.00.
      TotIva += Utility.RoundCent(ArrayCalcoliIva(j) * ArrayAliquoteIva(j) / 100, 2)
    Next j

    'TOTALE DOCUMENTO
    Totale = Imponibile

    'SE DOCUMENTO IVATO
    If GestioneIVA Then
      Totale += TotIva
    End If

    'SCONTO IN FATTURA ------------------------------------------------------
    If gCliente.TipoScontoMerce = 1 Then
      Totale -= (Totale * gCliente.ScontoMerce / 100)
    ElseIf gCliente.TipoScontoMerce = 2 Then
      Totale = Imponibile - (Imponibile * gCliente.ScontoMerce / 100)
      ' ADD IVA
      If GestioneIVA Then
        Totale += TotIva
      End If
    End If

    'ARROTONDAMENTO
    Totale = Utility.RoundCent(Totale, 2)

    Return Totale

  End Function

  ''' <summary>
  ''' Total of Quantita1 over the visible rows, with nulls counted as 0.
  ''' </summary>
  Private Function calc_npez() As Double
    Dim i As Integer

    calc_npez = 0
    For i = 0 To pDs.Count - 1
      calc_npez += ChkNull(pDs.Item(i).Item("Quantita1"), 0)
    Next i

  End Function

  ''' <summary>
  ''' Decides whether a receipt goes with the document and sets pGeneraIncasso. It returns False
  ''' only when a mandatory payment (TipoRata "03" or "04") is refused, which makes
  ''' ConfermaDOCUMENTO cancel the document.
  ''' </summary>
  Private Function CtrPagamento() As Boolean

    Dim RetVal As Boolean
    Dim Msg As String
    Dim RispostaOk As Boolean

    RetVal = True

    If pClDocumento.pGestionePagamenti Then 'SE GESTISCE IL PAGAMENTO
      ' A total of zero or below is only reported, and no receipt is created.
      If pTotDocumento > 0 Then 'NON GESTISCE DOCUMENTI A IMPORTO ZERO

        ' An empty payment code asks nothing and leaves pGeneraIncasso as it was.
        If gCliente.CodPagamento <> "" Then 'VERIFICA CHE IL CLIENTE ABBIA UNA MODALITA DI PAGAMENTO
          If gCliente.TipoRata = "05" Then 'MODALITA ACCON/SALDO LIBERO
            Msg = "Il totale del documento è di" & Chr(13) & Chr(10) +
                  "€ " & Format(pTotDocumento, "#,##0.00") & "." & Chr(13) & Chr(10) +
                  "Il cliente paga un ACCONTO/SALDO sul documento?"
            RispostaOk = formMsgYesNo_ShowDialog("INCASSO DOCUMENTO", Msg, False)
            If RispostaOk Then
              GestioneIncassoDoc()
            Else
              pGeneraIncasso = False
            End If
          ElseIf gCliente.TipoRata = "00" Then 'RICAMBI -
            pGeneraIncasso = False

          Else
            ' When the setting is not 0, the full-payment question is skipped and the rate type
            ' alone decides.
            If gMonteSospesiSuConfermaDocumento = 0 Then
              Msg = "Il totale del documento è di" & Chr(13) & Chr(10) +
                    "€ " & Format(pTotDocumento, "#,##0.00") & "." & Chr(13) & Chr(10) +
                    "Il cliente paga subito l'INTERO IMPORTO?"
              ' The dialog's third argument is 1 for the agent's cash payment code or the type
              ' gDocumentoIncassoSI, and 3 otherwise.
              If gCliente.CodPagamento.Trim = PagamentoContantiAgente() Or Trim(pTipoDocumento) = gDocumentoIncassoSI Then
                RispostaOk = formMsgYesNo_ShowDialog("INCASSO DOCUMENTO", Msg, 1S)
              Else
                RispostaOk = formMsgYesNo_ShowDialog("INCASSO DOCUMENTO", Msg, 3S)
              End If
            Else
              RispostaOk = False
            End If

            If RispostaOk Then
              pGeneraIncasso = True
              ' A full payment records the whole total as collected.
              gImportoIncassato = pTotDocumento
            Else

              If gCliente.TipoRata = "01" Then 'ACCONTI
                ' Tipo 0 skips the payment dialog, so nothing is collected and GestioneIncassoDoc
                ' records an open item for the total.
                GestioneIncassoDoc(0)
              ElseIf gCliente.TipoRata = "02" Then 'SENZA ACCONTI
                pGeneraIncasso = False
              ElseIf gCliente.TipoRata = "03" Then 'OBBLIGATORI ACCONTI
                Msg = "Incasso anche parziale su" & Chr(13) & Chr(10) +
                      "€ " & Format(pTotDocumento, "#,##0.00") & Chr(13) & Chr(10) +
                      "TASSATIVO!" & Chr(13) & Chr(10) + Chr(13) & Chr(10) +
                      "Se non si INCASSA almeno un ACCONTO, " +
                      "il documento verrà ANNULLATO." & Chr(13) & Chr(10)
                formMsg_ShowDialog("INCASSO DOCUMENTO", Msg)
                GestioneIncassoDoc()
                ' If no payment was taken, the document is cancelled.
                If Not pGeneraIncasso Then RetVal = False
              ElseIf gCliente.TipoRata = "04" Then 'SOLO INTERO IMPORTO
                Msg = "Incasso del documento" & Chr(13) & Chr(10) +
                      "€ " & Format(pTotDocumento, "#,##0.00") & Chr(13) & Chr(10) +
                      "TASSATIVO!" & Chr(13) & Chr(10) & Chr(13) & Chr(10) +
                      "Se non si INCASSA l'INTERO IMPORTO, il documento verrà ANNULLATO." + Chr(13) + Chr(10) + Chr(13) + Chr(10) +
                      "Il cliente paga subito l'INTERO IMPORTO?"
                RispostaOk = formMsgYesNo_ShowDialog("INCASSO DOCUMENTO", Msg, True)
                If RispostaOk Then
                  pGeneraIncasso = True
                  gImportoIncassato = pTotDocumento
                Else
                  pGeneraIncasso = False
                  RetVal = False
                End If
              End If
            End If
          End If
        End If
      Else
        MessageBox.Show("Il totale del documento è € " + Format(pTotDocumento, "#,##0.00") + ".",
                        "TOTALE DOCUMENTO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation,
                        MessageBoxDefaultButton.Button1)
        pGeneraIncasso = False
      End If
    Else
      pGeneraIncasso = False
    End If

    Application.DoEvents()

    Return RetVal

  End Function

  ''' <summary>
  ''' Global cash payment code; CtrPagamento compares the client's code with it.
  ''' </summary>
  Private Function PagamentoContantiAgente() As String

    Return gPagamentoContanti

  End Function

  ''' <summary>
  ''' Inserts one open item for this client and document with key MAX(Sospeso) + 1 and the given
  ''' amount and document number.
  ''' </summary>
  Private Sub SalvaSospesoDoc(ByVal Importo As Single, ByVal nDoc As String)

    Dim SQLStatement As SqlCeCommand
    Dim GetDataReader As SqlCeDataReader
    Dim NextIdSospeso As Integer
    Dim Incasso As Integer
    Dim S As String

    S = "SELECT MAX(Sospeso) AS Num " +
        "FROM Sospesi"
    NextIdSospeso = Convert.ToInt32(ChkNull(EseguiSQL(S, True), 0) + 1)

    S = "INSERT INTO Sospesi " +
        "(Agente, Sospeso, Annullato, Cliente, " +
        "TipoDocumento, AnnoDocumento, NumeratoreDocumento, " +
        "NumeroDocumento, DataDocumento," + vbTab +
        "TipoScaduto, Importo, ClienteRiferimento, " +
        "SiglaDocumento, Divisore) " +
        "VALUES "
    S += "("
    S += gAgente & ", "
    S += NextIdSospeso & ", "
    S += "0, "
    S += pCliente & ", "
    S += "'" & pTipoDocumento & "', "
    S += "'" & pClDocumento.pAnno & "', "
    S += "'" & pClDocumento.pNumeratore & "', "
    S += "'" & nDoc & "', "
    S += "'" & Format(gDataDocumenti, "yyyyMMdd") & "', "
    S += "'', "
    S += SQLDoubleP(Importo, 2) & ", "
    S += "'', "
    S += "'', "
    S += "0"
    S += ")"

    Incasso = Convert.ToInt32(EseguiSQL(S, True))

  End Sub

  ''' <summary>
  ''' With Tipo 1, opens the payment dialog for the total. If nothing was collected, records an open
  ''' item for the whole total (except type "N") and reloads the Sospesi table. pGeneraIncasso ends
  ''' True only when an amount was collected.
  ''' </summary>
  Private Sub GestioneIncassoDoc(Optional ByVal Tipo As Short = 1)
    Dim NDoc As String
    Dim Importo As Decimal
    Dim RispostaOk As Boolean
    Dim TipoOPeraz As Short
    Dim frmInc As frmAccontoSaldo

    Try

      If pIsNewDoc Then
        NDoc = (pClDocumento.GetNumeroDoc() + 1).ToString
      Else
        NDoc = pNDoc.ToString
      End If

      ' Caption such as type, number and "del" followed by the document date as dd/MM/yy; a new
      ' document shows the next number.
      Dim Sfx As String = pTipoDocumento & " " & NDoc & " del " & Format(gDataDocumenti, "dd/MM/yy")

      Dim IdDoc As Integer = 0
      Importo = pTotDocumento
      TipoOPeraz = 0
      ' Reset so that only the payment dialog can make the amount nonzero; with Tipo 0 it stays 0.
      gImportoIncassato = 0

      If Tipo = 1 Then

        frmInc = New frmAccontoSaldo(IdDoc, Sfx, pCliente, pRagioneSociale,
                                     Importo, TipoOPeraz, 0, pTipoDocumento)
        frmInc.ShowDialog()
        frmInc.Dispose()
        frmInc = Nothing
        Application.DoEvents()

      End If

      RispostaOk = Not gImportoIncassato = 0

      If Not RispostaOk Then
        If pTipoDocumento <> "N" Then
          SalvaSospesoDoc(Importo, NDoc)
          If Not IsNothing(gDS.Tables("Sospesi")) Then
            gDS.Tables.Remove("Sospesi")
          End If
          LoadSOSPESI()
        End If
      End If

    Catch ex As Exception
      MsgBox(ex.Message)
      RispostaOk = False
    Finally
      ' An error also counts as nothing collected.
      pGeneraIncasso = RispostaOk
    End Try

  End Sub

  ''' <summary>
  ''' When the global keyboard setting is off, the on-screen keyboard is shown only while the date
  ''' box has focus; LostFocus hides it again. Toggle errors are ignored.
  ''' </summary>
  Private Sub cDataConsegna_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cDataConsegna.GotFocus
    If Not gTastiera Then
      Try
        If Not LantaviaTitolo1.TastieraAttiva Then
          LantaviaTitolo1.AttivaTastiera()
        End If
      Catch
      End Try
    End If

    ' Refreshes the weekday label and the highlighted date part.
    Utility.DateTextBox_Refresh(Me.cDataConsegna, Me.lblGiornoConsegna, pDatePartFocused)

  End Sub

#End Region

#Region " Controllo Data Consegna - DateTextBox "

  Private Sub cDataConsegna_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cDataConsegna.TextChanged
    ' The static flag makes a nested TextChanged, raised while the Utility helpers work on the
    ' text, return at once.
    Static BypassReEntrant As Boolean
    Try
      If BypassReEntrant Then
        Exit Sub
      End If
      If pStop_DataConsegna_TextChanged Then
        Exit Sub
      End If
      BypassReEntrant = True
      ' Any typed change marks the document as changed, so Chiudi saves an existing document.
      pCambiamento = True
      Utility.DateTextBox_TextChanged(Me.cDataConsegna)
      Utility.DateTextBox_Refresh(Me.cDataConsegna, Me.lblGiornoConsegna, pDatePartFocused)
    Catch ex As Exception
      MessageBox.Show("Data Consegna. Errore: " + ex.Message)
    Finally
      ' Finally runs on every exit, including the early ones, so the stop flag skips exactly one
      ' event.
      pStop_DataConsegna_TextChanged = False
      BypassReEntrant = False
    End Try
  End Sub

  Private Sub cDataConsegna_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cDataConsegna.KeyUp

  End Sub

  Private Sub cDataConsegna_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cDataConsegna.LostFocus
    If Not gTastiera Then
      Try
        If LantaviaTitolo1.TastieraAttiva Then
          LantaviaTitolo1.AttivaTastiera()
        End If
      Catch
      End Try
    End If
  End Sub

  ''' <summary>
  ''' Shared KeyPress handler for the date box and the grid. In the date box it only sets the stop
  ''' flag; elsewhere Escape exits and Enter confirms the date and opens the context menu.
  ''' </summary>
  Private Sub TastoPremuto(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cDataConsegna.KeyPress, dgDocumentiRighe.KeyPress

    If Not Me.Visible Then
      Exit Sub
    End If

    Dim KeyAsc As Keys
    ' The typed character's code is compared with Keys values; for example backspace is 8, the
    ' same as Keys.Back.
    KeyAsc = Asc(e.KeyChar)

    If cDataConsegna.Focused Then
      pStop_DataConsegna_TextChanged = False
      If sender.Equals(cDataConsegna) Then
        ' A match suppresses the next TextChanged, so the text change from that key does not mark
        ' pCambiamento.
        pStop_DataConsegna_TextChanged = (KeyAsc = Keys.Back _
                                          Or KeyAsc = Keys.Delete _
                                          Or KeyAsc = Keys.Up _
                                          Or KeyAsc = Keys.Down _
                                          Or KeyAsc = Keys.Left _
                                          Or KeyAsc = Keys.Right)
      End If

    Else

      Select Case KeyAsc

        Case Keys.Escape

          e.Handled = True
          ' Exit is allowed only while the button bar is enabled, not while a Chiama action has it
          ' disabled.
          If LantaviaPulsantiera1.pnPulsanti.Enabled Then

            Esci()
            Exit Sub

          End If

        Case Keys.Enter

          ' When the keyboard icon is hidden, Enter shows the context menu at the grid's top-left
          ' once the date is valid; an invalid date moves focus to the date box.
          If Not LantaviaTitolo1.pbTastiera.Visible Then

            e.Handled = True

            'CONFERMA CAMBIO DATA
            If ChkData() Then

              Dim CurPnt As New System.Drawing.Point
              CurPnt.X = 0
              CurPnt.Y = 0
              CM.Show(dgDocumentiRighe, CurPnt)

            Else
              If Not pClDocumento Is Nothing AndAlso
              pClDocumento.pGestioneDataConsegna AndAlso
              Not cDataConsegna.Focused Then

                cDataConsegna.Focus()

              End If

            End If

          Else
            ' When the keyboard icon is visible, Enter switches the keyboard off instead.
            e.Handled = True
            If LantaviaTitolo1.TastieraAttiva Then
              LantaviaTitolo1.AttivaTastiera()
            End If
          End If

      End Select
    End If
    ' Focus goes back to the grid unless the date box holds it.
    If Not pClDocumento Is Nothing AndAlso pClDocumento.pGestioneDataConsegna Then
      If Not cDataConsegna.Focused Then
        dgDocumentiRighe.Focus()
      End If
    Else
      dgDocumentiRighe.Focus()
    End If

  End Sub

#End Region

#Region " Menu Contestuale "

  ''' <summary>
  ''' The menu items call the same Chiama methods as the buttons, so both paths share the same
  ''' guards.
  ''' </summary>
  Private Sub MI1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI1.Click
    ChiamaAggiungiRiga()
  End Sub

  Private Sub MI2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI2.Click
    ChiamaCancellaRiga()
  End Sub

  Private Sub MI3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI3.Click
    ChiamaModificaRiga()
  End Sub

  Private Sub MI4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI4.Click
    ChiamaTotali()
  End Sub

  Private Sub MI5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI5.Click
    ChiamaRiordino()
  End Sub

  Private Sub MI6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI6.Click
    ChiamaStampa()
  End Sub

  Private Sub MI7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI7.Click
    ' The delivery date item only moves focus to the date box; the date takes effect on save.
    If Not cDataConsegna.Focused Then
      cDataConsegna.Focus()
    End If
  End Sub

  Private Sub MI8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI8.Click
    Esci()
  End Sub

#End Region

  ''' <summary>
  ''' With gGestionePartiteAperte, spends MonteIncasso on the client's open items in view order,
  ''' creating one receipt per item (DocumentoTestaStampa -1, RifSospeso set) and marking each item
  ''' Annullato. The Sospesi table is reloaded at the end.
  ''' </summary>
  Private Sub MonteSospeso(ByVal MonteIncasso As Decimal)
    Dim TD As Short = 0

    LoadSOSPESI()
    Dim CountCost As Integer = 0 'numero assegni letti da DB
    Dim CurIdentity As Integer
    Dim ImpAssegnoPerStampaIncassi As Decimal
    Dim Dataset As DataView

    Dataset = New DataView(gDS.Tables("Sospesi"))
    Dataset.RowFilter = "Cliente = " & pCliente

    Dim RetVal As Boolean
    Dim S As String
    Dim NextIdIncasso As Integer

    S = "SELECT MAX(Incasso) AS Num " +
        "FROM Incassi"
    ' Receipt keys start at MAX(Incasso) + 1 and rise by one per item.
    NextIdIncasso = Convert.ToInt32(ChkNull(EseguiSQL(S, True), 0) + 1)

    If gGestionePartiteAperte Then

      Dim IdxInq As Integer
      Dim SottoImporto As Decimal

      For IdxInq = 0 To Dataset.Count - 1

        ' Items of type "N" add their absolute amount to the pool and are collected in full.
        If Trim(Convert.ToString(Dataset.Item(IdxInq).Item("TipoDocumento"))) = "N" Then

          MonteIncasso += Math.Abs(CDec(Dataset.Item(IdxInq).Item("Importo")))

          S = "INSERT INTO Incassi " +
              "(Agente, Incasso, Annullato, Cliente, " +
              "TipoDocumento, AnnoDocumento, NumeratoreDocumento, " +
              "NumeroDocumento, DataDocumento," + vbTab +
              "TipoScaduto, Importo, ClienteRiferimento, " +
              "DataIncasso, DocumentoTestaStampa, RifSospeso, " +
              "Stampato, SiglaDocumento, Divisore, " +
              "ImportoOriginale, InHost, ImportoCommissione, ImportoTicket) " +
              "VALUES "
          S += "("
          S += gAgente & ", "
          S += NextIdIncasso & ", "
          S += "0, "
          S += pCliente & ", "
          S += "'" & Convert.ToString(Dataset.Item(IdxInq).Item("TipoDocumento")) & "', "
          S += "'" & Convert.ToString(Dataset.Item(IdxInq).Item("AnnoDocumento")) & "', "
          S += "'" & Convert.ToString(Dataset.Item(IdxInq).Item("NumeratoreDocumento")) & "', "
          S += "'" & Convert.ToString(Dataset.Item(IdxInq).Item("NumeroDocumento")) & "', "
          S += SQLDate(Convert.ToDateTime(Dataset.Item(IdxInq).Item("DataDocumento")).ToShortDateString) & ", "
          S += "'" & Convert.ToString(Dataset.Item(IdxInq).Item("TipoScaduto")) & "', "
          S += SQLDoubleP(Dataset.Item(IdxInq).Item("Importo"), 2) & ", "
          S += "'" & Convert.ToString(Dataset.Item(IdxInq).Item("ClienteRiferimento")) & "', "
          S += "'" & Format(gDataDocumenti, "yyyyMMdd") & " " + Format(Now, "HH:mm:ss").Replace(".", ":") & "', "
          S += "-1, "
          S += Convert.ToString(Dataset.Item(IdxInq).Item("Sospeso")) & ", "
          S += "0, "
          S += "'" & Convert.ToString(Dataset.Item(IdxInq).Item("SiglaDocumento")) & "', "
          S += CStr(TD) & ", "
          S += SQLDoubleP(Dataset.Item(IdxInq).Item("Importo"), 2) & ", "
          S += "0, "
          S += "0, "
          S += "0"
          S += ")"

          CurIdentity = Convert.ToInt32(EseguiSQL(S, True))

          If CurIdentity > 0 And gGestionePartiteAperte Then
            S = "UPDATE Sospesi " +
                "SET Annullato = 1 " +
                "WHERE Cliente = " & pCliente & " " +
                "AND Sospeso = " & CLng(Dataset.Item(IdxInq).Item("Sospeso"))
            CurIdentity = Convert.ToInt32(EseguiSQL(S, True))
          End If


        Else

          ' Other items take the smaller of the item amount and the pool: a pool of 150 over items
          ' of 100 and 80 pays 100 and then 50, leaving 0.
          SottoImporto = Convert.ToDecimal(Dataset.Item(IdxInq).Item("Importo"))
          If MonteIncasso <= SottoImporto Then
            SottoImporto = System.Math.Round(MonteIncasso, 2)
          End If
          MonteIncasso -= SottoImporto
          MonteIncasso = System.Math.Round(MonteIncasso, 2)

          S = "INSERT INTO Incassi " +
              "(Agente, Incasso, Annullato, Cliente, " +
              "TipoDocumento, AnnoDocumento, NumeratoreDocumento, " +
              "NumeroDocumento, DataDocumento," + vbTab +
              "TipoScaduto, Importo, ClienteRiferimento, " +
              "DataIncasso, DocumentoTestaStampa, RifSospeso, " +
              "Stampato, SiglaDocumento, Divisore, " +
              "ImportoOriginale, InHost, ImportoCommissione, ImportoTicket) " +
              "VALUES "
          S += "("
          S += gAgente & ", "
          S += NextIdIncasso & ", "
          S += "0, "
          S += pCliente & ", "
          S += "'" & Convert.ToString(Dataset.Item(IdxInq).Item("TipoDocumento")) & "', "
          S += "'" & Convert.ToString(Dataset.Item(IdxInq).Item("AnnoDocumento")) & "', "
          S += "'" & Convert.ToString(Dataset.Item(IdxInq).Item("NumeratoreDocumento")) & "', "
          S += "'" & Convert.ToString(Dataset.Item(IdxInq).Item("NumeroDocumento")) & "', "
          S += SQLDate(Convert.ToDateTime(Dataset.Item(IdxInq).Item("DataDocumento")).ToShortDateString) & ", "
          S += "'" & Convert.ToString(Dataset.Item(IdxInq).Item("TipoScaduto")) & "', "
          S += SQLDoubleP(SottoImporto, 2) & ", "
          S += "'" & Convert.ToString(Dataset.Item(IdxInq).Item("ClienteRiferimento")) & "', "
          S += "'" & Format(gDataDocumenti, "yyyyMMdd") & " " + Format(Now, "HH:mm:ss").Replace(".", ":") & "', "
          S += "-1, "
          S += Convert.ToString(Dataset.Item(IdxInq).Item("Sospeso")) & ", "
          S += "0, "
          S += "'" & Convert.ToString(Dataset.Item(IdxInq).Item("SiglaDocumento")) & "', "
          S += CStr(TD) & ", "
          ' ImportoOriginale keeps the item's full amount even when only part of it is paid.
          S += SQLDoubleP(Dataset.Item(IdxInq).Item("Importo"), 2) & ", "
          S += "0, "
          S += SQLDoubleP(gImportoCommissione, 2) & ", "
          S += SQLDoubleP(gImportoTicket, 2)
          S += ")"
          CurIdentity = Convert.ToInt32(EseguiSQL(S, True))
          ' Commission and ticket are charged to the first non-"N" item only, then zeroed.
          gImportoCommissione = 0
          gImportoTicket = 0

          If CurIdentity > 0 And gGestionePartiteAperte Then
            S = "UPDATE Sospesi " +
                "SET Annullato = 1 " +
                "WHERE Cliente = " & pCliente & " " +
                "AND Sospeso = " & CLng(Dataset.Item(IdxInq).Item("Sospeso"))
            CurIdentity = Convert.ToInt32(EseguiSQL(S, True))
          End If
        End If
        NextIdIncasso += 1
        ' Stops once the pool is within 0.01 of zero.
        If System.Math.Abs(MonteIncasso) <= 0.01 Then
          Exit For
        End If
      Next

    End If

    If Not IsNothing(gDS.Tables("Sospesi")) Then
      gDS.Tables.Remove("Sospesi")
    End If
    LoadSOSPESI()

  End Sub

  ''' <summary>
  ''' Buttons 01 to 07 map in order to exit, add, delete, modify, totals, restock and print.
  ''' </summary>
  Private Sub LantaviaPulsantiera1_EseguiPulsante01(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante01
    Esci()
  End Sub
  Private Sub LantaviaPulsantiera1_EseguiPulsante02(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante02
    ChiamaAggiungiRiga()
  End Sub
  Private Sub LantaviaPulsantiera1_EseguiPulsante03(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante03
    ChiamaCancellaRiga()
  End Sub
  Private Sub LantaviaPulsantiera1_EseguiPulsante04(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante04
    ChiamaModificaRiga()
  End Sub
  Private Sub LantaviaPulsantiera1_EseguiPulsante05(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante05
    ChiamaTotali()
  End Sub
  Private Sub LantaviaPulsantiera1_EseguiPulsante06(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante06
    ChiamaRiordino()
  End Sub
  Private Sub LantaviaPulsantiera1_EseguiPulsante07(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante07
    ChiamaStampa()
  End Sub

  ''' <summary>
  ''' Closes when Chiudi allows it; otherwise stays open with the last row selected, or with focus
  ''' on the date box or grid when there are no rows.
  ''' </summary>
  Private Sub Esci()
    If Chiudi() Then
      CloseMe()
    Else
      Dim RigheNum As Integer = dgDocumentiRighe.BindingContext(dgDocumentiRighe.DataSource).Count
      If RigheNum > 0 Then
        dgDocumentiRighe.CurrentRowIndex = RigheNum - 1
        dgDocumentiRighe.Select(RigheNum - 1)
        VisualizzaLotto()
        dgDocumentiRighe.Focus()
      Else
        If Not pClDocumento Is Nothing AndAlso pClDocumento.pGestioneDataConsegna Then
          cDataConsegna.Focus()
        Else
          dgDocumentiRighe.Focus()
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' The button bar is disabled for the whole action so a second press cannot start another one. A
  ''' line can be added only on a modifiable document whose date passes ChkData; pCambiamento is set
  ''' even if the search added nothing.
  ''' </summary>
  Private Sub ChiamaAggiungiRiga()
    LantaviaPulsantiera1.Disabilita()
    If pModificabile Then
      'SE HA GIA CONFERMATO LA DATA
      If ChkData() Then
        AddRighe()
        pCambiamento = True
      End If
    End If
    VisualizzaLotto()
    LantaviaPulsantiera1.Abilita()
  End Sub
  Private Sub ChiamaCancellaRiga()
    LantaviaPulsantiera1.Disabilita()
    ' pCambiamento is set even when the user answers No in DelRiga.
    If pModificabile Then
      If pDs.Count > 0 Then
        DelRiga()
        pCambiamento = True
      End If
    End If
    VisualizzaLotto()
    LantaviaPulsantiera1.Abilita()
  End Sub
  Private Sub ChiamaModificaRiga()
    LantaviaPulsantiera1.Disabilita()
    ' pCambiamento is set even when ModRiga refuses a campaign row.
    If pModificabile Then
      If pDs.Count > 0 Then
        ModRiga()
        pCambiamento = True
      End If
    End If
    VisualizzaLotto()
    LantaviaPulsantiera1.Abilita()
  End Sub

  Private Sub ChiamaTotali()
    LantaviaPulsantiera1.Disabilita()
    ' Totals need a client; the total is passed with the document sign.
    If pCliente > 0 Then
      formTotali_ShowDialog(pCliente, pDocumento, pTotDocumento * pClDocumento.pSegnoValore)
    End If
    VisualizzaLotto()
    LantaviaPulsantiera1.Abilita()
  End Sub

  Private Sub ChiamaRiordino()
    LantaviaPulsantiera1.Disabilita()
    If pModificabile Then
      Dim ResetRiepilogo As Boolean = True
      ' An empty document is regenerated without asking; otherwise the prompt defaults to No.
      If pDs.Count <> 0 Then
        If MessageBox.Show("Il Riordino Merce attuale verrà eliminato e " +
                           "sostituito da quello generato in automatico in base ai " +
                           "documenti emessi." + Chr(13) + Chr(10) +
                           "Proseguire?", "Rigenera dai DOCUMENTI emessi",
                           MessageBoxButtons.YesNo, MessageBoxIcon.None,
                           MessageBoxDefaultButton.Button2) = DialogResult.No Then
          ResetRiepilogo = False
        End If
      End If
      If ResetRiepilogo Then
        RigeneraRiordino()
        pCambiamento = True
        ' RigeneraRiordino does not rebind the grid, so the article column width is adjusted here
        ' for the new row count.
        UpdateColumnWidth()
      End If
    End If
    VisualizzaLotto()
    LantaviaPulsantiera1.Abilita()
  End Sub

  Private Sub ChiamaStampa()
    LantaviaPulsantiera1.Disabilita()
    If Not pClDocumento Is Nothing Then
      ' Printing reads the saved document, so it is refused while there are unsaved edits.
      If pCambiamento Then
        Dim msgMsg As String
        If pClDocumento.pRabboccoCamion Then
          msgMsg = "Il Riordino Merce è stato modificato."
        Else
          msgMsg = "Il documento di magazzino è stato modificato."
        End If
        MessageBox.Show(msgMsg + vbNewLine +
                        "Sarà possibile stamparlo all'uscita, dopo il salvataggio.",
                        "STAMPA DOCUMENTO", MessageBoxButtons.OK, MessageBoxIcon.Warning,
                        MessageBoxDefaultButton.Button1)
      Else
        formSTAMPA_ShowDialog(pTipoDocumento, pDocumento, 0)
      End If
    End If
    VisualizzaLotto()
    LantaviaPulsantiera1.Abilita()
  End Sub

  Private Sub dgDocumenti_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

  End Sub

End Class
