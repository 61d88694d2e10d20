Imports Dorvalin

''' <summary>
''' A day of work on the imported package, sent as the menu's full send does it (J43): the comment
''' typed in the export screen, the review of the collections, then EsportaDati writes the
''' fixed-width files that go zipped to head office in AP&lt;agent&gt;.xip.
''' </summary>
Public Class GiornataEsportata
    Public ReadOnly Messaggi As New List(Of String)
    Public ReadOnly Risultato As Boolean
    Public ReadOnly Cartella As String = Path.Combine(Path.GetTempPath, "AP001")
    Public ReadOnly Commento As String = "Furgone in officina venerdì"

    Public Sub New()
        Assert.True(PacchettoSede.Importa(Messaggi))
        ' An invoice to customer 2 with two rows, the collection of customer 1's overdue item and
        ' the cheque for it, the visit of customer 2, a message, the deposit slip, the expense note
        ' and a new customer, as the program's screens write them.
        Main.EseguiSQL("INSERT INTO DocumentiTeste (Agente, DocumentoTesta, Annullato, Cliente, AnnoDocumento, NumeratoreDocumento, NumeroDocumento, TipoDocumento, DataDocumento, DataConsegna, Pagamento, TotaleNettoDocumento, TotaleLordoDocumento, QtaTotale1, QtaTotale2, ScontoPagamento, Incassato, Incasso, Stampato, InHost, Pagine) " &
                       "VALUES (1, 1, 0, 2, '2026', 'VE', '13', 'F', '20261214 10:30:15', '20261215', '002', 16.00, 19.52, 6.000, 0, 0, 0, 0, -1, 0, 1)")
        Dim Righe As String = "INSERT INTO DocumentiRighe (DocumentoTesta, DocumentoRiga, Annullato, Agente, NumeroRiga, TipoRiga, TipoOmaggio, Articolo, Lotto, AliquotaIva, Quantita1, Quantita2, PrezzoCliente, PrezzoUnitario, CausaleSconto1, CausaleSconto2, CausaleSconto3, PercSconto1, PercSconto2, PercSconto3, TipoSconto1, TipoSconto2, TipoSconto3, CampagnaOmaggio, CampagnaSconto, QtaMinCampagna, PrendiXperY, QtaVenditaXperY, QtaOmaggioXperY, DocRigaLegameXperY, Importo, ImportoIvato, CodiceFornitore, PercSconto4, PercSconto5, PercSconto6, ScontoValore) VALUES "
        Main.EseguiSQL(Righe & "(1, 1, 0, 1, 1, '1', '', 2, '', 22, 4, 0, 3.00, 3.00, '', '', '', 10, 0, 0, '', '', '', '      ', 'PROINV', 6, 0, 0, 0, 0, 10.80, 13.18, 'F-CAF250', 0, 0, 0, 0)")
        Main.EseguiSQL(Righe & "(1, 2, 0, 1, 2, '1', '', 3, 'L261201', 10, 2, 0, 2.00, 2.00, '', '', '', 0, 0, 0, '', '', '', '      ', '      ', 0, 0, 0, 0, 0, 4.00, 4.40, 'F-BISC01', 0, 0, 0, 0)")
        Main.EseguiSQL("INSERT INTO Incassi (Agente, Incasso, Annullato, Cliente, TipoDocumento, AnnoDocumento, NumeratoreDocumento, NumeroDocumento, DataDocumento, TipoScaduto, Importo, ClienteRiferimento, DataIncasso, DocumentoTestaStampa, RifSospeso, Stampato, SiglaDocumento, Divisore, ImportoOriginale, InHost, ImportoCommissione, ImportoTicket) " &
                       "VALUES (1, 1, 0, 1, 'F', '2026', 'VE', '105', '20261015', '2', 125.50, '0', '20261214 11:05:00', -1, 1, 0, 'FT', 0, 125.50, 0, 1.25, 0)")
        Main.EseguiSQL("INSERT INTO Assegni (Agente, Assegno, Annullato, Cliente, DataIncasso, DataAssegno, Importo, InHost, Estremi) VALUES (1, 1, 0, 1, '20261214', '20261231', 125.50, 0, 'Banca di Trento 0012345')")
        modDati.Check_ClienteVisitato(2, True)
        Main.EseguiSQL("INSERT INTO MessaggiClienti (Agente, Cliente, Messaggio, InHost) VALUES (1, 1, 'Portare il listino nuovo', 0)")
        Main.EseguiSQL("INSERT INTO Distinta (Agente, IDDistinta, num500, num200, num100, num50, num20, num10, num5, num2, num1, Moneta, NumDistinta, InHost) VALUES (1, 1, 0, 0, 1, 0, 1, 0, 1, 0, 0, 0.50, 5, 0)")
        Main.EseguiSQL("INSERT INTO NotaSpese (Agente, IDNota, DesVoce1, DesVoce2, DesVoce3, DesVoce4, DesVoce5, DesVoce6, DesVoce7, DesVoce8, Voce1, Voce2, Voce3, Voce4, Voce5, Voce6, Voce7, Voce8, TotIncasso, TotSpese, InHost) " &
                       "VALUES (1, 1, 'Carburante', 'Pasti', 'Pedaggi', 'Parcheggi', 'Alloggio', 'Varie', '', '', 40.00, 12.50, 0, 0, 0, 0, 0, 0, 85.00, 52.50, 0)")
        Main.EseguiSQL("INSERT INTO Clienti (Agente, Cliente, TipoCliente, Annullato, Selezionabile, Codice, RagioneSociale1, RagioneSociale2, Indirizzo, Cap, Localita, Comune, Provincia, TipoPersona, CFParIVA, CliFatt, DESTRagSoc, DESTIndirizzo, DESTCap, DESTLocalita, DESTComune, DESTProvincia, ScontoTesta, ScontoMerce, TipoScontoMerce, Nuovo, Modificato, InHost) " &
                       "VALUES (1, 99901, 'P', 0, 1, '99901', 'Gelateria Al Ponte', '', 'Via Ponte 2', '38122', 'Trento', 'Trento', 'TN', 'F', 'RSSLCU80A01L378X', 0, '', '', '', '', '', '', 0, 0, 0, 1, 0, 0)")
        Main.EseguiSQL("INSERT INTO ClientiAltro (Agente, Cliente, Telefono1, Telefono2, Fax, Cellulare, EMail, TipoDocumento, EsenteIVA, Classe, IdxListinoUFF, Accentrato, AgenteAbituale, Attivita, Listino, CategoriaArticolo1, SaldoContabile, Pagamento, FatturatoAnnoPrec, FatturatoAnnoCorr, QtaAnnoPrec, QtaAnnoCorr, NumFrigoriferi, LunediChiuso, MartediChiuso, MercolediChiuso, GiovediChiuso, VenerdiChiuso, SabatoChiuso, DomenicaChiuso, Note, NoPrzDoc) " &
                       "VALUES (1, 99901, '0461 999999', '', '', '', 'ponte@example.it', '', 0, '', 1, 0, 0, 0, '', 0, 0, '001', 0, 0, 0, 0, 0, -1, 0, 0, 0, 0, 0, 0, 'Aperto solo d''estate', 0)")

        ' As modForms.formImportExport_ShowDialog opens the export for a full send.
        Dim f As New frmExport()
        f.Result = False
        f.Trasmetti = True
        f.Ritrasmetti = False
        f.SoloRiordino = False
        f.Ricevi = False
        Using d As New Dialoghi()
            d.Quando(Of frmExport)(Sub(x)
                                       x.cCommento.Text = Commento
                                       x.BeginInvoke(New MethodInvoker(AddressOf x.cmdStart.PerformClick))
                                   End Sub)
            ' The review of the collections is left once it has loaded them (its Load lets the
            ' messages run before it reads them, and closing empties its data).
            d.Quando(Of frmIncassi)(Sub(x) Appena(Function() x.Enabled AndAlso x.dgIncassi.DataSource IsNot Nothing, AddressOf x.Close))
            f.LoadMe()
            f.ShowDialog()
            Messaggi.AddRange(d.Messaggi)
        End Using
        Risultato = f.Result
        f.Dispose()
        If Directory.Exists(Cartella) Then Directory.Delete(Cartella, True)
        If File.Exists(Path.Combine(Main.gExportPath, "AP001.xip")) Then CompressVB.ZipConstants.UnZipToDirectory(Path.Combine(Main.gExportPath, "AP001.xip"), Cartella, True)
    End Sub

    ''' <summary>The records of one exported file, PATE2 for PATE2.001.</summary>
    Public Function Righe(ByVal Nome As String) As String()
        Return File.ReadAllLines(Path.Combine(Cartella, Nome & "." & Main.gCodAgente))
    End Function
End Class

''' <summary>
''' J43: the export files hold one record per row of the day, each column at the position
''' frmExport writes it.
''' </summary>
Public Class ExportTests
    Implements IClassFixture(Of GiornataEsportata)

    Private ReadOnly G As GiornataEsportata

    Public Sub New(ByVal G As GiornataEsportata)
        Me.G = G
    End Sub

    ''' <summary>
    ''' Checks a fixed-width record field by field: each expected value starts where the previous
    ''' one ends, and the record ends with the last one. A value made only of "?" is not checked.
    ''' </summary>
    Private Shared Sub Tracciato(ByVal Riga As String, ParamArray Attesi() As String)
        Dim p As Integer
        Dim Letti As New List(Of String)
        For Each a As String In Attesi
            Letti.Add(If(a.Trim("?"c) = "", a, If(p + a.Length <= Riga.Length, Riga.Substring(p, a.Length), Riga.Substring(Math.Min(p, Riga.Length)))))
            p += a.Length
        Next
        Assert.Equal(Attesi, Letti.ToArray)
        Assert.Equal(p, Riga.Length)
    End Sub

    <Fact>
    Public Sub InviaLaGiornataAllaSede()
        Assert.True(G.Risultato)
        Assert.Empty(G.Messaggi)
        ' Only the zip stays in the export folder, and a copy of it goes to the backup folder.
        Assert.Equal({"AP001.xip"}, Directory.GetFiles(Main.gExportPath).Select(Function(f) Path.GetFileName(f)).ToArray)
        Assert.True(File.Exists(Path.Combine(Main.gBackUpPath, "AP001.xip")))
        Assert.Equal({"PAASR", "PACAG", "PACLA", "PACLI", "PADIS", "PAGIR", "PAIN2", "PAMCL", "PANOT", "PARI2", "PATE2"},
                     Directory.GetFiles(G.Cartella).Select(Function(f) Path.GetFileNameWithoutExtension(f)).OrderBy(Function(f) f, StringComparer.Ordinal).ToArray)
        Assert.Equal(G.Commento, Convert.ToString(PacchettoSede.Valore("SELECT Commento FROM CommentiAgente")))
    End Sub

    <Fact>
    Public Sub DocumentoERighe()
        Dim Non As New String("?"c, 17)
        ' Year, numerator, number, cancelled, agent, customer, type, date, time, delivery, total,
        ' quantity, collected, discounts, zone, activity, goods discount, payment, customer code,
        ' consignee.
        Tracciato(Assert.Single(G.Righe("PATE2")), "2026", "VE", "0000013", "0", "001", "00002", "F ", "20261214", "103015", "20261215",
                  "000000000001952", "000000000006000", "N", "00250", "00000", "001", "02", "00", "+", "000", "002", "0000001002", "00001", "01")
        ' Document, row, line type, agent, article, lot, quantity, unit, VAT, prices UFF1 / of the
        ' customer's list index / of the row, discount group, discounts and campaign, the three
        ' amounts of Calcola_TotaliRiga (not checked here), amount, gift campaign, list price, code.
        Dim r As String() = G.Righe("PARI2")
        Assert.Equal(2, r.Length)
        Tracciato(r(0), "2026", "VE", "0000013", "F ", "001", "1", "001", "0002", Space(20), "+000000000004000", "PZ", "2200", "22  ",
                  "00000000000320000", "00000000000300000", "00000000000300000", "ALI", "01000", Space(6), "00000", "00000", Non, Non, Non,
                  "00000000001080000", Space(6), "00000000000000000", "CAF250".PadRight(18), "00000")
        Tracciato(r(1), "2026", "VE", "0000013", "F ", "002", "1", "001", "0003", "L261201".PadRight(20), "+000000000002000", "PZ", "1000", "10  ",
                  "00000000000210000", "00000000000200000", "00000000000200000", "ALI", "00000", Space(6), "00000", "00000", Non, Non, Non,
                  "00000000000400000", Space(6), "00000000000000000", "BISC01".PadRight(18), "00000")
    End Sub

    <Fact>
    Public Sub IncassoEAssegno()
        ' Open item, cancelled, agent, customer, its document (type, year, numerator, number, date,
        ' overdue), amount, reference customer, day of the collection, divisor, id, customer code,
        ' commission, ticket.
        Tracciato(Assert.Single(G.Righe("PAIN2")), "000000000000001", "0", "001", "00001", "F ", "2026", "VE", "0000105", "20261015", "2",
                  "000000000012550", "00000".PadRight(15), " ", "20261214", "0", "0001", "0000001001", "00000000000125", "00000000000000")
        ' Customer, due date, day received, agent, amount, customer code, bank.
        Tracciato(Assert.Single(G.Righe("PAASR")), "0", "00001", "20261231", "20261214", "001", "00000000012550", "0000001001",
                  "Banca di Trento 0012345".PadRight(50))
    End Sub

    <Fact>
    Public Sub GiroMessaggioECommento()
        ' Route, day, agent, customer, visited, reason of the missed visit.
        Dim Giro As String() = G.Righe("PAGIR")
        Assert.Equal(2, Giro.Length)
        Tracciato(Giro(0), "1", "0000000001", "0", "20261214", "001", "00001", "0", "00")
        Tracciato(Giro(1), "1", "0000000001", "0", "20261214", "001", "00002", "1", "00")
        Tracciato(Assert.Single(G.Righe("PAMCL")), "001", "00001", "Portare il listino nuovo".PadRight(50), "0000001001", "00000")
        Tracciato(Assert.Single(G.Righe("PACAG")), "001", G.Commento.PadRight(200))
    End Sub

    <Fact>
    Public Sub DistintaENotaSpese()
        ' Counts of the nine columns num1 ... num500, coins, number of the slip.
        Tracciato(Assert.Single(G.Righe("PADIS")), "001", "0000", "0000", "0001", "0000", "0001", "0000", "0001", "0000", "0000",
                  "000000000000050", "00005")
        Tracciato(Assert.Single(G.Righe("PANOT")), "001", "Carburante".PadRight(30), "Pasti".PadRight(30), "Pedaggi".PadRight(30),
                  "Parcheggi".PadRight(30), "Alloggio".PadRight(30), "Varie".PadRight(30), Space(30), Space(30),
                  "000000000004000", "000000000001250", "000000000000000", "000000000000000", "000000000000000", "000000000000000",
                  "000000000000000", "000000000000000", "000000000008500", "000000000005250")
    End Sub

    <Fact>
    Public Sub ClienteNuovo()
        Tracciato(Assert.Single(G.Righe("PACLI")), "1", "001", "99901", "P", "0", "1", "99901".PadRight(15), "Gelateria Al Ponte".PadRight(50),
                  Space(50), "Via Ponte 2".PadRight(50), "38122".PadRight(9), "Trento".PadRight(50), "Trento".PadRight(50), "TN", "F",
                  "RSSLCU80A01L378X", "00000", "00000", "0000000", "0000000", "1", "0", "00000", "00000", "00000", "0")
        Tracciato(Assert.Single(G.Righe("PACLA")), "1", "001", "99901", "0461 999999".PadRight(15), Space(15), Space(15), Space(15),
                  "ponte@example.it".PadRight(25), Space(50), Space(15), "  ", "000", "000000000000000", "0000000", " ", "001", "0000000",
                  "000000000000000", "000000000000000", "000000000000000", "000000000000000", "0000000", "1", "0", "0", "0", "0", "0", "0",
                  "Aperto solo d'estate".PadRight(50), "0")
    End Sub
End Class
