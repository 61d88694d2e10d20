Imports Dorvalin

''' <summary>
''' J18b: the price, discounts and discount campaign frmQtaArticolo gets from modDocumenti for the
''' customer of the document, and the row and VAT totals of the rows (Calcola_TotaliRiga /
''' Calcola_ImportoIvato as frmQtaArticolo, frmDocumentiRighe and the prints call them).
''' Customer 7 (list L1, class AB, official list 3, discount class 5), article 1 (PrezzoUFF1 10,
''' PrezzoUFF3 9, discount class 4); documents dated 15/03/2024 in the afternoon.
''' </summary>
Public Class PrezziTests

    ''' <summary>
    ''' Each test starts on a fresh database and sets the globals that price lookup and row totals
    ''' read, so the tests do not depend on each other's order. The document date 15/03/2024 decides
    ''' which list rows and campaigns are in force below.
    ''' </summary>
    Public Sub New()
        Ambiente.NuovoDatabase()
        gTipoRecord = "2"
        gDataDocumenti = #3/15/2024 4:30:00 PM#
        gListinoBase = 0
        gModoPSP = 1
        gNuoviScontiCumulativi = "S"
        gPromoClienteNUOVO = True
        gSconto1aValore = 0
        gRecuperoIVAOmaggi = True
        ' Customer 7 gets list L1, class AB, official list index 3 and discount class 5. Article 1
        ' gets PrezzoUFF1 10, PrezzoUFF3 9 and discount class 4.
        EseguiSQL("INSERT INTO Clienti (Cliente, Nuovo) VALUES (7, 0)")
        EseguiSQL("INSERT INTO ClientiAltro (Cliente, Listino, Classe, IdxListinoUFF, ClasseScontoCliente) VALUES (7, 'L1', 'AB', 3, 5)")
        EseguiSQL("INSERT INTO Articoli (Articolo, PrezzoNetto, PrezzoUFF1, PrezzoUFF3, ClasseScontoArticolo) VALUES (1, 11, 10, 9, 4)")
        ' CliID is set before GetDatiContabili, which runs after the customer rows above exist.
        gCliente = New clCliente
        gCliente.CliID = 7
        gCliente.GetDatiContabili()
    End Sub

    ''' <summary>
    ''' Adds one L1 row for article 1 under a header valid for all of 2024. Only the row start
    ''' InizioRiga (yyyyMMdd) varies. Prezzo and Sconto go into the SQL as written, so decimals take
    ''' a dot, e.g. "8.5". PrezzoNetto is 0 or 1.
    ''' </summary>
    Private Sub Listino(ByVal Prezzo As String, ByVal InizioRiga As String, ByVal Sconto As String, ByVal PrezzoNetto As Integer)
        EseguiSQL("INSERT INTO Listini (Listino, Annullato, Articolo, PrezzoNetto, CausaleSconto1, PercSconto1, DataInizioTesta, DataFineTesta, DataInizioRiga, FlagPrezzoNetto) " &
                  "VALUES ('L1', 0, 1, " & Prezzo & ", 'LI', " & Sconto & ", '20240101', '20241231', '" & InizioRiga & "', " & PrezzoNetto & ")")
    End Sub

    ''' <summary>
    ''' Adds a campaign coded "CS" &amp; Testa, starting 01/03/2024 and ending on Fine, with one row
    ''' for article 1 under causale PR. Cliente 0 with a Classe makes it apply to a customer class
    ''' rather than one customer. The second discount is always 0.
    ''' </summary>
    Private Sub Campagna(ByVal Testa As Integer, ByVal Fine As String, ByVal Escludi As Integer, ByVal Cliente As Integer, ByVal Classe As String, ByVal Prezzo As String, ByVal Sconto1 As String, ByVal QtaMinima As String, ByVal PrendiX As Integer, ByVal PaghiY As Integer)
        EseguiSQL("INSERT INTO CampagneScontiTeste (CampagneScontoTesta, Annullato, CampagnaSconto, Descrizione, DataInizio, DataFine, EscludiListiniClienti) " &
                  "VALUES (" & Testa & ", 0, 'CS" & Testa & "', 'Promo', '20240301', '" & Fine & "', " & Escludi & ")")
        EseguiSQL("INSERT INTO CampagneScontiRighe (CampagneScontoTesta, CampagneScontoRiga, Annullato, Cliente, Articolo, PrezzoNetto, PercSconto1, CausaleSconto1, PercSconto2, QtaMinima, PrendiX, PaghiY, ClasseCliente) " &
                  "VALUES (" & Testa & ", 1, 0, " & Cliente & ", 1, " & Prezzo & ", " & Sconto1 & ", 'PR', 0, " & QtaMinima & ", " & PrendiX & ", " & PaghiY & ", '" & Classe & "')")
    End Sub

    <Fact>
    Public Sub TR2_PrezzoDelListinoScontoClienteECampagnaDellaClasse()
        ' List rows start on 01/01, 01/03 and 01/04. On 15/03 the 01/03 row (8, discount 5 LI) is
        ' the latest one already begun, and the 01/04 row is not yet in force.
        Listino("8.5", "20240101", "0", 0)
        Listino("8", "20240301", "5", 0)
        Listino("7", "20240401", "0", 0)
        EseguiSQL("INSERT INTO ScontiClientiArticoli (Annullato, Cliente, GruppoArtSconti, Articolo, PercSconto) VALUES (0, 7, 'G1', 0, 3)")
        ' The campaign ends on 15/03, the document day, and is still taken. It is chosen through
        ' class AB, which customer 7 has.
        Campagna(1, "20240315", 0, 0, "AB", "0", "0", "0", 3, 2)

        ' The group "G1 " is passed with a trailing space, and the customer discount 3 of group G1
        ' still ends up in Sconto2.
        modDocumenti.PrezzoScontoArticolo_TR2(1, "G1 ")

        Assert.Equal(8D, PS.Prezzo)
        Assert.Equal("LI", PS.CausaleSconto1)
        Assert.Equal(5D, PS.Sconto1)
        Assert.Equal(3D, PS.Sconto2)
        Assert.False(PS.FlagPrezzoNetto)
        Assert.Equal("CS1", PS.CampagnaSconto.Codice)
        Assert.Equal(3S, PS.CampagnaSconto.PrendiX)
        Assert.Equal(2S, PS.CampagnaSconto.PaghiY)
    End Sub

    <Fact>
    Public Sub TR2_SenzaListinoPrezzoDelListinoUFFDelCliente_ConListinoBaseIlPrimo()
        ' With no list row, the price comes from the official list of the customer, index 3,
        ' giving 9. With gListinoBase 1 it becomes PrezzoUFF1, giving 10.
        modDocumenti.PrezzoScontoArticolo_TR2(1, "")
        Assert.Equal(9D, PS.Prezzo)
        Assert.Equal("", PS.CampagnaSconto.Codice)

        gListinoBase = 1
        modDocumenti.PrezzoScontoArticolo_TR2(1, "")
        Assert.Equal(10D, PS.Prezzo)
    End Sub

    <Fact>
    Public Sub TR2_PrezzoNettoDiListinoNonPrendeLoScontoCliente()
        ' The last argument 1 marks the list price as net, so the customer discount of 3 on
        ' article 1 is not applied.
        Listino("8", "20240301", "0", 1)
        EseguiSQL("INSERT INTO ScontiClientiArticoli (Annullato, Cliente, GruppoArtSconti, Articolo, PercSconto) VALUES (0, 7, '', 1, 3)")

        modDocumenti.PrezzoScontoArticolo_TR2(1, "")

        Assert.True(PS.FlagPrezzoNetto)
        Assert.Equal(0D, PS.Sconto1)
    End Sub

    <Fact>
    Public Sub Campagna_QuellaDelClientePrimaDellaClasse_ScadutaNo()
        ' Campaign 1 is for class AB, campaign 2 is for customer 7 with minimum 10, and campaign 3
        ' for customer 7 ended on 14/03. Campaign 2 wins: the expired one is skipped, and the
        ' customer's own campaign comes before the class one even though it has a minimum.
        Campagna(1, "20240331", 0, 0, "AB", "0", "4", "0", 0, 0)
        Campagna(2, "20240331", 0, 7, "", "0", "6", "10", 0, 0)
        Campagna(3, "20240314", 0, 7, "", "0", "8", "0", 0, 0)

        modDocumenti.PrezzoScontoArticolo_TR2(1, "")

        Assert.Equal(2, PS.CampagnaSconto.ID)
        Assert.Equal(6D, PS.CampagnaSconto.Sconto1)
        Assert.Equal("PR", PS.CampagnaSconto.CausaleSconto1)
        Assert.Equal(10D, PS.CampagnaSconto.QtaMinima)
    End Sub

    <Fact>
    Public Sub Campagna_ModoPSP1EscludeQuelleVietateAiListini_ModoPSP2GliArticoliDelListino()
        ' EscludiListiniClienti is 1. Under gModoPSP 1 the campaign is dropped. Under gModoPSP 2
        ' it is kept until the article gets an L1 row.
        Campagna(1, "20240331", 1, 7, "", "0", "4", "0", 0, 0)
        modDocumenti.PrezzoScontoArticolo_TR2(1, "")
        Assert.Equal(0, PS.CampagnaSconto.ID)

        gModoPSP = 2
        modDocumenti.PrezzoScontoArticolo_TR2(1, "")
        Assert.Equal(1, PS.CampagnaSconto.ID)

        Listino("8", "20240301", "0", 0)
        modDocumenti.PrezzoScontoArticolo_TR2(1, "")
        Assert.Equal(0, PS.CampagnaSconto.ID)
    End Sub

    <Fact>
    Public Sub Nuovo_ScontoPiuSpecificoCumulatoOSostituitoAlListino()
        ' Of the three Sconti rows, the one for customer 7 and article class 4 (4%) is taken. The
        ' one for discount classes 5/4 (2%) is not, and neither is the one for article 1 from
        ' quantity 10 (9%). With cumulative discounts "S", list discount 5 stays in Sconto1 and 4
        ' goes to Sconto2. With "N", 4 replaces the list discount in Sconto1 and takes an empty
        ' causale.
        Listino("8", "20240301", "5", 0)
        EseguiSQL("INSERT INTO Sconti (Annullato, IdCliente, IdArticolo, ClasseScontoCliente, ClasseScontoArticolo, Promozione, DaQuantita, AQuantita, PercSconto1) VALUES (0, 0, 0, 5, 4, 0, 0, 999, 2)")
        EseguiSQL("INSERT INTO Sconti (Annullato, IdCliente, IdArticolo, ClasseScontoCliente, ClasseScontoArticolo, Promozione, DaQuantita, AQuantita, PercSconto1) VALUES (0, 7, 0, 0, 4, 0, 0, 999, 4)")
        EseguiSQL("INSERT INTO Sconti (Annullato, IdCliente, IdArticolo, ClasseScontoCliente, ClasseScontoArticolo, Promozione, DaQuantita, AQuantita, PercSconto1) VALUES (0, 7, 1, 0, 0, 0, 10, 999, 9)")

        modDocumenti.PrezzoScontoArticolo_Nuovo(7, 1)
        Assert.Equal(8D, PS.Prezzo)
        Assert.Equal(5D, PS.Sconto1)
        Assert.Equal(4D, PS.Sconto2)
        Assert.Equal("", PS.CausaleSconto2)

        gNuoviScontiCumulativi = "N"
        modDocumenti.PrezzoScontoArticolo_Nuovo(7, 1)
        Assert.Equal(4D, PS.Sconto1)
        Assert.Equal("", PS.CausaleSconto1)
        Assert.Equal(0D, PS.Sconto2)
    End Sub

    <Fact>
    Public Sub Nuovo_CampagnaSenzaMinimoApplicataQuellaConMinimoLasciataAlForm()
        ' With no minimum, the campaign's price 7 and discount 10 PR are written straight into PS.
        ' With QtaMinima 6 the price goes back to 9 (PrezzoUFF3), no discount is applied, and the
        ' campaign is only left in PS.CampagnaSconto.
        Campagna(1, "20240331", 0, 7, "", "7", "10", "0", 0, 0)
        modDocumenti.PrezzoScontoArticolo_Nuovo(7, 1)
        Assert.Equal(7D, PS.Prezzo)
        Assert.Equal(10D, PS.Sconto1)
        Assert.Equal("PR", PS.CausaleSconto1)

        EseguiSQL("UPDATE CampagneScontiRighe SET QtaMinima = 6")
        modDocumenti.PrezzoScontoArticolo_Nuovo(7, 1)
        Assert.Equal(9D, PS.Prezzo)
        Assert.Equal(0D, PS.Sconto1)
        Assert.Equal(6D, PS.CampagnaSconto.QtaMinima)
    End Sub

    <Fact>
    Public Sub TotaliRiga_ScontiACascataEIVASoloSeIlDocumentoLaGestisce()
        Dim Lordo, Netto, BaseIVA, Sc1, Sc2, Sc3 As Decimal
        ' The discounts cascade on what remains. Gross is 12.5*4 = 50. Sc1 is 10% of 50 = 5, Sc2
        ' is 5% of 45 = 2.25, and Sc3 is 2% of 42.75 = 0.855, rounded to 0.86. Net is 41.89, and
        ' with 22% VAT it becomes 51.11. When the last flag is False, the net comes back
        ' unchanged.
        modDocumenti.Calcola_TotaliRiga("V", "1", False, 12.5D, 4D, 10D, 5D, 2D, "S", Lordo, Netto, BaseIVA, Sc1, Sc2, Sc3)

        Assert.Equal(50D, Lordo)
        Assert.Equal(New Decimal() {5D, 2.25D, 0.86D}, New Decimal() {Sc1, Sc2, Sc3})
        Assert.Equal(41.89D, Netto)
        Assert.Equal(41.89D, BaseIVA)
        Assert.Equal(51.11D, modDocumenti.Calcola_ImportoIvato(Netto, BaseIVA, 22D, True))
        Assert.Equal(41.89D, modDocumenti.Calcola_ImportoIvato(Netto, BaseIVA, 22D, False))
    End Sub

    <Fact>
    Public Sub TotaliRiga_OmaggioScontoMerceEsente()
        Dim Lordo, Netto, BaseIVA As Decimal
        ' Row type "2" gives a gross of 7.5 and a net of 0, with a VAT base of 7.5. The base drops
        ' to 0 for document type "O" or with gRecuperoIVAOmaggi False. Row type "3" zeroes both
        ' net and base. The True third argument keeps the net of 7.5 but gives a base of 0.
        modDocumenti.Calcola_TotaliRiga("V", "2", False, 2.5D, 3D, 0D, 0D, 0D, "S", Lordo, Netto, BaseIVA, 0, 0, 0)
        Assert.Equal(New Decimal() {7.5D, 0D, 7.5D}, New Decimal() {Lordo, Netto, BaseIVA})

        modDocumenti.Calcola_TotaliRiga("O", "2", False, 2.5D, 3D, 0D, 0D, 0D, "S", Lordo, Netto, BaseIVA, 0, 0, 0)
        Assert.Equal(0D, BaseIVA)

        gRecuperoIVAOmaggi = False
        modDocumenti.Calcola_TotaliRiga("V", "2", False, 2.5D, 3D, 0D, 0D, 0D, "S", Lordo, Netto, BaseIVA, 0, 0, 0)
        Assert.Equal(0D, BaseIVA)

        modDocumenti.Calcola_TotaliRiga("V", "3", False, 2.5D, 3D, 0D, 0D, 0D, "S", Lordo, Netto, BaseIVA, 0, 0, 0)
        Assert.Equal(New Decimal() {0D, 0D}, New Decimal() {Netto, BaseIVA})

        modDocumenti.Calcola_TotaliRiga("V", "1", True, 2.5D, 3D, 0D, 0D, 0D, "S", Lordo, Netto, BaseIVA, 0, 0, 0)
        Assert.Equal(New Decimal() {7.5D, 0D}, New Decimal() {Netto, BaseIVA})
    End Sub

    <Fact>
    Public Sub TotaliRiga_PrimoScontoAValorePerPezzo()
        gSconto1aValore = 1
        Dim Lordo, Netto, BaseIVA, Sc1, Sc2, Sc3 As Decimal
        ' With gSconto1aValore 1, the first discount is an amount per piece: 0.5*4 = 2. That
        ' leaves 48, of which 10% is 4.8, giving a net of 43.2.
        modDocumenti.Calcola_TotaliRiga("V", "1", False, 12.5D, 4D, 0.5D, 10D, 0D, "S", Lordo, Netto, BaseIVA, Sc1, Sc2, Sc3)
        Assert.Equal(New Decimal() {2D, 4.8D, 43.2D}, New Decimal() {Sc1, Sc2, Netto})
    End Sub

End Class
