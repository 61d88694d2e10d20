' Holds one customer's master, accounting and delivery-form data as public fields, and fills them
' from the SQL Server Compact database through the shared connection Main.gConn. Each Get method
' first calls its matching Clear method and then loads data only when the id is positive, so CliID
' must be set before any load. GetDatiContabili must run before LoadListinoCliente and
' LoadPromoScontiCliente, because those build their queries from ListinoCliente and ClasseCliente.
' The two Load functions keep their results as tables in the global DataSet gDS and record in the
' Esiste flags whether any rows were found.
Imports System.Data.SqlServerCe

Friend Class clCliente

#Region "Dichiarazioni"

    'Dati Generali
    Friend pCliID As Int32
    ''' <summary>
    ''' The query methods read pCliID directly, so a value set here is used by the next Get or Load
    ''' call. A zero or negative id makes the Get methods return right after clearing.
    ''' </summary>
    Friend Property CliID() As Int32
        Get
            Return pCliID
        End Get
        Set(ByVal Value As Int32)
            pCliID = Value
        End Set
    End Property
    Friend Codice As String
    Friend RagSoc As String
    Friend NomeEsercizio As String
    Friend Indirizzo As String
    Friend Cap As String
    Friend Localita As String
    Friend Comune As String
    Friend Provincia As String
    Friend CFParIVA As String
    Friend CliFatt As Int32
    Friend DESTRagSoc As String
    Friend DESTIndirizzo As String
    Friend DESTCap As String
    Friend DESTLocalita As String
    Friend DESTComune As String
    Friend DESTProvincia As String
    ''' <summary>
    ''' Written by both GetDatiGenerali and GetDatiContabili from the same Clienti column, and reset
    ''' by both Clear methods. When it is true, GetDatiContabili replaces the payment code and the
    ''' instalment type.
    ''' </summary>
    Friend Nuovo As Boolean
    Friend Fido As Decimal

    'Dati Contabili
    Friend Attivita As Int16
    Friend ClasseCliente As String
    Friend TipoDocumento As String
    'PAGAMENTO TESTA
    Friend CodPagamento As String
    Friend Property DesPagamento As String
    Friend TipoRata As String
    Friend Accentrato As Boolean
    'IVA
    Friend EsenteIVA As Boolean
    Friend CodiceIVAEsente As Int16
    'PROVVIGIONI
    Friend Commissione As Decimal
    'CATEGORIA MERC (CATEGORIA PRODOTTO)
    Friend CatArt1 As Int32
    'LISTINO
    Friend ListinoCliente As String
    Friend IdxListinoUFF As Int16
    'SCONTI
    Friend ScontoTesta As Decimal
    Friend ScontoMerce As Decimal
    Friend TipoScontoMerce As Int16
    Friend SaldoContabile As Decimal
    'DEFINITI POI (PER ESCLUSIONI)
    Friend EsisteListinoCliente As Boolean
    ''' <summary>
    ''' This flag and EsisteListinoCliente are set only by LoadListinoCliente, and they keep their
    ''' previous values when it exits early because gTipoRecord is "1".
    ''' </summary>
    Friend ListinoClienteVincolante As Boolean
    'CAMPAGNE SCONTO
    Friend EsistePromoScontiCliente As Boolean

    'Selezione Documento TIPO CCT
    Friend RigaI As String
    Friend RigaII As String
    Friend RigaIII As String
    ''' <summary>
    ''' Holds "N" after ClearDatiCCT. Only the GetDati_CCT overload that takes an id reads it from
    ''' the database.
    ''' </summary>
    Friend StringaOCR As String

    Friend ClasseScontoCliente As Int16

    'Variabili di supporto
    Dim sql As String
    ''' <summary>
    ''' The command text, command and reader are shared by every query method and overwritten by
    ''' each call. On the normal path each method closes the reader and disposes the command before
    ''' it returns.
    ''' </summary>
    Dim cmdSql As SqlCeCommand
    Dim dr As SqlCeDataReader

#End Region

#Region "Procedure"

    ''' <summary>
    ''' Called first by GetDatiGenerali, so a missing row or a non-positive id leaves these fields
    ''' empty instead of holding the previous customer's values.
    ''' </summary>
    Friend Sub ClearDatiGENERALI()
        'Pulisce i Dati Generali
        Codice = ""
        RagSoc = ""
        NomeEsercizio = ""
        Indirizzo = ""
        Cap = ""
        Localita = ""
        Comune = ""
        Provincia = ""
        CFParIVA = ""
        CliFatt = 0
        DESTRagSoc = ""
        DESTIndirizzo = ""
        DESTCap = ""
        DESTLocalita = ""
        DESTComune = ""
        DESTProvincia = ""
        Nuovo = False
        Fido = 0

    End Sub
    ''' <summary>
    ''' Called first by GetDatiContabili. It also resets Nuovo, which ClearDatiGENERALI resets too.
    ''' </summary>
    Friend Sub ClearDatiCONTABILI()
        'Pulisce i dati contabili
        Attivita = 0
        ClasseCliente = ""
        TipoDocumento = ""
        CodPagamento = ""
        DesPagamento = ""
        TipoRata = ""
        Accentrato = False
        EsenteIVA = False
        ' -1 marks no article category, the same value GetDatiContabili uses when
        ' CategoriaArticolo1 is null.
        CatArt1 = -1
        ' "-1" is the no-price-list marker that LoadListinoCliente, GetPrezzoListinoCliente and
        ' LoadPromoScontiCliente test for.
        ListinoCliente = "-1"
        IdxListinoUFF = 0
        ScontoTesta = 0
        ScontoMerce = 0
        TipoScontoMerce = 0
        SaldoContabile = 0
        ClasseScontoCliente = 0
        CodiceIVAEsente = 0
        Commissione = 0
        Nuovo = False

    End Sub
    Friend Sub ClearDatiCCT()
        'Pulisce i dati del documenti tipo CCT
        RigaI = ""
        RigaII = ""
        RigaIII = ""
        ' StringaOCR defaults to "N" rather than empty, and the parameterless GetDati_CCT leaves
        ' it at that value.
        StringaOCR = "N"

    End Sub
    Friend Sub GetDatiGenerali()
        ClearDatiGENERALI()


        'Carica i dati generali del cliente
        If pCliID <= 0 Then Exit Sub

        ' pCliID is an Int32, so it is appended to the query as a number. Only the first row
        ' returned is read, and when there is no row the fields keep their cleared values.
        sql = "SELECT  Codice, RagioneSociale1, RagioneSociale2, Indirizzo, Cap, Localita, Comune, Provincia, CFParIVA, CliFatt, DESTRagSoc, DESTIndirizzo, DESTCap, DESTLocalita, DESTComune, DESTProvincia, Nuovo, Fido FROM Clienti WHERE Cliente = " & pCliID
        cmdSql = New SqlCeCommand(sql, Main.gConn)
        dr = cmdSql.ExecuteReader()

        If dr.Read Then
            Codice = Main.ChkNull(dr.Item("Codice"), "")
            ' Both company-name columns are trimmed, and RagioneSociale2 goes into NomeEsercizio.
            ' Codes such as Cap and Provincia are stored exactly as read.
            RagSoc = Trim(Main.ChkNull(dr.Item("RagioneSociale1"), ""))
            NomeEsercizio = Trim(Main.ChkNull(dr.Item("RagioneSociale2"), ""))
            Indirizzo = Trim(Main.ChkNull(dr.Item("Indirizzo"), ""))
            Cap = Main.ChkNull(dr.Item("Cap"), "")
            Localita = Main.ChkNull(dr.Item("Localita"), "")
            Comune = Main.ChkNull(dr.Item("Comune"), "")
            Provincia = Main.ChkNull(dr.Item("Provincia"), "")
            CFParIVA = Main.ChkNull(dr.Item("CFParIVA"), "")
            CliFatt = Main.ChkNull(dr.Item("CliFatt"), 0)

            ' The destination address mirrors the main address, and only the name and the street
            ' are trimmed.
            DESTRagSoc = Trim(Main.ChkNull(dr.Item("DESTRagSoc"), ""))
            DESTIndirizzo = Trim(Main.ChkNull(dr.Item("DESTIndirizzo"), ""))
            DESTCap = Main.ChkNull(dr.Item("DESTCap"), "")
            DESTLocalita = Main.ChkNull(dr.Item("DESTLocalita"), "")
            DESTComune = Main.ChkNull(dr.Item("DESTComune"), "")
            DESTProvincia = Main.ChkNull(dr.Item("DESTProvincia"), "")

            Nuovo = Main.ChkNull(dr.Item("Nuovo"), False)

            Fido = Main.ChkNull(dr.Item("Fido"), 0)
        End If

        ' The reader is closed before the command is disposed, so that the shared connection is
        ' free for the next query.
        dr.Close()
        cmdSql.Dispose()


    End Sub
    Friend Sub GetDatiContabili()
        ClearDatiCONTABILI()

        If pCliID <= 0 Then Exit Sub

        Try

            ' Clienti supplies the discounts and Nuovo. The inner join means ClientiAltro must
            ' have a row for the customer. Pagamenti is left-joined, so a payment code with no
            ' match there still returns the row, with Descrizione and TipoRata null.
            sql = "SELECT CA.Attivita, C.ScontoTesta, C.ScontoMerce, C.TipoScontoMerce, C.Nuovo, CA.Classe, CA.TipoDocumento, CA.Pagamento, CA.Accentrato, CA.EsenteIVA, CA.CategoriaArticolo1, CA.Listino, CA.IdxListinoUFF, CA.SaldoContabile, CA.CodiceIvaEsente, CA.Commissione, P.Descrizione, P.TipoRata, CA.ClasseScontoCliente FROM Clienti as C INNER JOIN ClientiAltro as CA ON CA.Cliente = C.Cliente LEFT OUTER JOIN Pagamenti as P ON P.Codice = CA.Pagamento WHERE C.Cliente = " & pCliID
            cmdSql = New SqlCeCommand(sql, Main.gConn)
            dr = cmdSql.ExecuteReader()

            If dr.Read() Then
                Attivita = Main.ChkNull(dr.Item("Attivita"), 0)

                ScontoTesta = Main.ChkNull(dr.Item("ScontoTesta"), 0)
                ScontoMerce = Main.ChkNull(dr.Item("ScontoMerce"), 0)
                TipoScontoMerce = Main.ChkNull(dr.Item("TipoScontoMerce"), 0)

                Nuovo = Main.ChkNull(dr.Item("Nuovo"), False)

                ClasseCliente = Main.ChkNull(dr.Item("Classe"), "")
                TipoDocumento = Trim(Main.ChkNull(dr.Item("TipoDocumento"), ""))
                CodPagamento = Main.ChkNull(dr.Item("Pagamento"), "")
                Accentrato = Main.ChkNull(dr.Item("Accentrato"), False)

                EsenteIVA = Main.ChkNull(dr.Item("EsenteIVA"), False)

                CatArt1 = Main.ChkNull(dr.Item("CategoriaArticolo1"), -1)

                ' Here and on ClasseScontoCliente the fallback is given as a Short, matching the
                ' Int16 fields.
                CodiceIVAEsente = Main.ChkNull(dr.Item("CodiceIvaEsente"), CShort(0))

                Commissione = Main.ChkNull(dr.Item("Commissione"), 0)

                ' Blank and all-zero list codes are both turned into the "-1" marker. Example: a
                ' stored " 000000 " is trimmed to "000000" and becomes "-1", and a null or empty
                ' value also ends as "-1".
                ListinoCliente = Trim(Main.ChkNull(dr.Item("Listino"), "-1"))
                If ListinoCliente = "" Then ListinoCliente = "-1"
                If ListinoCliente = "000000" Then ListinoCliente = "-1"
                IdxListinoUFF = Main.ChkNull(dr.Item("IdxListinoUFF"), 0)

                SaldoContabile = Main.ChkNull(dr.Item("SaldoContabile"), 0)

                DesPagamento = Main.ChkNull(dr.Item("Descrizione"), "")
                ' A null TipoRata, which includes a payment code with no Pagamenti row, falls back
                ' to "05".
                TipoRata = Main.ChkNull(dr.Item("TipoRata"), "05")
                'Modifica xche potrebbe dare porblemi
                ClasseScontoCliente = Main.ChkNull(dr.Item("ClasseScontoCliente"), Convert.ToInt16(0))

            End If

            dr.Close()
            cmdSql.Dispose()

            'IMPOSTA LE CARATTERISTICHE CONTABILI x i clienti nuovi...
            If Nuovo = True Then
                '...PAGAMENTO
                CodPagamento = Space(3)
                ' For a customer flagged new, the loaded payment data is replaced: CodPagamento
                ' becomes three spaces and TipoRata takes gTipoRataClienteNUOVO.
                TipoRata = gTipoRataClienteNUOVO
            End If

        Catch e As SqlCeException
            ' Errors are only shown in a message box, and the method returns normally. Fields
            ' assigned before the failure keep those values.
            MessageBox.Show("Cliente-GetDati. Errore:" & e.Message)
        Catch Ex As Exception
            MessageBox.Show("Cliente-GetDati. Errore:" & Ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Reads the first non-cancelled ConsegnaCT row for pCliID into the three text lines.
    ''' StringaOCR is not read here.
    ''' </summary>
    Friend Sub GetDati_CCT()
        ClearDatiCCT()

        If pCliID <= 0 Then Exit Sub

        sql = "SELECT RigaI, RigaII, RigaIII, StringaOCR FROM ConsegnaCT WHERE Cliente = " & pCliID & " AND Annullato = 0"
        cmdSql = New SqlCeCommand(sql, Main.gConn)
        dr = cmdSql.ExecuteReader()

        If dr.Read Then
            RigaI = Main.ChkNull(dr.Item("RigaI"), "")
            RigaII = Main.ChkNull(dr.Item("RigaII"), "")
            RigaIII = Main.ChkNull(dr.Item("RigaIII"), "")
        End If

        dr.Close()
        cmdSql.Dispose()

    End Sub
    ''' <summary>
    ''' Runs the same query keyed on the given id instead of pCliID, which stays unchanged. This
    ''' overload also loads StringaOCR, with "N" as the fallback.
    ''' </summary>
    Friend Sub GetDati_CCT(ByVal idFornitore As Int32)
        ClearDatiCCT()

        If idFornitore <= 0 Then Exit Sub

        sql = "SELECT RigaI, RigaII, RigaIII, StringaOCR FROM ConsegnaCT WHERE Cliente = " & idFornitore & " AND Annullato = 0"
        cmdSql = New SqlCeCommand(sql, Main.gConn)
        dr = cmdSql.ExecuteReader()

        If dr.Read Then
            RigaI = Main.ChkNull(dr.Item("RigaI"), "")
            RigaII = Main.ChkNull(dr.Item("RigaII"), "")
            RigaIII = Main.ChkNull(dr.Item("RigaIII"), "")
            StringaOCR = Main.ChkNull(dr.Item("StringaOCR"), "N")

        End If

        dr.Close()
        cmdSql.Dispose()

    End Sub
    ''' <summary>
    ''' Builds the customer's current price list as the table ListinoCliente in gDS and returns True
    ''' when it has rows. With ClearTable false an existing table is reused without a new query, so
    ''' the result depends on whatever was loaded earlier. Nothing is queried when gTipoRecord is
    ''' "1" or ListinoCliente is "-1".
    ''' </summary>
    Friend Function LoadListinoCliente(ByVal ClearTable As Boolean, ByVal SoloArtCaricati As Boolean, Optional ByVal OrderByCODICE As Boolean = True) As Boolean

        If ClearTable = True Then
            If gDS.Tables.Contains("ListinoCliente") Then gDS.Tables.Remove("ListinoCliente")
        End If

        LoadListinoCliente = False

        ' This exit happens after the optional table removal, so ClearTable still drops the cached
        ' table even when nothing is reloaded.
        If gTipoRecord = "1" Then Exit Function

        Dim dateParam As String
        If Not gDS.Tables.Contains("ListinoCliente") Then
            If ListinoCliente <> "-1" Then
                ' Builds a date literal of the form {d 'yyyy-MM-dd'} from gDataDocumenti, used for
                ' every date test. The query keeps list rows whose header period covers that date
                ' and whose DataInizioRiga is the latest one not after it for the same article.
                ' Progressivi is summed per article into TotQtaIniziale.
                dateParam = "{d '" & gDataDocumenti.ToString("yyyy") & "-" & gDataDocumenti.ToString("MM") & "-" & gDataDocumenti.ToString("dd") & "'}"

                'Testata
                sql = "SELECT A.Articolo, A.Codice, A.Descrizione, A.Barcode, LC.PrezzoNetto, LC.CausaleSconto1, LC.CausaleSconto2, LC.CausaleSconto3, LC.PercSconto1, LC.PercSconto2, LC.PercSconto3, LC.ListinoVincolante, SUM(P." & gNomeCampo_FiltroArtCaricati & ") as TotQtaIniziale, LC.FlagPrezzoNetto FROM Listini as LC INNER JOIN Articoli as A ON A.Articolo = LC.Articolo INNER JOIN Progressivi P ON P.Articolo = LC.Articolo WHERE LC.Annullato = 0 AND LC.Listino = '" & Replace(ListinoCliente, "'", "''") & "' AND LC.DataInizioTesta <= " & dateParam & " AND LC.DataFineTesta >= " & dateParam & " AND LC.DataInizioRiga IN (SELECT MAX(LCL.DataInizioRiga) FROM Listini as LCL WHERE LCL.Annullato = 0 AND LCL.Listino = '" & Replace(ListinoCliente, "'", "''") & "' AND LCL.DataInizioTesta <= " & dateParam & " AND LCL.DataFineTesta >= " & dateParam & " AND LCL.DataInizioRiga <= " & dateParam & " AND LCL.Articolo = A.Articolo GROUP BY LCL.Articolo)"
                'Dettaglio
                sql += " GROUP BY A.Articolo, A.Codice, A.Descrizione, A.Barcode, LC.PrezzoNetto, LC.CausaleSconto1, LC.CausaleSconto2, LC.CausaleSconto3, LC.PercSconto1, LC.PercSconto2, LC.PercSconto3, LC.ListinoVincolante, LC.FlagPrezzoNetto"

                ' When SoloArtCaricati is set, the HAVING clause keeps only articles whose summed
                ' Progressivi column, named by gNomeCampo_FiltroArtCaricati, is above zero. This
                ' filter is added only when gGiacenzaSuperabile is zero or below.
                If SoloArtCaricati Then
                    If gGiacenzaSuperabile > 0 Then
                    Else
                        sql += " HAVING SUM(P." & gNomeCampo_FiltroArtCaricati & ") > 0"
                    End If
                End If

                ' The sort order matters for ListinoClienteVincolante, which is read from the
                ' first row below.
                If OrderByCODICE Then
                    sql += " ORDER BY A.Codice"
                Else
                    sql += " ORDER BY A.Descrizione"
                End If
                LoadDSTable(gDS, sql, "ListinoCliente")
            End If

        End If

        ' ListinoClienteVincolante comes from the first row of the ordered table. An empty or
        ' missing table gives False for both the flag and the result.
        If gDS.Tables.Contains("ListinoCliente") Then
            If gDS.Tables("ListinoCliente").Rows.Count > 0 Then
                ListinoClienteVincolante = Main.ChkNull(gDS.Tables("ListinoCliente").Rows(0).Item("ListinoVincolante"), False)
            Else
                ListinoClienteVincolante = False
            End If
            LoadListinoCliente = (gDS.Tables("ListinoCliente").Rows.Count > 0)
        Else
            ListinoClienteVincolante = False
            LoadListinoCliente = False
        End If

        ' Records the outcome for later checks, including when the cached table was reused.
        EsisteListinoCliente = LoadListinoCliente

    End Function
    ''' <summary>
    ''' Looks up one article's net price in the given list on the date dOggi. It uses the same rule
    ''' as LoadListinoCliente (the latest row not after the date) but reads the database directly
    ''' instead of gDS. The parameter hides the ListinoCliente field, so any list code can be
    ''' queried. A result of 0 covers a list of "-1" or empty, no matching row and a null price.
    ''' </summary>
    Friend Function GetPrezzoListinoCliente(ByVal ListinoCliente As String, ByVal ArtID As Int32, ByVal dOggi As Date) As Decimal

        GetPrezzoListinoCliente = 0

        Dim dateParam As String

        If ListinoCliente <> "-1" And ListinoCliente <> "" Then

            dateParam = "{d '" & dOggi.ToString("yyyy") & "-" & dOggi.ToString("MM") & "-" & dOggi.ToString("dd") & "'}"

            'Testata
            sql = "SELECT LC.PrezzoNetto, LC.CausaleSconto1, LC.CausaleSconto2, LC.CausaleSconto3, LC.PercSconto1, LC.PercSconto2, LC.PercSconto3, LC.FlagPrezzoNetto FROM Listini as LC WHERE LC.Annullato = 0 AND LC.Listino = @Listino1 AND LC.Articolo = " & ArtID & " AND LC.DataInizioTesta <= " & dateParam & " AND LC.DataFineTesta >= " & dateParam & " AND LC.DataInizioRiga IN (SELECT MAX(LCL.DataInizioRiga) FROM Listini as LCL WHERE LCL.Annullato = 0 AND LCL.Listino = @Listino2 AND LCL.Articolo = " & ArtID & " AND LCL.DataInizioTesta <= " & dateParam & " AND LCL.DataFineTesta >= " & dateParam & " AND LCL.DataInizioRiga <= " & dateParam & " GROUP BY LCL.Articolo)"
            cmdSql = New SqlCeCommand(sql, Main.gConn)
            ' The list code goes in as two separate parameters because it appears in both the
            ' outer query and the subquery. The article id and the date are appended as text.
            cmdSql.Parameters.AddWithValue("@Listino1", ListinoCliente)
            cmdSql.Parameters.AddWithValue("@Listino2", ListinoCliente)
            dr = cmdSql.ExecuteReader()

            If dr.Read() Then
                GetPrezzoListinoCliente = Main.ChkNull(dr.Item("PrezzoNetto"), 0)
            End If

            ' The reader is closed and released before the command is disposed. Setting it to
            ' Nothing leaves no stale reader in the shared field.
            dr.Close()
            dr.Dispose()
            dr = Nothing
            cmdSql.Dispose()
        Else
            GetPrezzoListinoCliente = 0
        End If

    End Function
    ''' <summary>
    ''' Builds the table PromoScontiCliente in gDS from the discount-campaign rows active on
    ''' gDataDocumenti that apply to this customer, and returns True when there are any. Caching,
    ''' ClearTable and the gTipoRecord exit work as in LoadListinoCliente. Unlike that function, it
    ''' also runs when the customer has no price list.
    ''' </summary>
    Friend Function LoadPromoScontiCliente(ByVal ClearTable As Boolean, ByVal SoloArtCaricati As Boolean, Optional ByVal OrderByCODICE As Boolean = True) As Boolean

        If ClearTable = True Then
            If gDS.Tables.Contains("PromoScontiCliente") Then gDS.Tables.Remove("PromoScontiCliente")
        End If

        LoadPromoScontiCliente = False

        If gTipoRecord = "1" Then Exit Function

        Dim dateParam As String
        Dim classCliParam As String
        Dim classCliParamNew As String
        Dim clasCliParamOnlyClasse As String
        Dim listiniCompTestParam As String
        If Not gDS.Tables.Contains("PromoScontiCliente") Then

            dateParam = "{d '" & gDataDocumenti.ToString("yyyy") & "-" & gDataDocumenti.ToString("MM") & "-" & gDataDocumenti.ToString("dd") & "'}"

            ' A campaign row applies to the customer in one of three ways: rows for this customer
            ' id, rows with customer 0 for the customer's class, and rows with customer 0 and an
            ' empty class. Each later way is used only when no more specific active row exists for
            ' the same article.
            classCliParam = "CS.Cliente = " & pCliID

            'X GESTIRE ANCHE GLI SCONTI CHE HANNO CLIENTE = 0 E CLASSE = CLASSE DEL CLIENTE
            classCliParamNew = "(CS.Cliente = 0 AND CS.ClasseCliente = '" & Replace(ClasseCliente, "'", "''") & "' AND NOT EXISTS (SELECT 1 FROM CampagneScontiRighe as CSR INNER JOIN CampagneScontiTeste as CST ON CST.CampagneScontoTesta = CSR.CampagneScontoTesta WHERE CST.Datainizio <= " & dateParam & " AND CST.Datafine >= " & dateParam & " AND CSR.Annullato = 0 AND CSR.Cliente = " & pCliID & " AND CSR.Articolo = A.Articolo"
            ' With gModoPSP 1 and a customer price list, the NOT EXISTS check counts only customer
            ' rows from campaigns with EscludiListiniClienti = 0, matching the outer filter added
            ' later.
            If gModoPSP = 1 AndAlso ListinoCliente <> "-1" Then classCliParamNew += " AND CST.EscludiListiniClienti = 0"
            classCliParamNew += "))"

            ' Example: an article has an active customer row, a row for the customer's class and a
            ' row with an empty class. The class branch drops the class row and this branch drops
            ' the generic row, so only the customer row is loaded. Without the customer row, the
            ' class row is loaded and the generic row is still dropped.
            clasCliParamOnlyClasse = "(CS.Cliente = 0 AND CS.ClasseCliente = '' AND NOT EXISTS (SELECT 1 FROM CampagneScontiRighe as CSRI INNER JOIN CampagneScontiTeste as CSTE ON CSTE.CampagneScontoTesta = CSRI.CampagneScontoTesta WHERE CSTE.Datainizio <= " & dateParam & " AND CSTE.Datafine >= " & dateParam & " AND CSRI.Annullato = 0 AND ((CSRI.Cliente = " & pCliID & " AND CSRI.Articolo = A.Articolo) OR (CSRI.ClasseCliente= '" & Replace(ClasseCliente, "'", "''") & "' AND CSRI.Articolo = A.Articolo))"
            If gModoPSP = 1 AndAlso ListinoCliente <> "-1" Then clasCliParamOnlyClasse += " AND CSTE.EscludiListiniClienti = 0"
            clasCliParamOnlyClasse += "))"

            listiniCompTestParam = ""

            ' With gModoPSP 2 and a customer price list, campaign rows are dropped for any article
            ' that has a current row in that list, so the list price takes precedence.
            If gModoPSP = 2 Then
                If ListinoCliente <> "-1" Then
                    listiniCompTestParam = "AND NOT EXISTS (SELECT 1 FROM Listini as LPC WHERE LPC.Listino = '" & Replace(ListinoCliente, "'", "''") & "' AND LPC.Articolo = CS.Articolo AND LPC.Annullato = 0 AND LPC.DataInizioTesta <= " & dateParam & " AND LPC.DataFineTesta >= " & dateParam & " AND LPC.DataInizioRiga IN (SELECT MAX(LCL.DataInizioRiga) FROM Listini as LCL WHERE LCL.Listino = '" & Replace(ListinoCliente, "'", "''") & "' AND LCL.Articolo = CS.Articolo AND LCL.Annullato = 0 AND LCL.DataInizioTesta <= " & dateParam & " AND LCL.DataFineTesta >= " & dateParam & " AND LCL.DataInizioRiga <= " & dateParam & " GROUP BY LCL.Articolo))"
                End If
            End If

            'Testata
            sql = "SELECT A.Articolo, A.Codice, A.Descrizione, A.Barcode, CS.PrezzoNetto, CS.CausaleSconto1, CS.CausaleSconto2, CS.CausaleSconto3, CS.PercSconto1, CS.PercSconto2, CS.PercSconto3, CS.QtaMinima, CS.PrendiX, CS.PaghiY, CT.CampagneScontoTesta as TestaID, CT.CampagnaSconto as TestaCod, CT.Descrizione as TestaDes, SUM(P." & gNomeCampo_FiltroArtCaricati & ") as TotQtaIniziale FROM CampagneScontiRighe as CS INNER JOIN CampagneScontiTeste as CT ON CT.CampagneScontoTesta = CS.CampagneScontoTesta INNER JOIN Articoli as A ON A.Articolo = CS.Articolo INNER JOIN Progressivi P ON P.Articolo = CS.Articolo WHERE CT.Datainizio <= " & dateParam & " AND CT.Datafine >= " & dateParam & " AND CS.Annullato = 0 AND (" & classCliParam & " OR " & classCliParamNew & " OR " & clasCliParamOnlyClasse & ")" & listiniCompTestParam
            ' With gModoPSP 1 and a customer price list, only campaigns with EscludiListiniClienti
            ' = 0 are kept.
            If gModoPSP = 1 AndAlso ListinoCliente <> "-1" Then sql += " AND (CT.EscludiListiniClienti = 0)"
            'Dettaglio
            sql += " GROUP BY A.Articolo, A.Codice, A.Descrizione, A.Barcode, CS.PrezzoNetto, CS.CausaleSconto1, CS.CausaleSconto2, CS.CausaleSconto3, CS.PercSconto1, CS.PercSconto2, CS.PercSconto3, CS.QtaMinima, CS.PrendiX, CS.PaghiY, CT.CampagneScontoTesta, CT.CampagnaSconto, CT.Descrizione"

            ' Here the stock filter is applied whenever SoloArtCaricati is set, whatever the value
            ' of gGiacenzaSuperabile.
            If SoloArtCaricati Then
                sql += " HAVING SUM(P." & gNomeCampo_FiltroArtCaricati & ") > 0"
            End If

            If OrderByCODICE Then
                sql += " ORDER BY A.Codice"
            Else
                sql += " ORDER BY A.Descrizione"
            End If
            LoadDSTable(gDS, sql, "PromoScontiCliente")


        End If

        ' The result reflects the table as it now stands, whether it was just loaded or reused
        ' from the cache.
        If gDS.Tables.Contains("PromoScontiCliente") Then
            LoadPromoScontiCliente = (gDS.Tables("PromoScontiCliente").Rows.Count > 0)
        Else
            LoadPromoScontiCliente = False
        End If

        ' Stores the outcome, but the early exit on gTipoRecord "1" leaves this flag unchanged.
        EsistePromoScontiCliente = LoadPromoScontiCliente

    End Function

#End Region

End Class
