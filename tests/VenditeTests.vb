Imports System.Reflection
Imports Dorvalin

''' <summary>
''' J17-J21 through their screens, on the head-office package of tests/Sede: customer 1 Bar
''' Centrale (invoice F, payment 001 "01", an overdue open item), customer 2 Alimentari Bianchi
''' (DDT B, payment 002 "05", 5% on drinks), water ACQ05, coffee CAF250, biscuits BISC01, the gift
''' campaign OMAACQ (10 waters, 1 biscuits) and the route of 14/12/2026. The printers are the
''' Bluetooth stand-in's files in a folder of the test; a printed document is not printed again.
''' </summary>
Public Class VenditeTests
    ''' <summary>
    ''' Folder that stands in for the printers, under the test's output directory. The constructor
    ''' empties and recreates it, so no printed text is carried over from an earlier test.
    ''' </summary>
    Private ReadOnly Stampanti As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "StampantiVendite")

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this constructor is the per-test setup. It
    ''' re-imports the package, resets the globals the screens read, and points printer and scanner
    ''' at files inside Stampanti.
    ''' </summary>
    Public Sub New()
        ' Collects the import's messages. If the import fails, they are joined with " | " into the
        ' assertion text, so the reason shows in the test output.
        Dim Messaggi As New List(Of String)
        Assert.True(PacchettoSede.Importa(Messaggi), String.Join(" | ", Messaggi))
        ' The handheld restarts after the import: no table of an earlier session is left in gDS.
        modDati.RemoveTabella_GiriVisita()
        ' Globals in Main live for the whole process. Some tests set these three (category search,
        ' choosing the document type, gTipoGestione "P"), so they are put back here before every
        ' test.
        Main.gRicercaPerCategoria = 0
        Main.gModificaTipoDocumento = False
        Main.gTipoGestione = "T"
        ' The recursive delete comes before the create, so the folder is empty even when a
        ' previous run left files in it.
        If Directory.Exists(Stampanti) Then Directory.Delete(Stampanti, True)
        Directory.CreateDirectory(Stampanti)
        ' AUTO.txt starts empty, so Stampato holds only what this test printed. AUTO is also the
        ' name given to gBTPrinterGV and gBTPrinterAttiva below, which ties the prints to this
        ' file.
        File.WriteAllText(Path.Combine(Stampanti, "AUTO.txt"), "")
        Environment.SetEnvironmentVariable("DORVALIN_BT_PRINTERS", Stampanti)
        ' The scanner file is not created here; File.AppendAllText in Leggi creates it on the
        ' first read.
        Environment.SetEnvironmentVariable("DORVALIN_SCANNER", Path.Combine(Stampanti, "Scanner.txt"))
        Main.gTipoStampa = Main.gSTAMPANTE.Custom_SPrint
        Main.gPortaCom = ":"
        Main.gCambiaStampante = False
        Main.gStampaSaldoCliente = 2
        Main.gStampaIncassi = 1
        Main.gTastoSceltaRapida = 115
        Main.gGestioneFidoClienti = 0
        ' Both printer names are AUTO, matching the base name of the file that Stampato reads.
        Main.gBTPrinterGV = "AUTO"
        Main.gBTPrinterAttiva = "AUTO"
        Main.cApp.StampanteSelezionata = -1
    End Sub

    ''' <summary>
    ''' Runs SQL through the program's own EseguiSQL, so the test's inserts, updates and checks hit
    ''' the same database the screens use. Tests read its result as a scalar (COUNT, Numero, totals)
    ''' and ignore it for INSERT, UPDATE and DELETE.
    ''' </summary>
    Private Shared Function Valore(ByVal Sql As String) As Object
        Return Main.EseguiSQL(Sql, False)
    End Function

    ''' <summary>
    ''' Reads the whole file on every access. Because the file starts empty, the result is
    ''' everything printed so far in this test, and tests check it with Contains.
    ''' </summary>
    Private ReadOnly Property Stampato As String
        Get
            Return File.ReadAllText(Path.Combine(Stampanti, "AUTO.txt"))
        End Get
    End Property

    ''' <summary>Runs a button of a screen once its Load has enabled it and no screen it opened is over it, as a tap does.</summary>
    Private Shared Sub Premi(ByVal f As Form, ByVal Azione As Action)
        ' The condition holds only when f is enabled and is the last visible modal form in
        ' Application.OpenForms. A dialog that f opened and that is still in front therefore keeps
        ' Azione waiting.
        Appena(Function() f.Enabled AndAlso Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Visible AndAlso x.Modal) Is f, Azione)
    End Sub

    ''' <summary>Taps button Numero of a button bar, first scrolling the bar with its arrows as a person does.</summary>
    Private Shared Sub Pulsante(ByVal Barra As LANTAVIAPulsantiera, ByVal Numero As Integer)
        ' Numero is 1-based: the array literal maps 1..10 to btnUno..btnDieci, so Numero 1 is
        ' index 0. A value outside 1..10 throws IndexOutOfRangeException.
        Dim b As Button = {Barra.btnUno, Barra.btnDue, Barra.btnTre, Barra.btnQuattro, Barra.btnCinque, Barra.btnSei, Barra.btnSette, Barra.btnOtto, Barra.btnNove, Barra.btnDieci}(Numero - 1)
        ' Tries the left arrow up to ten times, then the right arrow up to ten times, stopping as
        ' soon as the button is visible. A button already in view costs no clicks.
        For Each Freccia As PictureBox In {Barra.pbSinistra, Barra.pbDestra}
            For i As Integer = 1 To 10
                If b.Visible Then Exit For
                ' Control.OnClick is protected, so reflection is used to raise the PictureBox's
                ' Click as a tap would. The arrows are PictureBoxes and have no PerformClick of
                ' their own.
                GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Freccia, {EventArgs.Empty})
            Next
        Next
        ' Clicks the button once the scrolling above has brought it into view.
        b.PerformClick()
    End Sub

    ''' <summary>A tap on row Riga of a grid (the program's grids have no buttons of their own).</summary>
    Private Shared Sub Tocca(ByVal Griglia As DataGrid, ByVal Riga As Integer)
        ' Selects row Riga first, so the grid's Click handler sees that row as the current one
        ' when it runs.
        Griglia.CurrentRowIndex = Riga
        ' Raises Click on the grid through the protected OnClick, the same way Pulsante drives the
        ' arrows.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Griglia, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' A read of the scanner (with Scanner on): the box is tapped, so its port opens, and Riga
    ''' (symbology letter, space, code) is appended to the stand-in's file.
    ''' </summary>
    Private Shared Sub Leggi(ByVal Casella As LANTAVIATextBoxBC, ByVal Riga As String)
        ' Focus comes first, so the box is the one taking the read when the line lands in the
        ' file.
        Casella.Focus()
        ' Each read is ended by vbLf and appended, so several reads in one test queue up in the
        ' order they were made.
        File.AppendAllText(Environment.GetEnvironmentVariable("DORVALIN_SCANNER"), Riga & vbLf)
    End Sub

    ''' <summary>Esci of the article search once the read has given the document its row and no screen it opened is over it.</summary>
    Private Shared Sub DopoLaLettura(ByVal f As frmRicArticoli)
        ' Waits until gDS's DocumentiRighe has at least one row, the sign that the read added its
        ' article. Only then does it press Esci (button 1), and that press itself waits until the
        ' search is again the topmost modal form.
        Appena(Function() Main.gDS.Tables("DocumentiRighe").Rows.Count > 0, Sub() Premi(f, Sub() Pulsante(f.LantaviaPulsantiera1, 1)))
    End Sub

    ''' <summary>The article search finds Codice by code and, with one match, opens its quantity.</summary>
    Private Shared Sub CercaCodice(ByVal d As Dialoghi, ByVal Codice As String, ByVal Quantita As String)
        ' The code is typed as soon as the search shows. The search and the press of button 1 wait
        ' in Premi until the screen's Load has enabled it.
        d.Quando(Of frmRicArticoli)(Sub(f)
                                        f.cRicerca.Text = Codice
                                        Premi(f, Sub()
                                                     f.btnCerca.PerformClick()
                                                     Pulsante(f.LantaviaPulsantiera1, 1)
                                                 End Sub)
                                    End Sub)
        ' Registered after the search handler and before the caller opens any screen, so the
        ' quantity screen that the match opens finds its answer waiting.
        Quantita1(d, Quantita)
    End Sub

    ''' <summary>
    ''' Sets the first quantity and confirms once the screen is topmost and enabled. It is also used
    ''' on its own when the quantity screen is reached by editing a stored row, as ModificaLaRiga
    ''' does.
    ''' </summary>
    Private Shared Sub Quantita1(ByVal d As Dialoghi, ByVal Quantita As String)
        d.Quando(Of frmQtaArticolo)(Sub(f)
                                        f.cQuantita.Text = Quantita
                                        Premi(f, AddressOf f.cmdConferma.PerformClick)
                                    End Sub)
    End Sub

    ''' <summary>Leaves the rows with Esci and confirms the sale: no payment, no second print.</summary>
    Private Shared Sub Conferma(ByVal d As Dialoghi)
        ' Three handlers in the order the sale goes: rows screen (Esci, button 1), confirmation
        ' screen (Conferma), then the message screen answered No.
        d.Quando(Of frmDocumentiRighe)(Sub(f) Premi(f, Sub() Pulsante(f.LantaviaPulsantiera1, 1)))
        d.Quando(Of frmConfermaDocumento)(Sub(f) Premi(f, AddressOf f.cmdConferma.PerformClick))
        d.Quando(Of frmMSG)(Sub(f) f.cmdNO.PerformClick())
    End Sub

    ''' <summary>Answers each showing of the program's one message screen (kept between prompts) with the next of Si.</summary>
    Private Shared Sub Risposte(ByVal d As Dialoghi, ByVal ParamArray Si() As Boolean)
        ' The queue keeps the answers in order, and each Dequeue consumes one, so the k-th showing
        ' gets Si(k-1). For example, Risposte(d, False, False) answers No twice; a third showing
        ' gets nothing from here.
        Dim Coda As New Queue(Of Boolean)(Si)
        d.Quando(Of frmMSG)(Sub(f)
                                ' Returns without answering when the screen is being hidden
                                ' (VisibleChanged fires for that too) or when the queue is empty.
                                Dim Rispondi As Action = Sub()
                                                             If Not f.Visible OrElse Coda.Count = 0 Then Return
                                                             Dim b As Button = If(Coda.Dequeue, f.cmdSI, f.cmdNO)
                                                             Premi(f, AddressOf b.PerformClick)
                                                         End Sub
                                ' The message screen is kept between prompts, so Quando fires once
                                ' for it. Later prompts are caught by its becoming visible again.
                                AddHandler f.VisibleChanged, Sub() Rispondi()
                                ' Answers the showing that made Quando fire, which VisibleChanged
                                ' has already passed.
                                Rispondi()
                            End Sub)
    End Sub

    ''' <summary>DDT 7 of customer 2: 6 coffees at 2,90, not paid, not printed.</summary>
    Private Shared Sub DocumentoSalvato(Optional ByVal Incassato As Integer = 0)
        ' Head 7: customer 2, type 'B', payment '002', numerator 'VE' number 7, not printed, not
        ' in host. Net 6 × 2,90 = 17,40; gross 17,40 × 1,22 = 21,228, stored as 21,23. Incassato
        ' is concatenated into the SQL as a number.
        Valore("INSERT INTO DocumentiTeste (DocumentoTesta, Annullato, Agente, Cliente, AnnoDocumento, NumeratoreDocumento, NumeroDocumento, TipoDocumento, " &
               "DataDocumento, DataConsegna, Pagamento, TotaleNettoDocumento, TotaleLordoDocumento, Incassato, Incasso, Stampato, InHost) " &
               "VALUES (7, 0, 1, 2, '2026', 'VE', 7, 'B', '20261214', '20261214', '002', 17.4, 21.23, " & Incassato & ", 0, 0, 0)")
        ' The head's only row (DocumentoRiga 70): article 2, VAT 22, Quantita1 6 at 2,90 with no
        ' discounts. Its Importo and ImportoIvato equal the head totals.
        Valore("INSERT INTO DocumentiRighe (DocumentoTesta, DocumentoRiga, Annullato, Agente, NumeroRiga, TipoRiga, TipoOmaggio, Articolo, Lotto, AliquotaIva, " &
               "Quantita1, Quantita2, PrezzoCliente, PrezzoUnitario, PercSconto1, PercSconto2, PercSconto3, ScontoValore, Importo, ImportoIvato, CampagnaOmaggio, CampagnaSconto) " &
               "VALUES (7, 70, 0, 1, 1, '1', '', 2, '', 22, 6, 0, 2.9, 2.9, 0, 0, 0, 0, 17.4, 21.23, '', '')")
    End Sub

    ''' <summary>The document screen of a customer, as the customer list and the route open it.</summary>
    Private Shared Sub Documenti(ByVal Cliente As Integer)
        ' Fetches code, name and document type through a join of Clienti and ClientiAltro on
        ' Cliente. A customer must be in both tables to be found.
        Dim r As DataRow = PacchettoSede.Riga("SELECT Codice, RagioneSociale1, TipoDocumento FROM Clienti, ClientiAltro WHERE Clienti.Cliente = ClientiAltro.Cliente AND Clienti.Cliente = " & Cliente)
        ' Tests call this last inside their Using block and assert right after it. Every Quando
        ' handler must therefore be registered before it, and the flow it starts has ended by the
        ' time it returns.
        modDocumenti.GestioneDocumenti(Cliente, CStr(r("Codice")), CStr(r("RagioneSociale1")), CStr(r("TipoDocumento")), "", New frmClienti)
    End Sub

    <Fact>
    Public Sub NuovoDocumentoDalloSchermoDelCliente()
        ' Lets frmTipoDocumento take a type other than the customer's own; customer 2's own type
        ' is B.
        Main.gModificaTipoDocumento = True
        Dim Elenco As Integer = -1
        Using d As New Dialoghi(DialogResult.No, DialogResult.No)
            d.Quando(Of frmTipoDocumento)(Sub(f)
                                              ' The type is chosen as soon as the screen shows, so
                                              ' the New pressed later creates an invoice.
                                              f.cTipoDocumento.SelectedValue = "F"
                                              Premi(f, Sub()
                                                           f.cmdNew.PerformClick()
                                                           ' Counts the document list right after New. It is
                                                           ' asserted to be 1, the document just begun.
                                                           Elenco = CType(f.dgDocumenti.DataSource, DataView).Count
                                                           Pulsante(f.LantaviaPulsantiera1, 1)
                                                       End Sub)
                                          End Sub)
            CercaCodice(d, "ACQ05", "10")
            Conferma(d)
            Documenti(2)
            ' Two prompts, matched one to one by the two No results passed to Dialoghi.
            Assert.Equal({"Stampare ESTRATTO CONTO del Cliente?", "RISTAMPARE il documento?"}, d.Messaggi)
        End Using

        Assert.Equal(1, Elenco)
        Dim t As DataRow = PacchettoSede.Riga("SELECT * FROM DocumentiTeste WHERE Cliente = 2")
        Assert.Equal({"F", "13", "002"}, PacchettoSede.Testi(t, "TipoDocumento", "NumeroDocumento", "Pagamento"))
        ' Customer 2's 5% on drinks holds on an invoice too: 10 × 0,32 = 3,20, less 5% = 3,04;
        ' 3,04 × 1,22 = 3,7088, which rounds to 3,71.
        Assert.Equal({3.04D, 3.71D}, PacchettoSede.Numeri(t, "TotaleNettoDocumento", "TotaleLordoDocumento"))
        Dim r As DataRow = PacchettoSede.Riga("SELECT * FROM DocumentiRighe WHERE DocumentoTesta = " & CInt(t("DocumentoTesta")))
        Assert.Equal({1D, 10D, 0.32D, 5D}, PacchettoSede.Numeri(r, "Articolo", "Quantita1", "PrezzoUnitario", "PercSconto1"))
        ' The VE numerator now stands at 13, the number given to the invoice.
        Assert.Equal(13, Convert.ToInt32(Valore("SELECT Numero FROM Numeratori WHERE Numeratore = 'VE'")))
        ' Stock of article 1 after the 10 sold, so 120 before the sale.
        Assert.Equal(110D, Convert.ToDecimal(Valore("SELECT QtaDisponibile FROM Progressivi WHERE Articolo = 1")))
        Assert.Contains("FATTURA  N. 13/VE", Stampato)
    End Sub

    <Fact>
    Public Sub SospesiScadutiBloccanoLaVenditaMaNonIlReso()
        ' Both types are tried on one screen. F is refused because of the overdue open item (first
        ' message), and R then opens the rows screen.
        Main.gModificaTipoDocumento = True
        Dim Aperto As String = ""
        Using d As New Dialoghi(DialogResult.OK, DialogResult.Yes)
            d.Quando(Of frmTipoDocumento)(Sub(f) Premi(f, Sub()
                                                              f.cTipoDocumento.SelectedValue = "F"
                                                              f.cmdNew.PerformClick()
                                                              f.cTipoDocumento.SelectedValue = "R"
                                                              f.cmdNew.PerformClick()
                                                              Pulsante(f.LantaviaPulsantiera1, 1)
                                                          End Sub))
            ' Leaves the article search at once, so the return has no rows.
            d.Quando(Of frmRicArticoli)(Sub(f) Premi(f, Sub() Pulsante(f.LantaviaPulsantiera1, 1)))
            d.Quando(Of frmDocumentiRighe)(Sub(f)
                                               ' Records which type the rows screen was opened for;
                                               ' only R gets this far.
                                               Aperto = f.TipoDocumento
                                               Premi(f, Sub() Pulsante(f.LantaviaPulsantiera1, 1))
                                           End Sub)
            Documenti(1)
            Assert.Equal(2, d.Messaggi.Count)
            Assert.Contains("sospesi di tipo '2'", d.Messaggi(0))
            ' Leaving rows empty gives the warning, and no head is stored, as the count below
            ' confirms.
            Assert.Contains("SENZA RIGHE", d.Messaggi(1))
        End Using
        Assert.Equal("R", Aperto)
        Assert.Equal(0, Convert.ToInt32(Valore("SELECT COUNT(*) FROM DocumentiTeste")))
    End Sub

    ''' <summary>
    ''' Opens stored DDT 7 with Mod.D. and its row with Mod., on the quantity screen the test set up,
    ''' then leaves the rows and confirms the sale without printing again.
    ''' </summary>
    Private Shared Sub ModificaLaRiga(ByVal d As Dialoghi)
        ' Button 3 (Mod.D.) opens the stored document selected on the screen, and Esci then leaves
        ' the screen once the edit flow is over.
        d.Quando(Of frmTipoDocumento)(Sub(f) Premi(f, Sub()
                                                          Pulsante(f.LantaviaPulsantiera1, 3)
                                                          Pulsante(f.LantaviaPulsantiera1, 1)
                                                      End Sub))
        ' Button 4 (Mod.) opens the current row on the quantity screen. The caller must have
        ' registered that screen's handler before calling.
        d.Quando(Of frmDocumentiRighe)(Sub(f) Premi(f, Sub()
                                                           Pulsante(f.LantaviaPulsantiera1, 4)
                                                           Pulsante(f.LantaviaPulsantiera1, 1)
                                                       End Sub))
        d.Quando(Of frmConfermaDocumento)(Sub(f) Premi(f, AddressOf f.cmdConferma.PerformClick))
        d.Quando(Of frmMSG)(Sub(f) f.cmdNO.PerformClick())
        ' DDT 7 belongs to customer 2.
        Documenti(2)
    End Sub

    <Fact>
    Public Sub ModificaDelDocumentoNonIncassatoNonDiQuelloIncassato()
        ' Both switches are needed for Mod.D. to be offered and to open a stored document.
        Main.gAbilitaTastoModificaDocumento = True
        Main.gModificaDocumentoStampato = True
        DocumentoSalvato()
        Using d As New Dialoghi(DialogResult.No, DialogResult.No)
            ' Registered before ModificaLaRiga, so the quantity screen it opens is answered with
            ' 8.
            Quantita1(d, "8")
            ModificaLaRiga(d)
        End Using
        Dim r As DataRow = PacchettoSede.Riga("SELECT * FROM DocumentiRighe")
        Assert.Equal({7D, 2D, 8D}, PacchettoSede.Numeri(r, "DocumentoTesta", "Articolo", "Quantita1"))
        ' The head's net total is recomputed from the edited row: 8 × 2,90 = 23,20. The two values
        ' are compared as the objects EseguiSQL returns.
        Assert.Equal(r("Importo"), Valore("SELECT TotaleNettoDocumento FROM DocumentiTeste WHERE DocumentoTesta = 7"))

        ' A collected document of a type that manages payments is not opened.
        Valore("UPDATE DocumentiTeste SET Incassato = 1")
        ' No results are passed to Dialoghi; only the refusal message is expected, and it is
        ' asserted as the single one.
        Using d As New Dialoghi()
            d.Quando(Of frmTipoDocumento)(Sub(f) Premi(f, Sub()
                                                              Pulsante(f.LantaviaPulsantiera1, 3)
                                                              Pulsante(f.LantaviaPulsantiera1, 1)
                                                          End Sub))
            Documenti(2)
            Assert.Equal({"Impossibile accedere ad un documento già incassato, stampato o trasmesso!"}, d.Messaggi)
        End Using
    End Sub

    ''' <summary>A row of biscuits of the second of their two lots, opened again from the stored document, shows its own lot.</summary>
    <Fact>
    Public Sub ModificaDellaRigaMostraIlSuoLotto()
        Main.gAbilitaTastoModificaDocumento = True
        Main.gModificaDocumentoStampato = True
        ' With lots on, the quantity screen shows the lot choice that this test reads.
        Main.gGestioneLotti = 1
        DocumentoSalvato()
        ' A second lot of article 3 with 10 available, giving the biscuits two lots.
        Valore("INSERT INTO Progressivi (Articolo, Lotto, QtaIniziale, QtaDisponibile, QtaCarico, QtaRiordino) VALUES (3, 'L270101', 10, 10, 10, 0)")
        ' Turns stored row 70 into biscuits of that second lot.
        Valore("UPDATE DocumentiRighe SET Articolo = 3, Lotto = 'L270101'")
        Dim Mostrato As String = Nothing
        Using d As New Dialoghi(DialogResult.No, DialogResult.No)
            d.Quando(Of frmQtaArticolo)(Sub(f)
                                            f.cQuantita.Text = "8"
                                            Premi(f, Sub()
                                                         ' Captured before Conferma, while the screen shows
                                                         ' the row as it was opened. The assertion checks
                                                         ' only the start of the text.
                                                         Mostrato = f.cbLotti.Text
                                                         f.cmdConferma.PerformClick()
                                                     End Sub)
                                        End Sub)
            ModificaLaRiga(d)
        End Using
        Assert.StartsWith("L270101", Mostrato)
        ' The lot survives the edit and the confirmation.
        Assert.Equal({"3", "L270101"}, PacchettoSede.Testi(PacchettoSede.Riga("SELECT * FROM DocumentiRighe"), "Articolo", "Lotto"))
    End Sub

    ''' <summary>
    ''' A row deleted (Elim.) from a stored document opened with Mod.D. is gone once the screen is
    ''' left and the sale confirmed; the document keeps its other row.
    ''' </summary>
    <Fact>
    Public Sub RigaEliminataDalDocumentoModificato()
        Main.gAbilitaTastoModificaDocumento = True
        Main.gModificaDocumentoStampato = True
        DocumentoSalvato()
        ' Second row, 71: article 1, 10 at 0,40 = 4,00, gross 4,88.
        Valore("INSERT INTO DocumentiRighe (DocumentoTesta, DocumentoRiga, Annullato, Agente, NumeroRiga, TipoRiga, TipoOmaggio, Articolo, Lotto, AliquotaIva, " &
               "Quantita1, Quantita2, PrezzoCliente, PrezzoUnitario, PercSconto1, PercSconto2, PercSconto3, ScontoValore, Importo, ImportoIvato, CampagnaOmaggio, CampagnaSconto) " &
               "VALUES (7, 71, 0, 1, 2, '1', '', 1, '', 22, 10, 0, 0.4, 0.4, 0, 0, 0, 0, 4, 4.88, '', '')")
        ' The rows as the program stores them, with every field.
        Valore("UPDATE DocumentiRighe SET CausaleSconto1 = '', CausaleSconto2 = '', CausaleSconto3 = '', TipoSconto1 = '', TipoSconto2 = '', TipoSconto3 = '', " &
               "QtaMinCampagna = 0, PrendiXperY = 0, QtaVenditaXperY = 0, QtaOmaggioXperY = 0, DocRigaLegameXperY = 0, CodiceFornitore = ''")
        ' Yes answers the delete prompt; the two No results answer the statement and reprint
        ' prompts, in the order asserted below.
        Using d As New Dialoghi(DialogResult.Yes, DialogResult.No, DialogResult.No)
            d.Quando(Of frmTipoDocumento)(Sub(f) Premi(f, Sub()
                                                              Pulsante(f.LantaviaPulsantiera1, 3)
                                                              Pulsante(f.LantaviaPulsantiera1, 1)
                                                          End Sub))
            Conferma(d)
            d.Quando(Of frmDocumentiRighe)(Sub(f) Premi(f, Sub()
                                                               ' Button 3 on the rows screen is Elim.; Esci then
                                                               ' leaves the screen, which leads to the
                                                               ' confirmation.
                                                               Pulsante(f.LantaviaPulsantiera1, 3)
                                                               Pulsante(f.LantaviaPulsantiera1, 1)
                                                           End Sub))
            Documenti(2)
            Assert.Equal({"Cancellare la voce selezionata?", "Stampare ESTRATTO CONTO del Cliente?", "RISTAMPARE il documento?"}, d.Messaggi)
        End Using
        ' The head stays, and of its two rows exactly one is left.
        Assert.Equal(1, Convert.ToInt32(Valore("SELECT COUNT(*) FROM DocumentiTeste WHERE DocumentoTesta = 7")))
        Assert.Equal(1, Convert.ToInt32(Valore("SELECT COUNT(*) FROM DocumentiRighe WHERE DocumentoTesta = 7")))
    End Sub

    <Fact>
    Public Sub AnnullaDocumentoEChiudeLoSchermo()
        DocumentoSalvato()
        Dim Chiuso As Boolean
        Using d As New Dialoghi(DialogResult.Yes)
            ' Button 4 asks "Proseguire?", answered Yes by Dialoghi. The screen then closes by
            ' itself, so Esci is pressed only if it is still open.
            d.Quando(Of frmTipoDocumento)(Sub(f) Premi(f, Sub()
                                                              Pulsante(f.LantaviaPulsantiera1, 4)
                                                              ' Read right after the cancel, so it records whether
                                                              ' the cancel itself closed the screen.
                                                              Chiuso = Not f.Visible
                                                              If f.Visible Then Pulsante(f.LantaviaPulsantiera1, 1)
                                                          End Sub))
            Documenti(2)
            Assert.Contains("Proseguire?", d.Messaggi(0))
        End Using
        Assert.True(Chiuso)
        ' Cancelling removes the head and its row from the database.
        Assert.Equal(0, Convert.ToInt32(Valore("SELECT COUNT(*) FROM DocumentiTeste")))
        Assert.Equal(0, Convert.ToInt32(Valore("SELECT COUNT(*) FROM DocumentiRighe")))
    End Sub

    <Fact>
    Public Sub RistampaIlDocumentoScelto()
        DocumentoSalvato()
        Using d As New Dialoghi(DialogResult.No, DialogResult.No)
            d.Quando(Of frmTipoDocumento)(Sub(f) Premi(f, Sub()
                                                              ' Button 5 reprints the selected document into
                                                              ' AUTO.txt.
                                                              Pulsante(f.LantaviaPulsantiera1, 5)
                                                              Pulsante(f.LantaviaPulsantiera1, 1)
                                                          End Sub))
            Documenti(2)
        End Using
        Assert.Contains("N. 7/VE", Stampato)
        Assert.Contains("CAF250", Stampato)
        ' The reprint also sets the head's Stampato flag.
        Assert.True(CBool(Valore("SELECT Stampato FROM DocumentiTeste WHERE DocumentoTesta = 7")))
    End Sub

    <Fact>
    Public Sub SospesiETotaliDelClienteDalloSchermoDocumenti()
        DocumentoSalvato()
        ' The constructor set "T"; this test alone runs with "P".
        Main.gTipoGestione = "P"
        Dim Sospeso As String = Nothing, Sospesi As Integer = -1, Saldo As String = Nothing, Acquistato As String = Nothing
        Using d As New Dialoghi()
            d.Quando(Of frmTipoDocumento)(Sub(f)
                                              ' Read as the screen shows, before any button is
                                              ' pressed.
                                              Sospeso = f.lSospeso.Text
                                              Premi(f, Sub()
                                                           ' Button 2 opens the open items and button 6 the
                                                           ' totals; each screen is left by its own handler
                                                           ' before Esci closes this one.
                                                           Pulsante(f.LantaviaPulsantiera1, 2)
                                                           Pulsante(f.LantaviaPulsantiera1, 6)
                                                           Pulsante(f.LantaviaPulsantiera1, 1)
                                                       End Sub)
                                          End Sub)
            d.Quando(Of frmSospesi)(Sub(f)
                                        ' The grid's DataView holds customer 2's open items; one
                                        ' is expected.
                                        Sospesi = CType(f.dgSospesi.DataSource, DataView).Count
                                        Premi(f, Sub() Pulsante(f.LantaviaPulsantiera1, 1))
                                    End Sub)
            d.Quando(Of frmTotali)(Sub(f)
                                       Saldo = f.cSaldo.Text
                                       Acquistato = f.cTotAcquistato.Text
                                       f.cmdEsci.PerformClick()
                                   End Sub)
            Documenti(2)
            ' None of these screens asks anything.
            Assert.Empty(d.Messaggi)
        End Using
        Assert.Equal("€ 43,20", Sospeso)
        Assert.Equal(1, Sospesi)
        ' Saldo and Acquistato are the totals screen's text; the amount bought includes DDT 7's
        ' gross 21,23.
        Assert.Equal("0", Saldo)
        Assert.Contains("21,23", Acquistato)
    End Sub

    <Fact>
    Public Sub RicercaArticoliPerDescrizioneEBarcode()
        ' Turns the scanner on, so the read written by Leggi reaches the search box.
        Main.gScanner = True
        Dim Descrizione As String = Nothing, Voce As String = Nothing
        Using d As New Dialoghi(DialogResult.No, DialogResult.No)
            d.Quando(Of frmRicArticoli)(Sub(f) Premi(f, Sub()
                                                            ' The menu item's text is read before any other
                                                            ' action on the screen.
                                                            Voce = f.MI_SC.Text
                                                            Pulsante(f.LantaviaPulsantiera1, 2)
                                                            f.cRicerca.Text = "Biscotti"
                                                            f.btnCerca.PerformClick()
                                                            ' Codes are trimmed so that padding in the stored
                                                            ' code does not count. The list is joined in the
                                                            ' grid's order.
                                                            Descrizione = String.Join(",", CType(f.dgArticoli.DataSource, DataView).Cast(Of DataRowView).Select(Function(v) CStr(v("Codice")).Trim))
                                                            ' A read with symbology letter A; the stored row
                                                            ' below shows it resolved to article 1.
                                                            Leggi(f.cRicerca, "A 8001234567906")
                                                            DopoLaLettura(f)
                                                        End Sub))
            ' Answers the quantity screen that the read opens, with 4.
            Quantita1(d, "4")
            Conferma(d)
            Documenti(2)
        End Using
        Assert.Equal("BISC01,CAF250", Descrizione)
        ' Sconto merce and the neutral sale are both on (the INI's defaults): the menu item keeps its own name.
        Assert.Equal("Sconto merce", Voce)
        Dim r As DataRow = PacchettoSede.Riga("SELECT * FROM DocumentiRighe")
        Assert.Equal({1D, 4D}, PacchettoSede.Numeri(r, "Articolo", "Quantita1"))
    End Sub

    ''' <summary>A GS1-128 read (GTIN and lot) finds the biscuits by their barcode and picks the lot read, of the two they have.</summary>
    <Theory>
    <InlineData("L261201")>
    <InlineData("L270101")>
    Public Sub LetturaGS1ConLottoScegliIlLotto(ByVal Lotto As String)
        ' Both switches are needed: the scanner delivers the read, and lots make the lot choice
        ' exist.
        Main.gScanner = True
        Main.gGestioneLotti = 1
        Valore("INSERT INTO Progressivi (Articolo, Lotto, QtaIniziale, QtaDisponibile, QtaCarico, QtaRiordino) VALUES (3, 'L270101', 10, 10, 10, 0)")
        Using d As New Dialoghi(DialogResult.No, DialogResult.No)
            d.Quando(Of frmRicArticoli)(Sub(f) Premi(f, Sub()
                                                            ' The lot of each InlineData case is appended to the
                                                            ' same read, and the row must come out with exactly
                                                            ' that lot, whichever of the two it is.
                                                            Leggi(f.cRicerca, "W 010800555500001110" & Lotto)
                                                            DopoLaLettura(f)
                                                        End Sub))
            Quantita1(d, "5")
            Conferma(d)
            Documenti(2)
        End Using
        Assert.Equal({"3", Lotto}, PacchettoSede.Testi(PacchettoSede.Riga("SELECT * FROM DocumentiRighe"), "Articolo", "Lotto"))
    End Sub

    <Fact>
    Public Sub RicercaArticoliPerCategorie()
        ' With category search on, the article search is reached through the category screens.
        Main.gRicercaPerCategoria = 1
        Dim Articoli As String = Nothing
        Using d As New Dialoghi(DialogResult.Yes)
            ' The gift campaign screen shows first and is left with Esci.
            d.Quando(Of frmCampagneOmaggiTeste)(Sub(f) Premi(f, Sub() Pulsante(f.LantaviaPulsantiera1, 1)))
            d.Quando(Of frmCatArt1)(Sub(f) Premi(f, Sub()
                                                        Dim Categorie As DataView = CType(f.dgCatArt1.DataSource, DataView)
                                                        ' Finds the position of "Alimentari" in the grid's
                                                        ' DataView. FindIndex gives -1 if it is missing, and
                                                        ' that -1 is passed on to Tocca.
                                                        Tocca(f.dgCatArt1, Categorie.Cast(Of DataRowView).ToList.FindIndex(Function(r) CStr(r("Descrizione")) = "Alimentari"))
                                                        Pulsante(f.LantaviaPulsantiera1, 1)
                                                    End Sub))
            d.Quando(Of frmCatArt2)(Sub(f) Premi(f, Sub()
                                                        Tocca(f.dgCatArt2, 0)
                                                        ' The subcategory screen is closed with Close after
                                                        ' the tap, not with a button.
                                                        f.Close()
                                                    End Sub))
            d.Quando(Of frmRicArticoli)(Sub(f)
                                            ' The articles that the chosen category leaves in the
                                            ' search, trimmed and in grid order.
                                            Articoli = String.Join(",", CType(f.dgArticoli.DataSource, DataView).Cast(Of DataRowView).Select(Function(r) CStr(r("Codice")).Trim))
                                            Premi(f, Sub() Pulsante(f.LantaviaPulsantiera1, 1))
                                        End Sub)
            ' Leaving with no rows gives the "SENZA RIGHE" warning, and no head is saved.
            d.Quando(Of frmDocumentiRighe)(Sub(f) Premi(f, Sub() Pulsante(f.LantaviaPulsantiera1, 1)))
            Documenti(2)
            Assert.Contains(d.Messaggi, Function(m) m.Contains("SENZA RIGHE"))
        End Using
        Assert.Equal("BISC01,CAF250", Articoli)
        Assert.Equal(0, Convert.ToInt32(Valore("SELECT COUNT(*) FROM DocumentiTeste")))
    End Sub

    ''' <summary>The coffee sold in PZ (no decimals) and, as second unit, in KG with 3 decimals: a decimal second quantity is taken.</summary>
    <Fact>
    Public Sub SecondaQuantitaConIDecimaliDellaSecondaUnita()
        ' Coffee gets KG as second unit with 3 decimals; those decimals are what allow 1,5.
        Valore("UPDATE Articoli SET UnitaMisura2 = 'KG', NumDecimali2 = 3 WHERE Articolo = 2")
        Using d As New Dialoghi(DialogResult.No, DialogResult.No, DialogResult.No)
            d.Quando(Of frmRicArticoli)(Sub(f) Premi(f, Sub()
                                                            ' Button 10 widens the list, as in
                                                            ' CampagnaScontoSullaNuovaRiga, so the coffee is
                                                            ' found.
                                                            Pulsante(f.LantaviaPulsantiera1, 10)
                                                            f.cRicerca.Text = "CAF250"
                                                            f.btnCerca.PerformClick()
                                                            Pulsante(f.LantaviaPulsantiera1, 1)
                                                        End Sub))
            d.Quando(Of frmQtaArticolo)(Sub(f)
                                            f.cQuantita.Text = "4"
                                            ' Typed with a decimal comma, as the screen takes it.
                                            f.cQuantita2.Text = "1,5"
                                            ' A refused quantity is typed again as a whole one, so the sale goes on.
                                            Premi(f, Sub()
                                                         f.cmdConferma.PerformClick()
                                                         If f.Visible Then
                                                             f.cQuantita2.Text = "2"
                                                             f.cmdConferma.PerformClick()
                                                         End If
                                                     End Sub)
                                        End Sub)
            Conferma(d)
            Documenti(2)
            ' No message about the second quantity was shown.
            Assert.DoesNotContain(d.Messaggi, Function(m) m.Contains("seconda quantità"))
        End Using
        ' 1,5 is stored, so the first Conferma was accepted and the fallback to 2 did not run.
        Assert.Equal({1.5D}, PacchettoSede.Numeri(PacchettoSede.Riga("SELECT * FROM DocumentiRighe"), "Quantita2"))
    End Sub

    <Fact>
    Public Sub QuantitaLottoEPrezzoDellaRiga()
        Main.gGestioneLotti = 1
        Using d As New Dialoghi(DialogResult.No, DialogResult.No)
            d.Quando(Of frmRicArticoli)(Sub(f)
                                            f.cRicerca.Text = "BISC01"
                                            Premi(f, Sub()
                                                         f.btnCerca.PerformClick()
                                                         Pulsante(f.LantaviaPulsantiera1, 1)
                                                     End Sub)
                                        End Sub)
            d.Quando(Of frmQtaArticolo)(Sub(f)
                                            ' The second lot in the list; the assertion shows it
                                            ' is L261201.
                                            f.cbLotti.SelectedIndex = 1
                                            f.cQuantita.Text = "5"
                                            ' A price typed on the row replaces the listed one.
                                            f.cPrezzoUnitario.Text = "1,90"
                                            Premi(f, AddressOf f.cmdConferma.PerformClick)
                                        End Sub)
            Conferma(d)
            Documenti(2)
        End Using
        ' Put back to 0 once the sale is done.
        Main.gGestioneLotti = 0
        Dim r As DataRow = PacchettoSede.Riga("SELECT * FROM DocumentiRighe")
        Assert.Equal({"3", "L261201"}, PacchettoSede.Testi(r, "Articolo", "Lotto"))
        Assert.Equal({5D, 1.9D}, PacchettoSede.Numeri(r, "Quantita1", "PrezzoUnitario"))
        ' 5 sold from L261201 leaves 35, so 40 were there before.
        Assert.Equal(35D, Convert.ToDecimal(Valore("SELECT QtaDisponibile FROM Progressivi WHERE Articolo = 3 AND Lotto = 'L261201'")))
    End Sub

    ''' <summary>
    ''' J18: the discount campaign PROINV (coffee -10 % from 6) goes with its code to a new row of
    ''' 40 of customer 2, after his head discount (2,50 %, stored as shown), and not to a row of 2; a
    ''' discount typed on the row wins over the campaign, and stays on a row below its minimum.
    ''' </summary>
    <Theory>
    <InlineData("40", Nothing, 2.5, 10.0, "PROINV")>
    <InlineData("2", Nothing, 2.5, 0.0, "")>
    <InlineData("40", "5", 5.0, 0.0, "")>
    <InlineData("2", "5", 5.0, 0.0, "")>
    Public Sub CampagnaScontoSullaNuovaRiga(ByVal Quantita As String, ByVal Digitato As String, ByVal Sconto1 As Double, ByVal Sconto2 As Double, ByVal Campagna As String)
        ' Trace: 40 with nothing typed gives 2,5 then 10 and PROINV. 2 is below the minimum of 6,
        ' so 2,5 and no campaign. A typed 5, at either quantity, gives 5, 0 and no code.
        Dim Mostrato As String = Nothing
        Using d As New Dialoghi(DialogResult.No, DialogResult.No)
            ' Tutti: coffee is not in the customer's assortment.
            d.Quando(Of frmRicArticoli)(Sub(f) Premi(f, Sub()
                                                            Pulsante(f.LantaviaPulsantiera1, 10)
                                                            f.cRicerca.Text = "CAF250"
                                                            f.btnCerca.PerformClick()
                                                            Pulsante(f.LantaviaPulsantiera1, 1)
                                                        End Sub))
            d.Quando(Of frmQtaArticolo)(Sub(f)
                                            f.cQuantita.Text = Quantita
                                            Premi(f, Sub()
                                                         If Digitato IsNot Nothing Then f.cPercSconto1.Text = Digitato
                                                         ' Read after the optional typing, so it is what the
                                                         ' screen shows at Conferma. It must equal the stored
                                                         ' first discount.
                                                         Mostrato = f.cPercSconto1.Text.Trim
                                                         f.cmdConferma.PerformClick()
                                                     End Sub)
                                        End Sub)
            Conferma(d)
            Documenti(2)
        End Using
        Dim r As DataRow = PacchettoSede.Riga("SELECT * FROM DocumentiRighe")
        ' The values arrive as Double because attribute arguments cannot be Decimal, and are
        ' converted here.
        Assert.Equal({CDec(Sconto1), CDec(Sconto2)}, PacchettoSede.Numeri(r, "PercSconto1", "PercSconto2"))
        Assert.Equal(CDec(Sconto1), Decimal.Parse(Mostrato))
        Assert.Equal(Campagna, Convert.ToString(r("CampagnaSconto")).Trim)
    End Sub

    <Fact>
    Public Sub RiordinoRigeneratoDalleQuantitaDaRiordinare()
        ' Article 2 is marked with 6 to reorder.
        Valore("UPDATE Progressivi SET QtaRiordino = 6 WHERE Articolo = 2")
        Dim Righe As Integer = -1
        Using d As New Dialoghi(DialogResult.Yes, DialogResult.No)
            d.Quando(Of frmRicArticoli)(Sub(f) Premi(f, Sub() Pulsante(f.LantaviaPulsantiera1, 1)))
            d.Quando(Of frmDocumentiRighe)(Sub(f) Premi(f, Sub()
                                                               ' Button 6 regenerates the rows from the quantities
                                                               ' to reorder. The count is taken through the grid's
                                                               ' BindingContext right afterwards.
                                                               Pulsante(f.LantaviaPulsantiera1, 6)
                                                               Righe = f.dgDocumentiRighe.BindingContext(f.dgDocumentiRighe.DataSource).Count
                                                               Pulsante(f.LantaviaPulsantiera1, 1)
                                                           End Sub))
            ' Opens a type C document directly, with customer 0, instead of going through
            ' Documenti.
            modDocumenti.LoadDocumentiCliente(0, -1, "C")
            Assert.True(modDocumenti.InsMod_Documento(True, "C", -1, 0, -1, "", True, 0, 0, ""))
        End Using
        Assert.Equal(1, Righe)
        Dim r As DataRow = PacchettoSede.Riga("SELECT R.* FROM DocumentiRighe R, DocumentiTeste T WHERE R.DocumentoTesta = T.DocumentoTesta AND T.TipoDocumento = 'C'")
        Assert.Equal({"2", "7"}, PacchettoSede.Testi(r, "Articolo", "TipoRiga"))
        ' Quantity 6 comes from QtaRiordino; the price 3,20 is the coffee's.
        Assert.Equal({6D, 3.2D}, PacchettoSede.Numeri(r, "Quantita1", "PrezzoUnitario"))
    End Sub

    <Fact>
    Public Sub OrdineConDataDiConsegnaEConsegnatario()
        ' Lets type O documents carry a delivery date; the test date is typed on the rows screen.
        Valore("UPDATE TipiDocumento SET GestioneDataConsegna = 1 WHERE TipoDocumento = 'O'")
        Main.gModificaTipoDocumento = True
        Using d As New Dialoghi(DialogResult.No, DialogResult.No)
            d.Quando(Of frmTipoDocumento)(Sub(f)
                                              f.cTipoDocumento.SelectedValue = "O"
                                              Premi(f, Sub()
                                                           f.cmdNew.PerformClick()
                                                           Pulsante(f.LantaviaPulsantiera1, 1)
                                                       End Sub)
                                          End Sub)
            CercaCodice(d, "ACQ05", "24")
            d.Quando(Of frmDocumentiRighe)(Sub(f)
                                               f.cDataConsegna.Text = "16/12/2026"
                                               ' Picks the second consignee in the list.
                                               f.cConsegnatario.SelectedIndex = 1
                                               Premi(f, Sub() Pulsante(f.LantaviaPulsantiera1, 1))
                                           End Sub)
            d.Quando(Of frmConfermaDocumento)(Sub(f) Premi(f, AddressOf f.cmdConferma.PerformClick))
            Documenti(2)
        End Using
        Dim t As DataRow = PacchettoSede.Riga("SELECT * FROM DocumentiTeste")
        Assert.Equal("O", t("TipoDocumento"))
        ' The typed delivery date is stored as DataConsegna.
        Assert.Equal(New Date(2026, 12, 16), CDate(t("DataConsegna")))
        Assert.Equal(2, Convert.ToInt32(t("Pagine")))
    End Sub

    <Fact>
    Public Sub IncassoDellInteroImportoOAnnulloSeTassativo()
        Using d As New Dialoghi(DialogResult.No, DialogResult.No)
            CercaCodice(d, "ACQ05", "10")
            d.Quando(Of frmDocumentiRighe)(Sub(f) Premi(f, Sub() Pulsante(f.LantaviaPulsantiera1, 1)))
            d.Quando(Of frmConfermaDocumento)(Sub(f) Premi(f, AddressOf f.cmdConferma.PerformClick))
            ' Yes on the message screen collects the sale.
            d.Quando(Of frmMSG)(Sub(f) f.cmdSI.PerformClick())
            Documenti(1)
        End Using
        Dim t As DataRow = PacchettoSede.Riga("SELECT * FROM DocumentiTeste")
        Dim i As DataRow = PacchettoSede.Riga("SELECT * FROM Incassi")
        Assert.True(CBool(t("Incassato")))
        ' The head points to the collection row through Incasso, and the amount collected equals
        ' the gross total.
        Assert.Equal(t("Incasso"), i("Incasso"))
        Assert.Equal(Convert.ToDecimal(t("TotaleLordoDocumento")), Convert.ToDecimal(i("Importo")))

        ' With payment "04" (whole amount only) a document not paid is annulled.
        Valore("DELETE FROM DocumentiRighe") : Valore("DELETE FROM DocumentiTeste") : Valore("DELETE FROM Incassi")
        ' Gives payment 001, customer 1's payment, rate type '04'.
        Valore("UPDATE Pagamenti SET TipoRata = '04' WHERE Codice = '001'")
        Using d As New Dialoghi(DialogResult.No, DialogResult.No)
            CercaCodice(d, "ACQ05", "10")
            d.Quando(Of frmDocumentiRighe)(Sub(f) Premi(f, Sub() Pulsante(f.LantaviaPulsantiera1, 1)))
            d.Quando(Of frmConfermaDocumento)(Sub(f) Premi(f, AddressOf f.cmdConferma.PerformClick))
            ' Two No answers refuse the collection, which annuls the document.
            Risposte(d, False, False)
            Documenti(1)
        End Using
        Assert.Equal(0, Convert.ToInt32(Valore("SELECT COUNT(*) FROM DocumentiTeste")))
        ' Neither the head nor a collection is left.
        Assert.Equal(0, Convert.ToInt32(Valore("SELECT COUNT(*) FROM Incassi")))
    End Sub

    <Fact>
    Public Sub CampagnaOmaggiEliminataTuttaDallaRigaOmaggio()
        Main.gRicercaPerCategoria = 1
        Dim Righe As String = Nothing, Rimaste As Integer = -1
        Using d As New Dialoghi(DialogResult.Yes, DialogResult.Yes)
            d.Quando(Of frmCampagneOmaggiTeste)(Sub(f) Premi(f, Sub()
                                                                    ' Button 2 on the campaign list, then Esci; the
                                                                    ' lines screen is handled the same way below.
                                                                    Pulsante(f.LantaviaPulsantiera1, 2)
                                                                    Pulsante(f.LantaviaPulsantiera1, 1)
                                                                End Sub))
            d.Quando(Of frmCampagneOmaggiRighe2)(Sub(f) Premi(f, Sub()
                                                                     Pulsante(f.LantaviaPulsantiera1, 2)
                                                                     Pulsante(f.LantaviaPulsantiera1, 1)
                                                                 End Sub))
            CercaCodice(d, "ACQ05", "10")
            ' The category screen is left with Esci, since category search is on.
            d.Quando(Of frmCatArt1)(Sub(f) Premi(f, Sub() Pulsante(f.LantaviaPulsantiera1, 1)))
            d.Quando(Of frmDocumentiRighe)(Sub(f) Premi(f, Sub()
                                                               Dim v As DataView = CType(f.dgDocumentiRighe.DataSource, DataView)
                                                               ' Each row is article, DesTipoRiga, quantity and
                                                               ' campaign joined together. For example, "3O1OMAACQ"
                                                               ' is article 3, shown type O, quantity 1, campaign
                                                               ' OMAACQ.
                                                               Righe = String.Join(",", v.Cast(Of DataRowView).Select(Function(r) r("Articolo").ToString & r("DesTipoRiga").ToString & r("Quantita1").ToString & r("CampagnaOmaggio").ToString))
                                                               ' Selects the row with TipoRiga "2" before button 3
                                                               ' deletes it.
                                                               f.dgDocumentiRighe.CurrentRowIndex = v.Cast(Of DataRowView).ToList.FindIndex(Function(r) CStr(r("TipoRiga")) = "2")
                                                               Pulsante(f.LantaviaPulsantiera1, 3)
                                                               ' Counted after the delete; 0 shows that both rows
                                                               ' of the campaign went, not only the selected one.
                                                               Rimaste = v.Count
                                                               Pulsante(f.LantaviaPulsantiera1, 1)
                                                           End Sub))
            Documenti(2)
        End Using
        Assert.Equal("3O1OMAACQ,1V10OMAACQ", Righe)
        Assert.Equal(0, Rimaste)
    End Sub

    ''' <summary>The route screen as the menu opens it, once its day checks passed.</summary>
    Private Shared Sub Giro(ByVal d As Dialoghi, ByVal Azione As Action(Of frmGiri))
        ' The caller's actions run first, then Esci closes the route screen, and
        ' formGiri_ShowDialog returns.
        d.Quando(Of frmGiri)(Sub(f) Premi(f, Sub()
                                                 Azione(f)
                                                 Pulsante(f.LantaviaPulsantiera1, 1)
                                             End Sub))
        modForms.formGiri_ShowDialog()
    End Sub

    Private Shared Function Clienti(ByVal f As frmGiri) As String
        ' One entry per grid row, customer number followed by Fatto, e.g. "1No,2Sì".
        Return String.Join(",", CType(f.dgGiri.DataSource, DataView).Cast(Of DataRowView).Select(Function(r) r("Cliente").ToString & r("Fatto").ToString))
    End Function

    <Fact>
    Public Sub GiroVisiteSegnaVisitatoIlClienteConIncasso()
        ' A collection of 80 from customer 1, with RifSospeso 2.
        Valore("INSERT INTO Incassi (Incasso, Annullato, Agente, Cliente, Importo, DocumentoTestaStampa, RifSospeso, Stampato, InHost) VALUES (1, 0, 1, 1, 80, 0, 2, 0, 0)")
        Dim Giorno As String = Nothing, DaFare As String = Nothing, Dopo As String = Nothing, Fatti As String = Nothing
        Using d As New Dialoghi()
            ' If the open items screen shows, it is left with Esci.
            d.Quando(Of frmSospesi)(Sub(f) Premi(f, Sub() Pulsante(f.LantaviaPulsantiera1, 1)))
            Giro(d, Sub(f)
                        Giorno = f.cGiorno.Text
                        DaFare = Clienti(f)
                        f.dgGiri.CurrentRowIndex = 0
                        ' Button 3 on customer 1's row. Customer 1 then leaves the to-do list and
                        ' shows as done once rbFatti is checked.
                        Pulsante(f.LantaviaPulsantiera1, 3)
                        Dopo = Clienti(f)
                        f.rbFatti.Checked = True
                        Fatti = Clienti(f)
                    End Sub)
            Assert.Empty(d.Messaggi)
        End Using
        Assert.Equal("lun 14 dicembre 2026", Giorno)
        Assert.Equal("1No,2No", DaFare)
        Assert.Equal("2No", Dopo)
        Assert.Equal("1Sì", Fatti)
    End Sub

    ''' <summary>
    ''' J20: a sale to customer 2 and a collection from customer 1, made outside the route screen,
    ''' mark both visited on the route.
    ''' </summary>
    <Fact>
    Public Sub VenditaEIncassoSegnanoVisitatoIlGiro()
        Using d As New Dialoghi(DialogResult.No, DialogResult.No)
            CercaCodice(d, "CAF250", "2")
            Conferma(d)
            Documenti(2)
        End Using
        Using d As New Dialoghi()
            ' BeginInvoke queues the click on the form's message loop, so Conferma is pressed
            ' after the screen has finished showing, not inside the handler.
            d.Quando(Of frmAccontoSaldo)(Sub(f) f.BeginInvoke(New Action(AddressOf f.cmdConferma.PerformClick)))
            ' A single collection, as frmSospesi.IncassoSospeso makes it.
            Main.gIncassoTotDettPartite = False
            ' Collects the lowest-numbered open item of customer 1.
            Assert.True(modDocumenti.GestioneINCASSO(Convert.ToInt32(Valore("SELECT MIN(Sospeso) FROM Sospesi WHERE Cliente = 1")), 1, "Bar Centrale", 0))
        End Using
        ' No route row is left unvisited: the sale marked customer 2 and the collection marked
        ' customer 1.
        Assert.Equal(0, Convert.ToInt32(Valore("SELECT COUNT(*) FROM Giri WHERE Visitato = 0")))
    End Sub

    <Fact>
    Public Sub SaltaRegistraLaCausaleDiMancataVisita()
        Dim Riga As String = Nothing, Causale As String = Nothing
        Using d As New Dialoghi()
            d.Quando(Of frmCausaliMancataVisita)(Sub(f)
                                                     ' The second reason in the list is chosen before
                                                     ' button 2 confirms it.
                                                     f.dgCausaliMancataVisita.CurrentRowIndex = 1
                                                     Premi(f, Sub() Pulsante(f.LantaviaPulsantiera1, 2))
                                                 End Sub)
            Giro(d, Sub(f)
                        ' rbTutti lists every customer of the route, so row 1 is customer 2, and
                        ' button 4 skips it.
                        f.rbTutti.Checked = True
                        f.dgGiri.CurrentRowIndex = 1
                        Pulsante(f.LantaviaPulsantiera1, 4)
                        Riga = Clienti(f)
                        Causale = f.LUlterioreDes.Text.Trim
                    End Sub)
            Assert.Empty(d.Messaggi)
        End Using
        Assert.Equal("1No,2Sì", Riga)
        Assert.Equal("Non serve merce", Causale)
        ' The skip stores Visitato and the chosen reason, 2.
        Assert.Equal({"True", "2"}, PacchettoSede.Testi(PacchettoSede.Riga("SELECT Visitato, CausaleMancataVisita FROM Giri WHERE Cliente = 2"), "Visitato", "CausaleMancataVisita"))

        ' A customer with a collection cannot skip the visit.
        Valore("INSERT INTO Incassi (Incasso, Annullato, Agente, Cliente, Importo, DocumentoTestaStampa, RifSospeso, Stampato, InHost) VALUES (1, 0, 1, 1, 80, 0, 2, 0, 0)")
        Using d As New Dialoghi()
            Giro(d, Sub(f)
                        ' Customer 1 has a collection, so button 4 is refused with the single "NON
                        ' INSERIBILE" message.
                        f.dgGiri.CurrentRowIndex = 0
                        Pulsante(f.LantaviaPulsantiera1, 4)
                    End Sub)
            Assert.Single(d.Messaggi)
            Assert.Contains("NON INSERIBILE", d.Messaggi(0))
        End Using
        ' The refused skip leaves customer 1 unvisited.
        Assert.Equal(0, Convert.ToInt32(Valore("SELECT Visitato FROM Giri WHERE Cliente = 1")))
    End Sub

End Class
