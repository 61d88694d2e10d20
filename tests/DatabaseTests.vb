Imports Dorvalin

''' <summary>
''' J3: the database the program creates from TabelleDB.xml holds every table the code uses, at the
''' version Check_DBVersion expects.
''' </summary>
Public Class DatabaseTests
    ''' <summary>
    ''' Every table the program's code queries; a table missing from the created database makes the
    ''' loop below fail on it.
    ''' </summary>
    Private Shared ReadOnly Tabelle() As String = {"TipiClienti", "Agenti", "Numeratori", "TipiDocumento", "DBVersion", "Articoli", "Progressivi",
        "Barcodes", "Clienti", "ClientiAltro", "CategorieArticolo1", "CategorieArticolo2", "ScontiClientiArticoli", "CampagneScontiTeste",
        "CampagneScontiRighe", "CampagneOmaggiTeste", "CampagneOmaggiRighe", "Vendibilita", "Listini", "Assortimenti", "Frequenti", "Sospesi",
        "CausaliMancataVisita", "Pagamenti", "ConsegnaCT", "Giri", "CausaliMM", "Sconti", "DettaglioFrequenti", "CodiciIva", "Consegnatari",
        "DocumentiTeste", "DocumentiRighe", "DocumentiTesteAltro", "Incassi", "Assegni", "MessaggiClienti", "CommentiAgente", "Distinta", "NotaSpese"}

    <Fact>
    Public Sub CreaIlDatabaseConTutteLeTabelle()
        Ambiente.NuovoDatabase()
        For Each Tabella As String In Tabelle
            ' A COUNT(*) on each table; the test expects a value back for every table, even an
            ' empty one.
            Assert.NotNull(Main.EseguiSQL("SELECT COUNT(*) FROM " & Tabella, False))
        Next
        modDati.Check_DBVersion()
        ' After Check_DBVersion the DBVersion table must read "1.0.5".
        Assert.Equal("1.0.5", Convert.ToString(Main.EseguiSQL("SELECT Version FROM DBVersion")))
    End Sub
End Class
