''' <summary>
''' Shows the rows of one gift campaign in a grid and, on confirmation, appends them as new rows of
''' one document to the in-memory DocumentiRighe table. The parameterised constructor stores the
''' document, client and campaign keys that Load and Conferma read later. Load rebuilds the shared
''' CampagneOmaggiRighe table, adds a DesTipoRiga column, and binds the filtered, sorted view pDv,
''' which SettaGrid styles and which ChiamaSeleziona and Conferma read. Selecting, from button 2,
''' MI1 or the CM shown by Enter, asks for a repeat count, runs Conferma only when that count is
''' positive, and then always closes the form. Conferma checks whether the client may buy each
''' article, numbers the new rows after the document's existing ones, scales quantities, prices each
''' row and gets its totals from modDocumenti.
''' </summary>
Public Class frmCampagneOmaggiRighe

    ''' <summary>
    ''' True only while Load is filling and binding the grid.
    ''' </summary>
    Private pInLoad As Boolean

    Public Sub New()

        Me.InitializeComponent()

        Me.dgCampagneOmaggiRighe.RowHeadersVisible = False

        cApp.PosizionaControlliCE(Me, "dgCampagneOmaggiRighe", True)

    End Sub

    Private pTipoDocumento As String
    Private pCliente As Integer
    Private pDesCampagna As String
    Private pNumDoc As Integer
    Private pCampagnaOmaggioTesta As String
    Private pCodCampagnaOmaggio As String

    ''' <summary>
    ''' pCampagnaOmaggioTesta is pasted unquoted into both the SQL WHERE clause and the view's
    ''' RowFilter, so it must be text that reads as a number in both places. pNumDoc is likewise
    ''' used as a number in DocumentiRighe filters.
    ''' </summary>
    Public Sub New(ByVal aTipoDocumento As String, ByVal aCliente As Integer, ByVal aDesCampagna As String, ByVal aNumDoc As Integer, ByVal aCampagnaOmaggioTesta As String, ByVal aCodCampagnaOmaggio As String)
        Me.New()
        pTipoDocumento = aTipoDocumento
        pCliente = aCliente
        pDesCampagna = aDesCampagna
        pNumDoc = aNumDoc
        pCampagnaOmaggioTesta = aCampagnaOmaggioTesta
        pCodCampagnaOmaggio = aCodCampagnaOmaggio
    End Sub

    Private Sub frmCampagneOmaggiRighe_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.Refresh()
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    ''' <summary>
    ''' 2 when DeviceDPI reports 2, otherwise 1.
    ''' </summary>
    Private XdimColonne As Short

    Private Sub frmCampagneOmaggiRighe_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        cApp.PosizionaControlliCE(Me, "dgCampagneOmaggiRighe", False)

        If cApp.DeviceDPI(Me) = 2 Then
            XdimColonne = 2
        Else
            XdimColonne = 1
        End If

        LantaviaPulsantiera1.CartellaApplicazione = gAppPath
        LantaviaPulsantiera1.CorrezioneDPI = cApp.DeviceDPI(Me)

        ' Two buttons: Pulsante01 is "Esci" and Pulsante02 is "Selez.", matching the two
        ' EseguiPulsante handlers below.
        LantaviaPulsantiera1.PulsantiAbilitati = 2

        LantaviaPulsantiera1.TestoPulsante01 = "Esci"
        LantaviaPulsantiera1.TestoPulsante02 = "Selez."

        Application.DoEvents()

        pInLoad = True

        MI1.Text = "Applica campagna"
        MI2.Text = "Esci"

        cDesCampagna.Text = pDesCampagna

        ' The old table is dropped so LoadDSTable starts from a fresh one. Otherwise rows from an
        ' earlier campaign could remain, and adding DesTipoRiga again would throw, because a
        ' DataTable rejects a duplicate column name.
        If IsNothing(gDS.Tables("CampagneOmaggiRighe")) = False Then
            gDS.Tables.Remove("CampagneOmaggiRighe")
        End If

        ' The LEFT OUTER JOIN keeps campaign rows whose article is missing from Articoli. Their
        ' article fields come back as DBNull: the grid shows these as blank, and Conferma's
        ' ChkNull turns the prices into 0.
        LoadDSTable(gDS, "SELECT CampagneOmaggiRighe.CampagnaOmaggiTesta, CampagneOmaggiRighe.CampagnaOmaggiRiga, CampagneOmaggiRighe.Articolo, Articoli.Codice, Articoli.Descrizione, Articoli.Barcode, Articoli.TipoArticolo, Articoli.PrezzoNetto, Articoli.PrezzoUFF1, Articoli.AliquotaIVA, CampagneOmaggiRighe.Quantita, CampagneOmaggiRighe.TipoRiga FROM CampagneOmaggiRighe LEFT OUTER JOIN Articoli ON CampagneOmaggiRighe.Articolo = Articoli.Articolo " & _
            "WHERE CampagneOmaggiRighe.CampagnaOmaggiTesta = " & pCampagnaOmaggioTesta & _
            " ORDER BY CampagneOmaggiRighe.CampagnaOmaggiRiga", "CampagneOmaggiRighe")


        gDS.Tables("CampagneOmaggiRighe").Columns.Add("DesTipoRiga", System.Type.GetType("System.String"))

        Dim I As Integer
        ' Each row whose TipoRiga matches gCausaleRiga(1) gets that entry's description, and any
        ' other value gets gCausaleRiga(2)'s. TipoRiga must be non-null, since Convert.ToChar
        ' rejects DBNull.
        For I = 0 To gDS.Tables("CampagneOmaggiRighe").Rows.Count - 1
            gDS.Tables("CampagneOmaggiRighe").Rows(I).BeginEdit()
            If Convert.ToChar(gDS.Tables("CampagneOmaggiRighe").Rows(I).Item("TipoRiga")) = gCausaleRiga(1).TipoRiga Then
                gDS.Tables("CampagneOmaggiRighe").Rows(I).Item("DesTipoRiga") = gCausaleRiga(1).DesTipoRiga
            Else
                gDS.Tables("CampagneOmaggiRighe").Rows(I).Item("DesTipoRiga") = gCausaleRiga(2).DesTipoRiga
            End If
            gDS.Tables("CampagneOmaggiRighe").Rows(I).EndEdit()
        Next

        ' The filter repeats the SQL WHERE and the sort repeats the ORDER BY, so the view holds
        ' the loaded rows in campaign-row order. Replacing pDv discards the empty view from the
        ' field initializer.
        Dim tmpDv As DataView = New DataView(gDS.Tables("CampagneOmaggiRighe"))
        tmpDv.RowFilter = "CampagnaOmaggiTesta = " & pCampagnaOmaggioTesta
        tmpDv.Sort = "CampagnaOmaggiRiga"
        pDv = tmpDv

        Me.dgCampagneOmaggiRighe.DataSource = pDv

        SettaGrid()

        pInLoad = False

        ' The first row is selected only when there is one.
        If pDv.Count > 0 Then
            dgCampagneOmaggiRighe.Select(0)
            dgCampagneOmaggiRighe.CurrentRowIndex = 0
        End If

        Application.DoEvents()
        Me.Enabled = True
        dgCampagneOmaggiRighe.Focus()
    End Sub

    ''' <summary>
    ''' The style applies only because its MappingName equals the table name behind pDv. Table
    ''' columns not added here, such as the prices and Codice, are not shown.
    ''' </summary>
    Private Sub SettaGrid()
        Dim tmpTS As DataGridTableStyle = New DataGridTableStyle
        Dim tmpTC As DataGridTextBoxColumn = New DataGridTextBoxColumn

        tmpTS.MappingName = "CampagneOmaggiRighe"

        tmpTC = New DataGridTextBoxColumn
        tmpTC.MappingName = "Descrizione"
        tmpTC.HeaderText = "Descrizione"
        ' Descrizione takes the screen width minus the two 30-pixel columns, and 13 pixels less
        ' from 12 rows up. On a 240-pixel screen that is 150 for fewer than 12 rows and 137
        ' otherwise.
        If pDv.Count < 12 Then
            tmpTC.Width = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - (30 * 3)
        Else
            tmpTC.Width = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - ((30 * 3) + 13)
        End If
        tmpTC.NullText = ""
        tmpTS.GridColumnStyles.Add(tmpTC)

        tmpTC = New DataGridTextBoxColumn
        tmpTC.MappingName = "Quantita"
        tmpTC.HeaderText = "Q.tà"
        tmpTC.Width = 30
        tmpTC.NullText = ""
        tmpTS.GridColumnStyles.Add(tmpTC)

        tmpTC = New DataGridTextBoxColumn
        tmpTC.MappingName = "DesTipoRiga"
        tmpTC.HeaderText = "T."
        tmpTC.Width = 30
        tmpTC.NullText = ""
        tmpTS.GridColumnStyles.Add(tmpTC)

        Me.dgCampagneOmaggiRighe.TableStyles.Add(tmpTS)

    End Sub

    Private Sub frmCampagneOmaggiRighe_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    Private pProcessKey As Boolean

    Private Sub dgCampagneOmaggiRighe_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgCampagneOmaggiRighe.KeyDown
        GesTasto(e.KeyCode)

        dgCampagneOmaggiRighe.Focus()

    End Sub

    ''' <summary>
    ''' Keys are handled only when gTastiera is True. ProcessKey sets pProcessKey, and any other key
    ''' clears it. Escape closes the form only while the button panel is enabled, so it does nothing
    ''' while ChiamaSeleziona has it disabled. Enter calls CM.Show at point (0,0) of the grid.
    ''' </summary>
    Private Sub GesTasto(ByVal Key As System.Windows.Forms.Keys)
        If gTastiera = True Then
            pProcessKey = False


            Select Case Key

                Case System.Windows.Forms.Keys.ProcessKey
                    pProcessKey = True

                Case System.Windows.Forms.Keys.Escape
                    If Me.LantaviaPulsantiera1.pnPulsanti.Enabled = True Then
                        Me.Close()
                        Exit Sub
                    End If


                Case System.Windows.Forms.Keys.Enter

                    If gTastiera = True Then
                        Dim MyPoint As Point = New Point
                        MyPoint.X = 0
                        MyPoint.Y = 0
                        CM.Show(dgCampagneOmaggiRighe, MyPoint)
                    End If

            End Select

        End If

        dgCampagneOmaggiRighe.Focus()
    End Sub

    Private Sub MI1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI1.Click
        Call ChiamaSeleziona()
    End Sub

    Private Sub MI2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI2.Click
        Call Esci()
    End Sub

    Private Sub Conferma()
        Dim ValImportoNettoRiga As Decimal
        Dim ValImportoIvatoRiga As Decimal
        Dim ValImportoIvatoCalcolato As Decimal
        Dim pPercIva As Decimal
        Dim riga As DataRow

        Dim pClienteEsenteIVA As Boolean

        Dim DocumentoRiga As Integer

        Dim NumeroRiga As Integer

        Dim ASKSN As MsgBoxResult = Nothing

        Dim pTipoDocTemp As clDocumento = Nothing

        Dim pTipoValorizzazione As String
        Dim pGestioneIVA As Boolean

        ' The per-article check runs only if the client has at least one Vendibilita row, so a
        ' client with none passes every article. For each article with no match, answering No
        ' returns before any document row is added; answering Yes goes on to the next article.
        Dim sSQL As String = "SELECT COUNT(*) AS Num FROM Vendibilita WHERE Cliente = " & pCliente

        Dim CtrlVendibilita As Integer = Convert.ToInt32(ChkNull(EseguiSQL(sSQL, True), 0D))
        If CtrlVendibilita > 0 Then
            For x As Integer = 0 To pDv.Count - 1
                sSQL = "SELECT COUNT(*) AS Num FROM Vendibilita WHERE Cliente = " & pCliente & " AND Articolo = " & Convert.ToString(pDv.Item(x).Item("Articolo"))
                Dim NumAssociazioni As Short = ChkNull(EseguiSQL(sSQL, True), 0S)
                If NumAssociazioni = 0 Then
                    ASKSN = MsgBox("Il cliente non può acquistare l'articolo " & Trim(Convert.ToString(pDv.Item(x).Item("Descrizione"))) & ". Proseguo comunque?", MsgBoxStyle.YesNo, "Attenzione")
                    If ASKSN = MsgBoxResult.No Then
                        Exit Sub
                    End If
                End If
            Next
        End If

        ' With no document type, valuation is "" and IVA management is False for every row's
        ' totals.
        If pTipoDocumento <> "" Then
            pTipoDocTemp = New clDocumento(pTipoDocumento)
        End If

        If pTipoDocTemp Is Nothing Then
            pTipoValorizzazione = ""
            pGestioneIVA = False
        Else
            pTipoValorizzazione = pTipoDocTemp.pTipoValorizzazione
            pGestioneIVA = pTipoDocTemp.pGestioneIVA
        End If

        Dim tmpDvRighe As DataView = New DataView(gDS.Tables("DocumentiRighe"))
        tmpDvRighe.RowFilter = "DocumentoTesta = " & pNumDoc

        ' If the document already has rows, numbering continues after the row with the highest
        ' NumeroRiga, using that same row's DocumentoRiga. For example, if the last row is
        ' NumeroRiga 3 with DocumentoRiga 57, new rows start at 4 and 58. Otherwise NumeroRiga
        ' starts at 1, and DocumentoRiga at 1 plus the database maximum over other documents: 121
        ' after a maximum of 120, or 1 when there are none.
        If tmpDvRighe.Count <> 0 Then

            tmpDvRighe.Sort = "NumeroRiga DESC"
            NumeroRiga = Convert.ToInt32(tmpDvRighe.Item(0).Item("NumeroRiga")) + 1

            DocumentoRiga = Convert.ToInt32(tmpDvRighe.Item(0).Item("DocumentoRiga")) + 1

        Else
            NumeroRiga = 1
            DocumentoRiga = Convert.ToInt32(1D + ChkNull(EseguiSQL("SELECT MAX(DocumentoRiga) FROM DocumentiRighe WHERE DocumentoTesta <> " & pNumDoc, True), 0D))
        End If


        ' One document row is built per campaign row, in pDv order.
        For i As Integer = 0 To pDv.Count - 1

            riga = gDS.Tables("DocumentiRighe").NewRow()

            riga.Item("DocumentoTesta") = pNumDoc
            riga.Item("DocumentoRiga") = DocumentoRiga

            riga.Item("NumeroRiga") = NumeroRiga

            ' Here the test is against entry 2. A matching row becomes type 2 with TipoOmaggio "2"
            ' for article type "O" and "1" otherwise. Any other type becomes entry 1 with an empty
            ' TipoOmaggio.
            If Convert.ToChar(pDv.Item(i).Item("TipoRiga")) = gCausaleRiga(2).TipoRiga Then
                riga.Item("TipoRiga") = gCausaleRiga(2).TipoRiga
                riga.Item("DesTipoRiga") = gCausaleRiga(2).DesTipoRiga
                If Convert.ToString(pDv.Item(i).Item("TipoArticolo")) = "O" Then
                    riga.Item("TipoOmaggio") = "2"
                Else
                    riga.Item("TipoOmaggio") = "1"
                End If
            Else
                riga.Item("TipoRiga") = gCausaleRiga(1).TipoRiga
                riga.Item("DesTipoRiga") = gCausaleRiga(1).DesTipoRiga
                riga.Item("TipoOmaggio") = ""
            End If

            riga.Item("Articolo") = pDv.Item(i).Item("Articolo")
            riga.Item("Lotto") = ""

            riga.Item("AliquotaIVA") = pDv.Item(i).Item("AliquotaIVA")

            ' The campaign quantity is scaled by the repeat count: 3 per campaign with
            ' Moltiplicatore 4 gives Quantita1 12. QtaMinCampagna keeps the unscaled 3.
            riga.Item("Quantita1") = Convert.ToDecimal(pDv.Item(i).Item("Quantita")) * CDec(Moltiplicatore)
            riga.Item("Quantita2") = 0

            ' With gTipoRecord "1", PrezzoNetto fills all three price fields; any other value uses
            ' PrezzoUFF1. A null price becomes 0.
            If gTipoRecord = "1" Then
                riga.Item("PrezzoCliente") = ChkNull(pDv.Item(i).Item("PrezzoNetto"), 0D)
                riga.Item("PrezzoUnitario") = ChkNull(pDv.Item(i).Item("PrezzoNetto"), 0D)
                riga.Item("PrezzoBase") = ChkNull(pDv.Item(i).Item("PrezzoNetto"), 0D)
            Else
                riga.Item("PrezzoCliente") = ChkNull(pDv.Item(i).Item("PrezzoUFF1"), 0D)
                riga.Item("PrezzoUnitario") = ChkNull(pDv.Item(i).Item("PrezzoUFF1"), 0D)
                riga.Item("PrezzoBase") = ChkNull(pDv.Item(i).Item("PrezzoUFF1"), 0D)
            End If

            'miei campi*************************************************
            riga.Item("CausaleSconto1") = ""
            riga.Item("CausaleSconto2") = ""
            riga.Item("CausaleSconto3") = ""
            riga.Item("PercSconto1") = 0
            riga.Item("PercSconto2") = 0
            riga.Item("PercSconto3") = 0
            riga.Item("TipoSconto1") = ""
            riga.Item("TipoSconto2") = ""
            riga.Item("TipoSconto3") = ""
            riga.Item("CampagnaOmaggio") = pCodCampagnaOmaggio
            riga.Item("CampagnaSconto") = ""
            riga.Item("QtaMinCampagna") = pDv.Item(i).Item("Quantita")
            riga.Item("PrendiXperY") = False
            riga.Item("QtaVenditaXperY") = 0
            riga.Item("QtaOmaggioXperY") = 0
            riga.Item("DocRigaLegameXperY") = 0

            riga.Item("CodArticolo") = pDv.Item(i).Item("Codice")
            riga.Item("DesArticolo") = pDv.Item(i).Item("Descrizione")
            riga.Item("Barcode") = pDv.Item(i).Item("Barcode")
            riga.Item("TipoArticolo") = pDv.Item(i).Item("TipoArticolo")

            '************************************************************
            If gCliente.CliID > 0 AndAlso gCliente.EsenteIVA = True Then
                pClienteEsenteIVA = True
            Else
                pClienteEsenteIVA = False
            End If

            ' Totals are reset for each row so no row inherits the previous one's values.
            ' Calcola_TotaliRiga gets them along with the three zero discounts, and
            ' Calcola_ImportoIvato then turns net, gross, VAT rate and pGestioneIVA into the
            ' stored ImportoIvato.
            ValImportoNettoRiga = 0
            ValImportoIvatoRiga = 0

            Dim cTotaleScontoRiga As Decimal = 0
            Dim cTotaleScontoRigaNoIVA As Decimal = 0
            Dim cTotaleScontoRigaValuta As Decimal = 0

            pPercIva = ChkNull(riga.Item("AliquotaIVA"), 0D)

            modDocumenti.Calcola_TotaliRiga(Convert.ToString(riga.Item("TipoArticolo")), Convert.ToString(riga.Item("TipoRiga")), pClienteEsenteIVA, Convert.ToDecimal(riga.Item("PrezzoUnitario")), Convert.ToDecimal(riga.Item("Quantita1")), Convert.ToDecimal(riga.Item("PercSconto1")), Convert.ToDecimal(riga.Item("PercSconto2")), Convert.ToDecimal(riga.Item("PercSconto3")), pTipoValorizzazione, 0, ValImportoNettoRiga, ValImportoIvatoRiga, cTotaleScontoRiga, cTotaleScontoRigaNoIVA, cTotaleScontoRigaValuta)

            ValImportoIvatoCalcolato = modDocumenti.Calcola_ImportoIvato(ValImportoNettoRiga, ValImportoIvatoRiga, pPercIva, pGestioneIVA)

            riga.Item("Importo") = ValImportoNettoRiga
            riga.Item("ImportoIvato") = ValImportoIvatoCalcolato

            ' The row goes only into the in-memory table. Both counters then advance by one, so
            ' the new rows get consecutive numbers.
            gDS.Tables("DocumentiRighe").Rows.Add(riga)

            DocumentoRiga = DocumentoRiga + 1
            NumeroRiga = NumeroRiga + 1

        Next
        tmpDvRighe.Dispose()
    End Sub

    ''' <summary>
    ''' Starts as an empty view so OnClosing can dispose it even if Load never replaced it.
    ''' </summary>
    Private pDv As New DataView

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        pDv.Dispose()
    End Sub

    ''' <summary>
    ''' Defaults to 1 and is set by ChiamaSeleziona just before Conferma runs.
    ''' </summary>
    Private Moltiplicatore As Short = 1

    Private Sub LantaviaPulsantiera1_EseguiPulsante01(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante01
        Call Esci()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante02(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante02
        Call ChiamaSeleziona()
    End Sub

    Private Sub Esci()
        Me.Close()
    End Sub

    ''' <summary>
    ''' The button panel stays disabled from here until the form closes. It is re-enabled only when
    ''' there is nothing to select.
    ''' </summary>
    Private Sub ChiamaSeleziona()
        LantaviaPulsantiera1.Disabilita()
        If pDv.Count <> 0 Then

            Dim Exit_Do As Boolean = False
            Dim MoltiplicatoreTemp As String
            ' The prompt repeats until the input is numeric and rounds into the Short range. A
            ' cancelled InputBox returns empty text, which is not numeric, so the prompt appears
            ' again. CShort rounds: "2.6" gives 3.
            Do

                MoltiplicatoreTemp = InputBox("Mettere 0 per annullare", "Numero promozioni", "1")

                If IsNumeric(MoltiplicatoreTemp) AndAlso Math.Round(CDbl(MoltiplicatoreTemp)) >= Short.MinValue AndAlso Math.Round(CDbl(MoltiplicatoreTemp)) <= Short.MaxValue Then
                    Moltiplicatore = CShort(MoltiplicatoreTemp)
                    Exit_Do = True
                End If
            Loop Until Exit_Do = True

            ' With 0 or a negative count no rows are added, but the form still closes.
            If Moltiplicatore > 0 Then
                Call Conferma()
            End If
            Me.Close()
        Else
            MsgBox("Nessuna campagna selezionabile!", 48, "Attenzione")

            LantaviaPulsantiera1.Abilita()
            dgCampagneOmaggiRighe.Focus()
        End If

    End Sub

End Class
