Imports System.Reflection
Imports Dorvalin

''' <summary>
''' J23-J26, J28-J30, J32: open items, collections, cheques, deposit slip and expense note, each
''' reached from the menu as the agent reaches it, on the head-office package of tests/Sede
''' (open items: customer 1 Bar Centrale F 105 of 125,50 overdue and F 131 of 80,00; customer 2
''' Alimentari Bianchi B 140 of 43,20).
''' </summary>
Public Class CassaTests
    Private ReadOnly Stampanti As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "StampantiCassa")

    Public Sub New()
        Dim Messaggi As New List(Of String)
        Assert.True(PacchettoSede.Importa(Messaggi), String.Join(" | ", Messaggi))
        Main.Aggiorna_Flags(Main.AggiornaFlags.Inizio_Giorno, True)
        ' The open items the screens keep in gDS are read again from this database.
        If Main.gDS.Tables.Contains("Sospesi") Then Main.gDS.Tables.Remove("Sospesi")
        Main.gGestionePartiteAperte = True
        Main.gGestioneFidoClienti = 0
        Main.gStampaIncassi = 0
        Main.gTastoSceltaRapida = 0
    End Sub

    ''' <summary>
    ''' The menu as the splash opens it after the login; once enabled, its slots Voci are pressed
    ''' one after the other (levels, then a command), and it is closed when the command returns.
    ''' </summary>
    Private Shared Sub Menu(ByVal d As Dialoghi, ByVal ParamArray Voci() As Integer)
        d.Quando(Of frmMenu)(Sub(f) Appena(Function() f.Enabled,
                                           Sub()
                                               Dim Slot As Button() = {f.btnVoce1, f.btnVoce2, f.btnVoce3, f.btnVoce4, f.btnVoce5}
                                               For Each v As Integer In Voci
                                                   Slot(v - 1).PerformClick()
                                               Next
                                               f.Dispose()
                                               ' Its device panel's timer is not one of its components.
                                               f.TimerRefresh.Enabled = False
                                           End Sub))
        ' Disposed, the menu asks the administrator password to leave the program: not given.
        d.Quando(Of frmSetup)(Sub(f) f.Close())
        modForms.formMENU_New(New frmSplash)
        modForms.formMENU.ShowDialog()
        ' The end of its modal loop closes it once more, and the closing turns the timer on again.
        modForms.formMENU.TimerRefresh.Enabled = False
    End Sub

    ''' <summary>Scrolls the bar with its arrows until button b shows, then presses it.</summary>
    Private Shared Sub Premi(ByVal p As LANTAVIAPulsantiera, ByVal b As Button)
        Dim Freccia = Sub(pb As PictureBox) GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(pb, {EventArgs.Empty})
        If Not b.Visible Then
            For i As Integer = 1 To 10
                Freccia(p.pbSinistra)
            Next
            For i As Integer = 1 To 10
                If b.Visible Then Exit For
                Freccia(p.pbDestra)
            Next
        End If
        b.PerformClick()
    End Sub

    ''' <summary>
    ''' frmAccontoSaldo confirmed: in full, or (Importo given) as a down payment of that amount.
    ''' </summary>
    Private Shared Sub Incassa(ByVal d As Dialoghi, Optional ByVal Importo As String = Nothing)
        d.Quando(Of frmAccontoSaldo)(Sub(f)
                                         If Importo IsNot Nothing Then
                                             f.MI2.PerformClick()
                                             f.cImporto.Text = Importo
                                         End If
                                         f.BeginInvoke(New Action(AddressOf f.cmdConferma.PerformClick))
                                     End Sub)
    End Sub

    ''' <summary>Visite, Incassi e sospesi, Sospesi, then "Sospesi" on the customer in row Riga.</summary>
    Private Shared Sub SospesiDelCliente(ByVal d As Dialoghi, ByVal Riga As Integer, ByVal Azione As Action(Of frmSospesi))
        d.Quando(Of frmCreditori)(Sub(f) Appena(Function() f.Enabled,
                                                Sub()
                                                    f.dgSospesiTot.CurrentRowIndex = Riga
                                                    f.LantaviaPulsantiera1.btnDue.PerformClick()
                                                    f.LantaviaPulsantiera1.btnUno.PerformClick()
                                                End Sub))
        d.Quando(Of frmSospesi)(Sub(f) Appena(Function() f.Enabled, Sub()
                                                                        Azione(f)
                                                                        Premi(f.LantaviaPulsantiera1, f.LantaviaPulsantiera1.btnUno)
                                                                    End Sub))
        Menu(d, 2, 3, 1)
    End Sub

    Private Shared Function Valore(ByVal Sql As String) As Decimal
        Return Main.ChkNull(Main.EseguiSQL(Sql), 0D)
    End Function

    ''' <summary>J23: Messag. with no customer listed (a code that none has) does nothing.</summary>
    <Fact>
    Public Sub J23_MessaggiSenzaClientiInElenco()
        Main.gRicercaProgressiva = False
        Dim Errore As String = Nothing, Righe As Integer = -1
        Using d As New Dialoghi()
            d.Quando(Of frmCreditori)(Sub(f) Appena(Function() f.Enabled,
                                                    Sub()
                                                        f.cRicerca.Text = "9999"
                                                        f.btnCerca.PerformClick()
                                                        Appena(Function() Not f.cTimer.Enabled,
                                                               Sub()
                                                                   Righe = CType(f.dgSospesiTot.DataSource, DataView).Count
                                                                   Try
                                                                       Premi(f.LantaviaPulsantiera1, f.LantaviaPulsantiera1.btnTre)
                                                                   Catch ex As Exception
                                                                       Errore = ex.Message
                                                                   End Try
                                                                   f.Close()
                                                               End Sub)
                                                    End Sub))
            Menu(d, 2, 3, 1)
            Assert.Empty(d.Messaggi)
        End Using
        Assert.Equal(0, Righe)
        Assert.Null(Errore)
    End Sub

    ''' <summary>
    ''' J23: the balance of each customer with open items; Scaduti keeps those with overdue items;
    ''' Sospesi opens the open items of the customer chosen.
    ''' </summary>
    <Fact>
    Public Sub J23_SospesiPerClienteEScaduti()
        Dim Tutti As String = "", Scaduti As String = "", Aperto As String = "", Ricerca As String = ""
        Using d As New Dialoghi()
            d.Quando(Of frmCreditori)(Sub(f) Appena(Function() f.Enabled,
                                                    Sub()
                                                        Ricerca = f.LantaviaPulsantiera1.TestoPulsante05
                                                        Dim Righe = Function() String.Join("|", CType(f.dgSospesiTot.DataSource, DataView).Cast(Of DataRowView).Select(Function(r) r("RagioneSociale1").ToString & " " & r("ImportoS").ToString.Trim))
                                                        Tutti = Righe()
                                                        Premi(f.LantaviaPulsantiera1, f.LantaviaPulsantiera1.btnQuattro)
                                                        Scaduti = Righe()
                                                        Premi(f.LantaviaPulsantiera1, f.LantaviaPulsantiera1.btnDue)
                                                        Premi(f.LantaviaPulsantiera1, f.LantaviaPulsantiera1.btnUno)
                                                    End Sub))
            d.Quando(Of frmSospesi)(Sub(f) Appena(Function() f.Enabled,
                                                  Sub()
                                                      Aperto = String.Join("|", f.cCodice.Text, f.cRagioneSociale1.Text, CType(f.dgSospesi.DataSource, DataView).Count, f.lTotSospesi.Text)
                                                      f.LantaviaPulsantiera1.btnUno.PerformClick()
                                                  End Sub))
            Menu(d, 2, 3, 1)
            Assert.Empty(d.Messaggi)
        End Using
        ' Listed by code, as RicercaClientiDefault C asks, and searched by code: the button offers the names.
        Assert.Equal("R.Nome", Ricerca)
        Assert.Equal("Bar Centrale 205,50|Alimentari Bianchi 43,20", Tutti)
        Assert.Equal("Bar Centrale 125,50", Scaduti)
        Assert.Equal("1001/0|Bar Centrale|2|Totale sospesi " & 205.5D.ToString("C"), Aperto)
    End Sub

    ''' <summary>
    ''' J24: on the customer's open items "Incasso" collects the selected one in full, then "Monte"
    ''' takes a down payment on the balance left.
    ''' </summary>
    <Fact>
    Public Sub J24_IncassoSingoloEPoiAMonte()
        Dim Dopo As String = ""
        Using d As New Dialoghi()
            SospesiDelCliente(d, 0, Sub(f)
                                        Incassa(d)
                                        Premi(f.LantaviaPulsantiera1, f.LantaviaPulsantiera1.btnQuattro)
                                        Incassa(d, "50")
                                        Premi(f.LantaviaPulsantiera1, f.LantaviaPulsantiera1.btnTre)
                                        Dopo = CType(f.dgSospesi.DataSource, DataView).Count & " " & f.lTotSospesi.Text
                                    End Sub)
            Assert.Empty(d.Messaggi)
        End Using
        Assert.Equal(125.5D, Valore("SELECT Importo FROM Incassi WHERE Cliente = 1 AND RifSospeso = 1 AND DocumentoTestaStampa = -1"))
        Assert.Equal(50D, Valore("SELECT Importo FROM Incassi WHERE Cliente = 1 AND RifSospeso = 2 AND ImportoOriginale = 80"))
        Assert.Equal(2D, Valore("SELECT COUNT(*) FROM Sospesi WHERE Cliente = 1 AND Annullato = 1"))
        Assert.Equal("0 Inc. " & 175.5D.ToString("C") & " Sosp. " & 30D.ToString("C"), Dopo)
    End Sub

    ''' <summary>J25: "Stampa" prints the customer's statement of open items on the printer of the round.</summary>
    <Fact>
    Public Sub J25_StampaEstrattoContoSospesi()
        If Directory.Exists(Stampanti) Then Directory.Delete(Stampanti, True)
        Directory.CreateDirectory(Stampanti)
        File.WriteAllText(Path.Combine(Stampanti, "AUTO.txt"), "")
        Environment.SetEnvironmentVariable("DORVALIN_BT_PRINTERS", Stampanti)
        Main.gTipoStampa = Main.gSTAMPANTE.Custom_SPrint
        Main.gPortaCom = ":"
        Main.gCambiaStampante = False
        Main.gBTPrinterAttiva = "AUTO"
        Main.cApp.StampanteSelezionata = -1
        Using d As New Dialoghi(DialogResult.No)
            ' The print starts when the handheld activates its window; Xvfb has no window manager to do it.
            d.Quando(Of frmMSG)(Sub(f) GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {EventArgs.Empty}))
            SospesiDelCliente(d, 1, Sub(f) Premi(f.LantaviaPulsantiera1, f.LantaviaPulsantiera1.btnCinque))
            Assert.Equal({"RISTAMPARE il documento?"}, d.Messaggi)
        End Using
        Dim Carta As String = File.ReadAllText(Path.Combine(Stampanti, "AUTO.txt"))
        Assert.Matches("(?m)^ESTR\.CONTO del " & Today.ToString("dd/MM/yyyy"), Carta)
        Assert.Matches("(?m)^Alimentari Bianchi", Carta)
        Assert.Matches("(?m)^ +DEL 10/12/26 +43,20", Carta)
        Assert.Matches("(?m)^Totale da incassare +43,20", Carta)
    End Sub

    ''' <summary>
    ''' J26: Incassi lists the collections with their total; "Elim." cancels one of an open item,
    ''' which is open again, and refuses one taken with a document.
    ''' </summary>
    <Fact>
    Public Sub J26_ElencoIncassiEAnnullamento()
        Main.gAnnullaIncassi = True
        Main.EseguiSQL("UPDATE Sospesi SET Annullato = 1 WHERE Sospeso = 2")
        Main.EseguiSQL("INSERT INTO Incassi (Agente, Incasso, Annullato, Cliente, Importo, RifSospeso, DocumentoTestaStampa, Stampato, InHost) VALUES (1, 1, 0, 2, 20, 0, 5, 1, 0)")
        Main.EseguiSQL("INSERT INTO Incassi (Agente, Incasso, Annullato, Cliente, Importo, RifSospeso, DocumentoTestaStampa, Stampato, InHost) VALUES (1, 2, 0, 1, 80, 2, -1, 0, 0)")
        Dim Elenco As String = "", Totale As String = ""
        Using d As New Dialoghi(DialogResult.OK, DialogResult.Yes)
            d.Quando(Of frmIncassi)(Sub(f) Appena(Function() f.Enabled AndAlso f.lTotIncassi.Text.Contains("="),
                                                  Sub()
                                                      Elenco = String.Join("|", CType(f.dgIncassi.DataSource, DataView).Cast(Of DataRowView).Select(Function(r) r("TipoIncasso").ToString & " " & r("RagioneSociale1").ToString & " " & r("ImportoS").ToString.Trim))
                                                      f.LantaviaPulsantiera1.btnTre.PerformClick()
                                                      f.dgIncassi.CurrentRowIndex = 1
                                                      f.LantaviaPulsantiera1.btnTre.PerformClick()
                                                      Totale = f.lTotIncassi.Text
                                                      f.LantaviaPulsantiera1.btnUno.PerformClick()
                                                  End Sub))
            Menu(d, 2, 3, 2)
            Assert.Equal({"Impossibile annullare l'incasso di un documento emesso!", "Sei sicuro di voler eliminare l'incasso?"}, d.Messaggi)
        End Using
        Assert.Equal("D Alimentari Bianchi 20,00|S Bar Centrale 80,00", Elenco)
        Assert.Equal("Totale incassato = " & 20D.ToString("C"), Totale)
        Assert.Equal(1D, Valore("SELECT Annullato FROM Incassi WHERE Incasso = 2"))
        Assert.Equal(0D, Valore("SELECT Annullato FROM Incassi WHERE Incasso = 1"))
        Assert.Equal(0D, Valore("SELECT COUNT(*) FROM Sospesi WHERE Annullato = 1"))
    End Sub

    ''' <summary>J28: Assegni circolari, "Nuovo": a cashier's cheque due beyond the month, with no customer.</summary>
    <Fact>
    Public Sub J28_AssegnoCircolare()
        Dim Righe As Integer = -1
        Using d As New Dialoghi()
            d.Quando(Of frmAssegni)(Sub(f) Appena(Function() f.lTotAssegni.Text.Contains("="),
                                                  Sub()
                                                      f.LantaviaPulsantiera1.btnDue.PerformClick()
                                                      Righe = CType(f.dgAssegni.DataSource, DataView).Count
                                                      f.LantaviaPulsantiera1.btnUno.PerformClick()
                                                  End Sub))
            d.Quando(Of frmAssegno)(Sub(f) Appena(Function() f.cGiornoMese.DataSource IsNot Nothing,
                                                  Sub()
                                                      f.cImporto.Text = "250,50"
                                                      f.cGiornoMese.SelectedValue = 999S
                                                      f.txtEstremi.Text = "BPM 123456"
                                                      f.cmdConferma.PerformClick()
                                                  End Sub))
            Menu(d, 2, 3, 3)
            Assert.Empty(d.Messaggi)
        End Using
        Assert.Equal(1, Righe)
        Dim r As DataRow = PacchettoSede.Riga("SELECT * FROM Assegni")
        Assert.Equal({"1", "0", "BPM 123456"}, PacchettoSede.Testi(r, "Assegno", "Cliente", "Estremi"))
        Assert.Equal(250.5D, Convert.ToDecimal(r("Importo")))
        Assert.Equal(New Date(2099, 1, 1), CDate(r("DataAssegno")))
        Assert.Equal(PacchettoSede.Giorno, CDate(r("DataIncasso")))
    End Sub

    ''' <summary>
    ''' J29: Distinta shows the cash (collections less cheques); the banknotes and coins counted are
    ''' saved as the slip, read back and changed the next time; cleared coins count as none.
    ''' </summary>
    <Fact>
    Public Sub J29_DistintaVersamento()
        Main.EseguiSQL("INSERT INTO Incassi (Agente, Incasso, Annullato, Cliente, Importo, RifSospeso, DocumentoTestaStampa, Stampato, InHost) VALUES (1, 1, 0, 1, 175.5, 1, -1, 0, 0)")
        Main.EseguiSQL("INSERT INTO Assegni (Agente, Assegno, Annullato, Cliente, DataIncasso, DataAssegno, Importo, InHost) VALUES (1, 1, 0, 1, '20261214', '20261214', 100, 0)")
        Dim Contanti As String = "", Riletto As String = "", Contato As String = ""
        Using d As New Dialoghi()
            d.Quando(Of frmCassa)(Sub(f) Appena(Function() f.MI1.Text <> "",
                                                Sub()
                                                    Contanti = f.txtTotIncasso.Text
                                                    f.nud50.Text = "1"
                                                    f.nud10.Text = "2"
                                                    f.cImporto.Text = "5,50"
                                                    f.cmdConferma.PerformClick()
                                                End Sub))
            Menu(d, 2, 3, 4)
        End Using
        Using d As New Dialoghi()
            d.Quando(Of frmCassa)(Sub(f) Appena(Function() f.MI1.Text <> "",
                                                Sub()
                                                    Riletto = f.nud50.Text & " " & f.nud10.Text & " " & f.cImporto.Text
                                                    f.nud50.Text = "0"
                                                    f.nud20.Text = "3"
                                                    f.cImporto.Focus()
                                                    f.cImporto.Text = ""
                                                    f.nud50.Focus()
                                                    Contato = f.txtSomma.Text
                                                    f.cmdConferma.PerformClick()
                                                End Sub))
            ' An error of the form's own handlers ends up in Contato instead of an error window.
            Dim Errore As New Threading.ThreadExceptionEventHandler(Sub(s, e) Contato = e.Exception.Message)
            AddHandler Application.ThreadException, Errore
            Try
                Menu(d, 2, 3, 4)
            Finally
                RemoveHandler Application.ThreadException, Errore
            End Try
            Assert.Empty(d.Messaggi)
        End Using
        Assert.Equal("75,50", Contanti)
        Assert.Equal("1 2 5,50", Riletto)
        Assert.Equal("80,00", Contato)
        Dim r As DataRow = PacchettoSede.Riga("SELECT * FROM Distinta")
        Assert.Equal({0D, 3D, 2D, 0D, 5D, 0D}, PacchettoSede.Numeri(r, "num50", "num20", "num10", "Moneta", "NumDistinta", "InHost"))
    End Sub

    ''' <summary>
    ''' J30: Fine giornata, Nota spese: the amounts of the expense headings are saved with their
    ''' total and the total collected in the day.
    ''' </summary>
    <Fact>
    Public Sub J30_NotaSpese()
        Main.gDesVoce1 = "Carburante"
        Main.gDesVoce2 = "Pasti"
        Main.EseguiSQL("INSERT INTO Incassi (Agente, Incasso, Annullato, Cliente, Importo, RifSospeso, DocumentoTestaStampa, Stampato, InHost) VALUES (1, 1, 0, 1, 125.5, 1, -1, 0, 0)")
        Dim Incassato As String = ""
        Using d As New Dialoghi()
            d.Quando(Of frmNotaSpese)(Sub(f) Appena(Function() f.MI1.Text <> "",
                                                    Sub()
                                                        Incassato = f.txtTotIncasso.Text
                                                        f.txtVoce1.Text = "45,30"
                                                        f.txtVoce2.Text = "12"
                                                        f.cmdConferma.PerformClick()
                                                    End Sub))
            Menu(d, 3, 2)
            Assert.Empty(d.Messaggi)
        End Using
        Assert.Equal("125,50", Incassato)
        Dim r As DataRow = PacchettoSede.Riga("SELECT * FROM NotaSpese")
        Assert.Equal({"1", "Carburante", "Pasti"}, PacchettoSede.Testi(r, "IDNota", "DesVoce1", "DesVoce2"))
        Assert.Equal({45.3D, 12D, 0D, 57.3D, 125.5D}, PacchettoSede.Numeri(r, "Voce1", "Voce2", "Voce3", "TotSpese", "TotIncasso"))
    End Sub

    ''' <summary>
    ''' J32: with the balance over the credit limit, "Docum." on the customer's open items refuses a
    ''' new document (GestioneFidoClienti 2) or asks first (1): collection comes first.
    ''' </summary>
    <Fact>
    Public Sub J32_DocumentoOltreIlFidoRifiutatoOChiesto()
        Main.EseguiSQL("UPDATE Clienti SET Fido = 200 WHERE Cliente = 1")
        Dim Documenti As Boolean = False
        Using d As New Dialoghi()
            d.Quando(Of frmTipoDocumento)(Sub(f)
                                              Documenti = True
                                              f.Close()
                                          End Sub)
            SospesiDelCliente(d, 0, Sub(f)
                                        Main.gGestioneFidoClienti = 2
                                        f.LantaviaPulsantiera1.btnDue.PerformClick()
                                        Main.gGestioneFidoClienti = 1
                                        f.LantaviaPulsantiera1.btnDue.PerformClick()
                                    End Sub)
            Assert.Equal({"Sospeso cliente maggiore del Fido: Incasso obbligatorio", "Sospeso cliente maggiore del Fido, proseguo?"}, d.Messaggi)
        End Using
        Assert.False(Documenti)
    End Sub

End Class
