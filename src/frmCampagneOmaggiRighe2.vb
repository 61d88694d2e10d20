' Shows and edits the document rows that belong to one gift campaign on one document. It works on
' the shared in-memory table gDS "DocumentiRighe" through a DataView filtered by document number
' and campaign code. On load it can generate the campaign's gift rows from the campaign definition
' when the campaign type is "3". It opens the article search when the campaign has no rows yet,
' then binds the grid. Add, modify and delete run from both the button bar and the menu; each
' disables the bar while it runs and rebuilds the filtered view afterwards. The exit command
' closes only when the sale and gift quantities match the limits given to the constructor.
Partial Public Class frmCampagneOmaggiRighe2

#Region "USER"

    ''' <summary>
    ''' Set on load to 2 or 1, depending on whether cApp(Me) returns 2.
    ''' </summary>
    Private XdimColonne As Int16
    Private pCliente As Integer
    Private pTipoDocumento As String
    ''' <summary>
    ''' Campaign key, concatenated unquoted into the query that reads the campaign lines, so it is
    ''' expected to hold a numeric value.
    ''' </summary>
    Private pCampagnaOmaggio As String
    ''' <summary>
    ''' Document header number; every row filter and every generated row uses it as DocumentoTesta.
    ''' </summary>
    Private pNumDoc As Integer
    Private pCatArt1 As Integer
    ''' <summary>
    ''' Minimum total quantity of sale rows (rows with empty TipoOmaggio) that ChkData requires.
    ''' </summary>
    Private pQtaVendita As Double
    ''' <summary>
    ''' Exact total quantity of gift rows that ChkData requires; both more and fewer are rejected.
    ''' </summary>
    Private pQtaOmaggio As Double
    ''' <summary>
    ''' Campaign code written into CampagnaOmaggio of generated rows and used, passed through
    ''' DApice, in every row filter of this form.
    ''' </summary>
    Private pCodCampagnaOmaggio As String
    ''' <summary>
    ''' Campaign type; "3" turns on automatic gift-row generation, blocks editing gift rows and
    ''' makes deleting a gift row remove the whole campaign.
    ''' </summary>
    Private pTipoCampagna As String
    ''' <summary>
    ''' Filtered view over gDS "DocumentiRighe" that feeds the grid; it is replaced by a fresh view
    ''' after every dialog or deletion and disposed in OnClosing.
    ''' </summary>
    Private pDs As DataView
    ''' <summary>
    ''' Set after each modify or delete request that finds rows, and after each add request.
    ''' </summary>
    Private pCambiamento As Boolean
    ''' <summary>
    ''' Re-entry guard for Chiudi; it stays True after a successful check, so a second exit request
    ''' does nothing.
    ''' </summary>
    Private pInChiusura As Boolean
    ''' <summary>
    ''' Set only when GesTasto receives Keys.ProcessKey, and cleared on every other key while
    ''' gTastiera is set.
    ''' </summary>
    Private pProcessKey As Boolean

#End Region

#Region "COSTRUTTORI"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        dgCampagneOmaggiRighe.RowHeadersVisible = False
    End Sub

    ''' <summary>
    ''' Stores the document and campaign context used by ChkData and by the row filters; the ByRef
    ''' arguments are only read. The Decimal quantities are kept as Double.
    ''' </summary>
    Public Sub New( _
        ByVal aCliente As Integer, _
        ByVal aTipoDocumento As String, _
        ByVal aRagSoc As String, _
        ByRef aCampagnaOmaggio As String, _
        ByRef aDesCampagnaOmaggio As String, _
        ByVal aNDoc As Integer, _
        ByVal aCatArt1 As Integer, _
        ByVal aQtaVendita As Decimal, _
        ByVal aQtaOmaggio As Decimal, _
        ByVal aCodCampagnaOmaggio As String, _
        ByVal aTipoCampagna As String _
    )
        Me.New()
        pCliente = aCliente
        pTipoDocumento = aTipoDocumento
        pCampagnaOmaggio = aCampagnaOmaggio
        pNumDoc = aNDoc
        pCatArt1 = aCatArt1
        pQtaVendita = aQtaVendita
        pQtaOmaggio = aQtaOmaggio
        pCodCampagnaOmaggio = aCodCampagnaOmaggio
        pTipoCampagna = aTipoCampagna
        ' Doubling each ampersand makes the label show it literally instead of treating it as a
        ' mnemonic prefix.
        cRagioneSociale1.Text = aRagSoc.Replace("&", "&&").Trim
        cDesCampagnaOmaggio.Text = aDesCampagnaOmaggio
    End Sub

#End Region

#Region "LOAD & SHOW"

    Private Sub frmCampagneOmaggiRighe2_Activated( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
    ) Handles MyBase.Activated
        Me.Refresh()
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    Private Sub frmCampagnaOmaggiRighe2_Load( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
    ) Handles MyBase.Load
        cApp.PosizionaControlliCE(Me, "dgCampagneOmaggiRighe", False)
        If cApp(Me) = 2 Then
            XdimColonne = 2
        Else
            XdimColonne = 1
        End If

        ' The button texts follow the order of the EseguiPulsante01 to 04 handlers: exit, add,
        ' delete, modify.
        LantaviaPulsantiera1.CartellaApplicazione = gAppPath
        LantaviaPulsantiera1.CorrezioneDPI = cApp(Me)
        LantaviaPulsantiera1.PulsantiAbilitati = 4
        LantaviaPulsantiera1.TestoPulsante01 = "Esci"
        LantaviaPulsantiera1.TestoPulsante02 = "Nuova"
        LantaviaPulsantiera1.TestoPulsante03 = "Elim."
        LantaviaPulsantiera1.TestoPulsante04 = "Modif."

        Application.DoEvents()

        MI1.Text = "Aggiungi"
        MI2.Text = "Elimina"
        MI3.Text = "Modifica"
        MI4.Text = "Esci"

        'Setta Griglia
        pDs = New DataView(gDS.Tables("DocumentiRighe"))
        ' Only rows of this document and this campaign are shown; rows of other campaigns on the
        ' same document stay in the shared table untouched.
        pDs.RowFilter = "DocumentoTesta = " & pNumDoc & " AND CampagnaOmaggio = " & DApice(pCodCampagnaOmaggio)
        dgCampagneOmaggiRighe.DataSource = pDs
        ' The table style is added once, here; SetDataGrid later only resizes its first column and
        ' relies on TableStyles(0) existing.
        SettaGrid()
        If dgCampagneOmaggiRighe.VisibleRowCount > 0 Then
            dgCampagneOmaggiRighe.Select(0)
        End If

        ' Generation runs only for type "3" and only when no gift row (non-empty TipoOmaggio) of
        ' this campaign exists yet, so reopening the form does not duplicate the gift rows.
        If pTipoCampagna = "3" AndAlso gDS.Tables("DocumentiRighe").Select(pDs.RowFilter & " AND TipoOmaggio <> ''").Length = 0 Then
            'se non sono già presenti le righe omaggio genera in automatico le righe omaggio
            PreparaRighe_CampagnaOmaggi_Tipo3()
        End If

        ' When type-3 generation has just added rows, the count is no longer zero and the search
        ' is skipped.
        If pDs.Count = 0 Then
            ' apre la ric articoli solo se non ha righe rispetto a quella campagna
            formRicArticoli_ShowDialog(pTipoDocumento, pNumDoc, pCliente, "CAMPAGNA", pCatArt1, 0, "", pCodCampagnaOmaggio, pTipoCampagna, "+"c)
        End If

        ' The grid is unbound and bound to a fresh view so rows added by the search dialog appear,
        ' and the first column is then resized for the new row count.
        dgCampagneOmaggiRighe.DataSource = Nothing
        Dim nFilter As New DataView(gDS.Tables("DocumentiRighe"))
        nFilter = New DataView(gDS.Tables("DocumentiRighe"))
        nFilter.RowFilter = "DocumentoTesta = " & pNumDoc & " AND CampagnaOmaggio = " & DApice(pCodCampagnaOmaggio)
        pDs = nFilter
        dgCampagneOmaggiRighe.DataSource = pDs

        'Setta Griglia
        SetDataGrid()

        ' Selects the last row, which after generation or search is the most recently added one.
        If dgCampagneOmaggiRighe.VisibleRowCount > 0 Then
            Dim nIndex As Integer = pDs.Count - 1
            dgCampagneOmaggiRighe.CurrentRowIndex = nIndex
            dgCampagneOmaggiRighe.Select(nIndex)
        End If
        Me.Enabled = True
        dgCampagneOmaggiRighe.Focus()
    End Sub

    ''' <summary>
    ''' Builds the only table style of the grid, with columns for description, quantity and row-type
    ''' description. Its MappingName matches the table behind the view, so the style applies to it.
    ''' </summary>
    Private Sub SettaGrid()

        Dim myGridTableStyleD As New DataGridTableStyle
        Dim myGridTextBoxColumnD As New DataGridTextBoxColumn

        myGridTableStyleD.MappingName = "DocumentiRighe"

        myGridTextBoxColumnD = New DataGridTextBoxColumn
        myGridTextBoxColumnD.MappingName = "DesArticolo"
        myGridTextBoxColumnD.HeaderText = "Articolo"
        ' The description column takes the client width minus 86, or minus 99 once there are 11 or
        ' more rows; on a 240-wide grid that is 154 or 141, and the two 30-wide columns follow it.
        If pDs.Count < 11 Then
            myGridTextBoxColumnD.Width = dgCampagneOmaggiRighe.ClientSize.Width - 86
        Else
            myGridTextBoxColumnD.Width = dgCampagneOmaggiRighe.ClientSize.Width - 99
        End If
        myGridTextBoxColumnD.NullText = ""
        myGridTableStyleD.GridColumnStyles.Add(myGridTextBoxColumnD)

        myGridTextBoxColumnD = New DataGridTextBoxColumn
        myGridTextBoxColumnD.MappingName = "Quantita1"
        myGridTextBoxColumnD.HeaderText = "Q.tà"
        myGridTextBoxColumnD.Width = 30
        myGridTextBoxColumnD.NullText = ""
        myGridTableStyleD.GridColumnStyles.Add(myGridTextBoxColumnD)

        myGridTextBoxColumnD = New DataGridTextBoxColumn
        myGridTextBoxColumnD.MappingName = "DesTipoRiga"
        myGridTextBoxColumnD.HeaderText = "T."
        myGridTextBoxColumnD.Width = 30
        myGridTextBoxColumnD.NullText = ""
        myGridTableStyleD.GridColumnStyles.Add(myGridTextBoxColumnD)

        dgCampagneOmaggiRighe.TableStyles.Add(myGridTableStyleD)

    End Sub

#End Region

#Region "DB"

    ''' <summary>
    ''' Copies into DocumentiRighe the lines of the campaign definition whose TipoRiga equals
    ''' gCausaleRiga(2).TipoRiga. The query joins Articoli to get code, description, barcode,
    ''' article type, prices and VAT rate. Rows are added only to the in-memory table, with their
    ''' line totals computed one row at a time.
    ''' </summary>
    Private Sub PreparaRighe_CampagnaOmaggi_Tipo3()
        Dim PercIVA As Single
        Dim nProgDoc As Int32
        Dim r As DataRow
        Dim EsenteIVA As Boolean
        Dim GestioneIVA As Boolean
        Dim i As Int32
        Dim PrezzoNetto As Double
        Dim ImportoIvato As Double
        Dim PrezzoLordo As Double
        Dim dsCampagneOmaggiRighe As New DataSet
        Dim nNumRiga As Int32

        Dim cDoc As clDocumento
        ' Without a document type no clDocumento is built, and valuation type and VAT handling
        ' fall back to empty and False.
        If pTipoDocumento <> "" Then cDoc = New clDocumento(pTipoDocumento)

        Dim Arr As Single

        'Gestione Totali
        Dim SQL As String
        Dim TipoValorizzazione As String
        If cDoc Is Nothing Then
            TipoValorizzazione = ""
            GestioneIVA = False
        Else
            TipoValorizzazione = cDoc.pTipoValorizzazione
            GestioneIVA = cDoc.pGestioneIVA
        End If

        SQL = "SELECT CampagneOmaggiRighe.CampagnaOmaggiTesta, CampagneOmaggiRighe.CampagnaOmaggiRiga, CampagneOmaggiRighe.Articolo, " & _
                    "CampagneOmaggiRighe.Quantita, CampagneOmaggiRighe.TipoRiga, " & _
                        "Articoli.Codice, Articoli.Descrizione, Articoli.Barcode, Articoli.TipoArticolo, Articoli.PrezzoNetto, Articoli.PrezzoUFF1, " & _
                        "Articoli.AliquotaIVA " & _
                    "FROM " & _
                        "CampagneOmaggiRighe LEFT OUTER JOIN Articoli ON CampagneOmaggiRighe.Articolo = Articoli.Articolo " & _
                    "WHERE " & _
                        "CampagneOmaggiRighe.CampagnaOmaggiTesta = " & pCampagnaOmaggio & " " & _
                    "ORDER BY " & _
                        "CampagneOmaggiRighe.CampagnaOmaggiRiga"
        FillDataSet(dsCampagneOmaggiRighe, SQL, "CampagneOmaggiRighe")

        'Gestione DocumentoRiga
        nProgDoc = ChkNull(EseguiSQL("SELECT MAX(DocumentoRiga) FROM DocumentiRighe", True), 0) + 1

        'Gestione NumeroRiga
        nNumRiga = ChkNull(EseguiSQL("SELECT MAX(NumeroRiga) FROM DocumentiRighe WHERE DocumentoTesta = " & pNumDoc, True), 0) + 1

        Dim SconUnitPerc1 As Double
        Dim SconUnitPerc2 As Double
        Dim SconUnitEuro As Double

        ' Each copied line takes the next DocumentoRiga and NumeroRiga, starting from the maxima
        ' read above plus one. ChkNull turns the NULL maximum of an empty table into 0, so the
        ' first row gets 1; a document with rows up to NumeroRiga 4 gets generated rows 5, 6 and
        ' so on. Lines of any other TipoRiga are skipped and use up no number.
        For i = 0 To dsCampagneOmaggiRighe.Tables("CampagneOmaggiRighe").Rows.Count - 1
            If CType(dsCampagneOmaggiRighe.Tables("CampagneOmaggiRighe").Rows(i).Item("TipoRiga"), Char) = gCausaleRiga(2).TipoRiga Then
                r = gDS.Tables("DocumentiRighe").NewRow
                r("DocumentoTesta") = pNumDoc
                r("DocumentoRiga") = nProgDoc
                r("NumeroRiga") = nNumRiga
                If CType(dsCampagneOmaggiRighe.Tables("CampagneOmaggiRighe").Rows(i).Item("TipoRiga"), Char) = gCausaleRiga(2).TipoRiga Then
                    r("TipoRiga") = gCausaleRiga(2).TipoRiga
                    r("DesTipoRiga") = gCausaleRiga(2).DesTipoRiga
                    ' Articles of type "O" get TipoOmaggio "2" and all others get "1"; any
                    ' non-empty TipoOmaggio marks the row as a gift row for ChkData, ModRiga and
                    ' DelRiga.
                    If CStr(dsCampagneOmaggiRighe.Tables("CampagneOmaggiRighe").Rows(i).Item("TipoArticolo")) = "O" Then
                        r("TipoOmaggio") = "2"
                    Else
                        r("TipoOmaggio") = "1"
                    End If
                Else
                    r("TipoRiga") = gCausaleRiga(1).TipoRiga
                    r("DesTipoRiga") = gCausaleRiga(1).DesTipoRiga
                    r("TipoOmaggio") = ""
                End If
                r("Articolo") = dsCampagneOmaggiRighe.Tables("CampagneOmaggiRighe").Rows(i).Item("Articolo")
                r("Lotto") = ""
                r("AliquotaIVA") = dsCampagneOmaggiRighe.Tables("CampagneOmaggiRighe").Rows(i).Item("AliquotaIVA")
                r("Quantita1") = dsCampagneOmaggiRighe.Tables("CampagneOmaggiRighe").Rows(i).Item("Quantita")
                r("Quantita2") = 0

                'Gestione Prezzi
                If gTipoRecord = "1" Then
                    ' With gTipoRecord "1" all three price fields take the article's PrezzoNetto,
                    ' otherwise its PrezzoUFF1; a missing price becomes 0.
                    r("PrezzoCliente") = ChkNull(dsCampagneOmaggiRighe.Tables("CampagneOmaggiRighe").Rows(i).Item("PrezzoNetto"), 0D)
                    r("PrezzoUnitario") = ChkNull(dsCampagneOmaggiRighe.Tables("CampagneOmaggiRighe").Rows(i).Item("PrezzoNetto"), 0D)
                    r("PrezzoBase") = ChkNull(dsCampagneOmaggiRighe.Tables("CampagneOmaggiRighe").Rows(i).Item("PrezzoNetto"), 0D)
                Else
                    r("PrezzoCliente") = ChkNull(dsCampagneOmaggiRighe.Tables("CampagneOmaggiRighe").Rows(i).Item("PrezzoUFF1"), 0D)
                    r("PrezzoUnitario") = ChkNull(dsCampagneOmaggiRighe.Tables("CampagneOmaggiRighe").Rows(i).Item("PrezzoUFF1"), 0D)
                    r("PrezzoBase") = ChkNull(dsCampagneOmaggiRighe.Tables("CampagneOmaggiRighe").Rows(i).Item("PrezzoUFF1"), 0D)
                End If
                r("CausaleSconto1") = ""
                r("CausaleSconto2") = ""
                r("CausaleSconto3") = ""
                r("PercSconto1") = 0
                r("PercSconto2") = 0
                r("PercSconto3") = 0
                r("TipoSconto1") = ""
                r("TipoSconto2") = ""
                r("TipoSconto3") = ""
                r("CampagnaOmaggio") = pCodCampagnaOmaggio
                r("CampagnaSconto") = "" 'non considera le campagne di tipo vendita (che vanno solo a prezzo) e tutto è in vendita fino alla quantità fissata dalla CO

                ' The campaign line quantity is both the row quantity and its minimum campaign
                ' quantity.
                r("QtaMinCampagna") = dsCampagneOmaggiRighe.Tables("CampagneOmaggiRighe").Rows(i).Item("Quantita")
                r("PrendiXperY") = False
                r("QtaVenditaXperY") = 0
                r("QtaOmaggioXperY") = 0
                r("DocRigaLegameXperY") = 0
                'Gestione Diciture (Cod, Des, Barcode, TipoArticolo)
                r("CodArticolo") = dsCampagneOmaggiRighe.Tables("CampagneOmaggiRighe").Rows(i).Item("Codice")
                r("DesArticolo") = dsCampagneOmaggiRighe.Tables("CampagneOmaggiRighe").Rows(i).Item("Descrizione")
                r("Barcode") = dsCampagneOmaggiRighe.Tables("CampagneOmaggiRighe").Rows(i).Item("Barcode")
                r("TipoArticolo") = dsCampagneOmaggiRighe.Tables("CampagneOmaggiRighe").Rows(i).Item("TipoArticolo")

                'Gestione Totali
                EsenteIVA = gCliente.CliID > 0 AndAlso gCliente.EsenteIVA

                ' Reset before each row so that no amount from the previous line carries into this
                ' row's totals.
                PrezzoLordo = 0
                PrezzoNetto = 0
                SconUnitPerc1 = 0
                SconUnitPerc2 = 0
                SconUnitEuro = 0

                'RIGA NORMALE
                PercIVA = ChkNull(r.Item("AliquotaIVA"), 0)
                ' All discounts are zero here, so the totals depend on unit price, quantity,
                ' article and row type, VAT exemption and valuation type. EsenteIVA is true only
                ' when a client is loaded (CliID above 0) and flagged exempt.
                Call Calcola_TotaliRiga( _
                    r.Item("TipoArticolo"), _
                    r.Item("TipoRiga"), _
                    EsenteIVA, _
                    CType(r.Item("PrezzoUnitario"), Decimal), _
                    CType(r.Item("Quantita1"), Decimal), _
                    CType(r.Item("PercSconto1"), Decimal), _
                    CType(r.Item("PercSconto2"), Decimal), _
                    CType(r.Item("PercSconto3"), Decimal), _
                    TipoValorizzazione, _
                    0, _
                    PrezzoLordo, _
                    PrezzoNetto, _
                    SconUnitPerc1, _
                    SconUnitPerc2, _
                    SconUnitEuro _
                )
                ImportoIvato = Calcola_ImportoIvato(PrezzoLordo, PrezzoNetto, PercIVA, GestioneIVA)
                'Arrotonda il primo totale, poi i calcoli successivi li fa in base a quello (come si fa sul documento)
                Arr = PrezzoLordo.ToString("#####0.00")
                r.Item("Importo") = Arr
                Arr = ImportoIvato.ToString("#####0.00")
                r.Item("ImportoIvato") = Arr

                ' The new row carries this document number and campaign code, so it appears in the
                ' filtered view pDs.
                gDS.Tables("DocumentiRighe").Rows.Add(r)

                nProgDoc = nProgDoc + 1
                nNumRiga = nNumRiga + 1

            End If
        Next
        dsCampagneOmaggiRighe.Clear()
        dsCampagneOmaggiRighe = Nothing
        r = Nothing
    End Sub

#End Region

#Region "CLOSE"

    ''' <summary>
    ''' Returns True only when ChkData accepts the quantities. A call made while a check is running,
    ''' or after one has already succeeded, returns False.
    ''' </summary>
    Private Function Chiudi() As Boolean

        If pInChiusura Then Exit Function
        pInChiusura = True

        If ChkData() Then
            Chiudi = True
        Else
            ' Clearing the guard on failure lets the user correct the rows and try to exit again.
            pInChiusura = False
        End If

    End Function

#End Region

#Region "RIGA"

    ''' <summary>
    ''' Opens the quantity dialog for the selected row with its identity and current quantity. It
    ''' then binds a fresh filtered view and reselects the same index.
    ''' </summary>
    Private Sub ModRiga()
        Dim nNuovaRiga As Integer
        nNuovaRiga = dgCampagneOmaggiRighe.CurrentRowIndex
        ' A negative index means there is no current row; an index past the end is also rejected.
        If nNuovaRiga < 0 Or nNuovaRiga > pDs.Count - 1 Then Exit Sub

        ' Gift rows of a type-3 campaign come from the campaign definition and cannot be edited
        ' here.
        If pTipoCampagna = "3" And Not CStr(pDs(nNuovaRiga)("TipoOmaggio")) = "" Then
            MsgBox("Impossibile modificare la riga omaggio per il tipo di campagna scelta!", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Attenzione")
            Exit Sub
        End If

        dgCampagneOmaggiRighe.DataSource = Nothing

        ' The dialog opens only when no quantity form exists or the existing one is not already in
        ' a call.
        If formQtaArticolo Is Nothing OrElse Not formQtaArticolo.FormCalled Then
            formQtaArticolo_ShowDialog( _
                pTipoDocumento.Trim, _
                pNumDoc, _
                pCliente, _
                ChkNull(pDs(nNuovaRiga)("DocumentoRiga"), 0), _
                ChkNull(pDs(nNuovaRiga)("TipoRiga"), gCausaleRiga(1).TipoRiga), _
                pDs(nNuovaRiga)("Articolo"), _
                pDs(nNuovaRiga)("CodArticolo"), _
                pDs(nNuovaRiga)("DesArticolo"), _
                "", _
                ChkNull(pDs(nNuovaRiga)("Quantita1"), 0), _
                True, _
                pCodCampagnaOmaggio _
            )
        End If

        'RIFRESH DELLA GRIGLIA
        Dim nFilter As New DataView(gDS.Tables("DocumentiRighe"))
        nFilter.RowFilter = "DocumentoTesta = " & pNumDoc & " AND CampagnaOmaggio = " & DApice(pCodCampagnaOmaggio)
        pDs = nFilter

        dgCampagneOmaggiRighe.DataSource = pDs

        SetDataGrid()
        dgCampagneOmaggiRighe.CurrentRowIndex = nNuovaRiga
        dgCampagneOmaggiRighe.Select(nNuovaRiga)
    End Sub

    ''' <summary>
    ''' Opens the article search in campaign mode for this document. It then binds a fresh filtered
    ''' view so the rows the search added appear, and selects the last row.
    ''' </summary>
    Private Sub AddRighe()
        Dim f As DataView
        Dim nNuovaRiga As Int16

        If dgCampagneOmaggiRighe.VisibleRowCount > 0 Then
            dgCampagneOmaggiRighe.UnSelect(dgCampagneOmaggiRighe.CurrentRowIndex)
        End If
        f = CType(dgCampagneOmaggiRighe.DataSource, DataView)

        dgCampagneOmaggiRighe.DataSource = Nothing

        formRicArticoli_ShowDialog(pTipoDocumento, pNumDoc, pCliente, "CAMPAGNA", pCatArt1, 0, "", pCodCampagnaOmaggio, pTipoCampagna, "+"c)

        Dim nFilter As New DataView(gDS.Tables("DocumentiRighe"))
        nFilter.RowFilter = "DocumentoTesta = " & pNumDoc & " AND CampagnaOmaggio = " & DApice(pCodCampagnaOmaggio)

        pDs = nFilter
        dgCampagneOmaggiRighe.DataSource = pDs

        'IMPOSTA IL CORRETTO CURRENTROWINDEX
        If dgCampagneOmaggiRighe.VisibleRowCount > 0 Then
            ' The last position of the view is selected as the newest row.
            nNuovaRiga = pDs.Count - 1
            dgCampagneOmaggiRighe.CurrentRowIndex = nNuovaRiga
            dgCampagneOmaggiRighe.Select(nNuovaRiga)
        End If

        SetDataGrid()
    End Sub

    ''' <summary>
    ''' For a gift row of a type-3 campaign it asks a stronger confirmation, deletes every row of
    ''' the campaign and closes the form. Otherwise it deletes only the selected row and renumbers
    ''' the rest of the document.
    ''' </summary>
    Private Sub DelRiga()
        Dim i As Int16
        Dim NumRiga As Int16
        Dim r As MsgBoxResult
        Dim f As DataView

        ' Relies on the grid having a current row that lies within pDs.
        If pTipoCampagna = "3" And Not CStr(pDs(dgCampagneOmaggiRighe.CurrentRowIndex)("TipoOmaggio")) = "" Then
            r = MsgBox("Eliminando la riga omaggio verranno eliminate tutte le righe della campagna. Sei sicuro di voler eliminare la riga?", MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, "Attenzione")
        Else
            r = MsgBox("Cancellare la voce selezionata?", MsgBoxStyle.YesNo, "Attenzione")
        End If

        If r = MsgBoxResult.Yes Then

            'Controllo se sto eliminando una riga 3 per eliminare tutte le righe della campagna
            If pTipoCampagna = "3" And Not CStr(pDs(dgCampagneOmaggiRighe.CurrentRowIndex)("TipoOmaggio")) = "" Then
                ' Deleting from the end keeps the remaining indices valid while the view drops the
                ' deleted rows.
                For i = pDs.Count - 1 To 0 Step -1
                    pDs(i).Delete()
                Next
                dgCampagneOmaggiRighe.DataSource = Nothing
                ' Closing here does not go through Chiudi or ChkData; OnClosing then disposes pDs.
                Close()
            Else
                If dgCampagneOmaggiRighe.CurrentRowIndex >= 0 Then
                    If pDs.Count - 1 >= dgCampagneOmaggiRighe.CurrentRowIndex Then
                        ' NumeroRiga is read before the deletion so that the later rows can be
                        ' shifted down.
                        NumRiga = CType(pDs(dgCampagneOmaggiRighe.CurrentRowIndex)("NumeroRiga"), Int16)
                        Dim RigaCorrente As Int16 = dgCampagneOmaggiRighe.CurrentRowIndex
                        dgCampagneOmaggiRighe.DataSource = Nothing
                        pDs(RigaCorrente).Delete()

                        'Update NumeroRiga
                        For Each rNum As DataRow In gDS.Tables("DocumentiRighe").Select("DocumentoTesta = " & pNumDoc & " AND NumeroRiga > " & NumRiga)
                            ' Every row of the document after the deleted one moves up by one,
                            ' including rows of other campaigns; deleting NumeroRiga 3 of 5 turns
                            ' 4 and 5 into 3 and 4.
                            rNum("NumeroRiga") -= 1
                        Next

                        'Refresh Datagrid
                        f = New DataView(gDS.Tables("DocumentiRighe"))
                        f.RowFilter = "DocumentoTesta = " & pNumDoc & " AND CampagnaOmaggio = " & DApice(pCodCampagnaOmaggio)
                        pDs = f
                        dgCampagneOmaggiRighe.DataSource = pDs
                    End If

                    ' After a deletion the first row is selected.
                    If dgCampagneOmaggiRighe.VisibleRowCount > 0 Then
                        dgCampagneOmaggiRighe.UnSelect(dgCampagneOmaggiRighe.CurrentRowIndex)
                        dgCampagneOmaggiRighe.CurrentRowIndex = 0
                        dgCampagneOmaggiRighe.Select(0)
                    End If

                    SetDataGrid()
                End If
            End If
        End If
    End Sub


#End Region

#Region "CHK"


    ''' <summary>
    ''' Sums Quantita1 over the sale rows (empty TipoOmaggio) and over the gift rows in the view. It
    ''' rejects the rows when sales are below pQtaVendita or gifts differ from pQtaOmaggio; with
    ''' pQtaVendita 6 and pQtaOmaggio 1, sales of 6 and gifts of 2 fail the second check. An empty
    ''' view always passes.
    ''' </summary>
    Private Function ChkData() As Boolean
        Dim i As Int16
        Dim nTot As Decimal
        Dim nOmaggio As Decimal

        'GESTIONE PER SOLI OMAGGI
        If pDs.Count <> 0 Then
            'Gestione Test

            For i = 0 To pDs.Count - 1
                If pDs(i)("TipoOmaggio") = "" Then
                    nTot = nTot + pDs(i)("Quantita1")
                Else
                    nOmaggio = nOmaggio + pDs(i)("Quantita1")
                End If
            Next
            If nTot < pQtaVendita Then
                MsgBox("Per la promozione in esame occorre inserire altri articoli in vendita!", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Attenzione")
                Exit Function
            End If

            If nOmaggio > pQtaOmaggio Then
                MsgBox("E' stato superato il numero massimo di articoli in omaggio!", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Attenzione")
                Exit Function
            End If

            If nOmaggio < pQtaOmaggio Then
                MsgBox("Occorre aggiungere ulteriori articoli omaggio!", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Attenzione")
                Exit Function
            End If

        End If
        Return True
    End Function

#End Region

#Region "GRIGLIA"

    ''' <summary>
    ''' Resizes only the description column: minus 99 when there are more than 11 rows, otherwise
    ''' minus 86. It needs the style added by SettaGrid.
    ''' </summary>
    Private Sub SetDataGrid()
        If pDs.Count > 11 Then
            dgCampagneOmaggiRighe.TableStyles(0).GridColumnStyles(0).Width = dgCampagneOmaggiRighe.ClientSize.Width - 99
        Else
            dgCampagneOmaggiRighe.TableStyles(0).GridColumnStyles(0).Width = dgCampagneOmaggiRighe.ClientSize.Width - 86
        End If
    End Sub

    'PER EVITARE I MAGGIORI PROBLEMI POSSIBILI 
    'STOPPATA LA CLOSE E METTO IL DISPOSE SUL CLOSING
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Disposes the view on every close path, including Escape and the type-3 deletion.
        pDs.Dispose()
    End Sub

#End Region

#Region "KEY_PRESS"

    ''' <summary>
    ''' Keys pressed in the grid are handled by GesTasto.
    ''' </summary>
    Private Sub dgCampagneOmaggiRighe_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgCampagneOmaggiRighe.KeyDown
        GesTasto(e.KeyCode)
    End Sub

    Private Sub frmCampagneOmaggiRighe2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    ''' <summary>
    ''' Acts only when gTastiera is set. Escape closes the form without the quantity checks of
    ''' Chiudi, and Enter calls CM.Show at position 0,0 of the label that holds the passed name.
    ''' </summary>
    Private Sub GesTasto(ByVal Key As Keys)
        Dim Pos As Point

        If gTastiera Then
            pProcessKey = False
            Select Case Key
                Case Keys.ProcessKey
                    pProcessKey = True
                ' The button panel is disabled while an add, modify or delete runs, so Escape is
                ' ignored during those operations.
                Case Keys.Escape
                    If LantaviaPulsantiera1.pnPulsanti.Enabled Then Close()
                Case Keys.Enter
                    If gTastiera = True Then
                        Pos.X = 0
                        Pos.Y = 0
                        CM.Show(cRagioneSociale1, Pos)
                    End If
            End Select
        End If

    End Sub

    ''' <summary>
    ''' The menu items call the same actions as the buttons.
    ''' </summary>
    Private Sub MI1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI1.Click
        ChiamaAggiungi()
    End Sub
    Private Sub MI2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI2.Click
        ChiamaElimina()
    End Sub
    Private Sub MI3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI3.Click
        ChiamaModifica()
    End Sub
    Private Sub MI4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI4.Click
        Esci()
    End Sub

#End Region

#Region "PULSANTI"

    Private Sub LantaviaPulsantiera1_EseguiPulsante01(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante01
        Esci()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante02(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante02
        ChiamaAggiungi()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante03(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante03
        ChiamaElimina()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante04(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante04
        ChiamaModifica()
    End Sub

    '------------------------------------------

    Private Sub Esci()
        ' The form closes only after Chiudi passes; otherwise it stays open after the message
        ' shown by ChkData.
        If Chiudi() Then Close()
    End Sub

    ''' <summary>
    ''' The button bar is disabled during the operation, so neither a button nor Escape can start
    ''' another one meanwhile.
    ''' </summary>
    Private Sub ChiamaAggiungi()
        LantaviaPulsantiera1.Disabilita()
        AddRighe()
        pCambiamento = True
        LantaviaPulsantiera1.Abilita()
    End Sub

    Private Sub ChiamaModifica()
        LantaviaPulsantiera1.Disabilita()
        ' Modify and delete need at least one row in the view; add does not.
        If pDs.Count > 0 Then
            ModRiga()
            pCambiamento = True
        End If
        LantaviaPulsantiera1.Abilita()
    End Sub

    Private Sub ChiamaElimina()
        LantaviaPulsantiera1.Disabilita()
        If pDs.Count > 0 Then
            DelRiga()
            pCambiamento = True
        End If
        LantaviaPulsantiera1.Abilita()
    End Sub

#End Region

End Class
