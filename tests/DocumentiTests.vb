Imports Dorvalin

''' <summary>
''' J17/J18/J38: the documents of a customer as the screens read them, a goods movement saved
''' through its screen, the annulment of a stored document and the entry from the customer list.
''' </summary>
Public Class DocumentiTests

    Private Shared Sub Esegui(ByVal SQL As String)
        ' Each insert must touch exactly one row, so a rejected insert fails the test at once
        ' instead of at a later count.
        Assert.Equal(1, Main.EseguiSQL(SQL, False))
    End Sub

    Private Shared Function Conta(ByVal SQL As String) As Integer
        Return Convert.ToInt32(Main.EseguiSQL(SQL, False))
    End Function

    ''' <summary>A row of TipiDocumento and the agent's numerator of its numbering.</summary>
    Private Shared Sub TipoDocumento(ByVal Sigla As String, ByVal Numerazione As String, ByVal UltimoNumero As Integer)
        ' A document type with the given code and numbering. All of its handling flags are fixed
        ' here, so tests differ only in the code, the numbering and the last number.
        Esegui("INSERT INTO TipiDocumento (TipoDocumento, Descrizione, TipoNumerazione, GestioneNumerazione, GestioneBarcode, GestioneGiacenze, " &
               "GestioneCliente, GestioneDataConsegna, GestioneValore, TipoValorizzazione, GestioneIVA, GestionePagamenti, SegnoValore, SegnoScarico, " &
               "RabboccoCamion, VisibileInElenco, VisualizzaPrezzi, StampaPrezzi, ClienteNuovo, TipoDefault) " &
               "VALUES ('" & Sigla & "', 'Documento " & Sigla & "', '" & Numerazione & "', 1, 0, 1, 1, 0, 1, 'S', 1, 0, 1, 1, 0, 1, 1, 0, 0, 1)")
        ' The agent's numerator for year '2024' and numerator '01', holding the last number used.
        ' With 8, the next movement saved gets number 9, as one test checks.
        Esegui("INSERT INTO Numeratori (Agente, Annullato, TipoNumerazione, TipiDocumento, Anno, Numeratore, Numero) " &
               "VALUES (" & Main.gAgente & ", 0, '" & Numerazione & "', '" & Sigla & "', '2024', '01', " & UltimoNumero & ")")
    End Sub

    Private Shared Sub Testa(ByVal Documento As Integer, ByVal Cliente As Integer, ByVal Tipo As String, ByVal Numero As Integer, ByVal Totale As Decimal)
        ' Str writes the total with a dot whatever the current culture, so 12.5 goes into the SQL
        ' as a valid number.
        Esegui("INSERT INTO DocumentiTeste (DocumentoTesta, Annullato, Agente, Cliente, AnnoDocumento, NumeratoreDocumento, NumeroDocumento, TipoDocumento, " &
               "DataDocumento, TotaleLordoDocumento, Incassato, Incasso, Stampato, InHost) VALUES (" & Documento & ", 0, " & Main.gAgente & ", " & Cliente &
               ", '2024', '01', " & Numero & ", '" & Tipo & "', '20240305', " & Str(Totale) & ", 0, 0, 0, 0)")
    End Sub

    Private Shared Sub Riga(ByVal Documento As Integer, ByVal DocumentoRiga As Integer, ByVal NumeroRiga As Integer, ByVal TipoRiga As String)
        ' Every row is article 10, lot L1, quantity 2, unit price 1.5 and a value discount of
        ' 0.25. Only the ids, the row number and the row kind vary.
        Esegui("INSERT INTO DocumentiRighe (DocumentoTesta, DocumentoRiga, Annullato, Agente, NumeroRiga, TipoRiga, TipoOmaggio, Articolo, Lotto, " &
               "Quantita1, PrezzoUnitario, PercSconto1, ScontoValore) VALUES (" & Documento & ", " & DocumentoRiga & ", 0, " & Main.gAgente & ", " &
               NumeroRiga & ", '" & TipoRiga & "', '', 10, 'L1', 2, 1.5, 0, 0.25)")
    End Sub

    Private Shared Sub Articolo()
        ' Article 10, whose PrezzoUFF1 of 1.5 is what the rows later show as PrezzoBase.
        Esegui("INSERT INTO Articoli (Articolo, Annullato, Codice, Descrizione, TipoArticolo, Barcode, AliquotaIVA, PrezzoNetto, PrezzoUFF1) " &
               "VALUES (10, 0, 'A10', 'Acqua minerale', 'N', '8001', 10, 1.2, 1.5)")
    End Sub

    <Fact>
    Public Sub CaricaTesteERigheComeLeLeggonoLeSchermate()
        Ambiente.NuovoDatabase()
        Main.gTipoRecord = "2"
        Main.gSconto1aValore = 0
        Articolo()
        ' Customer 5 owns heads 3 and 1. Head 2 belongs to customer 6, and head 4 is a warehouse
        ' movement with customer -1.
        Testa(3, 5, "B", 12, 12.5D)
        Testa(1, 5, "F", 4, 0D)
        Testa(2, 6, "B", 11, 7D)
        Testa(4, -1, "M", 1, 0D)
        ' The rows are inserted out of order, 21 before 20, to show that the load puts them in
        ' order.
        Riga(3, 21, 2, "2")
        Riga(3, 20, 1, "1")

        modDocumenti.LoadDocumentiCliente(5, 3, "")

        Dim Teste As DataTable = Main.gDS.Tables("DocumentiTeste")
        ' Only customer 5's heads are loaded, in id order: 1 then 3.
        Assert.Equal({1, 3}, Teste.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("DocumentoTesta"))))
        ' The total 12.5 becomes "   12,50", padded to eight characters with a comma decimal.
        Assert.Equal("   12,50", Teste.Rows(1)("ImportoS"))
        Assert.Equal(12, Teste.Rows(1)("NumeroDocumento"))
        Dim Righe As DataTable = Main.gDS.Tables("DocumentiRighe")
        Assert.Equal({20, 21}, Righe.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("DocumentoRiga"))))
        Assert.Equal("A10", Righe.Rows(0)("CodArticolo"))
        Assert.Equal("Acqua minerale", Righe.Rows(0)("DesArticolo"))
        Assert.Equal("N", Righe.Rows(0)("TipoArticolo"))
        Assert.Equal(1.5D, Righe.Rows(0)("PrezzoBase"))
        ' Row kind "1" is shown as "V" and "2" as "O".
        Assert.Equal({"V", "O"}, Righe.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("DesTipoRiga"))))
        ' With gSconto1aValore at 0 the first discount stays the stored percentage, 0.
        Assert.Equal(0D, Righe.Rows(0)("PercSconto1"))

        ' The warehouse document by its id and type; with Sconto1aValore the value discount is the first one.
        Main.gSconto1aValore = 1
        ' Here the head is chosen by its id and type, not by customer. The movement has no rows,
        ' so the row table comes back empty.
        modDocumenti.LoadDocumentiCliente(0, 4, "M")
        Assert.Equal({4}, Main.gDS.Tables("DocumentiTeste").Rows.Cast(Of DataRow).Select(Function(r) CInt(r("DocumentoTesta"))))
        Assert.Equal(0, Main.gDS.Tables("DocumentiRighe").Rows.Count)
        modDocumenti.LoadDocumentiCliente(5, 3, "")
        ' With the setting at 1, PercSconto1 shows the row's 0.25 value discount.
        Assert.Equal(0.25D, Main.gDS.Tables("DocumentiRighe").Rows(0)("PercSconto1"))
    End Sub

    ''' <summary>
    ''' Opens a new goods movement as the menu does (frmMenu.Gestione_DocumentoMagazzino), adds one
    ''' row in the article search as frmQtaArticolo does, and leaves with Esci answering Salva.
    ''' </summary>
    Private Shared Function MovimentoMerce(ByVal d As Dialoghi) As Boolean
        d.Quando(Of frmRicArticoli)(
            Sub(f)
                ' A new row whose columns all get a value by type, "" for strings, False for
                ' Booleans and 0 for the rest, so no column is left DBNull before the few that
                ' matter are set.
                Dim r As DataRow = Main.gDS.Tables("DocumentiRighe").NewRow
                For Each c As DataColumn In r.Table.Columns
                    r(c) = If(c.DataType Is GetType(String), CObj(""), If(c.DataType Is GetType(Boolean), CObj(False), CObj(0)))
                Next
                ' The row is tied to the document the search form was opened for.
                r("DocumentoTesta") = f.NumDoc : r("DocumentoRiga") = 1 : r("NumeroRiga") = 1
                r("TipoRiga") = "7" : r("DesTipoRiga") = "C" : r("Articolo") = 10 : r("Quantita1") = 4
                Main.gDS.Tables("DocumentiRighe").Rows.Add(r)
                f.LantaviaPulsantiera1.btnUno.PerformClick()
            End Sub)
        ' Esci is posted to the rows form's own loop. The save question it raises, and the print
        ' question, take the answers queued in Dialoghi.
        d.Quando(Of frmDocumentiRighe)(Sub(f) f.BeginInvoke(New MethodInvoker(AddressOf f.LantaviaPulsantiera1.btnUno.PerformClick)))
        ' Loads the tables for document -1, which no test inserts, so the new movement starts with
        ' no rows other than the one the search adds.
        modDocumenti.LoadDocumentiCliente(0, -1, "M")
        ' Causale 3 and exchange agent 7 are what the saved DocumentiTesteAltro row has to carry.
        ' The result says whether the document was saved.
        Return modDocumenti.InsMod_Documento(True, "M", -1, 0, -1, "Scambio", True, 3, 7, "+")
    End Function

    <Fact>
    Public Sub MovimentoMerceSalvatoHaLaSuaTestaAltro()
        Ambiente.NuovoDatabase()
        Main.gRicercaPerCategoria = 0
        Articolo()
        TipoDocumento("M", "5", 8)
        ' An existing movement with id 4 and number 8, so the saved one becomes id 5 with number
        ' 9.
        Testa(4, -1, "M", 8, 0D)
        ' The customer of the last visit is not the movement's.
        Main.gCliente.CliID = 5
        Main.gCliente.CodPagamento = "RB"

        Dim Salvato As Boolean
        ' Yes answers the save question and No the print question, which is why gStampaDoc ends
        ' false.
        Using d As New Dialoghi(DialogResult.Yes, DialogResult.No)
            Salvato = MovimentoMerce(d)
            Assert.Equal({"Vuoi uscire salvando il documento?", "Stampare il Movimento Merce?"}, d.Messaggi)
        End Using

        Assert.True(Salvato)
        ' Saving the movement clears the customer left from the last visit.
        Assert.Equal(0, Main.gCliente.CliID)
        Assert.Equal(9, Conta("SELECT NumeroDocumento FROM DocumentiTeste WHERE DocumentoTesta = 5 AND TipoDocumento = 'M' AND Cliente = -1"))
        Assert.Equal(1, Conta("SELECT COUNT(*) FROM DocumentiRighe WHERE DocumentoTesta = 5"))
        Assert.Equal(1, Conta("SELECT COUNT(*) FROM DocumentiTesteAltro WHERE DocumentoTesta = 5 AND Annullato = 0 AND Agente = " &
                               Main.gAgente & " AND CausaleMM = 3 AND AgenteScambio = 7"))
        ' No other document gets a DocumentiTesteAltro row.
        Assert.Equal(0, Conta("SELECT COUNT(*) FROM DocumentiTesteAltro WHERE DocumentoTesta <> 5"))
        Assert.False(Main.gStampaDoc)
    End Sub

    <Fact>
    Public Sub MovimentoMerceNonSalvatoNonLasciaNulla()
        Ambiente.NuovoDatabase()
        Main.gRicercaPerCategoria = 0
        Articolo()
        TipoDocumento("M", "5", 8)

        ' No to the save question: InsMod_Documento returns False and nothing is written.
        Using d As New Dialoghi(DialogResult.No)
            Assert.False(MovimentoMerce(d))
        End Using

        Assert.Equal(0, Conta("SELECT COUNT(*) FROM DocumentiTeste"))
        Assert.Equal(0, Conta("SELECT COUNT(*) FROM DocumentiTesteAltro"))
    End Sub

    ''' <summary>
    ''' Sale 3 (number 12) of customer 5 with two rows and a DocumentiTesteAltro row, its own
    ''' collection (1) and open item (41), collection 2 settling open item 40; sale 4 with its row and
    ''' collection 3 settling open item 42; a cheque of the customer.
    ''' </summary>
    Private Shared Sub DocumentoConIncassi(ByVal UltimoNumero As Integer)
        Ambiente.NuovoDatabase()
        TipoDocumento("B", "1", UltimoNumero)
        Testa(3, 5, "B", 12, 30D)
        Testa(4, 5, "B", 13, 10D)
        Riga(3, 20, 1, "1") : Riga(3, 21, 2, "2") : Riga(4, 22, 1, "1")
        Esegui("INSERT INTO DocumentiTesteAltro (DocumentoTesta, Annullato, Agente, CausaleMM, AgenteScambio) VALUES (3, 0, 1, 0, 0)")
        ' Each triple is Incasso, DocumentoTestaStampa and RifSospeso. Collection 1 belongs to
        ' sale 3 itself, collection 2 is printed on sale 3 but settles open item 40, and
        ' collection 3 is on sale 4.
        For Each i As Integer() In {({1, 3, 0}), ({2, 3, 40}), ({3, 4, 42})}
            Esegui("INSERT INTO Incassi (Incasso, Annullato, Agente, Cliente, Importo, DocumentoTestaStampa, RifSospeso, Stampato, InHost) " &
                   "VALUES (" & i(0) & ", 0, 1, 5, 10, " & i(1) & ", " & i(2) & ", 0, 0)")
        Next
        ' Each quadruple is Sospeso, Annullato, TipoDocumento and NumeroDocumento. Item 41 is sale
        ' 12's own open item and is active; items 40 and 42 start annulled.
        For Each s As Object() In {({40, 1, "F", 3}), ({41, 0, "B", 12}), ({42, 1, "F", 5})}
            Esegui("INSERT INTO Sospesi (Sospeso, Annullato, Agente, Cliente, TipoDocumento, AnnoDocumento, NumeratoreDocumento, NumeroDocumento, Importo) " &
                   "VALUES (" & s(0) & ", " & s(1) & ", 1, 5, '" & s(2) & "', '2024', '01', " & s(3) & ", 10)")
        Next
        Esegui("INSERT INTO Assegni (Assegno, Annullato, Agente, Cliente, Importo, InHost) VALUES (1, 0, 1, 5, 10, 0)")
        Main.gGestionePartiteAperte = True
        Main.gRecuperaNumLastDocCanc = True
    End Sub

    Private Shared Function Sospesi() As String
        ' The Annullato flags of open items 40, 41 and 42, in that order, joined into one string.
        Return String.Join(",", {40, 41, 42}.Select(Function(s) Main.EseguiSQL("SELECT Annullato FROM Sospesi WHERE Sospeso = " & s, False).ToString))
    End Function

    <Fact>
    Public Sub EliminaIlDocumentoEGliIncassiAbbinati()
        DocumentoConIncassi(12)
        Main.gStampaIncassi = 1
        Main.gGestioneAssegni = True
        ' Marks B 12 as the last saved document and closes the day, so the test can check that
        ' deleting it clears both.
        Main.Aggiorna_Flags(Main.AggiornaFlags.Dopo_Salva_Doc, True, "B", 12, Today)
        Main.Aggiorna_Flags(Main.AggiornaFlags.Fine_Giorno, True)

        Using d As New Dialoghi(DialogResult.Yes)
            Assert.True(modDocumenti.EliminazioneDocumento("B", 12, 3, 5, False, True))
            ' The only box is the cheque question, answered by the single Yes.
            Assert.Single(d.Messaggi)
            Assert.Contains("assegni", d.Messaggi(0))
        End Using

        Assert.Equal(0, Conta("SELECT COUNT(*) FROM DocumentiTeste WHERE DocumentoTesta = 3"))
        Assert.Equal(0, Conta("SELECT COUNT(*) FROM DocumentiRighe WHERE DocumentoTesta = 3"))
        Assert.Equal(0, Conta("SELECT COUNT(*) FROM DocumentiTesteAltro"))
        Assert.Equal(1, Conta("SELECT COUNT(*) FROM DocumentiRighe WHERE DocumentoTesta = 4"))
        ' The sum 3 means collections 1 and 2, both printed on sale 3, are gone and only
        ' collection 3 is left.
        Assert.Equal(3, Conta("SELECT SUM(Incasso) FROM Incassi"))
        ' Open item 40, settled by the deleted collection 2, is reopened; sale 12's own item 41 is
        ' annulled; item 42 of sale 4 is unchanged.
        Assert.Equal("False,True,True", Sospesi())
        Assert.Equal(0, Conta("SELECT COUNT(*) FROM Assegni"))
        ' The stock given back is 4, from the two rows of sale 3 with quantity 2 each.
        Assert.Equal(4, Conta("SELECT SUM(QtaDisponibile) FROM Progressivi WHERE Articolo = 10"))
        ' Sale 12 was the last number used, so with gRecuperaNumLastDocCanc the numerator goes
        ' back from 12 to 11.
        Assert.Equal(11, Conta("SELECT Numero FROM Numeratori WHERE TipoNumerazione = '1'"))
        Assert.Equal("", Main.gTipoUltimoDoc)
        Assert.False(Main.gFineGiorno)
    End Sub

    <Fact>
    Public Sub SenzaStampaIncassiNeAssegniRestanoGliIncassiDeiSospesiENonUltimoIlNumero()
        ' The last number is 13 here, so deleting number 12 must leave the numerator alone.
        DocumentoConIncassi(13)
        Main.gStampaIncassi = 0
        Main.gGestioneAssegni = False

        Using d As New Dialoghi()
            Assert.True(modDocumenti.EliminazioneDocumento("B", 12, 3, 5, False, False))
            Assert.Empty(d.Messaggi)
        End Using

        Assert.Equal(0, Conta("SELECT COUNT(*) FROM DocumentiTeste WHERE DocumentoTesta = 3"))
        ' The sum 5 is collections 2 and 3, which are kept; only collection 1, the sale's own, is
        ' deleted.
        Assert.Equal(5, Conta("SELECT SUM(Incasso) FROM Incassi"))
        ' Item 40 stays settled and item 41 is annulled.
        Assert.Equal("True,True,True", Sospesi())
        Assert.Equal(1, Conta("SELECT COUNT(*) FROM Assegni"))
        Assert.Equal(13, Conta("SELECT Numero FROM Numeratori WHERE TipoNumerazione = '1'"))
    End Sub

    <Fact>
    Public Sub NonEliminaIlDocumentoTrasmessoONonConfermato()
        DocumentoConIncassi(12)
        Main.gStampaIncassi = 1

        Using d As New Dialoghi(DialogResult.No)
            ' A transmitted document is refused after the box that says so.
            Assert.False(modDocumenti.EliminazioneDocumento("B", 12, 3, 5, True, True))
            ' The single No was used by the previous box, so this "Proseguire?" box gets the
            ' default OK, and the deletion is still refused.
            Assert.False(modDocumenti.EliminazioneDocumento("B", 12, 3, 5, False, True))
            Assert.Equal(2, d.Messaggi.Count)
            Assert.Contains("trasmesso", d.Messaggi(0))
            Assert.Contains("Proseguire?", d.Messaggi(1))
        End Using

        ' A refusal leaves the rows, the collections and the numerator as they were.
        Assert.Equal(2, Conta("SELECT COUNT(*) FROM DocumentiRighe WHERE DocumentoTesta = 3"))
        Assert.Equal(3, Conta("SELECT COUNT(*) FROM Incassi"))
        Assert.Equal(12, Conta("SELECT Numero FROM Numeratori"))
    End Sub

    <Fact>
    Public Sub DallElencoClientiNotaEPoiDocumentoDelTipoFissoOElencoDocumenti()
        Ambiente.NuovoDatabase()
        Main.gTipoRecord = "2"
        Main.gRicercaPerCategoria = 0
        Main.gModificaTipoDocumento = False
        Main.gStampaIncassi = 0
        Main.gGestioneAssegni = False
        TipoDocumento("B", "1", 0)
        Esegui("INSERT INTO Clienti (Agente, Cliente, Codice, RagioneSociale1, Selezionabile, Nuovo) VALUES (1, 5, 'C5', 'Bar Sport', 1, 0)")
        ' The note keeps "|" in place of a line break, and the note window shows it as two lines.
        Esegui("INSERT INTO ClientiAltro (Agente, Cliente, TipoDocumento, Pagamento, Note) VALUES (1, 5, 'B', '', 'Consegna|solo mattina')")

        ' Passed to GestioneDocumenti, which empties it after showing the note, as the check below
        ' shows.
        Dim Nota As String = "Consegna|solo mattina"
        Dim Testo As String = Nothing
        Dim Aperto As String = Nothing
        Using d As New Dialoghi(DialogResult.Yes)
            d.Quando(Of frmMSG)(Sub(f)
                                    Testo = f.lblMessaggio.Text
                                    ' Ticks the box on the note window before closing it with OK.
                                    f.cmbNoReview.Checked = True
                                    f.CmdOk.PerformClick()
                                End Sub)
            d.Quando(Of frmRicArticoli)(Sub(f) f.LantaviaPulsantiera1.btnUno.PerformClick())
            ' Records the type, the new-document flag and the customer the rows form was opened
            ' with, then posts Esci to the form's own loop.
            d.Quando(Of frmDocumentiRighe)(Sub(f)
                                               Aperto = f.TipoDocumento & f.IsNewDoc & f.Cliente
                                               f.BeginInvoke(New MethodInvoker(AddressOf f.LantaviaPulsantiera1.btnUno.PerformClick))
                                           End Sub)
            modDocumenti.GestioneDocumenti(5, "C5", "Bar Sport", "B", Nota, New frmClienti)
            ' Leaving a document with no rows raises a box containing "SENZA RIGHE", answered by
            ' the queued Yes.
            Assert.Contains(d.Messaggi, Function(m) m.Contains("SENZA RIGHE"))
        End Using
        Assert.Equal("Consegna" & vbCrLf & "solo mattina", Testo)
        Assert.Equal("", Nota)
        Assert.Equal("BTrue5", Aperto)
        Assert.Equal(5, Main.gCliente.CliID)
        Assert.Equal("B", Main.gCliente.TipoDocumento)

        ' With a document already there the list of the customer's documents opens instead.
        Testa(3, 5, "B", 1, 10D)
        ' -1 keeps a list that never opens apart from an empty one.
        Dim Elenco As Integer = -1
        Using d As New Dialoghi()
            d.Quando(Of frmTipoDocumento)(Sub(f)
                                              Elenco = CType(f.dgDocumenti.DataSource, DataView).Count
                                              f.BeginInvoke(New MethodInvoker(AddressOf f.LantaviaPulsantiera1.btnUno.PerformClick))
                                          End Sub)
            ' Nota is empty after the first call, so no note window opens this time, and the
            ' customer's existing sale sends the call to the list of documents instead of a new
            ' document.
            modDocumenti.GestioneDocumenti(5, "C5", "Bar Sport", "B", Nota, New frmClienti)
        End Using
        Assert.Equal(1, Elenco)
    End Sub

End Class
