Imports System.Reflection
Imports Dorvalin

''' <summary>
''' J31, J33, J34, J36-J42: articles, stock and warehouse documents, and the end-of-day prints,
''' each reached from the menu as the agent reaches it, on the head-office package of tests/Sede
''' (articles 1 water 120, 2 coffee 30, 3 biscuits 40; categories 1 Bevande and 2 Alimentari;
''' causali 1 load and 2 exchange). The printers are the Bluetooth stand-in's files in a test folder.
''' </summary>
Public Class MagazzinoTests
    Implements IClassFixture(Of SedeImportata)

    Private ReadOnly Cartella As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "StampantiMagazzino")

    Public Sub New(ByVal Sede As SedeImportata)
        Assert.True(Sede.Risultato)
        If Directory.Exists(Cartella) Then Directory.Delete(Cartella, True)
        Directory.CreateDirectory(Cartella)
        File.WriteAllText(Path.Combine(Cartella, "AUTO.txt"), "")
        File.WriteAllText(Path.Combine(Cartella, "SEDE.txt"), "")
        Environment.SetEnvironmentVariable("DORVALIN_BT_PRINTERS", Cartella)
        Main.gTipoStampa = Main.gSTAMPANTE.Custom_SPrint
        Main.gPortaCom = ":"
        Main.gCambiaStampante = False
        Main.gBTPrinterGV = "AUTO"
        Main.gBTPrinterFG = "SEDE"
        Main.cApp.StampanteSelezionata = -1
        Main.gStampaSaldoCliente = 0
        Main.gPWMagProtetto = ""
        Main.gStampaRiordino = 1
        Main.gGestioneBollaXE = Main.gBollaXE.NO
        Main.gDataDocumenti = PacchettoSede.Giorno
        Main.Aggiorna_Flags(Main.AggiornaFlags.Inizio_Giorno, True)
    End Sub

    ''' <summary>What the printer of the round (AUTO) and the head-office one (SEDE) received.</summary>
    Private Function Carta() As String
        Return File.ReadAllText(Path.Combine(Cartella, "AUTO.txt")) & File.ReadAllText(Path.Combine(Cartella, "SEDE.txt"))
    End Function

    ''' <summary>
    ''' Opens the menu the splash opens after the login (shown here without a modal loop of its own,
    ''' as leaving it asks for the administrator password) and presses the slots Voci (1-5) in turn,
    ''' level after level.
    ''' </summary>
    Private Shared Sub Menu(ByVal d As Dialoghi, ParamArray Voci() As Integer)
        modForms.formMENU_New(New frmSplash)
        Dim f As frmMenu = modForms.formMENU
        Try
            f.Show()
            For Each v As Integer In Voci
                Dim Pulsanti() As Button = {f.btnVoce1, f.btnVoce2, f.btnVoce3, f.btnVoce4, f.btnVoce5}
                Pulsanti(v - 1).PerformClick()
            Next
        Finally
            f.Dispose()
            ' The refresh timer is no component of the menu, and its closing turns it on again.
            f.TimerRefresh.Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' The print dialog starts printing when the handheld activates it; Xvfb has no window manager
    ''' to activate a window, so the test does.
    ''' </summary>
    Private Shared Sub Stampa(ByVal d As Dialoghi)
        d.Quando(Of frmMSG)(Sub(f) GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {EventArgs.Empty}))
    End Sub

    ''' <summary>
    ''' In the article search of a new document the current article is picked, Qta typed and
    ''' confirmed; then the search and the document are left (the caller's answers save it).
    ''' </summary>
    Private Shared Sub Riga(ByVal d As Dialoghi, ByVal Qta As String)
        d.Quando(Of frmRicArticoli)(Sub(f) f.BeginInvoke(New MethodInvoker(Sub()
                                                                               f.MI1.PerformClick()
                                                                               f.LantaviaPulsantiera1.btnUno.PerformClick()
                                                                           End Sub)))
        d.Quando(Of frmQtaArticolo)(Sub(f)
                                        f.cQuantita.Text = Qta
                                        f.cmdConferma.PerformClick()
                                    End Sub)
        d.Quando(Of frmDocumentiRighe)(Sub(f) f.BeginInvoke(New MethodInvoker(AddressOf f.LantaviaPulsantiera1.btnUno.PerformClick)))
    End Sub

    ''' <summary>Visite, Interrogazioni, Articoli: the article is shown read-only, with its stock and purchase detail.</summary>
    <Fact>
    Public Sub J31_ArticoliDalMenuMostraPrezzoEGiacenzaSenzaConferma()
        Dim Ricerca As String = "", Scheda As String = "", Dettaglio As String = ""
        Using d As New Dialoghi()
            d.Quando(Of frmRicArticoli)(Sub(f)
                                            Ricerca = f.MI1.Text
                                            f.BeginInvoke(New MethodInvoker(Sub()
                                                                                f.MI1.PerformClick()
                                                                                f.LantaviaPulsantiera1.btnUno.PerformClick()
                                                                            End Sub))
                                        End Sub)
            d.Quando(Of frmQtaArticolo)(Sub(f)
                                            ' The stock label must be high enough for its font to be drawn.
                                            Scheda = String.Join("|", f.cDesArticolo.Text, f.cPrezzoUnitario.Text, f.lDisp.Text, f.cmdConferma.Enabled, f.lDisp.Height >= f.lDisp.Font.Height)
                                            f.BeginInvoke(New MethodInvoker(Sub()
                                                                                f.cmdDettaglio.PerformClick()
                                                                                f.cmdCancel.PerformClick()
                                                                            End Sub))
                                        End Sub)
            d.Quando(Of frmDettaglioArticolo)(Sub(f)
                                                  Dettaglio = f.cCodArticolo.Text
                                                  f.Close()
                                              End Sub)
            Menu(d, 2, 4, 2)
            Assert.Empty(d.Messaggi)
        End Using
        Assert.Equal("Visualizza", Ricerca)
        Assert.Equal("Acqua naturale 0,5 l|0,35|120|False|True", Scheda)
        Assert.Equal("ACQ05", Dettaglio)
    End Sub

    ''' <summary>Visite, Interrogazioni, Giacenze: all the stock, then only the available, then only the loaded articles.</summary>
    <Fact>
    Public Sub J33_GiacenzeDalMenuConIFiltriDisponibiliECaricati()
        Main.EseguiSQL("UPDATE Progressivi SET QtaDisponibile = 0 WHERE Articolo = 2")
        Main.EseguiSQL("UPDATE Progressivi SET QtaIniziale = 0 WHERE Articolo = 3")
        Dim Viste As New List(Of String)
        Using d As New Dialoghi()
            d.Quando(Of frmQuantita)(Sub(f) Appena(Function() f.dgArticoli.DataSource IsNot Nothing, Sub()
                                         Dim Vista = Sub() Viste.Add(f.LantaviaTitolo1.Titolo & ": " & String.Join(", ", CType(f.dgArticoli.DataSource, DataView).Cast(Of DataRowView).Select(Function(r) r("Descrizione") & " " & CDec(r("TotDisponibile")).ToString("0"))))
                                         Vista()
                                         f.LantaviaPulsantiera1.btnDue.PerformClick()
                                         Vista()
                                         f.LantaviaPulsantiera1.btnTre.PerformClick()
                                         Vista()
                                         f.LantaviaPulsantiera1.btnUno.PerformClick()
                                     End Sub))
            Menu(d, 2, 4, 3)
            Assert.Empty(d.Messaggi)
        End Using
        Main.EseguiSQL("UPDATE Progressivi SET QtaDisponibile = QtaIniziale WHERE Articolo = 2")
        Main.EseguiSQL("UPDATE Progressivi SET QtaIniziale = QtaDisponibile WHERE Articolo = 3")
        Assert.Equal({"Disponibilità Articoli: Acqua naturale 0,5 l 120, Biscotti frollini 500 g 40, Caffè macinato 250 g 0",
                      "Articoli disponibili: Acqua naturale 0,5 l 120, Biscotti frollini 500 g 40",
                      "Disponibilità Articoli caricati: Acqua naturale 0,5 l 120, Caffè macinato 250 g 0"}, Viste)
    End Sub

    ''' <summary>Fine giornata, Riordino: with StampaRiordino the report of what was sold goes to the printer.</summary>
    <Fact>
    Public Sub J34_RiordinoDalMenuStampaGliArticoliDaRiordinare()
        Main.EseguiSQL("UPDATE Progressivi SET QtaRiordino = 8 WHERE Articolo = 1")
        Using d As New Dialoghi(DialogResult.Yes)
            Menu(d, 3, 3)
            Assert.Equal({"Avviare la stampa Riordino?"}, d.Messaggi)
        End Using
        Main.EseguiSQL("UPDATE Progressivi SET QtaRiordino = 0")
        Dim Testo As String = Carta()
        Assert.Contains("R I O R D I N O   A R T I C O L I", Testo)
        Assert.Matches("(?m)^Articoli 1\r?$", Testo)
        Assert.Matches("(?m)^ACQ05 +120 +8 ?\r?$", Testo)
    End Sub

    ''' <summary>
    ''' Inizio giornata, Integrazione carico, where head office's INI turns the BollaXE on: the first
    ''' one is written from the last sale with a third more and opened; from then on sales wait for
    ''' it to be printed.
    ''' </summary>
    <Fact>
    Public Sub J36_IntegrazioneDalMenuCopiaLUltimaVenditaEBloccaLeVendite()
        Main.Aggiorna_Flags(Main.AggiornaFlags.Inizio_Giorno, True)
        Main.EseguiSQL("DELETE FROM DocumentiTeste")
        Main.EseguiSQL("DELETE FROM DocumentiRighe")
        Main.EseguiSQL("INSERT INTO DocumentiTeste (DocumentoTesta, Annullato, Agente, Cliente, TipoDocumento, NumeroDocumento) VALUES (1, 0, 1, 1, 'F', 13)")
        Main.EseguiSQL("INSERT INTO DocumentiRighe (DocumentoTesta, DocumentoRiga, Annullato, Agente, NumeroRiga, TipoRiga, Articolo, Lotto, Quantita1) VALUES (1, 1, 0, 1, 1, '1', 1, '', 6)")
        Main.gGestioneBollaXE = Main.gBollaXE.INTEGRATIVA
        Dim Righe As Integer = -1
        Using d As New Dialoghi()
            d.Quando(Of frmDocumentiRighe)(Sub(f)
                                               Righe = f.dgDocumentiRighe.BindingContext(f.dgDocumentiRighe.DataSource).Count
                                               f.BeginInvoke(New MethodInvoker(AddressOf f.LantaviaPulsantiera1.btnUno.PerformClick))
                                           End Sub)
            Menu(d, 1, 1)
            Assert.Empty(d.Messaggi)
        End Using
        Assert.Equal(1, Righe)
        Assert.Equal(1, CInt(Main.EseguiSQL("SELECT COUNT(*) FROM DocumentiTeste WHERE TipoDocumento = 'X'")))
        Assert.Equal(8D, CDec(Main.EseguiSQL("SELECT R.Quantita1 FROM DocumentiRighe R INNER JOIN DocumentiTeste T ON T.DocumentoTesta = R.DocumentoTesta WHERE T.TipoDocumento = 'X' AND R.Articolo = 1")))
        Assert.False(modDocumenti.Check_GestioneBollaXE(False))
    End Sub

    ''' <summary>
    ''' Inizio giornata, Stampa bolla XE: the integration document is printed and confirmed as the
    ''' day's first; INTEGRALE prints the rows summed over the integrations, as rows built anew.
    ''' </summary>
    <Theory>
    <InlineData(CInt(Main.gBollaXE.INTEGRATIVA))>
    <InlineData(CInt(Main.gBollaXE.INTEGRALE))>
    Public Sub J37_BollaXEDalMenuStampataEConfermata(ByVal Gestione As Integer)
        Main.Aggiorna_Flags(Main.AggiornaFlags.Inizio_Giorno, True)
        Main.EseguiSQL("DELETE FROM DocumentiTeste")
        Main.EseguiSQL("DELETE FROM DocumentiRighe")
        ' The integration document as Integrazione carico writes it from the last sale (J36).
        Main.EseguiSQL("INSERT INTO DocumentiTeste (DocumentoTesta, Annullato, Agente, Cliente, TipoDocumento, NumeroDocumento) VALUES (3, 0, 1, 1, 'F', 13)")
        Main.EseguiSQL("INSERT INTO DocumentiRighe (DocumentoTesta, DocumentoRiga, Annullato, Agente, NumeroRiga, TipoRiga, Articolo, Lotto, Quantita1) VALUES (3, 1, 0, 1, 1, '1', 2, '', 9)")
        Dim Doc As Integer = modDocumenti.Genera_PrimaBollaXE()
        Main.gGestioneBollaXE = Gestione
        ' No answers left for a failed print too, so it ends instead of being reprinted again and again.
        Using d As New Dialoghi(DialogResult.Yes, DialogResult.No, DialogResult.No, DialogResult.No)
            Stampa(d)
            Menu(d, 1, 2)
            Assert.Equal({"Stampare BOLLA XE?", "RISTAMPARE il documento?"}, d.Messaggi)
        End Using
        Assert.Equal(Doc, Main.gBollaXEIniziale)
        Assert.Equal(Doc, Main.gUltimaBollaXE)
        Assert.Contains("BollaXEIniziale=" & Doc, File.ReadAllText(Main.gFileFlags))
        Dim Testo As String = Carta()
        Assert.Matches("(?m)^BOLLA XE N\. \d+/", Testo)
        Assert.Matches("(?m)^CAF250 +Caffè macinato 250 g", Testo)
        Assert.Matches("(?m)^ +12 PZ ", Testo)
        Assert.True(CBool(Main.EseguiSQL("SELECT Stampato FROM DocumentiTeste WHERE DocumentoTesta = " & Doc)))
        Assert.True(modDocumenti.Check_GestioneBollaXE(False))
    End Sub

    ''' <summary>
    ''' Inizio giornata, Movimenti merce: a causale is chosen, the new movement gets its row, is saved
    ''' with its causale and printed.
    ''' </summary>
    <Fact>
    Public Sub J38_MovimentoMerceDalMenuConCausaleSalvatoEStampato()
        Main.EseguiSQL("DELETE FROM DocumentiTeste")
        Main.EseguiSQL("DELETE FROM DocumentiRighe")
        Main.EseguiSQL("DELETE FROM DocumentiTesteAltro")
        Dim Causali As String = ""
        Using d As New Dialoghi(DialogResult.Yes, DialogResult.Yes, DialogResult.No)
            d.Quando(Of frmMovMerce)(Sub(f)
                                         Causali = f.LantaviaTitolo1.Titolo & ": " & String.Join(", ", CType(f.dgCMM.DataSource, DataView).Cast(Of DataRowView).Select(Function(r) r("Descrizione").ToString.Trim))
                                         f.BeginInvoke(New MethodInvoker(AddressOf f.LantaviaPulsantiera1.btnDue.PerformClick))
                                     End Sub)
            Riga(d, "5")
            Stampa(d)
            Menu(d, 1, 3)
            Assert.Equal({"Vuoi uscire salvando il documento?", "Stampare il Movimento Merce?", "RISTAMPARE il documento?"}, d.Messaggi)
        End Using
        Assert.Equal("Causale Movimento Merce: Carico da magazzino, Scambio tra agenti", Causali)
        Dim Doc As Integer = CInt(Main.EseguiSQL("SELECT DocumentoTesta FROM DocumentiTeste WHERE TipoDocumento = 'M'"))
        Assert.Equal(1, CInt(Main.EseguiSQL("SELECT CausaleMM FROM DocumentiTesteAltro WHERE DocumentoTesta = " & Doc)))
        Dim Rm As DataRow = PacchettoSede.Riga("SELECT Articolo, Quantita1, TipoRiga FROM DocumentiRighe WHERE DocumentoTesta = " & Doc)
        Assert.Equal({1D, 5D}, PacchettoSede.Numeri(Rm, "Articolo", "Quantita1"))
        Assert.Equal("7", Convert.ToString(Rm("TipoRiga")))
        Dim Testo As String = Carta()
        Assert.Matches("(?m)^MOV\.MERC N\. \d+/", Testo)
        Assert.Matches("(?m)^CARICO +Carico da magazzino", Testo)
        Assert.Matches("(?m)^ACQ05 +Acqua naturale 0,5 l", Testo)
    End Sub

    ''' <summary>
    ''' Inizio giornata, Movimenti merce, Scambio tra agenti with no other agent: Conf. on the empty
    ''' agent list asks for an agent; Esci, back on the causali, and Esci again leave with no movement.
    ''' </summary>
    <Fact>
    Public Sub J38_ScambioTraAgentiSenzaAltriAgentiChiedeLAgente()
        Main.EseguiSQL("DELETE FROM DocumentiTeste")
        Using d As New Dialoghi()
            d.Quando(Of frmMovMerce)(Sub(f) f.BeginInvoke(New MethodInvoker(Sub()
                                                                                 f.dgCMM.CurrentRowIndex = 1
                                                                                 f.LantaviaPulsantiera1.btnDue.PerformClick()
                                                                                 f.LantaviaPulsantiera1.btnDue.PerformClick()
                                                                                 f.LantaviaPulsantiera1.btnUno.PerformClick()
                                                                                 f.LantaviaPulsantiera1.btnUno.PerformClick()
                                                                             End Sub)))
            Menu(d, 1, 3)
            Assert.Equal({"Occorre specificare un Agente!"}, d.Messaggi)
        End Using
        Assert.Equal(0, CInt(Main.EseguiSQL("SELECT COUNT(*) FROM DocumentiTeste")))
    End Sub

    ''' <summary>
    ''' Fine giornata, Rettifiche: refused until the summary prints are done, then the day's single
    ''' inventory document gets the counted quantity.
    ''' </summary>
    <Fact>
    Public Sub J39_RettificheDalMenuDopoLeStampeDiRiepilogo()
        Main.EseguiSQL("DELETE FROM DocumentiTeste")
        Main.EseguiSQL("DELETE FROM DocumentiRighe")
        Main.Aggiorna_Flags(Main.AggiornaFlags.Fine_Giorno, False)
        Using d As New Dialoghi()
            Menu(d, 3, 4)
            Assert.Equal({"Effettuare le STAMPE di RIEPILOGO!"}, d.Messaggi)
        End Using
        Assert.Equal(0, CInt(Main.EseguiSQL("SELECT COUNT(*) FROM DocumentiTeste")))

        Main.Aggiorna_Flags(Main.AggiornaFlags.Fine_Giorno, True)
        Using d As New Dialoghi(DialogResult.Yes, DialogResult.No)
            Riga(d, "118")
            Menu(d, 3, 4)
            Assert.Equal({"Vuoi uscire salvando il documento?", "Stampare l'Inventario?"}, d.Messaggi)
        End Using
        Dim Doc As Integer = CInt(Main.EseguiSQL("SELECT DocumentoTesta FROM DocumentiTeste WHERE TipoDocumento = 'G'"))
        Assert.Equal(118D, CDec(Main.EseguiSQL("SELECT Quantita1 FROM DocumentiRighe WHERE Articolo = 1 AND TipoRiga = '9' AND DocumentoTesta = " & Doc)))
    End Sub

    ''' <summary>Fine giornata, Stampe, Stampe di riepilogo: all the summaries go to the printer and close the day.</summary>
    <Fact>
    Public Sub J40_StampeDiRiepilogoDalMenuChiudonoLaGiornata()
        Main.Aggiorna_Flags(Main.AggiornaFlags.Fine_Giorno, False)
        Dim Voci As Integer = 0
        Using d As New Dialoghi(DialogResult.Yes)
            d.Quando(Of frmMultiUso)(Sub(f)
                                         Voci = f.lvMultiUso.Items.Cast(Of ListViewItem).Count(Function(i) i.Checked)
                                         f.BeginInvoke(New MethodInvoker(Sub()
                                                                             f.LantaviaPulsantiera1.btnDue.PerformClick()
                                                                             f.LantaviaPulsantiera1.btnUno.PerformClick()
                                                                         End Sub))
                                     End Sub)
            Menu(d, 3, 1, 1)
            Assert.Equal({"Avviare le stampe di RIEPILOGO selezionate?"}, d.Messaggi)
        End Using
        Assert.Equal(17, Voci)
        Assert.True(Main.gFineGiorno)
        Assert.Contains("FineGiorno=1", File.ReadAllText(Main.gFileFlags))
        Dim Testo As String = Carta()
        Assert.Contains("G I A C E N Z E   A R T I C O L I", Testo)
        Assert.Contains("DOCUMENTI  EMESSI", Testo)
        Assert.Matches("(?m)^Acqua naturale 0,5 l +120 PZ ?\r?$", Testo)
    End Sub

    ''' <summary>Fine giornata, Stampe, Giacenze per categoria: the stock of the chosen category only.</summary>
    <Fact>
    Public Sub J41_GiacenzePerCategoriaDalMenu()
        Dim Categorie As String = ""
        Using d As New Dialoghi(DialogResult.Yes)
            d.Quando(Of frmMultiUso)(Sub(f)
                                         Categorie = String.Join(", ", f.lvMultiUso.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                                         f.lvMultiUso.Items(1).Checked = True
                                         f.BeginInvoke(New MethodInvoker(Sub()
                                                                             f.LantaviaPulsantiera1.btnDue.PerformClick()
                                                                             f.LantaviaPulsantiera1.btnUno.PerformClick()
                                                                         End Sub))
                                     End Sub)
            Menu(d, 3, 1, 2)
            Assert.Equal({"Avviare le stampe Giacenze Articoli per le Categorie selezionate?"}, d.Messaggi)
        End Using
        Assert.Equal("Tutte le categorie, Bevande, Alimentari", Categorie)
        Dim Testo As String = Carta()
        Assert.Matches("(?m)^Categoria Bevande\r?$", Testo)
        Assert.Matches("(?m)^ACQ05 +120 ?\r?$", Testo)
        Assert.DoesNotContain("CAF250", Testo)
    End Sub

    ''' <summary>
    ''' A warehouse job before the day is started shows the start-of-day screen first (head-office
    ''' date, the numbers of the enabled types); once confirmed the job goes on.
    ''' </summary>
    <Fact>
    Public Sub J42_InizioGiornoDalMenuPrimaDelLavoro()
        Main.Aggiorna_Flags(Main.AggiornaFlags.Inizio_Giorno, False)
        Dim Schermata As String = "", Movimenti As Boolean = False
        Using d As New Dialoghi()
            d.Quando(Of frmMultiUso)(Sub(f)
                                         Schermata = f.LantaviaTitolo1.Titolo & " " & f.lDataSede.Text & ": " & String.Join(", ", f.lvMultiUso.Items.Cast(Of ListViewItem).Take(2).Select(Function(i) String.Join(" ", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))))
                                         f.BeginInvoke(New MethodInvoker(AddressOf f.LantaviaPulsantiera1.btnDue.PerformClick))
                                     End Sub)
            d.Quando(Of frmMovMerce)(Sub(f)
                                         Movimenti = True
                                         f.BeginInvoke(New MethodInvoker(AddressOf f.LantaviaPulsantiera1.btnUno.PerformClick))
                                     End Sub)
            Menu(d, 1, 3)
            Assert.Empty(d.Messaggi)
        End Using
        Assert.Equal("Inizio Giorno 14/12/26: DDT Vendita Ivato 2026 12 VE, Fattura 2026 12 VE", Schermata)
        Assert.True(Main.gInizioGiorno)
        Assert.Contains("InizioGiorno=1", File.ReadAllText(Main.gFileFlags))
        Assert.True(Movimenti)
    End Sub
End Class
