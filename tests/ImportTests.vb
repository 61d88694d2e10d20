Imports Dorvalin

''' <summary>
''' The head-office package of tests/Sede (the PA files of agent 001, made for the day Giorno)
''' zipped into PA001.xip and imported as the login does it (J5; J46 runs the same import after a
''' receive), and the helpers the import and export tests read the database with.
''' </summary>
Public Module PacchettoSede
    ''' <summary>The day the package is made for: its route, head-office date and numerators' year.</summary>
    Public ReadOnly Giorno As New Date(2026, 12, 14)

    ''' <summary>The title of the screen the last import ended in ("" when it showed none).</summary>
    Public FineImportazione As String

    Public ReadOnly Property Cartella As String
        Get
            Return Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(PacchettoSede).Assembly.Location), "..", "..", "Sede"))
        End Get
    End Property

    ''' <summary>
    ''' Zips the files of Cartella, and AltriFile (name, text), into the import folder as
    ''' PA&lt;agent&gt;.xip and runs the import on a new database with Giorno as working day,
    ''' leaving the post-import screen as it opens.
    ''' </summary>
    Public Function Importa(ByVal Messaggi As List(Of String), Optional ByVal AltriFile As Dictionary(Of String, String) = Nothing) As Boolean
        Ambiente.NuovoDatabase()
        Dim Pacchetto As String = Path.Combine(Path.GetTempPath, "PacchettoSede")
        If Directory.Exists(Pacchetto) Then Directory.Delete(Pacchetto, True)
        Directory.CreateDirectory(Pacchetto)
        For Each f As String In Directory.GetFiles(Cartella, "PA*." & Main.gCodAgente)
            File.Copy(f, Path.Combine(Pacchetto, Path.GetFileName(f)))
        Next
        If AltriFile IsNot Nothing Then
            For Each f As KeyValuePair(Of String, String) In AltriFile
                File.WriteAllText(Path.Combine(Pacchetto, f.Key), f.Value)
            Next
        End If
        CompressVB.ZipConstants.ZipDirectory(Pacchetto, Path.Combine(Main.gImportPath, "PA" & Main.gCodAgente & ".xip"), Main.gCodAgente)
        Main.gDataDocumenti = Giorno
        FineImportazione = ""
        Using d As New Dialoghi()
            d.Quando(Of frmMultiUso)(Sub(f)
                                         FineImportazione = f.LantaviaTitolo1.Titolo
                                         f.Close()
                                     End Sub)
            Importa = modDati.ImportazioneDati(Main.gImportPath, "PA" & Main.gCodAgente & ".xip", Main.gRicreaDBPreImport)
            Messaggi.AddRange(d.Messaggi)
        End Using
    End Function

    Public Function Valore(ByVal Sql As String) As Object
        Return Main.EseguiSQL(Sql, False)
    End Function

    ''' <summary>The rows of a query, read with the program's own FillDataSet.</summary>
    Public Function Righe(ByVal Sql As String) As DataRowCollection
        Dim ds As New DataSet
        Main.FillDataSet(ds, Sql, "T")
        Return ds.Tables("T").Rows
    End Function

    Public Function Riga(ByVal Sql As String) As DataRow
        Dim r As DataRowCollection = Righe(Sql)
        Assert.Equal(1, r.Count)
        Return r(0)
    End Function

    Public Function Testi(ByVal r As DataRow, ParamArray Colonne() As String) As String()
        Return Colonne.Select(Function(c) Convert.ToString(r(c)).Trim).ToArray
    End Function

    Public Function Numeri(ByVal r As DataRow, ParamArray Colonne() As String) As Decimal()
        Return Colonne.Select(Function(c) Convert.ToDecimal(r(c))).ToArray
    End Function
End Module

''' <summary>The import of the package, once for all the tests of ImportTests.</summary>
Public Class SedeImportata
    Public ReadOnly Messaggi As New List(Of String)
    Public ReadOnly Risultato As Boolean
    Public ReadOnly Fine As String

    Public Sub New()
        Risultato = PacchettoSede.Importa(Messaggi)
        Fine = PacchettoSede.FineImportazione
    End Sub
End Class

''' <summary>
''' J5: after the import at login every table holds the rows of its file with their values.
''' </summary>
Public Class ImportTests
    Implements IClassFixture(Of SedeImportata)

    Private ReadOnly Sede As SedeImportata

    Public Sub New(ByVal Sede As SedeImportata)
        Me.Sede = Sede
    End Sub

    <Fact>
    Public Sub ImportaIlPacchettoAlLogin()
        Assert.True(Sede.Risultato)
        Assert.Empty(Sede.Messaggi)
        Assert.Equal("Fine IMPORTAZIONE", Sede.Fine)
        ' The package and its files are gone, and the next start keeps the same data folder.
        Assert.Empty(Directory.GetFiles(Main.gImportPath, "PA*"))
        Dim Scheda As String = Main.StorageCard("\Storage Card")
        Assert.Equal(Main.gPath, If(Directory.Exists(Scheda), Scheda, Main.gAppPath))

        Dim r As DataRow = Riga("SELECT * FROM Agenti")
        Assert.Equal({"1", "Mario Rossi", "TN123AB", "FBRNOCXMG", "T", "5", "Resi entro venerdìRitirare i vuoti"},
                     Testi(r, "Agente", "RagioneSociale", "TargaCamion", "DocAbilitati", "TipoGestione", "NumDistinta", "MessaggioAgg"))
        Assert.Equal(PacchettoSede.Giorno, CDate(r("DataServer")))
        Assert.Equal("Mario Rossi", Main.gAgenteRagSociale)
        Assert.Equal(5S, Main.gNumeroDistinta)

        Dim n As DataRowCollection = Righe("SELECT * FROM Numeratori ORDER BY TipoNumerazione")
        Assert.Equal(3, n.Count)
        Assert.Equal({"1", "VE", "12", "2026", "FB"}, Testi(n(0), "TipoNumerazione", "Numeratore", "Numero", "Anno", "TipiDocumento"))
        Assert.Equal({"2", "RE", "3", "RN"}, Testi(n(1), "TipoNumerazione", "Numeratore", "Numero", "TipiDocumento"))

        ' The enabled letters become the document types; the first one, F, is the default.
        Assert.Equal(9, CInt(Valore("SELECT COUNT(*) FROM TipiDocumento")))
        Assert.Equal("F", Convert.ToString(Valore("SELECT TipoDocumento FROM TipiDocumento WHERE TipoDefault <> 0")))
        Assert.Equal("2", Convert.ToString(Valore("SELECT TipoNumerazione FROM TipiDocumento WHERE TipoDocumento = 'R'")))
        Assert.Equal("2", Convert.ToString(Valore("SELECT TipoRecord FROM DBVersion")))
    End Sub

    <Fact>
    Public Sub ClientiGiroESospesi()
        Dim c As DataRowCollection = Righe("SELECT * FROM Clienti ORDER BY Cliente")
        Assert.Equal(3, c.Count)
        Assert.Equal({"1002/1", "Alimentari Bianchi", "Via Verdi 5", "38068", "Rovereto", "TN", "09876543210", "Magazzino Bianchi", "Via dell'Industria 9"},
                     Testi(c(1), "Codice", "RagioneSociale1", "Indirizzo", "Cap", "Comune", "Provincia", "CFParIVA", "DESTRagSoc", "DESTIndirizzo"))
        Assert.Equal({2.5D, 0D}, Numeri(c(1), "ScontoTesta", "Fido"))
        Assert.Equal(1500D, CDec(c(0)("Fido")))
        Assert.True(CBool(c(0)("Selezionabile")))
        Assert.False(CBool(c(2)("Selezionabile")))

        Dim a As DataRow = Riga("SELECT * FROM ClientiAltro WHERE Cliente = 1")
        Assert.Equal({"0461 111111", "bar.centrale@example.it", "F", "L01", "001", "1", "2", "Consegna dal retroChiedere di Luca"},
                     Testi(a, "Telefono1", "EMail", "TipoDocumento", "Listino", "Pagamento", "IdxListinoUFF", "Attivita", "Note"))
        Assert.Equal(250.5D, CDec(a("SaldoContabile")))
        Assert.True(CBool(a("DomenicaChiuso")))
        Assert.False(CBool(a("SabatoChiuso")))
        Assert.Equal(2S, CShort(Valore("SELECT IdxListinoUFF FROM ClientiAltro WHERE Cliente = 2")))

        Assert.Equal("38068 Rovereto TN", Convert.ToString(Valore("SELECT RigaIII FROM ConsegnaCT WHERE Cliente = 2")))
        Assert.Equal("01", Convert.ToString(Valore("SELECT TipoRata FROM Pagamenti WHERE Codice = '001'")))
        Assert.Equal("05", Convert.ToString(Valore("SELECT TipoRata FROM Pagamenti WHERE Codice = '002'")))
        Assert.Equal("Vettore", Convert.ToString(Valore("SELECT Descrizione FROM Consegnatari WHERE Consegnatario = 2")))
        Assert.Equal("Non serve merce", Convert.ToString(Valore("SELECT Descrizione FROM CausaliMancataVisita WHERE CausaleMancataVisita = 2")))

        ' The route of the day: both customers, not visited yet.
        Dim g As DataRow() = Righe("SELECT * FROM Giri ORDER BY Cliente").Cast(Of DataRow).ToArray
        Assert.Equal({1, 2}, g.Select(Function(x) CInt(x("Cliente"))).ToArray)
        Assert.All(g, Sub(x)
                          Assert.Equal(PacchettoSede.Giorno, CDate(x("Giorno")))
                          Assert.Equal(1, CInt(x("Giro")))
                          Assert.False(CBool(x("Visitato")))
                      End Sub)

        ' The open items, the first one overdue.
        Dim s As DataRowCollection = Righe("SELECT * FROM Sospesi ORDER BY Sospeso")
        Assert.Equal(3, s.Count)
        Assert.Equal({"1", "F", "2026", "VE", "105", "2", "FT"}, Testi(s(0), "Cliente", "TipoDocumento", "AnnoDocumento", "NumeratoreDocumento", "NumeroDocumento", "TipoScaduto", "SiglaDocumento"))
        Assert.Equal(125.5D, CDec(s(0)("Importo")))
        Assert.Equal(New Date(2026, 10, 15), CDate(s(0)("DataDocumento")))
        Assert.Equal("0", Convert.ToString(s(1)("TipoScaduto")))
        Assert.Equal(43.2D, CDec(s(2)("Importo")))
    End Sub

    <Fact>
    Public Sub ArticoliEMagazzino()
        Dim a As DataRow = Riga("SELECT * FROM Articoli WHERE Articolo = 2")
        Assert.Equal({"CAF250", "Caffè macinato 250 g", "PZ", "22", "ALI", "8009876543210", "F-CAF250", "2"},
                     Testi(a, "Codice", "Descrizione", "UnitaMisura", "CodiceIVA", "GruppoSconti", "Barcode", "CodiceFornitore", "CategoriaArticolo1"))
        Assert.Equal({3.2D, 3D, 22D, 6D, 1D, 0.5D}, Numeri(a, "PrezzoUFF1", "PrezzoUFF2", "AliquotaIVA", "PezziPesoConfezione", "UnitaConversione", "Peso"))
        Assert.Equal(0.35D, CDec(Valore("SELECT PrezzoUFF1 FROM Articoli WHERE Articolo = 1")))

        ' Stock: the loaded quantity is both the initial and the available one (no BollaXE).
        Assert.Equal({120D, 120D, 0D}, Numeri(Riga("SELECT * FROM Progressivi WHERE Articolo = 1"), "QtaIniziale", "QtaDisponibile", "QtaCarico"))
        Assert.Equal("L261201", Convert.ToString(Valore("SELECT Lotto FROM Progressivi WHERE Articolo = 3")))

        Assert.Equal({1, 1, 2, 3}, Righe("SELECT Articolo FROM Barcodes").Cast(Of DataRow).Select(Function(x) CInt(x(0))).OrderBy(Function(x) x).ToArray)
        Assert.Equal(1, CInt(Valore("SELECT Articolo FROM Barcodes WHERE Barcode = '8001234567906'")))

        ' The two categories of the file, then those the import adds for what it loaded.
        Assert.Equal({-99, -98, -97, -96, -95, 1, 2}, Righe("SELECT CategoriaArticolo1 FROM CategorieArticolo1 ORDER BY CategoriaArticolo1").Cast(Of DataRow).Select(Function(x) CInt(x(0))).ToArray)
        Assert.Equal("Caffè e colazione", Convert.ToString(Valore("SELECT Descrizione FROM CategorieArticolo2 WHERE CategoriaArticolo1 = 2")))

        Assert.Equal({"Esente art.10 – attività sanitarie", "3"}, Testi(Riga("SELECT * FROM CodiciIva WHERE CodiceIva = 8"), "Descrizione", "TipoIva"))
        Assert.Equal(22D, CDec(Valore("SELECT Aliquota FROM CodiciIva WHERE CodiceIva = 22")))

        Assert.Equal({"-", "True"}, Testi(Riga("SELECT * FROM CausaliMM WHERE CausaleMM = 2"), "Segno", "RichiediAgente"))
        Assert.Equal(1, CInt(Valore("SELECT Articolo FROM Vendibilita WHERE Cliente = 1")))

        ' What the customers buy: assortment, frequent articles and the detail of their purchases.
        Assert.Equal({1D, 1D, 24D, 480D, 2D}, Numeri(Riga("SELECT * FROM Assortimenti"), "Cliente", "Articolo", "QtaProposta", "QtaAcquistato", "PercScontoFineAnno"))
        Dim f As DataRow = Riga("SELECT * FROM Frequenti")
        Assert.Equal({2D, 2D, 6D, 5D}, Numeri(f, "Cliente", "Articolo", "QtaProposta", "PercSconto1"))
        Assert.Equal(New Date(2026, 11, 30), CDate(f("DataUltimo")))
        Dim d As DataRow = Riga("SELECT * FROM DettaglioFrequenti")
        Assert.Equal({2D, 2D, 3.2D, 6D, 5D}, Numeri(d, "IdCliente", "IdArticolo", "PrezzoAcquisto", "QtaAcquisto", "PercSconto1"))
        Assert.Equal(New Date(2026, 11, 30), CDate(d("DataAcquisto")))
    End Sub

    <Fact>
    Public Sub PrezziScontiECampagne()
        Dim l As DataRowCollection = Righe("SELECT * FROM Listini ORDER BY Articolo")
        Assert.Equal(2, l.Count)
        Assert.Equal({"L01", "Listino bar", "True", "False"}, Testi(l(0), "Listino", "Descrizione", "FlagPrezzoNetto", "ListinoVincolante"))
        Assert.Equal({0.3D, 2.9D}, {CDec(l(0)("PrezzoNetto")), CDec(l(1)("PrezzoNetto"))})
        Assert.Equal({New Date(2026, 12, 1), New Date(2026, 1, 1), New Date(2030, 12, 31)}, {"DataInizioRiga", "DataInizioTesta", "DataFineTesta"}.Select(Function(k) CDate(l(0)(k))).ToArray)

        Assert.Equal(5D, CDec(Valore("SELECT PercSconto FROM ScontiClientiArticoli WHERE Cliente = 2 AND GruppoArtSconti = 'BEV'")))
        Assert.Equal(10D, CDec(Valore("SELECT PercSconto FROM ScontiClientiArticoli WHERE Cliente = 1 AND Articolo = 2")))
        Assert.Equal({1D, 2D, 1D, 999D, 5D, 0D}, Numeri(Riga("SELECT * FROM Sconti"), "IdCliente", "IdArticolo", "DaQuantita", "AQuantita", "PercSconto1", "ScontoValore"))

        ' The discount campaign: head and row tied by the campaign's code.
        Dim t As DataRow = Riga("SELECT * FROM CampagneScontiTeste")
        Assert.Equal({"PROINV", "Promo inverno caffè"}, Testi(t, "CampagnaSconto", "Descrizione"))
        Assert.Equal({New Date(2026, 12, 1), New Date(2027, 2, 28)}, {CDate(t("DataInizio")), CDate(t("DataFine"))})
        Dim r As DataRow = Riga("SELECT * FROM CampagneScontiRighe")
        Assert.Equal({CDec(t("CampagneScontoTesta")), 0D, 2D, 10D, 6D}, Numeri(r, "CampagneScontoTesta", "Cliente", "Articolo", "PercSconto1", "QtaMinima"))

        ' The gift campaign: 10 waters give a pack of biscuits, as two rows and the totals on the head.
        Dim o As DataRow = Riga("SELECT * FROM CampagneOmaggiTeste")
        Assert.Equal({"3", "OMAACQ"}, Testi(o, "TipoCampagna", "CampagnaOmaggio"))
        Assert.Equal({0D, 1D, 10D, 1D}, Numeri(o, "Cliente", "CategoriaArticolo1", "QtaVendita", "QtaOmaggio"))
        Dim g As DataRowCollection = Righe("SELECT * FROM CampagneOmaggiRighe ORDER BY CampagnaOmaggiRiga")
        Assert.Equal(2, g.Count)
        Assert.Equal({CDec(o("CampagnaOmaggiTesta")), 1D, 10D}, Numeri(g(0), "CampagnaOmaggiTesta", "Articolo", "Quantita"))
        Assert.Equal({CDec(o("CampagnaOmaggiTesta")), 3D, 1D}, Numeri(g(1), "CampagnaOmaggiTesta", "Articolo", "Quantita"))
        Assert.Equal({Main.gCausaleRiga(Main.CausaleRiga.FC).TipoRiga.ToString, Main.gCausaleRiga(Main.CausaleRiga.MI).TipoRiga.ToString},
                     {Convert.ToString(g(0)("TipoRiga")), Convert.ToString(g(1)("TipoRiga"))})
    End Sub

    ''' <summary>
    ''' J46: files of the package named name.ext.&lt;agent&gt; replace the settings and images the
    ''' program reads (its INI and the xml files in the data folder, the pictures in Immagini).
    ''' </summary>
    <Fact>
    Public Sub ImpostazioniEImmaginiDellaSede()
        Dim IniPrima As String = File.ReadAllText(Main.gFileIni)
        Dim Ini As String = IniPrima.TrimEnd & vbCrLf & "[Sede]" & vbCrLf & "Pacchetto=" & PacchettoSede.Giorno.ToString("yyyyMMdd") & vbCrLf
        Dim Messaggi As New List(Of String)
        Dim Altri As New Dictionary(Of String, String) From {{"DorvaLin.INI." & Main.gCodAgente, Ini}, {"Prova.xml." & Main.gCodAgente, "<Prova/>"}, {"Prova.png." & Main.gCodAgente, "png"}}
        Try
            Assert.True(PacchettoSede.Importa(Messaggi, Altri))
            Assert.Empty(Messaggi)
            Assert.Equal(Ini, File.ReadAllText(Main.gFileIni))
            Assert.Equal("<Prova/>", File.ReadAllText(Path.Combine(Main.gPath, "Prova.xml")))
            Assert.Equal("png", File.ReadAllText(Path.Combine(Main.gAppPath, "Immagini", "Prova.png")))
            Assert.Empty(Directory.GetFiles(Main.gImportPath, "*." & Main.gCodAgente))
        Finally
            File.WriteAllText(Main.gFileIni, IniPrima)
            File.Delete(Path.Combine(Main.gPath, "Prova.xml"))
            File.Delete(Path.Combine(Main.gAppPath, "Immagini", "Prova.png"))
        End Try
    End Sub

    ''' <summary>
    ''' A package without this agent's PAAGE file is refused: the database stays as it was and the
    ''' package is deleted.
    ''' </summary>
    <Fact>
    Public Sub PacchettoDiUnAltroAgente()
        Dim Altro As String = Path.Combine(Path.GetTempPath, "PacchettoAltroAgente")
        Directory.CreateDirectory(Altro)
        For Each Nome As String In {"PAAGE", "PACLI"}
            File.Copy(Path.Combine(PacchettoSede.Cartella, Nome & ".001"), Path.Combine(Altro, Nome & ".002"), True)
        Next
        Dim Zip As String = Path.Combine(Main.gImportPath, "PA" & Main.gCodAgente & ".xip")
        CompressVB.ZipConstants.ZipDirectory(Altro, Zip, "002")
        Dim Clienti As Integer = CInt(Valore("SELECT COUNT(*) FROM Clienti"))
        Try
            Using d As New Dialoghi()
                Assert.False(modDati.ImportazioneDati(Main.gImportPath, "PA" & Main.gCodAgente & ".xip", Main.gRicreaDBPreImport))
                Assert.Contains("non contiene archivi validi", Assert.Single(d.Messaggi))
            End Using
            Assert.False(File.Exists(Zip))
            Assert.Equal(Clienti, CInt(Valore("SELECT COUNT(*) FROM Clienti")))
        Finally
            For Each f As String In Directory.GetFiles(Main.gImportPath, "*.002")
                File.Delete(f)
            Next
        End Try
    End Sub
End Class
