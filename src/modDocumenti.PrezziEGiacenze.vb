Imports System.Data.SqlServerCe

Partial Module modDocumenti

    ''' <summary>
    ''' Price, discounts and discount campaign of the article being edited for the current customer:
    ''' filled by PrezzoScontoArticolo_Nuovo / PrezzoScontoArticolo_TR2, read by frmQtaArticolo.
    ''' </summary>
    Friend PS As Main.structurePS

#Region "Prezzi e sconti"

    ''' <summary>
    ''' New discount scheme (NuoviSconti = "S"). The price of the customer's list, or of the article;
    ''' unless the list price is net, the most specific row of Sconti for the customer (or its discount
    ''' class) and the article (or its class); then the valid discount campaign. frmQtaArticolo takes
    ''' these values as they are, so a campaign with no minimum quantity and no X-for-Y is applied here;
    ''' one with a minimum quantity stays in PS.CampagnaSconto and the form applies it when the quantity
    ''' reaches it. With NuoviScontiCumulativi = "S" the new discounts follow those of the list in the
    ''' free slots, with "N" they replace them.
    ''' </summary>
    Friend Sub PrezzoScontoArticolo_Nuovo(ByVal Cliente As Integer, ByVal Articolo As Integer)
        Dim ClasseArticolo As Short
        Dim InListino As Boolean = PrezzoListinoArticolo(Articolo, ClasseArticolo)
        Dim Cumulativi As Boolean = (gNuoviScontiCumulativi = "S")

        If Not PS.FlagPrezzoNetto Then
            Using Rdr As SqlCeDataReader = NuovoComando("SELECT PercSconto1, PercSconto2, PercSconto3 FROM Sconti " & _
                    "WHERE Annullato = 0 AND DaQuantita <= 1 " & _
                    "AND (IdCliente = @Cliente OR (IdCliente = 0 AND ClasseScontoCliente = @ClasseCliente)) " & _
                    "AND (IdArticolo = @Articolo OR (IdArticolo = 0 AND ClasseScontoArticolo = @ClasseArticolo)) " & _
                    "ORDER BY IdCliente DESC, IdArticolo DESC", _
                    "@Cliente", Cliente, "@ClasseCliente", gCliente.ClasseScontoCliente, "@Articolo", Articolo, "@ClasseArticolo", ClasseArticolo).ExecuteReader
                If Rdr.Read Then
                    AggiungiSconti(New String() {"", "", ""}, New Decimal() {ChkNull(Rdr("PercSconto1"), 0D), ChkNull(Rdr("PercSconto2"), 0D), ChkNull(Rdr("PercSconto3"), 0D)}, Not Cumulativi)
                End If
            End Using
        End If

        CampagnaScontoArticolo(Cliente, Articolo, InListino)
        With PS.CampagnaSconto
            If .ID <> 0 And .QtaMinima = 0 And Not (.PrendiX > 0 And .PaghiY > 0) And (Not gCliente.Nuovo Or gPromoClienteNUOVO) Then
                If .Prezzo > 0 And .Prezzo < PS.Prezzo Then PS.Prezzo = .Prezzo
                AggiungiSconti(New String() {.CausaleSconto1, .CausaleSconto2, .CausaleSconto3}, New Decimal() {.Sconto1, .Sconto2, .Sconto3}, Not Cumulativi)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Discount scheme of record type 2 (NuoviSconti = "N"). The price of the customer's list, or of
    ''' the article; unless the list price is net, the customer's discount of ScontiClientiArticoli for
    ''' the article, or else for its discount group, in the first free slot; the valid discount
    ''' campaign in PS.CampagnaSconto, which frmQtaArticolo applies.
    ''' </summary>
    Friend Sub PrezzoScontoArticolo_TR2(ByVal Articolo As Integer, ByVal GruppoSconti As String)
        Dim ClasseArticolo As Short
        Dim InListino As Boolean = PrezzoListinoArticolo(Articolo, ClasseArticolo)

        If Not PS.FlagPrezzoNetto Then
            Dim Sconto As Object = NuovoComando("SELECT PercSconto FROM ScontiClientiArticoli " & _
                    "WHERE Annullato = 0 AND Cliente = @Cliente AND (Articolo = @Articolo OR (Articolo = 0 AND GruppoArtSconti = @Gruppo)) " & _
                    "ORDER BY Articolo DESC", _
                    "@Cliente", gCliente.CliID, "@Articolo", Articolo, "@Gruppo", If(GruppoSconti, "")).ExecuteScalar
            AggiungiSconti(New String() {""}, New Decimal() {ChkNull(Sconto, 0D)}, False)
        End If

        CampagnaScontoArticolo(gCliente.CliID, Articolo, InListino)
    End Sub

    ''' <summary>
    ''' Clears PS and sets its price: PrezzoNetto of the article with record type 1, otherwise the
    ''' official list PrezzoUFF1..5 chosen by the customer's IdxListinoUFF (PrezzoUFF1 for none, or
    ''' with ListinoBase = 1); the row of the customer's list valid on the document date, the latest
    ''' by DataInizioRiga, replaces it and gives its discounts and FlagPrezzoNetto. True when the
    ''' customer's list has the article.
    ''' </summary>
    Private Function PrezzoListinoArticolo(ByVal Articolo As Integer, ByRef ClasseArticolo As Short) As Boolean
        PS = New Main.structurePS
        AggiungiSconti(New String() {}, New Decimal() {}, True)
        PS.TipoSconto1 = "" : PS.TipoSconto2 = "" : PS.TipoSconto3 = ""
        With PS.CampagnaSconto
            .Codice = "" : .Descrizione = ""
            .CausaleSconto1 = "" : .CausaleSconto2 = "" : .CausaleSconto3 = ""
            .TipoSconto1 = "" : .TipoSconto2 = "" : .TipoSconto3 = ""
        End With

        Dim Idx As Integer = gCliente.IdxListinoUFF
        If gListinoBase = 1 Or Idx < 1 Or Idx > 5 Then Idx = 1
        Using Rdr As SqlCeDataReader = NuovoComando("SELECT * FROM Articoli WHERE Articolo = @Articolo", "@Articolo", Articolo).ExecuteReader
            If Rdr.Read Then
                PS.Prezzo = ChkNull(Rdr(If(gTipoRecord = "1", "PrezzoNetto", "PrezzoUFF" & Idx)), 0D)
                ClasseArticolo = ChkNull(Rdr("ClasseScontoArticolo"), 0S)
            End If
        End Using

        If gCliente.CliID <= 0 OrElse ChkNull(gCliente.ListinoCliente, "-1") = "-1" Then Return False
        Using Rdr As SqlCeDataReader = NuovoComando("SELECT PrezzoNetto, CausaleSconto1, CausaleSconto2, CausaleSconto3, PercSconto1, PercSconto2, PercSconto3, FlagPrezzoNetto " & _
                "FROM Listini WHERE Annullato = 0 AND Listino = @Listino AND Articolo = @Articolo " & _
                "AND DataInizioTesta <= @Data AND DataFineTesta >= @Data AND DataInizioRiga <= @Data ORDER BY DataInizioRiga DESC", _
                "@Listino", gCliente.ListinoCliente, "@Articolo", Articolo, "@Data", gDataDocumenti.Date).ExecuteReader
            If Not Rdr.Read Then Return False
            PS.Prezzo = ChkNull(Rdr("PrezzoNetto"), 0D)
            AggiungiSconti(New String() {ChkNull(Rdr("CausaleSconto1"), "").Trim, ChkNull(Rdr("CausaleSconto2"), "").Trim, ChkNull(Rdr("CausaleSconto3"), "").Trim}, _
                           New Decimal() {ChkNull(Rdr("PercSconto1"), 0D), ChkNull(Rdr("PercSconto2"), 0D), ChkNull(Rdr("PercSconto3"), 0D)}, True)
            PS.FlagPrezzoNetto = ChkNull(Rdr("FlagPrezzoNetto"), False)
        End Using
        Return True
    End Function

    ''' <summary>
    ''' The discount campaign of the article valid on the document date into PS.CampagnaSconto: the
    ''' customer's own row first, then one for its class, then one for everybody. As in
    ''' clCliente.LoadPromoScontiCliente, with ModoPSP = 1 a customer with a list gets no campaign
    ''' marked EscludiListiniClienti, with ModoPSP = 2 an article of the customer's list gets none.
    ''' </summary>
    Private Sub CampagnaScontoArticolo(ByVal Cliente As Integer, ByVal Articolo As Integer, ByVal InListino As Boolean)
        If Cliente <= 0 Or (gModoPSP = 2 And InListino) Then Exit Sub
        Dim SQL As String = "SELECT CT.CampagneScontoTesta, CT.CampagnaSconto, CT.Descrizione, CS.PrezzoNetto, CS.CausaleSconto1, CS.CausaleSconto2, CS.CausaleSconto3, " & _
            "CS.PercSconto1, CS.PercSconto2, CS.PercSconto3, CS.QtaMinima, CS.PrendiX, CS.PaghiY " & _
            "FROM CampagneScontiRighe AS CS INNER JOIN CampagneScontiTeste AS CT ON CT.CampagneScontoTesta = CS.CampagneScontoTesta " & _
            "WHERE CT.DataInizio <= @Data AND CT.DataFine >= @Data AND CS.Annullato = 0 AND CS.Articolo = @Articolo " & _
            "AND (CS.Cliente = @Cliente OR (CS.Cliente = 0 AND (CS.ClasseCliente = @Classe OR CS.ClasseCliente = '')))"
        If gModoPSP = 1 And ChkNull(gCliente.ListinoCliente, "-1") <> "-1" Then SQL &= " AND CT.EscludiListiniClienti = 0"
        SQL &= " ORDER BY CS.Cliente DESC, CS.ClasseCliente DESC"
        Using Rdr As SqlCeDataReader = NuovoComando(SQL, "@Data", gDataDocumenti.Date, "@Articolo", Articolo, "@Cliente", Cliente, "@Classe", ChkNull(gCliente.ClasseCliente, "")).ExecuteReader
            If Rdr.Read Then
                With PS.CampagnaSconto
                    .ID = Convert.ToInt32(Rdr("CampagneScontoTesta"))
                    .Codice = ChkNull(Rdr("CampagnaSconto"), "").Trim
                    .Descrizione = ChkNull(Rdr("Descrizione"), "").Trim
                    .Prezzo = ChkNull(Rdr("PrezzoNetto"), 0D)
                    .CausaleSconto1 = ChkNull(Rdr("CausaleSconto1"), "").Trim
                    .CausaleSconto2 = ChkNull(Rdr("CausaleSconto2"), "").Trim
                    .CausaleSconto3 = ChkNull(Rdr("CausaleSconto3"), "").Trim
                    .Sconto1 = ChkNull(Rdr("PercSconto1"), 0D)
                    .Sconto2 = ChkNull(Rdr("PercSconto2"), 0D)
                    .Sconto3 = ChkNull(Rdr("PercSconto3"), 0D)
                    .QtaMinima = ChkNull(Rdr("QtaMinima"), 0D)
                    .PrendiX = ChkNull(Rdr("PrendiX"), 0S)
                    .PaghiY = ChkNull(Rdr("PaghiY"), 0S)
                End With
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Puts each non-zero discount, with its reason, into the first free slot of PS; Sostituisci
    ''' empties the three slots first. Discounts with no free slot left are dropped.
    ''' </summary>
    Private Sub AggiungiSconti(ByVal Causali() As String, ByVal Sconti() As Decimal, ByVal Sostituisci As Boolean)
        If Sostituisci Then
            PS.CausaleSconto1 = "" : PS.CausaleSconto2 = "" : PS.CausaleSconto3 = ""
            PS.Sconto1 = 0 : PS.Sconto2 = 0 : PS.Sconto3 = 0
        End If
        For i As Integer = 0 To Sconti.Length - 1
            If Sconti(i) = 0 Then Continue For
            If PS.Sconto1 = 0 Then
                PS.Sconto1 = Sconti(i) : PS.CausaleSconto1 = If(Causali(i), "")
            ElseIf PS.Sconto2 = 0 Then
                PS.Sconto2 = Sconti(i) : PS.CausaleSconto2 = If(Causali(i), "")
            ElseIf PS.Sconto3 = 0 Then
                PS.Sconto3 = Sconti(i) : PS.CausaleSconto3 = If(Causali(i), "")
            End If
        Next
    End Sub

#End Region

#Region "Totali di riga"

    ''' <summary>
    ''' Amounts of a row. ValoreLordo = price x quantity; the three discounts are taken one after the
    ''' other on what the previous ones left (with Sconto1aValore = 1 the first is an amount per unit),
    ''' their amounts go to ValoreSconto1..3. ImportoNonIvato is the net amount and ImponibileIVA the
    ''' base of the VAT: a gift row (causale 2) is worth nothing, its VAT is charged when
    ''' RecuperoIVAOmaggi is set and the article is not a gadget ("O"); a goods-discount row (causale 3)
    ''' is worth nothing; an exempt customer has no VAT base. Amounts are rounded to the cent.
    ''' TipoValorizzazione (automatic "S" or manual "M" pricing of the document type) leaves the
    ''' arithmetic unchanged.
    ''' </summary>
    Friend Sub Calcola_TotaliRiga(ByVal TipoArticolo As String, ByVal TipoRiga As String, ByVal EsenteIVA As Boolean, ByVal PrezzoUnitario As Decimal, ByVal Quantita As Decimal, ByVal Sconto1 As Decimal, ByVal Sconto2 As Decimal, ByVal Sconto3 As Decimal, ByVal TipoValorizzazione As String, ByRef ValoreLordo As Decimal, ByRef ImportoNonIvato As Decimal, ByRef ImponibileIVA As Decimal, ByRef ValoreSconto1 As Decimal, ByRef ValoreSconto2 As Decimal, ByRef ValoreSconto3 As Decimal)
        ValoreLordo = RoundCent(PrezzoUnitario * Quantita, 2)
        If gSconto1aValore = 1 Then
            ValoreSconto1 = RoundCent(Sconto1 * Quantita, 2)
        Else
            ValoreSconto1 = RoundCent(ValoreLordo * Sconto1 / 100, 2)
        End If
        ValoreSconto2 = RoundCent((ValoreLordo - ValoreSconto1) * Sconto2 / 100, 2)
        ValoreSconto3 = RoundCent((ValoreLordo - ValoreSconto1 - ValoreSconto2) * Sconto3 / 100, 2)
        Dim Netto As Decimal = ValoreLordo - ValoreSconto1 - ValoreSconto2 - ValoreSconto3

        If TipoRiga = gCausaleRiga(gCausale.Omaggio).TipoRiga Then
            ImportoNonIvato = 0
            ImponibileIVA = If(gRecuperoIVAOmaggi And TipoArticolo <> "O", Netto, 0D)
        ElseIf TipoRiga = gCausaleRiga(gCausale.ScontoMerce).TipoRiga Then
            ImportoNonIvato = 0
            ImponibileIVA = 0
        Else
            ImportoNonIvato = Netto
            ImponibileIVA = Netto
        End If
        If EsenteIVA Then ImponibileIVA = 0
    End Sub

    ''' <summary>
    ''' The row amount with its VAT: the VAT on ImponibileIVA, rounded to the cent, is added only for
    ''' document types that manage VAT.
    ''' </summary>
    Friend Function Calcola_ImportoIvato(ByVal ImportoNonIvato As Decimal, ByVal ImponibileIVA As Decimal, ByVal AliquotaIVA As Decimal, ByVal GestioneIVA As Boolean) As Decimal
        If Not GestioneIVA Then Return ImportoNonIvato
        Return ImportoNonIvato + RoundCent(ImponibileIVA * AliquotaIVA / 100, 2)
    End Function

#End Region

#Region "Giacenze"

    ''' <summary>
    ''' Moves the stock of the article and lot (Progressivi, row made when missing) for a document row:
    ''' Movimento of the row's causale x SegnoScarico of the document x Quantita, the other way round
    ''' when Ripristino. The available quantity takes the movement; for the causali of sales and
    ''' returns its opposite goes to the quantity to reorder, for the truck load to the progressive
    ''' load. Gadget gifts (TipoOmaggio "2") move stock only with GiacenzeGadget. The arguments come as
    ''' the caller writes them for SQL (Quantita with a dot).
    ''' </summary>
    Friend Sub GiacenzaArticolo(ByVal TipoRiga As String, ByVal TipoOmaggio As String, ByVal Articolo As String, ByVal Lotto As String, ByVal Quantita As String, ByVal SegnoScarico As Integer, ByVal Ripristino As Boolean)
        If TipoOmaggio.Trim = "2" And Not gGiacenzeGadget Then Exit Sub
        Dim k As Integer
        For k = gCausale.First_Causale To gCausale.Last_Causale
            If gCausaleRiga(k).TipoRiga = TipoRiga.Trim Then Exit For
        Next
        If k > gCausale.Last_Causale Then Exit Sub
        Dim Qta As Decimal = CDec(Val(Quantita)) * gCausaleRiga(k).Movimento * SegnoScarico * If(Ripristino, -1, 1)
        If Qta = 0 Then Exit Sub

        If ChkNull(NuovoComando("SELECT COUNT(*) FROM Progressivi WHERE Articolo = @Articolo AND Lotto = @Lotto", "@Articolo", CInt(Val(Articolo)), "@Lotto", Lotto).ExecuteScalar, 0D) = 0 Then
            NuovoComando("INSERT INTO Progressivi " & _
                "(Articolo, Lotto, QtaIniziale, QtaDisponibile, QtaCarico, QtaRiordino, CaricatoProgressivo, QtaMovMercePositiva, QtaMovMerceNegativa, QtaInventarioPositiva, QtaInventarioNegativa) " & _
                "VALUES (@Articolo, @Lotto, 0, 0, 0, 0, 0, 0, 0, 0, 0)", "@Articolo", CInt(Val(Articolo)), "@Lotto", Lotto).ExecuteNonQuery()
        End If
        NuovoComando("UPDATE Progressivi SET QtaDisponibile = QtaDisponibile + @Qta, QtaRiordino = QtaRiordino - @Riordino, CaricatoProgressivo = CaricatoProgressivo + @Caricato " & _
            "WHERE Articolo = @Articolo AND Lotto = @Lotto", _
            "@Qta", Qta, "@Riordino", If(k <= gCausale.ResoV, Qta, 0D), "@Caricato", If(k = gCausale.CaricoCamion, Qta, 0D), _
            "@Articolo", CInt(Val(Articolo)), "@Lotto", Lotto).ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Before a stored document is written again: gives back the stock its stored rows took. A credit
    ''' note ("N") inverts the sign, as its rows are written with.
    ''' </summary>
    Friend Sub RipristinaGiacenze(ByVal DocumentoTesta As Integer, ByVal SegnoScarico As Integer, ByVal TipoDocumento As String)
        If TipoDocumento = "N" Then SegnoScarico = -SegnoScarico
        Dim DS As New DataSet
        Dim DA As New SqlCeDataAdapter("SELECT TipoRiga, TipoOmaggio, Articolo, Lotto, Quantita1 FROM DocumentiRighe WHERE DocumentoTesta = @DocumentoTesta", gConn)
        DA.SelectCommand.Parameters.AddWithValue("@DocumentoTesta", DocumentoTesta)
        DA.Fill(DS, "Righe")
        DA.Dispose()
        For Each Riga As DataRow In DS.Tables("Righe").Rows
            GiacenzaArticolo(ChkNull(Riga("TipoRiga"), ""), ChkNull(Riga("TipoOmaggio"), ""), Convert.ToString(Riga("Articolo")), ChkNull(Riga("Lotto"), ""), _
                             SQLDoubleP(ChkNull(Riga("Quantita1"), 0D), 3), SegnoScarico, True)
        Next
    End Sub

    ''' <summary>Available quantity of the article: of one lot, or of all its lots when Lotto is "".</summary>
    Friend Function CalcolaGiacenza(ByVal Articolo As Integer, ByVal Lotto As String) As Decimal
        If Lotto = "" Then
            Return ChkNull(NuovoComando("SELECT SUM(QtaDisponibile) FROM Progressivi WHERE Articolo = @Articolo", "@Articolo", Articolo).ExecuteScalar, 0D)
        End If
        Return ChkNull(NuovoComando("SELECT SUM(QtaDisponibile) FROM Progressivi WHERE Articolo = @Articolo AND Lotto = @Lotto", "@Articolo", Articolo, "@Lotto", Lotto).ExecuteScalar, 0D)
    End Function

    ''' <summary>
    ''' Marks a gift campaign (-1: every campaign) available when each of its gift articles has the
    ''' quantity of its row among the loaded stock, unavailable otherwise.
    ''' </summary>
    Friend Sub GiacenzaCampagneOmaggi(ByVal CampagnaOmaggiTesta As Integer)
        Dim Esaurite As New List(Of Integer)
        Using Rdr As SqlCeDataReader = NuovoComando("SELECT R.CampagnaOmaggiTesta, R.CampagnaOmaggiRiga, R.Quantita, SUM(P." & gNomeCampo_FiltroArtCaricati & ") AS Giacenza " & _
                "FROM CampagneOmaggiRighe AS R LEFT OUTER JOIN Progressivi AS P ON P.Articolo = R.Articolo " & _
                "WHERE R.Annullato = 0 AND R.TipoRiga = @TipoRiga GROUP BY R.CampagnaOmaggiTesta, R.CampagnaOmaggiRiga, R.Quantita", _
                "@TipoRiga", CStr(gCausaleRiga(CausaleRiga.MI).TipoRiga)).ExecuteReader
            While Rdr.Read
                If ChkNull(Rdr("Giacenza"), 0D) < ChkNull(Rdr("Quantita"), 0D) Then Esaurite.Add(Convert.ToInt32(Rdr("CampagnaOmaggiTesta")))
            End While
        End Using
        Dim Teste As New List(Of Integer)
        If CampagnaOmaggiTesta = -1 Then
            Using Rdr As SqlCeDataReader = NuovoComando("SELECT CampagnaOmaggiTesta FROM CampagneOmaggiTeste").ExecuteReader
                While Rdr.Read
                    Teste.Add(Convert.ToInt32(Rdr("CampagnaOmaggiTesta")))
                End While
            End Using
        Else
            Teste.Add(CampagnaOmaggiTesta)
        End If
        For Each Testa As Integer In Teste
            NuovoComando("UPDATE CampagneOmaggiTeste SET Disponibile = @Disponibile WHERE CampagnaOmaggiTesta = @Testa", _
                         "@Disponibile", Not Esaurite.Contains(Testa), "@Testa", Testa).ExecuteNonQuery()
        Next
    End Sub

#End Region

#Region "Categorie articoli"

    ''' <summary>
    ''' True when CategorieArticolo1 has no ordinary category (Normali) or none of the special ones
    ''' -99..-95 (frequent items, assortment, gift and discount campaigns, all articles).
    ''' </summary>
    Friend Function CatArt1Empty(ByVal Normali As Boolean) As Boolean
        Return ChkNull(NuovoComando("SELECT COUNT(*) FROM CategorieArticolo1 WHERE CategoriaArticolo1 " & If(Normali, "NOT ", "") & "BETWEEN @Prima AND @Ultima", _
                                    "@Prima", CATART_PRIORITARI, "@Ultima", CATART_ELENCOARTICOLI).ExecuteScalar, 0D) = 0
    End Function

    ''' <summary>True when CategorieArticolo2 has no row.</summary>
    Friend Function CatArt2Empty() As Boolean
        Return ChkNull(EseguiSQL("SELECT COUNT(*) FROM CategorieArticolo2", True), 0D) = 0
    End Function

#End Region

    ''' <summary>A command on gConn with its parameters given as name, value, name, value...</summary>
    Private Function NuovoComando(ByVal SQL As String, ByVal ParamArray Parametri() As Object) As SqlCeCommand
        NuovoComando = New SqlCeCommand(SQL, gConn)
        For i As Integer = 0 To Parametri.Length - 2 Step 2
            NuovoComando.Parameters.AddWithValue(CStr(Parametri(i)), Parametri(i + 1))
        Next
    End Function

End Module
