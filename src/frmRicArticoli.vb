' Lets the user find an article by code, description or scanned barcode and pick it for a line of
' the current document under a causale such as sale, gift or return. The caller sets the Friend
' properties and then calls LoadMe, which enables buttons and menu items, fills pDv via
' loadDGTable and builds the two grid styles. Searches and barcode scans go through BindList,
' which refilters or requeries pDv; a single match, a grid tap or a menu item runs
' SelezioneArticolo and then SceltaArticolo, which ends in formQtaArticolo_ShowDialog. The causale
' is held in the shared gCausaleScelta; inBind, pDisattivaRicerca, pSelArtInCorso and StopProcess
' block re-entrant events.
Imports InTheHand.Windows.Forms
Imports System.Data.SqlServerCe

Public Class frmRicArticoli

    ''' <summary>
    ''' Sets up the parts that never change between uses of the form: the window handle, the grid
    ''' look and the column width factor. Per-use state is reset later by LoadMe, so the instance
    ''' can be reused for several searches.
    ''' </summary>
    Friend Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Recupera l'handle della schermata corrente relativa al popup menu
        Me.Capture = True
        ' Capture is switched on only around GetCapture so that the handle returned is this form's
        ' own window; releasing it right after keeps the form from holding all mouse input.
        hWndRicArticoli = FullScreen.GetCapture
        Me.Capture = False

        'Togli i marker di riga dal datagrid
        Me.dgArticoli.RowHeadersVisible = False

        'Aggiusta larghezza colonne del datagrid
        cApp.PosizionaControlliCE(Me, "dgArticoli", False)

        ' XdimColonne multiplies every fixed column width built in LoadMe: when cApp(Me) returns 2
        ' the 40-pixel Codice column becomes 80 pixels, and for any other value widths are used as
        ' written.
        If cApp(Me) = 2 Then
            Me.XdimColonne = 2
        Else
            Me.XdimColonne = 1
        End If

    End Sub

    ' Codice Applicazione
    Friend hWndRicArticoli As IntPtr

    ''' <summary>
    ''' Document context copied in through the Friend properties; LoadMe and SceltaArticolo read
    ''' them, so they must be set before LoadMe is called. pTipoDocumento is compared with
    ''' gTipoDocumento(...).Sigla and pTabella names both the gDS table and the grid style mapping.
    ''' </summary>
    Private pTipoDocumento As String
    Private pNumDoc As Integer
    Private pCliente As Integer
    Private pTabella As String
    Private pCatArt1 As Integer
    Private pCatArt2 As Integer
    Private pCodCat1 As String
    Private pCodCampagnaOmaggio As String
    Private pTipoCampagna As String
    ''' <summary>
    ''' Sign of the document: for an OrdineAlCliente document '+' gives CaricoMerce lines and '-'
    ''' gives OrdineClienteResoF lines in SceltaArticolo.
    ''' </summary>
    Private pSegno As Char

    ''' <summary>
    ''' View bound to the grid. loadDGTable replaces it, and BindList replaces it again when it
    ''' rereads from the database; SceltaArticolo reads the selected article by
    ''' dgArticoli.CurrentRowIndex, so grid rows and pDv rows must stay in the same order.
    ''' </summary>
    Private pDv As DataView
    ''' <summary>
    ''' True for the whole of LoadMe so that SelezioneArticolo ignores grid clicks and menu picks
    ''' raised while the list is being built.
    ''' </summary>
    Private pInLoad As Boolean
    Private pOnRows As Boolean
    ''' <summary>
    ''' Base row filter (categories and stock) computed by loadDGTable; BindList ANDs it with the
    ''' search condition, so clearing it shows articles without stock as well.
    ''' </summary>
    Private pFiltro As String
    ''' <summary>
    ''' Set around each DataSource assignment so that dgArticoli_CurrentCellChanged does not call
    ''' Select on a grid that is being rebound.
    ''' </summary>
    Private inBind As Boolean
    ''' <summary>
    ''' Taken from clDocumento.pDocMagazzino. It picks the MI1 caption in LoadMe and, in BindList,
    ''' whether a scanned lot that matches no row falls back to rows with an empty lot.
    ''' </summary>
    Private lDocMagazzino As Boolean

    Private pRicerca As String
    ''' <summary>
    ''' Raised while this code itself rewrites cRicerca.Text, so that cRicerca_TextChanged does not
    ''' start a BindList in the middle of another operation; it must be reset right after each
    ''' rewrite or progressive search stops working.
    ''' </summary>
    Private pDisattivaRicerca As Boolean
    Private pSort As String
    Private pFind As String
    Private pProcessKey As Boolean

    ''' <summary>
    ''' True means search by code: TabCodice style applied, pDv sorted by Codice and code padding
    ''' active in cRicerca_TextChanged. AttivaDisattivaCodice flips it, so callers set the opposite
    ''' of the mode they want before calling it.
    ''' </summary>
    Private pRicercaCodice As Boolean
    ''' <summary>
    ''' True when the Barcodes table in gDS holds at least one row; set by loadBARCODESTable.
    ''' </summary>
    Private pBarcodesTable As Boolean
    Private dvBarcodes As DataView

    ''' <summary>
    ''' Guard against a second selection starting while SceltaArticolo is still running, for example
    ''' from a tap raised during one of its message boxes.
    ''' </summary>
    Private pSelArtInCorso As Boolean = False
    Private XdimColonne As Int16

    ''' <summary>
    ''' True while DisabilitaAltreCausali rearranges menu items; the handlers of buttons one to nine
    ''' return at once while it is set, so a tap in that window is dropped.
    ''' </summary>
    Private StopProcess As Boolean

#Region "Proprietà e metodi Public"

    ''' <summary>
    ''' Plain pass-through properties with no checks; none of them reloads anything, so a change
    ''' takes effect only at the next LoadMe.
    ''' </summary>
    Friend Property TipoDocumento() As String
        Get
            Return pTipoDocumento
        End Get
        Set(ByVal Value As String)
            pTipoDocumento = Value
        End Set
    End Property

    Friend Property NumDoc() As Integer
        Get
            Return pNumDoc
        End Get
        Set(ByVal Value As Integer)
            pNumDoc = Value
        End Set
    End Property

    ''' <summary>
    ''' Zero means no customer: LoadMe then gives MI1 the caption "Visualizza" and SceltaArticolo
    ''' skips the Vendibilita check. PRIORITARI and ASSORTIMENTI are requeried only when this
    ''' differs from gClienteFrequenti or gClienteAssortimento.
    ''' </summary>
    Friend Property Cliente() As Integer
        Get
            Return pCliente
        End Get
        Set(ByVal Value As Integer)
            pCliente = Value
        End Set
    End Property

    ''' <summary>
    ''' loadDGTable handles PRIORITARI, ASSORTIMENTI, CAMPAGNA, ListinoCliente, PromoScontiCliente
    ''' and ARTICOLI; the same name is written into a table style MappingName by
    ''' AttivaDisattivaCodice so that the style matches the bound table.
    ''' </summary>
    Friend Property Tabella() As String
        Get
            Return pTabella
        End Get
        Set(ByVal Value As String)
            pTabella = Value
        End Set
    End Property

    ''' <summary>
    ''' A value above zero adds a CategoriaArticolo1 filter for the CAMPAGNA and ARTICOLI tables;
    ''' zero or less means no category restriction.
    ''' </summary>
    Friend Property CatArt1() As Integer
        Get
            Return pCatArt1
        End Get
        Set(ByVal Value As Integer)
            pCatArt1 = Value
        End Set
    End Property

    Friend Property CatArt2() As Integer
        Get
            Return pCatArt2
        End Get
        Set(ByVal Value As Integer)
            pCatArt2 = Value
        End Set
    End Property

    Friend Property CodCat1() As String
        Get
            Return pCodCat1
        End Get
        Set(ByVal Value As String)
            pCodCat1 = Value
        End Set
    End Property

    ''' <summary>
    ''' A non-blank code switches SceltaArticolo to campaign handling, where existing sale and gift
    ''' lines of the same campaign are told apart.
    ''' </summary>
    Friend Property CodCampagnaOmaggio() As String
        Get
            Return pCodCampagnaOmaggio
        End Get
        Set(ByVal Value As String)
            pCodCampagnaOmaggio = Value
        End Set
    End Property

    Friend Property TipoCampagna() As String
        Get
            Return pTipoCampagna
        End Get
        Set(ByVal Value As String)
            pTipoCampagna = Value
        End Set
    End Property

    ''' <summary>
    ''' Read only by SceltaArticolo, together with the document type, to choose between CaricoMerce
    ''' and OrdineClienteResoF line types.
    ''' </summary>
    Friend Property Segno() As Char
        Get
            Return pSegno
        End Get
        Set(ByVal Value As Char)
            pSegno = Value
        End Set
    End Property

    ''' <summary>
    ''' Prepares the form for one search session: resets search state, enables buttons and menu
    ''' items for the document, loads and binds pDv, builds the grid styles, positions on the first
    ''' row and applies the default search mode. loadDGTable has to run before the styles are built,
    ''' because the Descrizione width depends on pDv.Count.
    ''' </summary>
    Friend Sub LoadMe()
        ' Mono's DataGrid takes a current row only once it has its window, inside the form's, and
        ' this runs before the form is shown.
        Dim hForm As IntPtr = Handle
        Dim hGriglia As IntPtr = dgArticoli.Handle
        ' The form stays disabled until the end of the method, so no tap or key reaches the
        ' handlers while the list and styles are only half built.
        Me.Enabled = False

        ' The ten captions belong to EseguiPulsante01 to EseguiPulsante10 in that order; renaming
        ' a caption does not change what its handler does.
        Me.LantaviaPulsantiera1.CartellaApplicazione = gAppPath
        Me.LantaviaPulsantiera1.CorrezioneDPI = cApp(Me)
        Me.LantaviaPulsantiera1.PulsantiAbilitati = 10
        Me.LantaviaPulsantiera1.TestoPulsante01 = "Esci"
        Me.LantaviaPulsantiera1.TestoPulsante02 = "R.Cod."
        Me.LantaviaPulsantiera1.TestoPulsante03 = "S.Merce"
        Me.LantaviaPulsantiera1.TestoPulsante04 = "Vendita"
        Me.LantaviaPulsantiera1.TestoPulsante05 = "Omaggio"
        Me.LantaviaPulsantiera1.TestoPulsante06 = "R.Vend."
        Me.LantaviaPulsantiera1.TestoPulsante07 = "R.Non.V"
        Me.LantaviaPulsantiera1.TestoPulsante08 = "Reso"
        Me.LantaviaPulsantiera1.TestoPulsante09 = "Neutra"
        Me.LantaviaPulsantiera1.TestoPulsante10 = "Tutti"

        ' With lot management the search box is narrowed from 163 to 100 pixels to make room for
        ' the lot box beside it.
        If gGestioneLotti = 1 Then
            cRicerca.Width = 100
            cRicercaLotto.Visible = True
        Else
            cRicerca.Width = 163
            cRicercaLotto.Visible = False
        End If

        ' From here until the flag is cleared near the end, SelezioneArticolo does nothing.
        Me.pInLoad = True

        Me.inBind = False

        Me.pOnRows = True
        'inserito il 5/5/08
        Me.pRicerca = ""

        Me.pRicercaCodice = False
        Me.pSort = ""
        Me.pFind = ""
        Me.pProcessKey = False

        Me.pSelArtInCorso = False

        ' Clears the data of a previous barcode scan so that its lot or quantity are not applied
        ' to the first article picked in this session.
        Azzera_structureBC(pBC)

        cRicerca.Text = ""

        If gGestioneLotti = 1 Then
            Me.cRicercaLotto.Text = ""
        End If

        Me.lDocMagazzino = False

        ' The warehouse flag is looked up only when a document type is given; with an empty type
        ' it stays False.
        If pTipoDocumento <> "" Then
            Dim ClsDoc As New clDocumento(pTipoDocumento)

            If ClsDoc IsNot Nothing Then
                Me.lDocMagazzino = ClsDoc.pDocMagazzino
            End If
        End If


        ' Rende operativi gli elementi del pulsante ''Cerca''
        Me.MI1.Text = "Seleziona"
        ' Starting state: only MI1 is usable; every other causale item is blanked and disabled
        ' until the document type, the customer and the global options below enable it.
        Me.MI1.Enabled = True
        Me.MI2.Text = " "
        Me.MI2.Enabled = False
        Me.MI3.Text = " "
        Me.MI3.Enabled = False
        Me.MI_SC.Text = " "
        Me.MI_SC.Enabled = False
        Me.MI4.Text = "Attiva/Disattiva ricerca codice"
        Me.MI6.Text = "Esci"

        Me.MI_RV.Text = ""
        Me.MI_RV.Enabled = False
        Me.MI_RNV.Text = ""
        Me.MI_RNV.Enabled = False

        ' Causale buttons three, five, six, seven, eight and nine start disabled and are enabled
        ' only by the branches below; DisabilitaAltreCausali later reads their Enabled state to
        ' decide which menu items may be re-enabled.
        Me.LantaviaPulsantiera1.btnCinque.Enabled = False
        Me.LantaviaPulsantiera1.btnTre.Enabled = False
        Me.LantaviaPulsantiera1.btnSei.Enabled = False
        Me.LantaviaPulsantiera1.btnSette.Enabled = False
        Me.LantaviaPulsantiera1.btnOtto.Enabled = False
        Me.LantaviaPulsantiera1.btnNove.Enabled = False

        ' Menu set-up by document type: Riordino may add the warehouse return, warehouse documents
        ' only select, CaricoMerce uses MI1 as sellable return, a document with a customer gets
        ' sale and the optional causali, and without a customer MI1 only shows.
        If pTipoDocumento = gTipoDocumento(eTipoDocumento.Riordino).Sigla Then
            Me.MI1.Text = "Riordino"
            If gResoSuRiordino Then
                Me.MI3.Text = "Reso a magazzino"
                Me.MI3.Enabled = True
                Me.LantaviaPulsantiera1.btnOtto.Enabled = True
            End If
        Else
            If Me.lDocMagazzino Then
                Me.MI1.Text = "Seleziona"
            Else
                If pTipoDocumento = gTipoDocumento(eTipoDocumento.CaricoMerce).Sigla Then
                    Me.MI1.Text = "Reso vendibile"
                Else
                    If pCliente <> 0 Then
                        ' gestione attivazione campo omaggio
                        Me.MI1.Text = "Vendita"
                        If gUsaOmaggio Then
                            Me.MI2.Text = "Omaggio"
                            Me.MI2.Enabled = True
                            Me.LantaviaPulsantiera1.btnCinque.Enabled = True
                        End If
                        'Gestione attivazione campo sconto merce
                        If gUsaScontoMerce Then
                            Me.MI_SC.Text = "Sconto merce"
                            Me.MI_SC.Enabled = True
                            Me.LantaviaPulsantiera1.btnTre.Enabled = True
                        End If
                        'gestione attivazione campo causale neutra
                        If gUsaCausaleNeutra Then
                            Me.LantaviaPulsantiera1.btnNove.Enabled = True
                        End If
                        'Gestione attivazione campo reso vendibile o non vendibile
                        If gTipoGestione = "T" Then
                            If gUsaResoVendibile Then
                                Me.MI_RV.Text = "Reso vendibile"
                                Me.MI_RV.Enabled = True
                                Me.LantaviaPulsantiera1.btnSei.Enabled = True
                            End If
                            If gUsaResoNonVendibile Then
                                Me.MI_RNV.Text = "Reso non vendibile"
                                Me.MI_RNV.Enabled = True
                                Me.LantaviaPulsantiera1.btnSette.Enabled = True
                            End If
                        End If
                        If gTipoGestione = "P" Then
                            Me.MI_RNV.Text = "Reso  vendibile"
                            Me.MI_RV.Enabled = False
                            Me.LantaviaPulsantiera1.btnSei.Enabled = False
                            Me.MI_RNV.Text = "Reso non vendibile"
                            Me.MI_RNV.Enabled = False
                            Me.LantaviaPulsantiera1.btnSette.Enabled = False
                        End If


                    Else
                        Me.MI1.Text = "Visualizza"
                    End If
                End If
            End If
        End If

        ' Suddivisione lista articoli per categoria
        pFiltro = ""
        ' pFiltro is emptied first because the PRIORITARI branch keeps whatever pFiltro holds, so
        ' a filter from an earlier session would otherwise carry over. TuttiArticoli False keeps
        ' the stock filter on.
        loadDGTable(True, False)


        ' Two styles over the same data, one code-led and one description-led; the grid uses only
        ' the style whose MappingName equals the bound table name, and AttivaDisattivaCodice
        ' renames one of them to pTabella to pick it.
        Me.dgArticoli.TableStyles.Clear()

        ' Assegna nomi tabelle della griglia (le due tabelle sono interscambiabili)
        Dim TabCodice As New DataGridTableStyle
        TabCodice.MappingName = "TabCodice"

        Dim TxtCol As New DataGridTextBoxColumn
        TxtCol.MappingName = "Codice"
        TxtCol.HeaderText = "Codice"
        TxtCol.NullText = ""
        ' Fixed widths scale with XdimColonne: with a factor of 2 this column is 80 pixels, the
        ' lot column 150 and the availability column 100.
        TxtCol.Width = 40 * XdimColonne
        TabCodice.GridColumnStyles.Add(TxtCol)

        If gGestioneLotti = 1 Then
            TxtCol = New DataGridTextBoxColumn
            TxtCol.MappingName = "Lotto"
            TxtCol.HeaderText = "Lotto"
            TxtCol.NullText = ""
            TxtCol.Width = 75 * XdimColonne
            TabCodice.GridColumnStyles.Add(TxtCol)

            TxtCol = New DataGridTextBoxColumn
            TxtCol.MappingName = "TotQtaIniziale"
            TxtCol.HeaderText = "Disp."
            TxtCol.NullText = ""
            TxtCol.Width = 50 * XdimColonne
            TabCodice.GridColumnStyles.Add(TxtCol)

            TxtCol = New DataGridTextBoxColumn
            TxtCol.MappingName = "Descrizione"
            TxtCol.HeaderText = "Descrizione"
            TxtCol.NullText = ""
            TxtCol.Width = 300 * XdimColonne
            TabCodice.GridColumnStyles.Add(TxtCol)
        Else
            TxtCol = New DataGridTextBoxColumn
            TxtCol.MappingName = "Descrizione"
            TxtCol.HeaderText = "Descrizione"
            TxtCol.NullText = ""
            ' Without lots the description fills the rest of the grid. With more than six rows
            ' 58*X pixels are kept back instead of 45*X; for a 240-pixel grid and X=1 that gives
            ' 182 pixels instead of 195.
            If pDv.Count > 6 Then
                TxtCol.Width = (Me.dgArticoli.Width - (58 * XdimColonne))
            Else
                TxtCol.Width = (Me.dgArticoli.Width - (45 * XdimColonne))
            End If

            TabCodice.GridColumnStyles.Add(TxtCol)
        End If

        Me.dgArticoli.TableStyles.Add(TabCodice)

        ' In the description style the Codice column has width 0, so the code is hidden while
        ' still being part of the style.
        Dim TabDescrizione As New DataGridTableStyle
        TabDescrizione.MappingName = "TabDescrizione"

        TxtCol = New DataGridTextBoxColumn
        TxtCol.MappingName = "Codice"
        TxtCol.HeaderText = "Codice"
        TxtCol.NullText = ""
        TxtCol.Width = 0
        TabDescrizione.GridColumnStyles.Add(TxtCol)

        If gGestioneLotti = 1 Then
            TxtCol = New DataGridTextBoxColumn
            TxtCol.MappingName = "Descrizione"
            TxtCol.HeaderText = "Descrizione"
            TxtCol.NullText = ""
            TxtCol.Width = 300 * XdimColonne
            TabDescrizione.GridColumnStyles.Add(TxtCol)

            TxtCol = New DataGridTextBoxColumn
            TxtCol.MappingName = "Lotto"
            TxtCol.HeaderText = "Lotto"
            TxtCol.NullText = ""
            TxtCol.Width = 75 * XdimColonne
            TabDescrizione.GridColumnStyles.Add(TxtCol)

            TxtCol = New DataGridTextBoxColumn
            TxtCol.MappingName = "TotQtaIniziale"
            TxtCol.HeaderText = "Disp."
            TxtCol.NullText = ""
            TxtCol.Width = 50 * XdimColonne
            TabDescrizione.GridColumnStyles.Add(TxtCol)
        Else
            TxtCol = New DataGridTextBoxColumn
            TxtCol.MappingName = "Descrizione"
            TxtCol.HeaderText = "Descrizione"
            TxtCol.NullText = ""
            ' Same rule as the code style but with only the hidden code column to leave out: 18*X
            ' pixels are kept back with more than six rows, 5*X otherwise.
            If pDv.Count > 6 Then
                TxtCol.Width = (Me.dgArticoli.Width - (18 * XdimColonne))
            Else
                TxtCol.Width = (Me.dgArticoli.Width - (5 * XdimColonne))
            End If
            TabDescrizione.GridColumnStyles.Add(TxtCol)
        End If
        Me.dgArticoli.TableStyles.Add(TabDescrizione)

        ' Barcodes are loaded after the article list, since nothing above depends on them and
        ' dvBarcodes is rebuilt on every session.
        loadBARCODESTable()

        ' Selecting row 0 only when the view has rows; selecting on an empty view would refer to a
        ' row that does not exist.
        If pDv.Count <> 0 Then
            Me.dgArticoli.CurrentRowIndex = 0
            Me.dgArticoli.Select(0)
        End If

        'modificato discriminante gestione
        Select Case gRicercaArticoliDefault
            ' Because AttivaDisattivaCodice flips pRicercaCodice, setting False for "CT" and "CS"
            ' ends in code search and True for "DT" and "BS" ends in description search, matching
            ' the ORDER BY chosen in loadDGTable. Any other setting renames no style, so neither
            ' style matches the table.
            Case "CT"
                pRicercaCodice = False
                Me.AttivaDisattivaCodice()
            Case "DT"
                pRicercaCodice = True
                Me.AttivaDisattivaCodice()
            Case "CS"
                pRicercaCodice = False
                Me.AttivaDisattivaCodice()
            Case "BS"
                pRicercaCodice = True
                Me.AttivaDisattivaCodice()
        End Select

        ' Run after the search mode is final, so MI4 shows the right action.
        Me.UpdateContextMenu()

        Me.pInLoad = False

        ' Focus goes to the search box so a scanner or keyboard can start typing at once.
        Me.Enabled = True
        Me.cRicerca.Focus()

    End Sub

#End Region

#Region "Procedure degli oggetti del Form"

    Private Sub dgArticoli_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgArticoli.CurrentCellChanged
        ' Keeps the whole row highlighted when the current cell moves. Any exception from Select
        ' is ignored so a bad index cannot stop navigation.
        If Not Me.inBind Then
            Try
                Me.dgArticoli.Select(Me.dgArticoli.CurrentRowIndex)
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub Controls_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgArticoli.KeyDown

    End Sub

    Private Sub frmRicArticoli_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        ' AttivaDisattivaCodice-style toggle: AttivaTastiera is called only when the on-screen
        ' keyboard is active, so leaving the form hides it.
        If Me.LantaviaTitolo1.TastieraAttiva Then
            Me.LantaviaTitolo1.AttivaTastiera()
        End If
    End Sub

    Private Sub frmRicArticoli_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        cApp.InfoTastiera(Me.LantaviaTitolo1)
    End Sub

    Private Sub frmRicArticoli_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' Applies only without a physical keyboard. Asc of the key character is cast to Keys, so a
        ' carriage return (13) matches Keys.Enter. With the keyboard picture hidden Enter moves
        ' focus to the next control; with it visible Enter closes the keyboard instead.
        If Not gTastiera Then
            Dim Tasto As Keys = CType(Asc(e.KeyChar), Keys)
            Dim TastoTab As Byte

            Select Case Tasto
                Case Keys.Enter, Keys.F23
                    If Not Me.LantaviaTitolo1.pbTastiera.Visible Then
                        e.Handled = True
                        TastoTab = 9
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                    Else
                        e.Handled = True
                        If Me.LantaviaTitolo1.TastieraAttiva Then
                            Me.LantaviaTitolo1.AttivaTastiera()
                        End If
                    End If
            End Select
        End If
    End Sub

    Private Sub frmRicArticoli_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' formRicArticoli is set here because Activated hands it to msgWindow.Sender, and CloseMe
        ' clears that link again.
        Application.DoEvents()
        formRicArticoli = Me
    End Sub

    ''' <summary>
    ''' Runs on every activation, also when the form comes back from the dialog opened by
    ''' SceltaArticolo: search boxes are emptied and the label returns to "Vendita", while
    ''' gCausaleScelta itself is left unchanged.
    ''' </summary>
    Private Sub frmRicArticoli_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        cApp.InfoTastiera(Me.LantaviaTitolo1)
        msgWindow.Sender = formRicArticoli

        Me.LantaviaTastierino1.Visible = False

        If gRicercaProgressiva Then
            Me.btnCerca.Text = "ABC..."
        Else
            Me.btnCerca.Text = "Cerca"
        End If

        Me.cRicerca.Text = ""
        If gGestioneLotti = 1 Then
            Me.cRicercaLotto.Text = ""
        End If

        Me.lbCausale.Text = "Vendita"
        Me.UpdateContextMenu()
        Me.Refresh()
        Me.cRicerca.Focus()
    End Sub

    Private Sub AttivaDisattivaCodice()
        Me.AttivaDisattivaCodice(True)
    End Sub

    ''' <summary>
    ''' Switches between code and description search. The texts are cleared under pDisattivaRicerca
    ''' so TextChanged does not rebind on the way; both styles first get back their own names, then
    ''' one is renamed to pTabella. Example: pTabella "ARTICOLI" in description mode, style 0
    ''' becomes "ARTICOLI", the code style applies and the button reads "R.Nome".
    ''' </summary>
    Private Sub AttivaDisattivaCodice(ByVal RileggiGriglia As Boolean)

        Try
            Me.pDisattivaRicerca = True
            Me.cRicerca.Text = ""
            If gGestioneLotti = 1 Then
                Me.cRicercaLotto.Text = ""
            End If
            Me.pDisattivaRicerca = False

            If Me.pRicercaCodice = False Then
                Me.dgArticoli.TableStyles.Item(0).MappingName = "TabCodice"
                Me.dgArticoli.TableStyles.Item(1).MappingName = "TabDescrizione"
                Me.dgArticoli.TableStyles.Item(0).MappingName = Me.pTabella
                Me.pRicercaCodice = True
                Me.LantaviaPulsantiera1.TestoPulsante02 = "R.Nome"
            Else
                Me.dgArticoli.TableStyles.Item(0).MappingName = "TabCodice"
                Me.dgArticoli.TableStyles.Item(1).MappingName = "TabDescrizione"
                Me.dgArticoli.TableStyles.Item(1).MappingName = Me.pTabella
                Me.pRicercaCodice = False
                Me.LantaviaPulsantiera1.TestoPulsante02 = "R.Cod."
            End If

        Catch ex As Exception
            MessageBox.Show("Articoli-AttivaDisattivaCodice. Errore:" & ex.Message)
        Finally
            ' The rebind runs in Finally, so the grid is refreshed even after a failure in the
            ' renaming; the barcode path passes False because it calls BindList itself right
            ' after.
            If RileggiGriglia = True Then
                Me.BindList(False)
                Me.cRicerca.Focus()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' MI4 is relabelled only while button two is enabled; otherwise it keeps its current text.
    ''' </summary>
    Private Sub UpdateContextMenu()
        If Me.LantaviaPulsantiera1.btnDue.Enabled = True Then
            If Me.pRicercaCodice = True Then
                Me.MI4.Text = "Disattiva Ricerca Codice"
            Else
                Me.MI4.Text = "Attiva Ricerca Codice"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds pDv for the table named by pTabella, querying the database into gDS when needed,
    ''' computes pFiltro and binds the grid. TuttiArticoli True drops the stock condition only in
    ''' the ARTICOLI branch; the other branches ignore it.
    ''' </summary>
    Private Sub loadDGTable(ByVal LetturaRimandata As Boolean, ByVal TuttiArticoli As Boolean) 'nuovo parametro (.T.=tutti gli articoli anche senza giacenza)
        Dim MyTable As DataTable
        Dim MyDv As DataView
        Dim TipoRicerca As String
        Dim lSoloArticoliCaricati As Boolean

        ' Decides for this document type whether articles without stock are hidden by the filters
        ' below.
        lSoloArticoliCaricati = SoloArticoliCaricati(pTipoDocumento)

        'modificato discriminante gestione
        Select Case gRicercaArticoliDefault
            ' The default search setting also fixes the ORDER BY column of the queries: "CT" and
            ' "CS" order by Codice, "DT" and "BS" by Descrizione.
            Case "CT"
                TipoRicerca = "Codice"
            Case "DT"
                TipoRicerca = "Descrizione"
            Case "CS"
                TipoRicerca = "Codice"
            Case "BS"
                TipoRicerca = "Descrizione"
        End Select

        Select Case Me.pTabella
            Case "PRIORITARI"

                Me.Text = "Frequenti Cliente"

                ' The customer's frequent articles are cached in gDS: the query runs again only
                ' when the customer differs from gClienteFrequenti. The grid is unbound before
                ' Remove so it never points at a dropped table.
                If Me.pCliente <> gClienteFrequenti Then

                    If Not IsNothing(gDS.Tables(Me.pTabella)) Then
                        Me.dgArticoli.DataSource = Nothing
                        gDS.Tables.Remove(Me.pTabella)
                    End If

                    ' Carica i prodotti prioritari del cliente
                    Dim strSql As String = "SELECT AC.Articolo, AC.Codice, AC.Descrizione, AC.Barcode, SUM(P." & gNomeCampo_FiltroArtCaricati & ") as TotQtaIniziale FROM Frequenti AC INNER JOIN Progressivi P ON P.Articolo = AC.Articolo WHERE AC.Cliente = " & Me.pCliente & " GROUP BY AC.Articolo, AC.Codice, AC.Descrizione, AC.Barcode ORDER BY AC." & TipoRicerca
                    Call LoadDSTable(gDS, strSql, Me.pTabella)

                    gClienteFrequenti = Me.pCliente

                End If

                ' Crea dataview
                MyTable = gDS.Tables(Me.pTabella)
                ' This branch applies the incoming pFiltro unchanged and adds no stock condition.
                MyDv = New DataView(MyTable)
                ' Salva Filtro applicato perchè verra utilzzato nella ricerca
                MyDv.RowFilter = Me.pFiltro

                Me.pDv = MyDv


            Case "ASSORTIMENTI"

                Me.Text = "Assortimento Cliente"

                ' Same per-customer caching as above, keyed on gClienteAssortimento; the query
                ' also sums CaricatoProgressivo so the stock filter can use it.
                If Me.pCliente <> gClienteAssortimento Then

                    If Not IsNothing(gDS.Tables(Me.pTabella)) Then
                        Me.dgArticoli.DataSource = Nothing
                        gDS.Tables.Remove(Me.pTabella)
                    End If

                    ' gestione vendibilità
                    Dim strSql As String = "SELECT AC.Articolo, AC.Codice, AC.Descrizione, AC.Barcode, SUM(P.CaricatoProgressivo) as TotCaricatoProgressivo, SUM(P." & gNomeCampo_FiltroArtCaricati & ") as TotQtaIniziale FROM Assortimenti AC INNER JOIN Progressivi P ON P.Articolo = AC.Articolo WHERE AC.Cliente = " & Me.pCliente & " GROUP BY AC.Articolo, AC.Codice, AC.Descrizione, AC.Barcode ORDER BY AC." & TipoRicerca
                    Call LoadDSTable(gDS, strSql, Me.pTabella)

                    gClienteAssortimento = Me.pCliente

                End If

                Me.pFiltro = ""

                ' Stock filter: with gGiacenzaSuperabile above zero an article is shown when
                ' either its stock or its loaded progressive is positive; otherwise stock must be
                ' positive.
                If (lSoloArticoliCaricati) Then

                    If gGiacenzaSuperabile > 0 Then

                        If Me.pFiltro <> "" Then Me.pFiltro &= " AND "

                        Me.pFiltro &= "(TotQtaIniziale > 0 OR TotCaricatoProgressivo > 0)"
                    Else
                        Me.pFiltro &= "TotQtaIniziale > 0 "
                    End If
                End If

                ' Crea dataview
                MyTable = gDS.Tables(Me.pTabella)
                MyDv = New DataView(MyTable)
                ' Salva Filtro applicato perchè verra utilzzato nella ricerca
                MyDv.RowFilter = Me.pFiltro

                Me.pDv = MyDv


            Case "CAMPAGNA"

                Me.Text = "Campagne Omaggi"

                ' The campaign list does not depend on the customer, so it is queried once and
                ' reused while the table stays in gDS.
                If IsNothing(gDS.Tables(Me.pTabella)) Then

                    Dim strSql As String = "SELECT A.Articolo, A.Codice, A.Descrizione, A.Barcode, A.CategoriaArticolo1, A.CategoriaArticolo2, SUM(P.CaricatoProgressivo) as TotCaricatoProgressivo, SUM(P." & gNomeCampo_FiltroArtCaricati & ") as TotQtaIniziale FROM Articoli A INNER JOIN Progressivi P ON P.Articolo = A.Articolo GROUP BY A.Articolo, A.Codice, A.Descrizione, A.Barcode, A.CategoriaArticolo1, A.CategoriaArticolo2 ORDER BY A." & TipoRicerca

                    Call LoadDSTable(gDS, strSql, Me.pTabella)

                End If

                ' Crea dataview
                MyTable = gDS.Tables(Me.pTabella)

                Me.pFiltro = ""

                ' Category first, then stock: with CatArt1 3 and gGiacenzaSuperabile 0 the filter
                ' reads "CategoriaArticolo1 = 3 AND TotQtaIniziale > 0 ".
                If Me.pCatArt1 > 0 Then
                    Me.pFiltro = "CategoriaArticolo1 = " & Me.pCatArt1
                End If

                ' solo quelli caricati (gestione vendibilità)
                If (lSoloArticoliCaricati) Then

                    If gGiacenzaSuperabile > 0 Then

                        If Me.pFiltro <> "" Then Me.pFiltro &= " AND "

                        Me.pFiltro &= "(TotQtaIniziale > 0 OR TotCaricatoProgressivo > 0)"
                    Else
                        If Me.pFiltro <> "" Then Me.pFiltro &= " AND "
                        Me.pFiltro &= "TotQtaIniziale > 0 "
                    End If
                End If

                MyDv = New DataView(MyTable)
                ' Salva Filtro applicato perchè verra utilzzato nella ricerca
                MyDv.RowFilter = Me.pFiltro

                Me.pDv = MyDv


            ' ListinoCliente and PromoScontiCliente are only read from gDS here, so the table must
            ' already be loaded there; both add at most a positive-stock condition.
            Case "ListinoCliente"

                Me.Text = "Listino Cliente"

                Me.pFiltro = ""
                If (lSoloArticoliCaricati) Then

                    If gGiacenzaSuperabile > 0 Then

                        If Me.pFiltro <> "" Then Me.pFiltro &= " AND "

                        Me.pFiltro &= "(TotQtaIniziale > 0)"
                    Else
                        Me.pFiltro &= "TotQtaIniziale > 0 "
                    End If
                End If

                ' Crea dataview
                MyTable = gDS.Tables(Me.pTabella)
                MyDv = New DataView(MyTable)
                MyDv.RowFilter = Me.pFiltro

                Me.pDv = MyDv

            Case "PromoScontiCliente"

                Me.Text = "Campagne Sconti"

                Me.pFiltro = ""
                If (lSoloArticoliCaricati) Then

                    If gGiacenzaSuperabile > 0 Then

                        If Me.pFiltro <> "" Then Me.pFiltro &= " AND "

                        Me.pFiltro &= "(TotQtaIniziale > 0)"
                    Else
                        Me.pFiltro &= "TotQtaIniziale > 0 "
                    End If
                End If

                ' Crea dataview
                MyTable = gDS.Tables(Me.pTabella)
                MyDv = New DataView(MyTable)
                MyDv.RowFilter = Me.pFiltro

                Me.pDv = MyDv

            ' ARTICOLI is dropped and requeried on every call, so after the removal the IsNothing
            ' test always holds and the query always runs, picking up current stock.
            Case "ARTICOLI"

                Me.Text = "Articoli"
                If Not IsNothing(gDS.Tables(Me.pTabella)) Then
                    Me.dgArticoli.DataSource = Nothing
                    gDS.Tables.Remove(Me.pTabella)
                End If

                If IsNothing(gDS.Tables(Me.pTabella)) Then

                    Dim TipoQuery As String
                    ' With deferred reading the query keeps only rows with Articolo 0, giving the
                    ' table its columns; BindList then fetches matching articles from the database
                    ' on each search. The query is not grouped, so each Progressivi row, that is
                    ' each lot, is its own grid row.
                    If gLetturaArticoliRimandata = True Then
                        TipoQuery = "SELECT A.Articolo, A.Codice, A.Descrizione, P.Lotto, A.CategoriaArticolo1, A.CategoriaArticolo2, P.CaricatoProgressivo AS TotCaricatoProgressivo, P." & gNomeCampo_FiltroArtCaricati & " AS TotQtaIniziale FROM Articoli A INNER JOIN Progressivi P ON P.Articolo = A.Articolo WHERE A.Articolo = 0 ORDER BY A." & TipoRicerca
                    Else
                        TipoQuery = "SELECT A.Articolo, A.Codice, A.Descrizione, P.Lotto, A.CategoriaArticolo1, A.CategoriaArticolo2, P.CaricatoProgressivo AS TotCaricatoProgressivo, P." & gNomeCampo_FiltroArtCaricati & " AS TotQtaIniziale FROM Articoli A INNER JOIN Progressivi P ON P.Articolo = A.Articolo ORDER BY A." & TipoRicerca
                    End If

                    Call LoadDSTable(gDS, TipoQuery, Me.pTabella)
                End If

                ' Crea dataview
                MyTable = gDS.Tables(Me.pTabella)

                ' Suddivisione lista articoli per categoria
                Me.pFiltro = ""
                ' Both categories are ANDed: CatArt1 2 and CatArt2 5 give "CategoriaArticolo1 = 2
                ' AND CategoriaArticolo2 = 5".
                If Me.pCatArt1 > 0 Then
                    Me.pFiltro = "CategoriaArticolo1 = " & Me.pCatArt1
                End If

                If Me.pCatArt2 > 0 Then
                    If Me.pFiltro <> "" Then Me.pFiltro &= " AND "
                    Me.pFiltro &= "CategoriaArticolo2 = " & Me.pCatArt2
                End If


                ' gestione vendibilità
                If (lSoloArticoliCaricati And TuttiArticoli = False) Then

                    If gGiacenzaSuperabile > 0 Then

                        If Me.pFiltro <> "" Then Me.pFiltro &= " AND "

                        Me.pFiltro &= "(TotQtaIniziale > 0 OR TotCaricatoProgressivo > 0)"
                    Else

                        If Me.pFiltro <> "" Then Me.pFiltro &= " AND "
                        Me.pFiltro &= "TotQtaIniziale > 0 "
                    End If
                End If

                MyDv = New DataView(MyTable)
                ' Salva Filtro applicato perchè verra utilzzato nella ricerca
                MyDv.RowFilter = Me.pFiltro
                Me.pDv = MyDv
        End Select

        Me.inBind = True
        Me.dgArticoli.DataSource = Me.pDv
        Me.inBind = False


        ' A new binding may leave no current row, so the first one is made current and selected
        ' whenever the view has rows.
        If Me.pDv.Count > 0 Then
            Me.dgArticoli.CurrentRowIndex = 0
            Me.dgArticoli.Select(0)
        End If

    End Sub

    ''' <summary>
    ''' The Barcodes table is read from the database once and then reused from gDS; dvBarcodes is
    ''' disposed and recreated on each LoadMe so the old view is not left over.
    ''' </summary>
    Private Sub loadBARCODESTable()

        If gDS.Tables("Barcodes") Is Nothing Then
            Call LoadDSTable(gDS, "SELECT Articolo, Barcode FROM Barcodes", "Barcodes")
        End If

        Me.pBarcodesTable = False
        If Not gDS.Tables("Barcodes") Is Nothing Then

            Me.pBarcodesTable = (gDS.Tables("Barcodes").Rows.Count > 0)
        End If

        If Me.dvBarcodes IsNot Nothing Then
            Me.dvBarcodes.Dispose()
        End If

        Me.dvBarcodes = New DataView(gDS.Tables("Barcodes"))

    End Sub

    ''' <summary>
    ''' Releases the barcode view, detaches the form from msgWindow and hides the on-screen keyboard
    ''' before closing; Esc and the exit items all end here.
    ''' </summary>
    Private Sub CloseMe()

        If Me.dvBarcodes IsNot Nothing Then
            Me.dvBarcodes.Dispose()
        End If

        'Stoppa il Popup del 'Main'
        msgWindow.Sender = Nothing

        If Me.LantaviaTitolo1.TastieraAttiva Then
            Me.LantaviaTitolo1.AttivaTastiera()
        End If

        Me.Close()

    End Sub

    Private Sub cRicerca_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cRicerca.TextChanged

        ' In code search with a fixed code length the text is zero-padded on the left. With
        ' gCodArtLen 6, typing "12" becomes "000012"; the assignment raises TextChanged again, but
        ' the length now matches and nothing changes. A seventh character drops the first one, so
        ' "0000123" becomes "000123" and digits shift left as typed.
        If Me.pRicercaCodice Then
            If gCodArtLen > 0 Then
                ' Text made only of zeros at full length is wiped, and shorter all-zero text such
                ' as "00" is left unpadded, so an all-zero code is never searched.
                If Me.cRicerca.Text = "".PadLeft(gCodArtLen, "0"c) Then
                    Me.cRicerca.Text = ""
                End If

                If Me.cRicerca.TextLength > 0 Then

                    If Me.cRicerca.TextLength < gCodArtLen And Me.cRicerca.Text <> "".PadLeft(Me.cRicerca.TextLength, "0"c) Then
                        Me.cRicerca.Text = Me.cRicerca.Text.Trim.PadLeft(gCodArtLen, "0"c)
                    ElseIf Me.cRicerca.TextLength > gCodArtLen Then
                        Me.cRicerca.Text = Me.cRicerca.Text.Substring(1)
                    End If
                End If
            End If
        End If

        ' With progressive search each change refreshes the list at once, unless the text is being
        ' rewritten by code under pDisattivaRicerca.
        If gRicercaProgressiva Then
            If Not Me.pDisattivaRicerca Then
                Me.BindList(False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Refreshes pDv for the current search text. LetturaBarcode True means an exact code match and
    ''' lot narrowing; False means prefix or progressive matching. Articolo here is not an article
    ''' but the " AND pFiltro" suffix appended to in-memory conditions.
    ''' </summary>
    Private Sub BindList(ByVal LetturaBarcode As Boolean)
        Dim Articolo As String
        Dim Errore As Boolean
        Dim AggiuntaFiltro As String = ""

        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            Articolo = ""

            If Me.pFiltro <> "" Then
                Articolo = " AND " + Me.pFiltro
            End If

            ' A search is run when the text is not blank, or in deferred reading with description
            ' search, where an empty text still queries everything through LIKE '%'. Otherwise
            ' only the base filter is applied.
            If (gLetturaArticoliRimandata And Not Me.pRicercaCodice) Or Not Me.cRicerca.Text.Trim = "" Then

                'query non effettuata su dataview ma su db
                If gLetturaArticoliRimandata Then
                    If Not IsNothing(gDS.Tables(Me.pTabella)) Then
                        Me.dgArticoli.DataSource = Nothing
                        gDS.Tables.Remove(Me.pTabella)
                    End If

                    Dim strSql As String = "SELECT A.Articolo, A.Codice, A.Descrizione, P.Lotto, A.CategoriaArticolo1, A.CategoriaArticolo2, P.CaricatoProgressivo AS TotCaricatoProgressivo, P." & gNomeCampo_FiltroArtCaricati & " AS TotQtaIniziale FROM Articoli A INNER JOIN Progressivi P ON P.Articolo = A.Articolo "

                    If Me.pRicercaCodice Then
                        If Not LetturaBarcode Then
                            ' Code search uses a prefix LIKE, a scanned code an exact match;
                            ' single quotes are doubled so the text cannot close the SQL string.
                            strSql = strSql & "WHERE A.Codice LIKE '" & Me.cRicerca.Text.Trim.Replace("'", "''") & "%' "
                            strSql = strSql & "ORDER BY A.Codice"
                        Else
                            strSql = strSql & "WHERE A.Codice = '" & Me.cRicerca.Text.Trim.Replace("'", "''") & "' "
                            strSql = strSql & "ORDER BY A.Codice"
                        End If
                    Else
                        If Me.cRicerca.Text.Trim <> "" Then
                            strSql = strSql & "WHERE A.Descrizione LIKE '%" & Me.cRicerca.Text.Trim.Replace("'", "''") & "%' "
                        Else
                            strSql = strSql & "WHERE A.Descrizione LIKE '%' "
                        End If
                        strSql = strSql & "ORDER BY A.Descrizione"
                    End If

                    ' After a database reread the view is new, so only pFiltro is applied to it;
                    ' the search condition is already in the query.
                    Call LoadDSTable(gDS, strSql, Me.pTabella)

                    Me.pDv = New DataView(gDS.Tables(Me.pTabella))
                    AggiuntaFiltro = Me.pFiltro

                Else
                    If Me.pRicercaCodice Then
                        ' Progressive code search keeps every code from the typed one upwards,
                        ' sorted by Codice, so "0120" starts the list at the first code not below
                        ' it; a scan or normal search keeps only the exact code.
                        If gRicercaProgressiva And Not LetturaBarcode Then
                            'modificato in '>' per gestire il like
                            AggiuntaFiltro = "Codice >= '" & Me.cRicerca.Text.Trim & "'" & Articolo
                        Else
                            AggiuntaFiltro = "Codice = '" & Me.cRicerca.Text.Trim & "'" & Articolo
                        End If
                    Else
                        Errore = False
                        Try
                            ' The text is prepared by PreparaRICERCA and inserted through
                            ' String.Format into gRicercaDesART, so that setting must hold a {0}
                            ' placeholder. Any failure shows a message, empties the box and leaves
                            ' the filter empty.
                            Dim fstr As String = PreparaRICERCA(cRicerca.Text)
                            AggiuntaFiltro = String.Format("Descrizione " + gRicercaDesART, fstr) & Articolo
                        Catch ex As Exception
                            Errore = True
                            MessageBox.Show("Campo ricerca non valido", "Ricerca Articolo", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        Finally
                            If Errore Then
                                Me.cRicerca.Text = ""
                                AggiuntaFiltro = ""
                            End If
                        End Try
                    End If
                End If

            Else
                ' No search text: the view shows everything allowed by the base filter.
                AggiuntaFiltro = Me.pFiltro

            End If

            ' While a return causale is chosen the row filter of pDv is left as it already was.
            If Not (gCausaleScelta = eCausale.ResoVendibile) And Not (gCausaleScelta = eCausale.ResoNonVendibile) Then
                Me.pDv.RowFilter = AggiuntaFiltro
            End If

            ' Sort follows the search mode; EsisteArticolo and the exact-match check in
            ' VerificaSelezioneArticolo rely on it.
            If Me.pRicercaCodice = True Then
                Me.pDv.Sort = "Codice"
            Else
                Me.pDv.Sort = "Descrizione"
            End If

            Me.inBind = True
            Me.dgArticoli.DataSource = Me.pDv
            Me.inBind = False

            Me.dgArticoli.Refresh()

            ' An empty result drops the scanned barcode data so its lot or quantity cannot reach a
            ' later pick.
            If Me.pDv.Count = 0 Then
                Azzera_structureBC(pBC)
            End If

            If Me.pDv.Count <> 0 Then
                ' Seleziona il lotto corretto
                If LetturaBarcode AndAlso pBC.Lotto <> "" Then
                    If AggiuntaFiltro > "" Then
                        Me.pDv.RowFilter = AggiuntaFiltro & " AND Lotto = '" & pBC.Lotto.Replace("'", "''") & "'"
                    Else
                        Me.pDv.RowFilter = "Lotto = '" & pBC.Lotto.Replace("'", "''") & "'"
                    End If

                    If Me.pDv.Count = 0 Then
                        If Me.lDocMagazzino Then
                            If AggiuntaFiltro > "" Then
                                Me.pDv.RowFilter = AggiuntaFiltro & " AND Lotto = ''"
                            Else
                                Me.pDv.RowFilter = "Lotto = ''"
                            End If
                        Else
                            Me.pDv.RowFilter = AggiuntaFiltro
                        End If
                    End If

                    Me.inBind = True
                    Me.dgArticoli.DataSource = Me.pDv
                    Me.inBind = False

                    Me.dgArticoli.Refresh()
                End If

                ' Cell column 1 is made current, the second column of the active style.
                Me.dgArticoli.CurrentRowIndex = 0
                Me.dgArticoli.Select(0)
                Me.dgArticoli.CurrentCell = New DataGridCell(Me.dgArticoli.CurrentRowIndex, 1)
            End If
        Catch ex As Exception
            MessageBox.Show("BindList. Errore: " + ex.Message)
        Finally
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Rearranges causale menu items after a choice. An argument of 0 re-enables every item whose
    ''' button is enabled and resets to Vendita. Any other value is not read further: the item of
    ''' the causale in gCausaleScelta stays enabled and the others are disabled, provided that
    ''' causale's button is enabled; if not, it falls back to Vendita.
    ''' </summary>
    Private Sub DisabilitaAltreCausali(ByVal idxTBButton As Int32)
        ' Raised for the whole rearrangement; each exit path below clears it again.
        Me.StopProcess = True

        If idxTBButton = 0 Then
            Me.MI1.Enabled = True
            If Me.LantaviaPulsantiera1.btnCinque.Enabled Then Me.MI2.Enabled = True ' Omaggio
            If Me.LantaviaPulsantiera1.btnTre.Enabled Then Me.MI_SC.Enabled = True
            If Me.LantaviaPulsantiera1.btnSei.Enabled Then Me.MI_RV.Enabled = True
            ' The non-sellable return item comes back only under management type "T", matching
            ' LoadMe.
            If gTipoGestione = "T" Then
                If Me.LantaviaPulsantiera1.btnSette.Enabled Then Me.MI_RNV.Enabled = True
            End If

            If Me.LantaviaPulsantiera1.btnOtto.Enabled Then Me.MI3.Enabled = True
            Me.lbCausale.Text = "Vendita"
            gCausaleScelta = eCausale.Vendita
            Me.StopProcess = False
        Else

            ' Each branch requires both the chosen causale and its button to be enabled, so a
            ' causale whose button was never enabled for this document ends in the Vendita
            ' fallback below.
            If Me.LantaviaPulsantiera1.btnCinque.Enabled AndAlso gCausaleScelta = eCausale.Omaggio Then
                Me.MI2.Enabled = True
                Me.MI1.Enabled = False
                Me.MI_SC.Enabled = False
                Me.MI_RV.Enabled = False
                Me.MI_RNV.Enabled = False
                If Me.LantaviaPulsantiera1.btnOtto.Enabled Then Me.MI3.Enabled = False
                If Me.LantaviaPulsantiera1.btnTre.Enabled Then Me.MI_SC.Enabled = False
                If Me.LantaviaPulsantiera1.btnSei.Enabled Then Me.MI_RV.Enabled = False
                If Me.LantaviaPulsantiera1.btnSette.Enabled Then Me.MI_RNV.Enabled = False
                Me.lbCausale.Text = "Omaggio"
            ElseIf Me.LantaviaPulsantiera1.btnOtto.Enabled AndAlso gCausaleScelta = eCausale.ResoDiretto Then
                Me.MI3.Enabled = True
                Me.MI1.Enabled = False
                Me.MI_SC.Enabled = False
                Me.MI_RV.Enabled = False
                Me.MI_RNV.Enabled = False
                If Me.LantaviaPulsantiera1.btnCinque.Enabled Then Me.MI3.Enabled = False
                If Me.LantaviaPulsantiera1.btnTre.Enabled Then Me.MI_SC.Enabled = False
                If Me.LantaviaPulsantiera1.btnSei.Enabled Then Me.MI_RV.Enabled = False
                If Me.LantaviaPulsantiera1.btnSette.Enabled Then Me.MI_RNV.Enabled = False
                Me.lbCausale.Text = "Reso a magazzino"
            ElseIf Me.LantaviaPulsantiera1.btnTre.Enabled AndAlso gCausaleScelta = eCausale.SconotoMerce Then
                Me.MI2.Enabled = False
                Me.MI1.Enabled = False
                Me.MI_SC.Enabled = True
                Me.MI_RV.Enabled = False
                Me.MI_RNV.Enabled = False
                If Me.LantaviaPulsantiera1.btnCinque.Enabled Then Me.MI3.Enabled = False
                If Me.LantaviaPulsantiera1.btnSei.Enabled Then Me.MI_RV.Enabled = False
                If Me.LantaviaPulsantiera1.btnSette.Enabled Then Me.MI_RNV.Enabled = False
                If Me.LantaviaPulsantiera1.btnOtto.Enabled Then Me.MI_SC.Enabled = False
                Me.lbCausale.Text = "Sconto merce"
            ElseIf Me.LantaviaPulsantiera1.btnSei.Enabled AndAlso gCausaleScelta = eCausale.ResoVendibile Then
                Me.MI2.Enabled = False
                Me.MI1.Enabled = False
                Me.MI_SC.Enabled = False
                Me.MI_RV.Enabled = True
                Me.MI_RNV.Enabled = False
                If Me.LantaviaPulsantiera1.btnCinque.Enabled Then Me.MI3.Enabled = False
                If Me.LantaviaPulsantiera1.btnTre.Enabled Then Me.MI_SC.Enabled = False
                If Me.LantaviaPulsantiera1.btnSette.Enabled Then Me.MI_RNV.Enabled = False
                If Me.LantaviaPulsantiera1.btnOtto.Enabled Then Me.MI_SC.Enabled = False
                Me.lbCausale.Text = "Reso vendibile"
            ElseIf Me.LantaviaPulsantiera1.btnSette.Enabled AndAlso gCausaleScelta = eCausale.ResoNonVendibile Then
                Me.MI2.Enabled = False
                Me.MI1.Enabled = False
                Me.MI_SC.Enabled = False
                Me.MI_RV.Enabled = False
                Me.MI_RNV.Enabled = True
                If Me.LantaviaPulsantiera1.btnCinque.Enabled Then Me.MI3.Enabled = False
                If Me.LantaviaPulsantiera1.btnTre.Enabled Then Me.MI_RV.Enabled = False
                If Me.LantaviaPulsantiera1.btnSei.Enabled Then Me.MI_RV.Enabled = False
                If Me.LantaviaPulsantiera1.btnOtto.Enabled Then Me.MI_SC.Enabled = False
                Me.lbCausale.Text = "Reso non vendibile"
            ElseIf Me.LantaviaPulsantiera1.btnNove.Enabled AndAlso gCausaleScelta = eCausale.VenditaNeutra Then
                Me.MI2.Enabled = False
                Me.MI1.Enabled = False
                Me.MI_SC.Enabled = False
                Me.MI_RV.Enabled = False
                Me.MI_RNV.Enabled = False
                If Me.LantaviaPulsantiera1.btnCinque.Enabled Then Me.MI3.Enabled = False
                If Me.LantaviaPulsantiera1.btnTre.Enabled Then Me.MI_RV.Enabled = False
                If Me.LantaviaPulsantiera1.btnSei.Enabled Then Me.MI_RNV.Enabled = False
                If Me.LantaviaPulsantiera1.btnOtto.Enabled Then Me.MI_SC.Enabled = False
                Me.lbCausale.Text = "Vendita neutra"
            Else
                Me.MI1.Enabled = True
                If Me.LantaviaPulsantiera1.btnCinque.Enabled Then Me.MI2.Enabled = True ' Omaggio
                If Me.LantaviaPulsantiera1.btnTre.Enabled Then Me.MI_SC.Enabled = True
                If Me.LantaviaPulsantiera1.btnSei.Enabled Then Me.MI_RV.Enabled = True
                If gTipoGestione = "T" Then
                    If Me.LantaviaPulsantiera1.btnSette.Enabled = True Then Me.MI_RNV.Enabled = True
                End If
                If Me.LantaviaPulsantiera1.btnOtto.Enabled Then Me.MI3.Enabled = True
                Me.lbCausale.Text = "Vendita"
                gCausaleScelta = eCausale.Vendita
            End If
            Me.StopProcess = False
        End If

    End Sub

    ''' <summary>
    ''' A tap on the grid picks the current row; SelezioneArticolo clears the search box for this
    ''' sender.
    ''' </summary>
    Private Sub dgArticoli_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgArticoli.Click
        ' Questo controllo è legittimato dal fatto che, non appena il programma può determinare che esiste un solo
        ' elemento di scelta, lo proporrà automaticamente
        SelezioneArticolo(dgArticoli)

    End Sub

    ''' <summary>
    ''' Runs one article pick: blocks re-entry, saves and disables the causale items, the search box
    ''' and the grid while SceltaArticolo works, then restores them in Finally. The restore is
    ''' followed by DisabilitaAltreCausali, so gMantieniCausale decides whether the chosen causale
    ''' survives the pick or returns to Vendita.
    ''' </summary>
    Private Sub SelezioneArticolo(ByVal sender As Object)
        Dim MI1Enabled As Boolean
        Dim MI2Enabled As Boolean
        Dim MI3Enabled As Boolean
        Dim MIResVendEnabled As Boolean
        Dim MIResNonVendEnabled As Boolean
        Dim MI_SCEnabled As Boolean


        If Me.pSelArtInCorso Then Exit Sub

        Try

            Me.pSelArtInCorso = True
            'Disabilita voci di menù e pulsanti
            MI1Enabled = MI1.Enabled
            MI2Enabled = MI2.Enabled
            MI3Enabled = MI3.Enabled
            MI_SCEnabled = MI_SC.Enabled
            MIResVendEnabled = MI_RV.Enabled
            MIResNonVendEnabled = MI_RNV.Enabled

            MI1.Enabled = False
            MI2.Enabled = False
            MI3.Enabled = False
            MI_SC.Enabled = False
            MI_RV.Enabled = False
            MI_RNV.Enabled = False

            cRicerca.Enabled = False
            Me.dgArticoli.Enabled = False

            ' Nothing is picked while LoadMe runs, without a current row or on an empty view.
            If Not Me.pInLoad Then
                If Me.dgArticoli.CurrentRowIndex > -1 Then
                    If Me.pDv.Count > 0 Then
                        ' Only a pick from the grid clears the search text; picks from menu items
                        ' keep it so the same search stays on screen.
                        If sender.Equals(Me.dgArticoli) Then
                            Me.pDisattivaRicerca = True
                            Me.cRicerca.Text = ""
                            Me.pDisattivaRicerca = False
                        End If
                        SceltaArticolo()

                    End If
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Me.dgArticoli.Enabled = True
            Me.cRicerca.Enabled = True
            Me.MI1.Enabled = MI1Enabled
            Me.MI2.Enabled = MI2Enabled
            Me.MI3.Enabled = MI3Enabled
            Me.MI_SC.Enabled = MI_SCEnabled
            Me.MI_RV.Enabled = MIResVendEnabled
            Me.MI_RNV.Enabled = MIResNonVendEnabled

            If gMantieniCausale Then
                DisabilitaAltreCausali(gCausaleScelta)
            Else
                DisabilitaAltreCausali(eCausale.Vendita)
            End If

            Me.pSelArtInCorso = False

            Me.cRicerca.Focus()
        End Try

        Me.pOnRows = True
    End Sub

    ''' <summary>
    ''' Works out how the current article enters the document: its lot, whether the customer may buy
    ''' it, the line type, whether a matching line already exists and whether the causale is
    ''' allowed, then calls formQtaArticolo_ShowDialog. Errore is inverted: True means carry on and
    ''' False means stop without adding.
    ''' </summary>
    Private Sub SceltaArticolo()

        Dim CurRowIdx As Int32
        Dim aRiga As Int32
        Dim Articolo As Int32
        Dim omaggio As Boolean
        Dim resovendibile As Boolean
        Dim resonvendibile As Boolean
        Dim scontomerce As Boolean
        Dim ccNeutra As Boolean
        Dim giacenza As Boolean
        Dim TipoRiga As Char
        Dim Errore As Boolean
        Dim Lotto As String

        Dim CausaliPermesse As String

        CurRowIdx = Me.dgArticoli.CurrentRowIndex
        ' The article id comes from pDv at the grid's current row, so grid and view must not be
        ' out of step.
        Articolo = Convert.ToInt32(Me.pDv(CurRowIdx).Item("Articolo"))

        ' ATTENTO AI LOTTI sempre
        'La gestione dei lotti, va gestita utilizzando il nuovo metodo 'GestitoALotti'.
        'MODIFICATO IN DATA 14/02/2007, prima in base alla tipologia di documento.

        Lotto = ""
        ' Lot-managed articles take the lot from the grid row; any other article takes the lot
        ' stored for it in Progressivi, even without lot management. pBC.Lotto is overwritten only
        ' by a non-blank lot, so a lot from a scan is kept otherwise.
        If gGestioneLotti = 1 And Me.GestitoALotti(Articolo) = 1 Then
            Lotto = Convert.ToString(pDv.Item(CurRowIdx).Item("Lotto")).Trim
            If Lotto <> "" Then
                pBC.Lotto = Lotto.Trim
            End If
        Else 'prende il lotto sempre in base alla forzatura del progressivo se c'è, anche senza gestione lotti
            Dim strSql As String
            strSql = "Select lotto from progressivi where articolo=" & Articolo

            Lotto = ChkNull(EseguiSQL(strSql, True), "")
            Lotto = Lotto.Trim

            If Lotto <> "" Then
                pBC.Lotto = Lotto.Trim
            End If
        End If

        'Tipoarticolo:V, articolo vendibile,->Vendita,resoVendibile non viene  gestito il Resonon vendibile
        'Tipoarticolo:O, articolo  NON vendibile->ResoNonvendibile, non viene visualizzata la vendita, ne  reso

        Dim TipoArticolo As String = ChkNull(EseguiSQL("SELECT TipoArticolo FROM Articoli WHERE Articolo = " & Articolo, True), "V")
        ' controlle iniziali sulle causali permesse per l'articolo
        CausaliPermesse = ChkNull(EseguiSQL("SELECT CausaliPermesse FROM Articoli WHERE Articolo =" & Articolo, True), "")

        aRiga = CurRowIdx
        Me.dgArticoli.Select(aRiga)
        ' Starts as "carry on"; the checks below set False to abandon the pick.
        Errore = True

        'gestione vendibilità
        If Me.pCliente > 0 Then
            If Convert.ToInt32(ChkNull(EseguiSQL("SELECT COUNT(*) AS Num FROM Vendibilita WHERE Cliente = " & Me.pCliente, True), 0D)) > 0 Then
                If ChkNull(EseguiSQL("SELECT COUNT(*) AS Num FROM Vendibilita WHERE Cliente = " & Me.pCliente & " AND Articolo = " & Articolo, True), CShort(0)) = 0 Then
                    If MessageBox.Show("Il cliente non può acquistare questo prodotto." & ControlChars.CrLf & "Aggiungerlo lo stesso?", "ATTENZIONE", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.No Then
                        Errore = False
                    End If
                End If
            End If
        End If

        If Errore = False Then Exit Sub

        omaggio = False
        ' One flag per causale taken from gCausaleScelta; at most one of these can be True at a
        ' time.
        ccNeutra = (gCausaleScelta = eCausale.VenditaNeutra)
        scontomerce = False
        resovendibile = False
        resonvendibile = False

        'aggiunta reso a magazzino.
        omaggio = (gCausaleScelta = eCausale.Omaggio)
        scontomerce = (gCausaleScelta = eCausale.SconotoMerce)
        resovendibile = (gCausaleScelta = eCausale.ResoVendibile)
        resonvendibile = (gCausaleScelta = eCausale.ResoNonVendibile)

        ' Any CaricoMerce document uses the Giacenza line type unless a gift is chosen.
        giacenza = (pTipoDocumento = gTipoDocumento(eTipoDocumento.CaricoMerce).Sigla)

        Dim TipoCricerca1 As Boolean
        Dim TipoOrdineCli As Boolean  'Aggiunta di una variabile per gestire ordini di vendita.
        Dim TipoResoMagazzino As Boolean

        Dim DsDocRig As DataView

        ' And binds tighter than Or here, so this reads: supplier order, or customer order with
        ' sign '+', or Riordino without ResoDiretto. The next expression likewise reads: customer
        ' order with sign '-', or Riordino with ResoDiretto.
        TipoCricerca1 = pTipoDocumento = gTipoDocumento(eTipoDocumento.OrdineAlFornitore).Sigla _
                                Or pTipoDocumento = gTipoDocumento(eTipoDocumento.OrdineAlCliente).Sigla _
                                And pSegno = "+" _
                                Or pTipoDocumento = gTipoDocumento(eTipoDocumento.Riordino).Sigla _
                                And gCausaleScelta <> eCausale.ResoDiretto

        TipoOrdineCli = pTipoDocumento = gTipoDocumento(eTipoDocumento.OrdineAlCliente).Sigla _
                                And pSegno = "-" _
                                Or pTipoDocumento = gTipoDocumento(eTipoDocumento.Riordino).Sigla _
                                And gCausaleScelta = eCausale.ResoDiretto

        TipoResoMagazzino = pTipoDocumento = gTipoDocumento(eTipoDocumento.ResoMagazzino).Sigla

        ' Looks in the document lines already held in gDS for a line of this document, article and
        ' lot, so the dialog can edit it instead of adding a new one.
        DsDocRig = New DataView(gDS.Tables("DocumentiRighe"))

        Dim StrCerca As String
        ' Example: document 15, article 230, empty lot gives "DocumentoTesta = 15 AND Articolo =
        ' 230 AND Lotto = ''".
        StrCerca = "DocumentoTesta = " & pNumDoc & " AND Articolo = " & Articolo & " AND Lotto = '" + Lotto + "'"
        ' The line type is added only outside campaigns; with a campaign code or type every line
        ' of the article and lot is a candidate and the loop below tells them apart.
        If (pCodCampagnaOmaggio = "" And pTipoCampagna = "") Then

            ' An article of type "O" is always searched as a gift line with TipoOmaggio '2', a
            ' free gift with TipoOmaggio '1'. The order of the ElseIf tests matches the line type
            ' chosen later, so the search and the new line agree.
            If TipoArticolo = "O" Then
                StrCerca &= " AND TipoRiga = '" & gCausaleRiga(eCausaleRiga.Omaggio).TipoRiga & "' AND TipoOmaggio = '2'"
            Else

                If gOmaggioLibero And omaggio Then

                    StrCerca &= " AND TipoRiga = '" & gCausaleRiga(eCausaleRiga.Omaggio).TipoRiga & "' AND TipoOmaggio = '1'"
                ElseIf pTipoDocumento = gTipoDocumento(eTipoDocumento.CaricoMerce).Sigla Then
                    StrCerca &= " AND TipoRiga = '" & gCausaleRiga(eCausaleRiga.Giacenza).TipoRiga & "'"
                ElseIf scontomerce Then
                    StrCerca &= " AND TipoRiga = '" & gCausaleRiga(eCausaleRiga.ScontoMerce).TipoRiga & "'"
                ElseIf resovendibile Then
                    StrCerca &= " AND TipoRiga = '" & gCausaleRiga(eCausaleRiga.ResoVendibile).TipoRiga & "'"
                ElseIf resonvendibile Then
                    StrCerca &= " AND TipoRiga = '" & gCausaleRiga(eCausaleRiga.ResoNonVendibile).TipoRiga & "'"
                ElseIf ccNeutra Then
                    StrCerca &= " AND TipoRiga = '" & gCausaleRiga(eCausaleRiga.VenditaNeutra).TipoRiga & "'"
                ElseIf TipoCricerca1 Then
                    StrCerca &= " AND TipoRiga = '" & gCausaleRiga(eCausaleRiga.CaricoMerce).TipoRiga & "'"
                ElseIf TipoOrdineCli Then
                    StrCerca &= " AND TipoRiga = '" & gCausaleRiga(eCausaleRiga.OrdineClienteResoF).TipoRiga & "'"
                ElseIf TipoResoMagazzino Then
                    StrCerca &= " AND TipoRiga = '" & gCausaleRiga(eCausaleRiga.ResoMagazzino).TipoRiga & "'"
                Else
                    StrCerca &= " AND TipoRiga = '" & gCausaleRiga(eCausaleRiga.Vendita).TipoRiga & "'"
                End If
            End If
        End If
        DsDocRig.RowFilter = StrCerca

        ' A single gift line marked PrendiXperY is not reused; the search switches to the Vendita
        ' line of the same article and lot instead.
        If DsDocRig.Count = 1 AndAlso ChkNull(DsDocRig(0)("PrendiXperY"), False) And omaggio Then
            StrCerca = "DocumentoTesta = " & pNumDoc & " AND Articolo = " & Articolo & " AND Lotto = '" + Lotto + "'" & " AND TipoRiga = '" & gCausaleRiga(eCausaleRiga.Vendita).TipoRiga & "'"
            DsDocRig.RowFilter = StrCerca
        End If

        Errore = True

        Dim RigaRicercata As Int32 = -1
        Dim RigaVendita As Int32 = -1
        Dim RigaOmaggio As Int32 = -1

        ' Without a campaign code the first line with a blank CampagnaOmaggio, or with a campaign
        ' but no TipoOmaggio, is taken. With a campaign code each line is classed as gift (same
        ' campaign and a TipoOmaggio) or sale, and the last one of each kind wins.
        If DsDocRig.Count > 0 Then
            For idx As Int32 = 0 To DsDocRig.Count - 1


                If pCodCampagnaOmaggio.Trim() = "" Then
                    'andamento 'standard' (senza campagne omaggio)

                    'modificato il controllo piu' esplicito sul tipo di campo 'CampagnaOmaggio'
                    If Trim(Convert.ToString(DsDocRig.Item(idx)("CampagnaOmaggio"))) = "" Or (Convert.ToString(DsDocRig.Item(idx)("CampagnaOmaggio")) <> "" And Convert.ToString(DsDocRig.Item(idx)("TipoOmaggio")) = "") Then
                        RigaRicercata = Convert.ToInt32(DsDocRig.Item(idx)("DocumentoRiga"))
                        Exit For
                    End If

                Else

                    If Convert.ToString(DsDocRig.Item(idx)("CampagnaOmaggio")) = pCodCampagnaOmaggio And Convert.ToString(DsDocRig.Item(idx)("TipoOmaggio")) <> "" Then
                        RigaOmaggio = Convert.ToInt32(DsDocRig.Item(idx)("DocumentoRiga"))
                    Else
                        RigaVendita = Convert.ToInt32(DsDocRig.Item(idx)("DocumentoRiga"))

                    End If

                End If


            Next

            ' Campaign outcome: sale and gift lines both present, edit the sale line as a sale;
            ' only a sale line, add a new line and offer to make it a gift; no sale line, add a
            ' new line and, if a gift line exists while gift is chosen, offer to make it a sale.
            ' Answering No abandons the pick; a DocumentoRiga of 0 or below counts as absent.
            If pCodCampagnaOmaggio.Trim <> "" Then
                'Verifico se esiste una riga Vendita e una Omaggio con la stessa campagna 
                'in tal caso imposto come riga da modificare quella vendita se i riguardano
                'la stessa campagna
                If RigaVendita > 0 Then
                    If RigaOmaggio > 0 Then
                        RigaRicercata = RigaVendita
                        omaggio = False
                    Else
                        RigaRicercata = -1

                        'chiede conferma se considerarlo come omaggio
                        If Not omaggio Then
                            If MessageBox.Show("Riga VENDITA già presente!" & ControlChars.CrLf & "Aggiungere articolo come OMAGGIO?", "Articoli CAMPAGNA OMAGGI", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                                omaggio = True
                            Else
                                Errore = False
                            End If

                        End If
                    End If
                Else
                    RigaRicercata = -1

                    'Verifico se esiste una riga Omaggio e una Vendita con la stessa campagna
                    'in tal caso imposto come riga quella Omaggio se i riguardano
                    'la stessa campagna
                    If RigaOmaggio > 0 Then
                        If omaggio Then
                            'chiede conferma se considerarlo come vendita
                            If MessageBox.Show("Riga OMAGGIO già presente!" & ControlChars.CrLf & "Aggiungere articolo come VENDITA?", "Articoli CAMPAGNA OMAGGI", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                                omaggio = False
                            Else
                                Errore = False
                            End If
                        End If
                    End If

                End If
            End If

        Else
            'non trovata nessuna riga con le caratteristiche 
            RigaRicercata = -1
        End If

        DsDocRig.Dispose()

        ' The Else only restates True; from here on Errore again means carry on.
        If Errore = False Then
            Exit Sub
        Else
            Errore = True
        End If
        ' Outside campaigns, a new gift line when free gifts are off is offered as a sale instead;
        ' No abandons the pick.
        If pCodCampagnaOmaggio = "" And pTipoCampagna = "" And RigaRicercata = -1 And Not gOmaggioLibero And omaggio Then
            ' chiedo se omaggio non gestibile 
            If MessageBox.Show("OMAGGIO non gestibile liberamente!" & ControlChars.CrLf & "Aggiungere articolo come VENDITA?", "OMAGGIO Articoli", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                omaggio = False
            Else
                Errore = False
            End If
        End If

        ' The line type follows the first true condition in this order: gift, stock load, goods
        ' discount, sellable return, non-sellable return, neutral sale, TipoCricerca1,
        ' TipoOrdineCli, warehouse return, then sale. Example: Riordino with ResoDiretto matches
        ' only TipoOrdineCli, giving OrdineClienteResoF.
        If Errore = False Then Exit Sub

        ' gestione campi
        If omaggio Then
            TipoRiga = gCausaleRiga(eCausaleRiga.Omaggio).TipoRiga
        ElseIf giacenza Then
            TipoRiga = gCausaleRiga(eCausaleRiga.Giacenza).TipoRiga
        ElseIf scontomerce Then
            TipoRiga = gCausaleRiga(eCausaleRiga.ScontoMerce).TipoRiga
        ElseIf resovendibile Then 'gestione reso vendibile
            TipoRiga = gCausaleRiga(eCausaleRiga.ResoVendibile).TipoRiga
        ElseIf resonvendibile Then
            TipoRiga = gCausaleRiga(eCausaleRiga.ResoNonVendibile).TipoRiga
        ElseIf ccNeutra Then
            TipoRiga = gCausaleRiga(eCausaleRiga.VenditaNeutra).TipoRiga
        ElseIf TipoCricerca1 Then
            TipoRiga = gCausaleRiga(eCausaleRiga.CaricoMerce).TipoRiga
        ElseIf TipoOrdineCli Then
            TipoRiga = gCausaleRiga(eCausaleRiga.OrdineClienteResoF).TipoRiga
        ElseIf TipoResoMagazzino Then
            TipoRiga = gCausaleRiga(eCausaleRiga.ResoMagazzino).TipoRiga
        Else
            TipoRiga = gCausaleRiga(eCausaleRiga.Vendita).TipoRiga
        End If

        'Gestione delle causali abilitate per l'articolo

        If gGestioneCausaliArticolo Then
            ' Allowed causali per article, checked only with gGestioneCausaliArticolo: blank
            ' allows sale only, "S" adds goods discount, "O" gift, "N" non-sellable return, "ON"
            ' gift and non-sellable return, "SN" goods discount and non-sellable return. Any other
            ' code restricts nothing, and sellable return is never checked. Example: "S" with a
            ' gift shows the message and stops.
            Select Case CausaliPermesse.Trim
                Case ""
                    If scontomerce Or omaggio Or resonvendibile Then
                        Errore = False
                        MsgBox("Solo vendita", MsgBoxStyle.Exclamation, "Controllo causali")
                    End If
                Case "S"
                    If omaggio Or resonvendibile Then
                        Errore = False
                        MsgBox("Solo vendita o sconto merce", MsgBoxStyle.Exclamation, "Controllo causali")
                    End If
                Case "O"
                    If scontomerce Or resonvendibile Then
                        Errore = False
                        MsgBox("Solo vendita o omaggio", MsgBoxStyle.Exclamation, "Controllo causali")
                    End If
                Case "N"
                    If scontomerce Or omaggio Then
                        Errore = False
                        MsgBox("Solo vendita o reso non vendibile", MsgBoxStyle.Exclamation, "Controllo causali")
                    End If
                Case "ON"
                    If scontomerce Then
                        Errore = False
                        MsgBox("Solo vendita, omaggio, reso non vendibile", MsgBoxStyle.Exclamation, "Controllo causali")
                    End If
                Case "SN"
                    If omaggio Then
                        Errore = False
                        MsgBox("Solo vendita, Sconto merce, reso non vendibile", MsgBoxStyle.Exclamation, "Controllo causali")
                    End If
            End Select

            If Errore = False Then Exit Sub
        End If


        ' The dialog is opened only when formQtaArticolo does not exist or reports it is not
        ' already called. RigaRicercata -1 asks for a new line; the quantity is the scanned weight
        ' in pBC.Quantita converted by strToDouble, and code and description are read from the
        ' same pDv row as the article.
        If formQtaArticolo Is Nothing OrElse Not formQtaArticolo.FormCalled Then
            formQtaArticolo_ShowDialog(CStr(pTipoDocumento), pNumDoc, pCliente, RigaRicercata, TipoRiga, Articolo, _
                    CStr(pDv.Item(aRiga).Item("Codice")), _
                    CStr(pDv.Item(aRiga).Item("Descrizione")), _
                    pBC.Lotto, strToDouble(pBC.Quantita), False, pCodCampagnaOmaggio)
        End If

        ' Scan data is used for one pick only and then cleared.
        Azzera_structureBC(pBC)

        If gGestioneLotti = 1 Then
            formQtaArticolo.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Barcode read: switches to code search without rebinding, turns the barcode into an article
    ''' code, stores code, lot (only with lot management), weight as quantity and expiry in pBC,
    ''' then runs an exact search. One row is picked at once; several rows with lot management send
    ''' focus to the lot box for a lot scan. Typed input just empties pBC.
    ''' </summary>
    Private Sub cRicerca_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cRicerca.Validating

        If Me.cRicerca.BarcodeLetto Then
            If Not Me.pRicercaCodice Then
                Me.AttivaDisattivaCodice(False)
            End If

            Me.pDisattivaRicerca = True
            ' The translated code replaces the scanned text under pDisattivaRicerca so TextChanged
            ' does not rebind before pBC is filled; an unknown barcode leaves the box empty and
            ' nothing is picked.
            Me.cRicerca.Text = Me.RicercaArticoloBarcode(Me.cRicerca.Codice)
            Me.pDisattivaRicerca = False

            pBC.Codice = Me.cRicerca.Text
            pBC.Lotto = ""
            If gGestioneLotti = 1 Then
                pBC.Lotto = Me.cRicerca.Lotto
            End If

            pBC.Quantita = Me.cRicerca.Peso.ToString
            pBC.DataScadenza = Me.cRicerca.DataScadenza
            pBC.SSCC = ""

            Me.BindList(True)
            If Me.cRicerca.Text > "" Then
                If Me.pDv.Count = 1 Then
                    Me.SelezioneArticolo(Me.dgArticoli)
                ElseIf Me.pDv.Count > 1 Then
                    ' Selezione Automatica per Lotto
                    If gGestioneLotti = 1 Then Me.cRicercaLotto.Focus()
                End If
            End If
        Else
            pBC.Codice = ""
            pBC.Lotto = ""
            pBC.Quantita = ""
            pBC.DataScadenza = ""
            pBC.SSCC = ""
        End If

    End Sub

    ''' <summary>
    ''' Finds the article code for a barcode. If the lookup succeeds but finds nothing, it retries
    ''' without the last character, so "12345678" is retried as "1234567". Barcodes of one character
    ''' or less, a failed first query and any error all give an empty result.
    ''' </summary>
    Private Function RicercaArticoloBarcode(ByVal Barcode As String) As String
        Dim Articolo As String

        Articolo = ""

        Try

            If Barcode.Length > 1 Then
                Dim Query As String

                Query = "SELECT A.codice FROM barcodes B INNER JOIN articoli A ON A.Articolo = B.Articolo WHERE B.barcode = '" & Barcode.Replace("'", "''") & "'"
                If cApp.EseguiScalar(gConn, Query, Articolo) Then

                    If Articolo = "" Then
                        Query = "SELECT A.codice FROM barcodes B INNER JOIN articoli A ON A.Articolo = B.Articolo WHERE B.barcode = '" & Barcode.Substring(0, Barcode.Length - 1).Replace("'", "''") & "'"
                        If Not cApp.EseguiScalar(gConn, Query, Articolo) Then
                            Articolo = ""
                        End If
                    End If

                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message, , "Errore decodifica barcode")
        End Try

        Return Articolo

    End Function

    ''' <summary>
    ''' In code search without a physical keyboard the on-screen keyboard is opened. With the
    ''' numeric pad option the pad is bound to cRicerca for whole numbers up to ten digits and
    ''' placed in the bottom-right corner, sized 150 by 180 times cApp(Me), so 300 by 360 with a
    ''' factor of 2.
    ''' </summary>
    Private Sub cRicerca_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cRicerca.GotFocus

        If Not gTastiera And Me.pRicercaCodice Then
            If Not Me.LantaviaTitolo1.TastieraAttiva Then
                Me.LantaviaTitolo1.AttivaTastiera()
            End If
        End If

        If gTastierinoNumerico = 1 And Me.pRicercaCodice Then

            Me.LantaviaTastierino1.CasellaTesto = cRicerca
            Me.LantaviaTastierino1.NumInteri = 10
            Me.LantaviaTastierino1.NumDecimali = 0

            Me.LantaviaTastierino1.Width = 150 * cApp(Me)
            Me.LantaviaTastierino1.Height = 180 * cApp(Me)
            Me.LantaviaTastierino1.Left = Me.ClientSize.Width - (150 * cApp(Me))
            Me.LantaviaTastierino1.Top = Me.ClientSize.Height - (180 * cApp(Me))
            Me.LantaviaTastierino1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right

            Me.LantaviaTastierino1.Visible = True
            Me.LantaviaTastierino1.BringToFront()
        End If

        Me.cRicerca.Tag = "AAAAAA"

    End Sub

    Private Sub cRicerca_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cRicerca.LostFocus

        ' Leaving the search box hides the on-screen keyboard when no physical keyboard is in use.
        If Not gTastiera Then
            If Me.LantaviaTitolo1.TastieraAttiva Then
                Me.LantaviaTitolo1.AttivaTastiera()
            End If
        End If

    End Sub

    Private Sub cRicerca_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cRicerca.KeyUp

    End Sub

    ''' <summary>
    ''' Shared key handler for the grid and the search box. Esc (27) closes the form from either.
    ''' Enter (13) in the search box runs the search and the single-match check, unless the box is
    ''' empty, in which case focus just stays there; while the keyboard picture is visible Enter
    ''' toggles the keyboard instead.
    ''' </summary>
    Private Sub TastoPremuto(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dgArticoli.KeyPress, cRicerca.KeyPress

        ' Keys are ignored while the form is not visible.
        If Me.Visible = False Then Exit Sub

        If Me.cRicerca.Focused Then
            If Asc(e.KeyChar) = 27 Then
                e.Handled = True
                CloseMe()
            ElseIf Asc(e.KeyChar) = 13 Then
                If Not Me.LantaviaTitolo1.pbTastiera.Visible Then
                    e.Handled = True

                    If Me.cRicerca.Text.Trim = "" Then
                        Me.cRicerca.Focus()
                        Exit Sub
                    End If

                    ' The search is skipped while code is rewriting the text under
                    ' pDisattivaRicerca.
                    If Not Me.pDisattivaRicerca Then

                        Me.pRicerca = Me.cRicerca.Text.Trim

                        ' NB: Per il momento non è gestita la ricerca progressiva INCREMENTALE

                        Me.BindList(False)

                        Me.VerificaSelezioneArticolo()

                        Application.DoEvents()

                    End If
                Else
                    e.Handled = True
                    Me.LantaviaTitolo1.AttivaTastiera()

                    Exit Sub
                End If
            End If

        Else

            If Asc(e.KeyChar) = 27 Then
                e.Handled = True
                CloseMe()
            ElseIf Asc(e.KeyChar) = 13 Then
                ' Enter while the grid has focus never starts a search; with the keyboard picture
                ' visible it only hides an active keyboard.
                If Not Me.LantaviaTitolo1.pbTastiera.Visible Then
                    e.Handled = True
                    Dim NewPunto As New Point
                    NewPunto.X = 0
                    NewPunto.Y = 0
                    Me.CM.Show(Me.cRicerca, NewPunto)

                Else
                    e.Handled = True
                    If Me.LantaviaTitolo1.TastieraAttiva Then
                        Me.LantaviaTitolo1.AttivaTastiera()
                    End If

                    Exit Sub
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each causale item sets gCausaleScelta, rearranges the items, lets the screen repaint with
    ''' DoEvents, then picks the current row. The item is passed as sender, so the search text is
    ''' kept.
    ''' </summary>
    Private Sub MI1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI1.Click
        gCausaleScelta = eCausale.Vendita
        Me.DisabilitaAltreCausali(gCausaleScelta)
        Application.DoEvents()
        Me.SelezioneArticolo(MI1)
    End Sub

    Private Sub MI2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI2.Click
        gCausaleScelta = eCausale.Omaggio
        Me.DisabilitaAltreCausali(eCausale.Omaggio)
        Application.DoEvents()
        Me.SelezioneArticolo(MI2)
    End Sub

    Private Sub MI3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI3.Click
        gCausaleScelta = eCausale.ResoDiretto
        Me.DisabilitaAltreCausali(gCausaleScelta)
        Application.DoEvents()

        SelezioneArticolo(MI3)
    End Sub

    Private Sub MI_SC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI_SC.Click
        gCausaleScelta = eCausale.SconotoMerce

        Me.DisabilitaAltreCausali(gCausaleScelta)
        Application.DoEvents()
        SelezioneArticolo(Me.MI_SC)
    End Sub

    Private Sub MI_RV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI_RV.Click
        gCausaleScelta = eCausale.ResoVendibile

        Me.DisabilitaAltreCausali(gCausaleScelta)
        Application.DoEvents()

        SelezioneArticolo(MI_RV)
    End Sub

    Private Sub MI_RNV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI_RNV.Click
        gCausaleScelta = eCausale.ResoNonVendibile

        Me.DisabilitaAltreCausali(gCausaleScelta)
        Application.DoEvents()
        SelezioneArticolo(MI_RNV)
    End Sub

    ''' <summary>
    ''' Toggles code and description search and rebinds the grid.
    ''' </summary>
    Private Sub MI4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI4.Click
        Me.AttivaDisattivaCodice()
    End Sub

    ''' <summary>
    ''' Reloads the table with TuttiArticoli True, so in ARTICOLI the stock condition is dropped.
    ''' </summary>
    Private Sub MI5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI5.Click

        Me.loadDGTable(True, True)

    End Sub

    Private Sub MI6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI6.Click
        Me.Esci()
    End Sub

    ''' <summary>
    ''' With progressive search the button only opens the keyboard and focuses the box, since typing
    ''' already searches. Otherwise it runs the same search as Enter, under the same condition
    ''' BindList uses for querying.
    ''' </summary>
    Private Sub btnCerca_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCerca.Click
        ' Comportamento in base alla propietà globale della ricerca progressiva
        If gRicercaProgressiva Then
            If Not Me.LantaviaTitolo1.TastieraAttiva Then
                Me.LantaviaTitolo1.AttivaTastiera()
            End If
            Me.cRicerca.Focus()
        Else
            If Not Me.pDisattivaRicerca Then
                If (gLetturaArticoliRimandata And Not Me.pRicercaCodice) Or Not Me.cRicerca.Text.Trim = "" Then
                    Me.pRicerca = Me.cRicerca.Text.Trim
                    ' NB: Per il momento non è gestita la ricerca progressiva INCREMENTALE
                    Me.BindList(False)
                    Me.VerificaSelezioneArticolo()

                    Application.DoEvents()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Picks automatically when the result is unambiguous: exactly one row, or in progressive
    ''' search a first row whose Codice equals the typed text, which the Codice &gt;= filter sorted
    ''' by Codice puts first. Otherwise, and whenever the box is empty, focus moves to the grid for
    ''' a manual choice.
    ''' </summary>
    Private Sub VerificaSelezioneArticolo()

        ' Se c'è un solo elemento il programma lo propone automaticamente senza ulteriori esborsi in termini di touch screen
        ' in tal caso si seleziona questo sistematicamente (per codice)

        If Me.cRicerca.Text > "" Then

            If Me.pDv.Count = 1 Then

                Me.SelezioneArticolo(Me.dgArticoli)

            ElseIf Me.pDv.Count > 1 AndAlso gRicercaProgressiva AndAlso Me.pDv(0).Item("Codice") = Me.cRicerca.Text Then

                Me.SelezioneArticolo(Me.dgArticoli)

            Else

                Me.dgArticoli.Focus()

            End If

        Else
            Me.dgArticoli.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Returns GestioneLotto of the article; SceltaArticolo treats 1 as lot-managed. A missing
    ''' article or a failed query returns 0, the default of Risultato.
    ''' </summary>
    Private Function GestitoALotti(ByVal particolo As Int32) As Int16
        Dim SqlCmd As SqlCeCommand
        Dim RsCmd As SqlCeDataReader
        Dim strSql As String
        Dim Risultato As Int16

        Try

            strSql = "SELECT GestioneLotto FROM Articoli WHERE Articolo = " & particolo

            SqlCmd = New SqlCeCommand(strSql, gConn)
            SqlCmd.CommandType = CommandType.Text
            RsCmd = SqlCmd.ExecuteReader

            If RsCmd.Read Then
                Risultato = Convert.ToInt16(RsCmd("GestioneLotto"))
            End If

        Catch ex As Exception
            MessageBox.Show("GetDatiArticoli. Errore: " + ex.Message)
        Finally
            If Not RsCmd Is Nothing Then RsCmd.Close()
            SqlCmd.Dispose()
        End Try

        Return Risultato

    End Function

    ''' <summary>
    ''' DataView.Find searches the column named in pDv.Sort, so a code is found only while BindList
    ''' has the view sorted by Codice.
    ''' </summary>
    Private Function EsisteArticolo(ByVal pCodice As String) As Boolean
        EsisteArticolo = False

        If Me.pDv.Find(pCodice) > -1 Then
            EsisteArticolo = True
        End If

    End Function

#End Region

#Region "Pulsantiera"

    ''' <summary>
    ''' Each handler from button one to nine returns at once while StopProcess is raised, so a tap
    ''' during a causale change is dropped.
    ''' </summary>
    Private Sub LantaviaPulsantiera1_EseguiPulsante01(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante01
        If Me.StopProcess Then Exit Sub
        Me.Esci()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante02(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante02
        If Me.StopProcess Then Exit Sub
        Me.AttivaDisattivaCodice()
        Me.UpdateContextMenu()
    End Sub

    ''' <summary>
    ''' Causale buttons three to nine only set gCausaleScelta and rearrange the menu items; the
    ''' article is picked afterwards by tapping the grid or by a menu item.
    ''' </summary>
    Private Sub LantaviaPulsantiera1_EseguiPulsante03(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante03
        'Sc merce
        If Me.StopProcess Then Exit Sub
        gCausaleScelta = eCausale.SconotoMerce
        Me.DisabilitaAltreCausali(gCausaleScelta)
        Me.UpdateContextMenu()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante04(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante04
        'Vend
        If Me.StopProcess Then Exit Sub
        gCausaleScelta = eCausale.Vendita
        Me.DisabilitaAltreCausali(gCausaleScelta)
        Me.UpdateContextMenu()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante05(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante05
        'Omaggio
        If Me.StopProcess Then Exit Sub
        gCausaleScelta = eCausale.Omaggio

        Me.DisabilitaAltreCausali(gCausaleScelta)
        Me.UpdateContextMenu()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante06(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante06
        'R.Vend.
        If Me.StopProcess Then Exit Sub
        gCausaleScelta = eCausale.ResoVendibile
        Me.DisabilitaAltreCausali(gCausaleScelta)
        Me.UpdateContextMenu()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante07(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante07
        'R.Non.V
        If Me.StopProcess Then Exit Sub
        gCausaleScelta = eCausale.ResoNonVendibile

        Me.DisabilitaAltreCausali(gCausaleScelta)
        Me.UpdateContextMenu()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante08(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante08
        'Reso
        If Me.StopProcess Then Exit Sub
        gCausaleScelta = eCausale.ResoDiretto
        Me.DisabilitaAltreCausali(gCausaleScelta)
        Me.UpdateContextMenu()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante09(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante09
        'Neutra
        If Me.StopProcess Then Exit Sub
        gCausaleScelta = eCausale.VenditaNeutra
        Me.DisabilitaAltreCausali(gCausaleScelta)
        Me.UpdateContextMenu()
    End Sub

    ''' <summary>
    ''' Button ten reloads with TuttiArticoli True and, unlike the others, does not check
    ''' StopProcess.
    ''' </summary>
    Private Sub LantaviaPulsantiera1_EseguiPulsante10(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante10
        Me.loadDGTable(False, True)
    End Sub

#End Region

    Private Sub Esci()

        CloseMe()

    End Sub

    ''' <summary>
    ''' A lot scan narrows the search already in cRicerca to that lot through an exact-code
    ''' BindList, and picks the article when exactly one row is left. Typed input clears the stored
    ''' lot.
    ''' </summary>
    Private Sub cRicercaLotto_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cRicercaLotto.Validating

        If Me.cRicercaLotto.BarcodeLetto Then

            pBC.Lotto = Me.cRicercaLotto.Lotto
            Me.BindList(True)
            If Me.cRicerca.Text > "" Then
                If Me.pDv.Count = 1 Then
                    Me.SelezioneArticolo(Me.dgArticoli)
                End If
            End If

        Else
            pBC.Lotto = ""
        End If


    End Sub

End Class
