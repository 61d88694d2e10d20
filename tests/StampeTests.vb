Imports Dorvalin

''' <summary>
''' J27, J40, J41: Stampe fills the print layouts shipped in Data (plain form, TipoStampa Custom
''' S'Print) and sends the text to the printer. The printers are the Bluetooth stand-in's files
''' in a test folder: AUTO is the printer of the round (BTPrinterGV), SEDE the head-office one
''' (BTPrinterFG). A document counts as printed only when the send went through.
''' </summary>
Public Class StampeTests
    ''' <summary>
    ''' Each printer is a file in this folder, named by the printer name plus ".txt". A printer
    ''' counts as reachable only while its file exists. The constructor never creates these files,
    ''' so each test chooses which printers are reachable by writing empty files, or deleting one,
    ''' before it prints.
    ''' </summary>
    Private ReadOnly Cartella As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "StampantiTest")
    Private ReadOnly StampanteGV As String = Path.Combine(Cartella, "AUTO.txt")
    Private ReadOnly StampanteFG As String = Path.Combine(Cartella, "SEDE.txt")

    ''' <summary>
    ''' Gives each test a fresh database, an empty printer folder and the same print settings. The
    ''' agent row is inserted before GetDatiAgente reads it, so every layout header can show "Agente
    ''' 001 Mario Bianchi".
    ''' </summary>
    Public Sub New()
        Ambiente.NuovoDatabase()
        ' Wiping the folder first matters: a printer file left by an earlier test would make the
        ' printer reachable, and the test that expects a failed Bluetooth connection would no
        ' longer fail.
        If Directory.Exists(Cartella) Then Directory.Delete(Cartella, True)
        Directory.CreateDirectory(Cartella)
        ' Points the program's Bluetooth printer lookup at the test folder, so the names AUTO and
        ' SEDE resolve to the two files above.
        Environment.SetEnvironmentVariable("DORVALIN_BT_PRINTERS", Cartella)
        Main.gTipoStampa = Main.gSTAMPANTE.Custom_SPrint
        ' A bare colon leaves printing on Bluetooth. The serial-port test replaces it with a path
        ' ending in a colon, and then output no longer goes to the AUTO file.
        Main.gPortaCom = ":"
        ' With this False, documents go to gBTPrinterGV (AUTO). The menu-change test sets it True,
        ' and then gBTPrinterAttiva decides instead.
        Main.gCambiaStampante = False
        Main.gBTPrinterGV = "AUTO"
        Main.gBTPrinterFG = "SEDE"
        Main.gBTPrinterAttiva = "AUTO"
        Main.cApp.StampanteSelezionata = -1
        ' Value 2 makes the invoice ask about the customer statement and print the balance lines.
        ' Tests that want no question and no balance set it to 0.
        Main.gStampaSaldoCliente = 2
        Main.gStampaIncassi = 1
        ' GetDatiAgente must run after this insert, or the agent code and name printed in each
        ' header would be missing.
        Main.EseguiSQL("INSERT INTO Agenti (Agente, Codice, RagioneSociale, TargaCamion) VALUES (" & Main.gAgente & ", '001', 'Mario Bianchi', 'AB123CD')")
        modDocumenti.GetDatiAgente()
    End Sub

    ''' <summary>Invoice 15/A of customer 7: 2 x 10,00 at 22% and 3 x 5,00 at 10%; an open item of 100,00.</summary>
    Private Sub InserisciFattura()
        ' Type F manages VAT, payments and printed prices, so the invoice prints row amounts, the
        ' VAT summary and the totals checked in the first test.
        Main.EseguiSQL("INSERT INTO TipiDocumento (TipoDocumento, Descrizione, TipoNumerazione, GestioneNumerazione, GestioneBarcode, GestioneGiacenze, GestioneCliente, GestioneDataConsegna, GestioneValore, TipoValorizzazione, GestioneIVA, GestionePagamenti, SegnoValore, SegnoScarico, RabboccoCamion, VisibileInElenco, VisualizzaPrezzi, StampaPrezzi, ClienteNuovo, TipoDefault) " &
                       "VALUES ('F', 'Fattura', '1', 1, 0, 1, 1, 0, 1, 'S', 1, 1, 1, -1, 0, 1, 1, 1, 1, 0)")
        Main.EseguiSQL("INSERT INTO Pagamenti (Annullato, Codice, Descrizione, TipoRata) VALUES (0, 'RD', 'Rimessa diretta', '01')")
        Main.EseguiSQL("INSERT INTO Clienti (Agente, Cliente, Annullato, Codice, RagioneSociale1, RagioneSociale2, Indirizzo, Cap, Comune, Provincia, CFParIVA, CliFatt, Nuovo, ScontoMerce, TipoScontoMerce) " &
                       "VALUES (1, 7, 0, '000007/0', 'Bar Sport', 'di Rossi', 'Via Roma 1', '20100', 'Milano', 'MI', '01234567890', 0, 0, 0, 0)")
        Main.EseguiSQL("INSERT INTO ClientiAltro (Agente, Cliente, EsenteIVA, NoPrzDoc, Pagamento, CodiceIvaEsente) VALUES (1, 7, 0, 0, 'RD', 0)")
        Main.EseguiSQL("INSERT INTO CodiciIva (CodiceIva, Descrizione, TipoIva, Aliquota) VALUES (22, 'IVA 22%', 1, 22)")
        Main.EseguiSQL("INSERT INTO CodiciIva (CodiceIva, Descrizione, TipoIva, Aliquota) VALUES (10, 'IVA 10%', 1, 10)")
        Main.EseguiSQL("INSERT INTO Articoli (Articolo, Annullato, Codice, Descrizione, TipoArticolo, UnitaMisura, NumDecimali, NumDecimali2, CodiceIVA, Peso, PrezzoUFF5) VALUES (1, 0, 'A001', 'Acqua minerale', 'N', 'PZ', 0, 0, '22', 1, 0)")
        Main.EseguiSQL("INSERT INTO Articoli (Articolo, Annullato, Codice, Descrizione, TipoArticolo, UnitaMisura, NumDecimali, NumDecimali2, CodiceIVA, Peso, PrezzoUFF5) VALUES (2, 0, 'B002', 'Biscotti', 'N', 'CF', 0, 0, '10', 1, 0)")
        ' The header totals match the rows: net 35 = 2 x 10 + 3 x 5, and gross 40.9 = 35 + 4.40
        ' (22% of 20) + 1.50 (10% of 15).
        Main.EseguiSQL("INSERT INTO DocumentiTeste (DocumentoTesta, Annullato, Agente, Cliente, AnnoDocumento, NumeratoreDocumento, NumeroDocumento, TipoDocumento, DataDocumento, DataConsegna, Pagamento, TotaleNettoDocumento, TotaleLordoDocumento, Incassato, Incasso, Stampato, InHost) " &
                       "VALUES (1, 0, 1, 7, '2024', 'A', 15, 'F', '20240312', '20240312', 'RD', 35, 40.9, 0, 0, 0, 0)")
        ' Row 1 is article A001 at 22%, 2 pieces at 10, amount 20. Row 2 is article B002 at 10%, 3
        ' pieces at 5, amount 15.
        InserisciRiga(1, 1, 22, 2, 10)
        InserisciRiga(2, 2, 10, 3, 5)
        ' This open item of invoice 3/A, dated 01/02/24, is printed in the statement as "FAT 3/A
        ' 01/02/24 100,00". It makes the balance 100,00.
        Main.EseguiSQL("INSERT INTO Sospesi (Sospeso, Annullato, Agente, Cliente, TipoDocumento, AnnoDocumento, NumeratoreDocumento, NumeroDocumento, DataDocumento, Importo) VALUES (1, 0, 1, 7, 'F', '2024', 'A', 3, '20240201', 100)")
    End Sub

    Private Sub InserisciRiga(ByVal Riga As Integer, ByVal Articolo As Integer, ByVal Aliquota As Integer, ByVal Quantita As Integer, ByVal Prezzo As Integer, Optional ByVal Documento As Integer = 1)
        Main.EseguiSQL("INSERT INTO DocumentiRighe (DocumentoTesta, DocumentoRiga, Annullato, Agente, NumeroRiga, TipoRiga, TipoOmaggio, Articolo, Lotto, AliquotaIva, Quantita1, Quantita2, PrezzoCliente, PrezzoUnitario, PercSconto1, PercSconto2, PercSconto3, ScontoValore, Importo, ImportoIvato) " &
                       "VALUES (" & Documento & ", " & Riga & ", 0, 1, " & Riga & ", '1', '', " & Articolo & ", '', " & Aliquota & ", " & Quantita & ", 0, " & Prezzo & ", " & Prezzo & ", 0, 0, 0, 0, " & Quantita * Prezzo & ", 0)")
    End Sub

    ''' <summary>
    ''' Reads the printed flag of a header. A successful send sets it to 1; a failed one leaves it
    ''' at 0.
    ''' </summary>
    Private Function Stampato(Optional ByVal Documento As Integer = 1) As Integer
        Return Convert.ToInt32(Main.EseguiSQL("SELECT Stampato FROM DocumentiTeste WHERE DocumentoTesta = " & Documento))
    End Function

    <Fact>
    Public Sub StampaLaFatturaConIvaTotaliEdEstrattoContoEQuindiLaSegnaStampata()
        InserisciFattura()
        File.WriteAllText(StampanteGV, "")
        File.WriteAllText(StampanteFG, "")
        ' The Yes answer goes to the statement question, which is the only dialog recorded, so the
        ' statement is printed after the totals.
        Using d As New Dialoghi(DialogResult.Yes)
            Assert.True(Stampe.Stampa("F", 1, 7, True))
            Assert.Equal({"Stampare ESTRATTO CONTO del Cliente?"}, d.Messaggi)
        End Using

        Dim Carta As String = File.ReadAllText(StampanteGV)
        Assert.Equal("", File.ReadAllText(StampanteFG))
        ' An ampersand left in the output would mean a layout placeholder was not filled.
        Assert.DoesNotContain("&", Carta)
        Assert.Matches("(?m)^FATTURA  N\. 15/A", Carta)
        Assert.Matches("(?m)^Agente 001 Mario Bianchi", Carta)
        Assert.Matches("(?m)^Bar Sport", Carta)
        Assert.Matches("(?m)^A001     Acqua minerale", Carta)
        ' The row shows quantity, unit, price, amount and VAT code. The optional space and CR let
        ' the match hold with or without Windows line endings.
        Assert.Matches("(?m)^ +2 PZ +10,00 +20,00 22 ?\r?$", Carta)
        Assert.Matches("(?m)^ +3 CF +5,00 +15,00 10 ?\r?$", Carta)
        ' Rows and quantity are summed over both rows: 2 + 3 = 5, printed with three decimals.
        Assert.Matches("(?m)^Righe +2 +Quantita +5,000\r?$", Carta)
        ' One VAT summary line per rate: 22% of 20,00 gives 4,40, and 10% of 15,00 gives 1,50.
        ' Together they make the 5,90 tax, and 35,00 + 5,90 = 40,90.
        Assert.Matches("(?m)^ +22,00 +20,00 +4,40\r?$", Carta)
        Assert.Matches("(?m)^ +10,00 +15,00 +1,50\r?$", Carta)
        Assert.Matches("(?m)^Imponibile +35,00\r?$", Carta)
        Assert.Matches("(?m)^Imposta +5,90\r?$", Carta)
        Assert.Matches("(?m)^TOTALE DOCUMENTO +40,90\r?$", Carta)
        Assert.Matches("(?m)^FAT 3/A +01/02/24 +100,00 +0,00 ?\r?$", Carta)
        Assert.Matches("(?m)^Saldo +100,00\r?$", Carta)
        Assert.Matches("(?m)^Saldo contabile cliente +100,00\r?$", Carta)
        ' the statement comes after the totals, the balance after the statement, the signatures last
        Assert.True(Carta.IndexOf("TOTALE DOCUMENTO") < Carta.IndexOf("ESTRATTO CONTO"))
        Assert.True(Carta.IndexOf("ESTRATTO CONTO") < Carta.IndexOf("Saldo contabile cliente"))
        Assert.True(Carta.IndexOf("Saldo contabile cliente") < Carta.IndexOf("Firma conducente"))
        ' The flag is 1 only because the send to AUTO.txt succeeded.
        Assert.Equal(1, Stampato())
    End Sub

    <Fact>
    Public Sub IlMovimentoMerceSenzaClienteStampaCausaleEAgenteDiScambio()
        InserisciFattura()
        Main.EseguiSQL("INSERT INTO TipiDocumento (TipoDocumento, Descrizione, TipoNumerazione, GestioneNumerazione, GestioneBarcode, GestioneGiacenze, GestioneCliente, GestioneDataConsegna, GestioneValore, TipoValorizzazione, GestioneIVA, GestionePagamenti, SegnoValore, SegnoScarico, RabboccoCamion, VisibileInElenco, VisualizzaPrezzi, StampaPrezzi, ClienteNuovo, TipoDefault) " &
                       "VALUES ('M', 'Movimento merce', '3', 1, 0, 1, 0, 0, 0, 'M', 0, 0, 1, -1, 0, 1, 0, 0, 0, 0)")
        Main.EseguiSQL("INSERT INTO Agenti (Agente, Codice, RagioneSociale) VALUES (2, '002', 'Luca Verdi')")
        ' The causal's "-" sign prints as SCARICO, and RichiediAgente makes the header show the
        ' exchange agent taken from AgenteScambio (agent 002).
        Main.EseguiSQL("INSERT INTO CausaliMM (CausaleMM, Annullato, Codice, Descrizione, Segno, RichiediAgente) VALUES (1, 0, 'TR', 'Trasferimento', '-', 1)")
        ' With an empty numerator the number prints as "4/" with nothing after the slash.
        Main.EseguiSQL("INSERT INTO DocumentiTeste (DocumentoTesta, Annullato, Agente, Cliente, AnnoDocumento, NumeratoreDocumento, NumeroDocumento, TipoDocumento, DataDocumento, DataConsegna, Incassato, Incasso, Stampato, InHost) " &
                       "VALUES (2, 0, 1, 0, '2024', '', 4, 'M', '20240312', '20240312', 0, 0, 0, 0)")
        Main.EseguiSQL("INSERT INTO DocumentiTesteAltro (DocumentoTesta, Annullato, Agente, CausaleMM, AgenteScambio) VALUES (2, 0, 1, 1, 2)")
        InserisciRiga(3, 1, 22, 6, 10, 2)
        ' Turning the balance off removes the statement question, so no dialog is expected.
        Main.gStampaSaldoCliente = 0
        File.WriteAllText(StampanteGV, "")
        Using d As New Dialoghi()
            Assert.True(Stampe.Stampa("M", 2, 0, True))
            Assert.Empty(d.Messaggi)
        End Using

        Dim Carta As String = File.ReadAllText(StampanteGV)
        Assert.DoesNotContain("&", Carta)
        Assert.Matches("(?m)^MOV\.MERC N\. 4/", Carta)
        Assert.Matches("(?m)^SCARICO Trasferimento", Carta)
        Assert.Matches("(?m)^Ag\. 002 Luca Verdi", Carta)
        Assert.Matches("(?m)^ +6 PZ ?\r?$", Carta)
        Assert.Equal(1, Stampato(2))
    End Sub

    <Fact>
    Public Sub IlRiepilogoDiFineGiornataVaAllaStampanteDellaSedeDopoIDocumentiDelGiro()
        InserisciFattura()
        Main.gStampaSaldoCliente = 0
        Main.EseguiSQL("INSERT INTO Progressivi (Articolo, Lotto, QtaIniziale, QtaDisponibile, QtaCarico, QtaRiordino) VALUES (1, '', 20, 12, 20, 8)")
        Main.EseguiSQL("INSERT INTO Progressivi (Articolo, Lotto, QtaIniziale, QtaDisponibile, QtaCarico, QtaRiordino) VALUES (2, '', 5, 5, 5, 0)")
        File.WriteAllText(StampanteGV, "")
        File.WriteAllText(StampanteFG, "")
        Using d As New Dialoghi()
            Assert.True(Stampe.Stampa("F", 1, 7, True))
            ' The summary goes to the head-office printer even right after a document went to
            ' AUTO, so AUTO.txt holds no stock report.
            Assert.True(Stampe.StampaRiepilogo(0))
            Assert.Empty(d.Messaggi)
        End Using

        Assert.Contains("FATTURA", File.ReadAllText(StampanteGV))
        Assert.DoesNotContain("G I A C E N Z E", File.ReadAllText(StampanteGV))
        Dim Carta As String = File.ReadAllText(StampanteFG)
        Assert.DoesNotContain("&", Carta)
        Assert.Contains("G I A C E N Z E   A R T I C O L I", Carta)
        Assert.Matches("(?m)^Articoli 2\r?$", Carta)
        Assert.Matches("(?m)^Acqua minerale +12 PZ ?\r?$", Carta)
        Assert.Matches("(?m)^A001 +20 +8 +0 +0 ?\r?$", Carta)
        Assert.Matches("(?m)^Biscotti +5 CF ?\r?$", Carta)
        Assert.Matches("(?m)^Totale giacenza +17,000\r?$", Carta)
    End Sub

    ''' <summary>
    ''' Every summary of STAMPEFINE (0-16), the reorder report (98) and the stock of a category
    ''' (99) finds in its layout only the placeholders its CompilaDati fills, also with no data.
    ''' </summary>
    <Theory>
    <InlineData(0)> <InlineData(1)> <InlineData(2)> <InlineData(3)> <InlineData(4)> <InlineData(5)>
    <InlineData(6)> <InlineData(7)> <InlineData(8)> <InlineData(9)> <InlineData(10)> <InlineData(11)>
    <InlineData(12)> <InlineData(13)> <InlineData(14)> <InlineData(15)> <InlineData(16)> <InlineData(98)> <InlineData(99)>
    Public Sub OgniRiepilogoRiempieIlSuoLayout(ByVal Indice As Integer)
        ' Only SEDE exists here, because summaries print on the head-office printer.
        File.WriteAllText(StampanteFG, "")
        Using d As New Dialoghi()
            ' Every index gets the same arguments on a database holding only the agent, so each
            ' layout must be filled even when there is nothing to list.
            Assert.True(Stampe.StampaRiepilogo(Indice, 1S, "BEVANDE"))
            Assert.Empty(d.Messaggi)
        End Using
        Dim Carta As String = File.ReadAllText(StampanteFG)
        Assert.Matches("(?m)^Agente 001 Mario Bianchi\r?$", Carta)
        Assert.DoesNotContain("&", Carta)
    End Sub

    ''' <summary>A cashier's cheque (no customer) is listed among the cheques of the totals summary.</summary>
    <Fact>
    Public Sub IlRiepilogoTotaliElencaAncheLAssegnoCircolare()
        ' A cheque with customer 0, dated 12/03/2024, for 150. It must appear as a dated line
        ' instead of the empty-list text.
        Main.EseguiSQL("INSERT INTO Assegni (Agente, Assegno, Annullato, Cliente, DataIncasso, DataAssegno, Importo, InHost) VALUES (1, 1, 0, 0, '20240312', '20240312', 150, 0)")
        File.WriteAllText(StampanteFG, "")
        Using d As New Dialoghi()
            Assert.True(Stampe.StampaRiepilogo(6))
            Assert.Empty(d.Messaggi)
        End Using
        Dim Carta As String = File.ReadAllText(StampanteFG)
        Assert.DoesNotContain("NESSUN ASSEGNO", Carta)
        Assert.Matches("(?m)^12/03/2024 +150,00 ?\r?$", Carta)
    End Sub

    ''' <summary>Invoice 15/A of InserisciFattura as a document of type Tipo, its rows with no cumulative customer.</summary>
    Private Sub DocumentoDiTipo(ByVal Tipo As String)
        ' INSERT ... SELECT copies every flag of type F under the new key, so only the type letter
        ' differs.
        Main.EseguiSQL("INSERT INTO TipiDocumento SELECT '" & Tipo & "', Descrizione, TipoNumerazione, GestioneNumerazione, GestioneBarcode, GestioneGiacenze, GestioneCliente, GestioneDataConsegna, GestioneValore, TipoValorizzazione, GestioneIVA, GestionePagamenti, SegnoValore, SegnoScarico, RabboccoCamion, VisibileInElenco, VisualizzaPrezzi, StampaPrezzi, ClienteNuovo, TipoDefault FROM TipiDocumento WHERE TipoDocumento = 'F'")
        ' No WHERE clause is needed: InserisciFattura leaves a single header.
        Main.EseguiSQL("UPDATE DocumentiTeste SET TipoDocumento = '" & Tipo & "'")
        Main.EseguiSQL("UPDATE DocumentiRighe SET CodiceFornitore = '0'")
        Main.gStampaSaldoCliente = 0
    End Sub

    ''' <summary>On the pre-printed form (DACOM) the body of an XE delivery note is padded to the XE body length.</summary>
    <Fact>
    Public Sub IlModuloPrefincatoPortaIlCorpoDellaBollaXEAllaSuaLunghezza()
        InserisciFattura()
        DocumentoDiTipo("X")
        Main.gTipoStampa = Main.gSTAMPANTE.DACOM
        Main.gLungCORPO = 30
        ' Prints once with the given XE body length and counts the output lines. The file is
        ' emptied before each print, so the count covers that print alone.
        Dim Righe = Function(Lunghezza As Short) As Integer
                        Main.gLungCORPOXE = Lunghezza
                        File.WriteAllText(StampanteGV, "")
                        Using d As New Dialoghi()
                            Assert.True(Stampe.Stampa("X", 1, 7, True))
                            Assert.Empty(d.Messaggi)
                        End Using
                        Return File.ReadAllLines(StampanteGV).Length
                    End Function
        ' gLungCORPO stays 30 in both prints, so the difference comes only from the XE length: 20
        ' - 12 = 8 more padded body lines.
        Assert.Equal(8, Righe(20) - Righe(12))
    End Sub

    ''' <summary>
    ''' With article notes on, the messages of the articles (content/pieces, or a text without "/")
    ''' print on the plain form and on the pre-printed one for a customer with the OCR string, and
    ''' each message line is counted once in the pages stored.
    ''' </summary>
    <Fact>
    Public Sub IMessaggiArticoloDelClienteOCRContanoUnaRigaCiascuno()
        InserisciFattura()
        DocumentoDiTipo("E")
        Main.EseguiSQL("UPDATE DocumentiRighe SET CodiceFornitore = '0001'")
        Main.EseguiSQL("INSERT INTO ConsegnaCT (Cliente, Annullato, RigaI, RigaII, RigaIII, StringaOCR) VALUES (1, 0, 'Deposito Nord', 'Via Po 2', 'Torino', 'S')")
        ' One message has a slash ("6/12") and one has none ("CONF"), covering both message forms.
        Main.EseguiSQL("UPDATE Articoli SET Messaggio = '6/12' WHERE Articolo = 1")
        Main.EseguiSQL("UPDATE Articoli SET Messaggio = 'CONF' WHERE Articolo = 2")
        Main.gNoteArticoliTelnevex = 1
        ' The body counts 10 lines (OCR string 3, two rows with their message lines 4, consignee block 3): one page of 11.
        Main.gLungCORPO = 11
        File.WriteAllText(StampanteGV, "")
        Using d As New Dialoghi()
            Assert.True(Stampe.Stampa("E", 1, 7, True))
            Main.gTipoStampa = Main.gSTAMPANTE.DACOM
            Assert.True(Stampe.Stampa("E", 1, 7, True))
            Assert.Empty(d.Messaggi)
        End Using
        ' The 10 body lines fit in one page of 11. A message line counted twice would make 12
        ' lines and a second page.
        Assert.Equal(1, Convert.ToInt32(Main.EseguiSQL("SELECT Pagine FROM DocumentiTeste WHERE DocumentoTesta = 1")))
    End Sub

    <Fact>
    Public Sub SenzaStampanteRaggiungibileIlDocumentoNonRisultaStampato()
        InserisciFattura()
        Main.gStampaSaldoCliente = 0
        Using d As New Dialoghi()
            ' No AUTO.txt exists yet, so the connection fails, the error is shown and the document
            ' stays unprinted.
            Assert.False(Stampe.Stampa("F", 1, 7, True))
            Assert.Equal({"Errore nel collegamento BLUETOOTH: Nessun device trovato."}, d.Messaggi)
        End Using
        Assert.Equal(0, Stampato())

        ' Creating the file makes the same printer reachable. The retry succeeds and sets the
        ' flag.
        File.WriteAllText(StampanteGV, "")
        Using d As New Dialoghi()
            Assert.True(Stampe.Stampa("F", 1, 7, True))
            Assert.Empty(d.Messaggi)
        End Using
        Assert.Contains("FATTURA", File.ReadAllText(StampanteGV))
        Assert.Equal(1, Stampato())

        ' the printer chosen before is switched off: the next copy fails with the program's error
        File.Delete(StampanteGV)
        Using d As New Dialoghi()
            Assert.False(Stampe.Stampa("F", 1, 7, False))
            Assert.Single(d.Messaggi)
            Assert.StartsWith("Errore nel collegamento BLUETOOTH: ", d.Messaggi(0))
        End Using
    End Sub

    <Fact>
    Public Sub ConUnaPortaSerialeImpostataStampaSullaPortaENonSulBluetooth()
        InserisciFattura()
        Main.gStampaSaldoCliente = 0
        ' The port is a path in the test folder that is never created, so opening it fails. The
        ' error names the port.
        Main.gPortaCom = Path.Combine(Cartella, "ttyNessuna") & ":"
        Main.gPortaComBaud = "9600"
        File.WriteAllText(StampanteGV, "")
        Using d As New Dialoghi()
            Assert.False(Stampe.Stampa("F", 1, 7, True))
            Assert.Single(d.Messaggi)
            Assert.StartsWith("Errore di stampa sulla porta " & Path.Combine(Cartella, "ttyNessuna") & ": ", d.Messaggi(0))
        End Using
        ' AUTO.txt stays empty, showing that a failed serial print does not fall back to
        ' Bluetooth.
        Assert.Equal("", File.ReadAllText(StampanteGV))
        Assert.Equal(0, Stampato())
    End Sub

    <Fact>
    Public Sub ConIlCambioStampanteDalMenuIDocumentiVannoAllaStampanteScelta()
        InserisciFattura()
        Main.gStampaSaldoCliente = 0
        ' With printer change on, gBTPrinterAttiva picks the printer, so SEDE receives the invoice
        ' and AUTO stays empty.
        Main.gCambiaStampante = True
        Main.gBTPrinterAttiva = "SEDE"
        File.WriteAllText(StampanteGV, "")
        File.WriteAllText(StampanteFG, "")
        Using d As New Dialoghi()
            Assert.True(Stampe.Stampa("F", 1, 7, True))
            Assert.Empty(d.Messaggi)
        End Using
        Assert.Equal("", File.ReadAllText(StampanteGV))
        Assert.Contains("FATTURA", File.ReadAllText(StampanteFG))
    End Sub
End Class
