Imports Dorvalin

''' <summary>
''' J12-J16, J22: the customer list and its search, a new customer, a customer edited or deleted,
''' the customer's message, the cheques of a collection and the customers with documents, on the
''' head-office package of tests/Sede (customers 1 Bar Centrale, 2 Alimentari Bianchi shown as its
''' destination Magazzino Bianchi, 3 Pizzeria Da Nino not selectable).
''' </summary>
Public Class ClientiTests

    ''' <summary>
    ''' Imports the head-office package and checks the kind of records, then puts the shared
    ''' settings back to one baseline, because they are Shared globals that earlier tests may have
    ''' changed. Any test that needs other values, such as the progressive search, changes them
    ''' after this call. On a failed import, the importer's messages are joined with " | " to form
    ''' the failure text.
    ''' </summary>
    Private Shared Sub Sede()
        Dim Messaggi As New List(Of String)
        Assert.True(PacchettoSede.Importa(Messaggi), String.Join(" | ", Messaggi))
        ' The start after the import reads the kind of records.
        Assert.True(modDati.Check_DBVersion())
        Main.gRicercaProgressiva = False
        Main.gCodCliLen = 0
        Main.gRicercaClientiDefault = "C"
        ' The name search is a format whose {0} takes the typed text. With ">= '{0}'" a search for
        ' "Mag" keeps names that sort at or after it, so the destination name of customer 2 stays
        ' and customer 1's name, which sorts before it, drops out.
        Main.gRicercaDesCLI = ">= '{0}'"
        Main.gGestioneClienteNuovo = True
        Main.gGestioneAssegni = True
        Main.gUsaNoteLunghe = False
        Main.gMessaggioAgente = ""
    End Sub

    ''' <summary>
    ''' Runs a scalar query and converts its single value to an Integer, so COUNT(*) and SUM results
    ''' can be compared with plain numbers.
    ''' </summary>
    Private Shared Function Conta(ByVal SQL As String) As Integer
        Return Convert.ToInt32(Main.EseguiSQL(SQL, False))
    End Function

    ''' <summary>The customers the list shows, in its order, as code or name.</summary>
    Private Shared Function Elenco(ByVal f As frmClienti, ByVal Colonna As String) As String
        ' Reads the DataView bound to the grid, so the order is the one the list shows, not the
        ' table's. The values are trimmed so that padded columns compare with plain text.
        Return String.Join(",", CType(f.dgClienti.DataSource, DataView).Cast(Of DataRowView).Select(Function(r) Convert.ToString(r(Colonna)).Trim))
    End Function

    Private Shared Function Scelto(ByVal f As frmClienti) As Integer
        ' The grid's current row index is looked up through the same DataView, so the customer id
        ' follows the list's sort and filter.
        Return CInt(CType(f.dgClienti.DataSource, DataView)(f.dgClienti.CurrentRowIndex)("Cliente"))
    End Function

    ''' <summary>
    ''' Opens the customer list as the menu's VENDITE does and, once it is up, runs Azione on it
    ''' from the form's own loop (so the dialogs it opens are answered), then leaves it with Esci.
    ''' </summary>
    Private Shared Sub Clienti(ByVal d As Dialoghi, ByVal Azione As Action(Of frmClienti))
        ' Holds an exception thrown by Azione inside the form's loop. Esci is still pressed so
        ' ShowDialog returns, and the failure is then thrown again on the test's own flow.
        Dim Errore As Exception = Nothing
        ' BeginInvoke posts Azione to run after the Dialoghi tick that found the form has
        ' returned. Azione then runs inside the modal loop of ShowDialog, where the timer keeps
        ' ticking and can answer the boxes and forms Azione opens.
        d.Quando(Of frmClienti)(Sub(f) f.BeginInvoke(New MethodInvoker(
            Sub()
                Try
                    Azione(f)
                Catch ex As Exception
                    Errore = ex
                End Try
                ' Pressed even after a failure, since otherwise the list would never close and
                ' ShowDialog would block the test.
                f.LantaviaPulsantiera1.btnUno.PerformClick()
            End Sub)))
        ' Blocks until the posted action has pressed Esci.
        modForms.formClienti_ShowDialog()
        If Errore IsNot Nothing Then Throw Errore
    End Sub

    ''' <summary>Types Testo in the search box and presses Cerca: the search runs half a second later.</summary>
    Private Shared Sub Cerca(ByVal f As frmClienti, ByVal Testo As String)
        f.cRicerca.Text = Testo
        f.btnCerca.PerformClick()
        ' The search waits on cTimer. Messages are pumped until the timer stops, so the list is
        ' refreshed before it is read, with a five-second limit after which the test goes on with
        ' whatever the list shows.
        Dim Fine As Date = Now.AddSeconds(5)
        While f.cTimer.Enabled AndAlso Now < Fine
            Application.DoEvents()
        End While
    End Sub

    ''' <summary>Types each character where the focus is, as the keyboard does (a tap on the search box first, when no control has it).</summary>
    Private Shared Sub Digita(ByVal f As frmClienti, ByVal Testo As String)
        ' The focus is read again for each character, because handling one character can move it.
        ' SelectedText inserts at the caret the way a key press does, so each character fires the
        ' box's own change handling, and a focus on anything that is not a text box fails the
        ' cast.
        If Focalizzato(f) Is Nothing Then f.cRicerca.Focus()
        For Each c As Char In Testo
            Dim Fuoco As Control = Focalizzato(f)
            Assert.NotNull(Fuoco)
            CType(Fuoco, TextBoxBase).SelectedText = c
        Next
    End Sub

    ''' <summary>
    ''' Depth-first search through the child controls for the first one that has the focus. The
    ''' container itself is not checked, and Nothing comes back when no child is focused.
    ''' </summary>
    Private Shared Function Focalizzato(ByVal Contenitore As Control) As Control
        For Each c As Control In Contenitore.Controls
            If c.Focused Then Return c
            Dim Interno As Control = Focalizzato(c)
            If Interno IsNot Nothing Then Return Interno
        Next
        Return Nothing
    End Function

    ''' <summary>Acts on a form of type T the program opens, once Pronto says its Load is done.</summary>
    Private Shared Sub Pronta(Of T As Form)(ByVal d As Dialoghi, ByVal Pronto As Func(Of T, Boolean), ByVal Azione As Action(Of T))
        ' Only registers the action: it runs when Dialoghi's timer first sees a form of type T,
        ' and it is handed to Appena together with the readiness check Pronto.
        d.Quando(Of T)(Sub(f) Appena(Function() Pronto(f), Sub() Azione(f)))
    End Sub

    <Fact>
    Public Sub ElencoClientiCercaPerCodiceEPerNome()
        Sede()
        Dim Visti As New List(Of String)
        Using d As New Dialoghi()
            Clienti(d, Sub(f)
                           ' Before any search the list holds the two selectable customers in code
                           ' order; the third customer is not selectable and is absent.
                           Visti.Add(Elenco(f, "Codice"))
                           Cerca(f, "1002")
                           Visti.Add(Elenco(f, "Codice"))
                           ' R.Cod. turns the search to the names.
                           f.MI8.PerformClick()
                           ' The name search after the switch: "Mag" leaves only customer 2, shown
                           ' under its destination name, and LUlterioreDes gives that row's
                           ' further address line.
                           Cerca(f, "Mag")
                           Visti.Add(Elenco(f, "RagioneSociale1") & ";" & f.LUlterioreDes.Text)
                       End Sub)
            Assert.Empty(d.Messaggi)
        End Using
        Assert.Equal({"1001/0,1002/1", "1002/1", "Magazzino Bianchi;Via dell'Industria 9 - Rovereto"}, Visti)
    End Sub

    ''' <summary>
    ''' With the progressive search each character typed searches at once: the typing stays in the
    ''' box, after the code padded to its length, while the list follows it.
    ''' </summary>
    <Fact>
    Public Sub RicercaProgressivaMentreSiDigita()
        Sede()
        ' Six-digit codes, so that the code length of 6 set below has a visible effect on what is
        ' typed.
        Main.EseguiSQL("UPDATE Clienti SET Codice = '001001' WHERE Cliente = 1")
        Main.EseguiSQL("UPDATE Clienti SET Codice = '001002' WHERE Cliente = 2")
        Main.gRicercaProgressiva = True
        ' With a code length of 6, the typed "1002" becomes "001002" in the box, as the first
        ' expected value shows.
        Main.gCodCliLen = 6
        ' A LIKE pattern with the text on both sides, so "gazz" matches inside the destination
        ' name and not only at its start.
        Main.gRicercaDesCLI = "LIKE '%{0}%'"
        Dim Visti As New List(Of String)
        Using d As New Dialoghi()
            Clienti(d, Sub(f)
                           Digita(f, "1002")
                           Visti.Add(f.cRicerca.Text & ";" & Elenco(f, "Codice"))
                           f.MI8.PerformClick()
                           Digita(f, "gazz")
                           Visti.Add(f.cRicerca.Text & ";" & Elenco(f, "RagioneSociale1"))
                       End Sub)
            Assert.Empty(d.Messaggi)
        End Using
        Assert.Equal({"001002;001002", "gazz;Magazzino Bianchi"}, Visti)
    End Sub

    ''' <summary>A new customer's data but the name: address, VAT number, phone and price list.</summary>
    Private Shared Sub Anagrafica(ByVal f As frmClienteMod)
        ' SelectedIndex 1 of the price-list combo is stored as IdxListinoUFF "1" in ClientiAltro.
        ' The combo has to be filled already, which is why the forms wait for its item count.
        f.cInidirizzo.Text = "Via Verdi 3"
        f.cCAP.Text = "38062"
        f.cComune.Text = "Arco"
        f.cProvincia.Text = "TN"
        f.cCFPartitaIva.Text = "01234567897"
        f.cTelefono1.Text = "0464 555123"
        f.cmbLISTINO.SelectedIndex = 1
    End Sub

    <Fact>
    Public Sub NuovoClienteInseritoEScelto()
        Sede()
        Dim Nuovo As Integer
        ' The single Yes is queued for the insertion question. Any other box would be closed with
        ' OK and would also show up in Messaggi.
        Using d As New Dialoghi(DialogResult.Yes)
            ' Ready means the form is enabled and the price-list combo has items, so Load has
            ' finished and setting SelectedIndex 1 is in range.
            Pronta(Of frmClienteMod)(d, Function(f) f.Enabled AndAlso f.cmbLISTINO.Items.Count > 0,
                                     Sub(f)
                                         f.cRagioneSociale1.Text = "Trattoria Al Ponte"
                                         Anagrafica(f)
                                         f.LantaviaPulsantiera1.btnDue.PerformClick()
                                     End Sub)
            Clienti(d, Sub(f)
                           f.MI3.PerformClick()
                           ' Read after the new-customer window closes: the test expects the
                           ' list's current row to be the inserted customer.
                           Nuovo = Scelto(f)
                       End Sub)
            Assert.Equal({"Vuoi inserire questo nuovo cliente?"}, d.Messaggi)
        End Using

        Assert.Equal(99901, Nuovo)
        Dim r As DataRow = Riga("SELECT * FROM Clienti WHERE Cliente = 99901")
        ' Besides the typed fields, the save is expected to fill the agent, the code equal to the
        ' new id, and the customer and person kinds.
        Assert.Equal({"1", "99901", "P", "Trattoria Al Ponte", "Via Verdi 3", "38062", "Arco", "TN", "G", "01234567897"},
                     Testi(r, "Agente", "Codice", "TipoCliente", "RagioneSociale1", "Indirizzo", "Cap", "Comune", "Provincia", "TipoPersona", "CFParIVA"))
        ' A customer created here is stored as selectable and new, not modified and not in the
        ' host.
        Assert.Equal({True, True, False, False}, {CBool(r("Selezionabile")), CBool(r("Nuovo")), CBool(r("Modificato")), CBool(r("InHost"))})
        Assert.Equal({"0464 555123", "1"}, Testi(Riga("SELECT * FROM ClientiAltro WHERE Cliente = 99901"), "Telefono1", "IdxListinoUFF"))
    End Sub

    ''' <summary>
    ''' A new customer refused by the checks (no name) leaves the screen's buttons working; with the
    ''' name typed, Salva inserts it.
    ''' </summary>
    <Fact>
    Public Sub NuovoClienteRifiutatoPoiCorretto()
        Sede()
        Dim Barra As Boolean
        ' OK answers the warning about the missing name and Yes answers the insertion question
        ' that follows, in that order.
        Using d As New Dialoghi(DialogResult.OK, DialogResult.Yes)
            Pronta(Of frmClienteMod)(d, Function(f) f.Enabled AndAlso f.cmbLISTINO.Items.Count > 0,
                                     Sub(f)
                                         Anagrafica(f)
                                         f.LantaviaPulsantiera1.btnDue.PerformClick()
                                         ' Taken right after the refused save: both buttons must
                                         ' still be enabled for the second attempt to be possible.
                                         Barra = f.LantaviaPulsantiera1.btnUno.Enabled AndAlso f.LantaviaPulsantiera1.btnDue.Enabled
                                         f.cRagioneSociale1.Text = "Trattoria Al Ponte"
                                         ' Salva ed esci of the context menu, which answers either way.
                                         f.MI1.PerformClick()
                                     End Sub)
            Clienti(d, Sub(f) f.MI3.PerformClick())
            Assert.Equal({"Il primo campo della Ragione Sociale è obbligatorio", "Vuoi inserire questo nuovo cliente?"}, d.Messaggi)
        End Using
        Assert.True(Barra)
        ' The name column is trimmed before it is compared, as in Elenco.
        Assert.Equal("Trattoria Al Ponte", Convert.ToString(Main.EseguiSQL("SELECT RagioneSociale1 FROM Clienti WHERE Cliente = 99901")).Trim)
    End Sub

    <Fact>
    Public Sub ModificaDelClienteDellaSede()
        Sede()
        Dim Anagrafica As Boolean
        Using d As New Dialoghi(DialogResult.Yes)
            ' Ready once the name has been loaded, which is the sign that the chosen customer's
            ' data is on screen.
            Pronta(Of frmClienteMod)(d, Function(f) f.Enabled AndAlso f.cRagioneSociale1.Text <> "",
                                     Sub(f)
                                         ' Records whether the name field is read-only for a
                                         ' head-office customer; the test asserts that it is.
                                         Anagrafica = f.cRagioneSociale1.ReadOnly
                                         f.cTelefono2.Text = "0461 999999"
                                         f.cLunChiuso.Checked = True
                                         f.LantaviaPulsantiera1.btnDue.PerformClick()
                                     End Sub)
            ' The first customer of the list, Bar Centrale.
            Clienti(d, Sub(f) f.MI4.PerformClick())
            Assert.Equal({"Vuoi modificare il cliente con questi dati?"}, d.Messaggi)
        End Using

        Assert.True(Anagrafica)
        Dim a As DataRow = Riga("SELECT * FROM ClientiAltro WHERE Cliente = 1")
        ' Telefono1, Pagamento and the price-list index keep their imported values next to the new
        ' Telefono2, so the save changes only what the form shows and leaves the rest as it was.
        Assert.Equal({"0461 111111", "0461 999999", "001", "1"}, Testi(a, "Telefono1", "Telefono2", "Pagamento", "IdxListinoUFF"))
        Assert.True(CBool(a("LunediChiuso")))
        ' SaldoContabile, which the form does not edit, must come through the update unchanged.
        Assert.Equal(250.5D, CDec(a("SaldoContabile")))
        Dim r As DataRow = Riga("SELECT * FROM Clienti WHERE Cliente = 1")
        ' Editing sets Modificato and leaves Nuovo and InHost false.
        Assert.Equal({"Bar Centrale", "True", "False", "False"}, Testi(r, "RagioneSociale1", "Modificato", "Nuovo", "InHost"))
    End Sub

    ''' <summary>A head-office customer with no ClientiAltro row gets one, with the data typed.</summary>
    <Fact>
    Public Sub ModificaDelClienteSenzaAltriDati()
        Sede()
        ' Without a ClientiAltro row the save has to insert one instead of updating it.
        Main.EseguiSQL("DELETE FROM ClientiAltro WHERE Cliente = 1")
        Using d As New Dialoghi(DialogResult.Yes)
            Pronta(Of frmClienteMod)(d, Function(f) f.Enabled AndAlso f.cRagioneSociale1.Text <> "",
                                     Sub(f)
                                         f.cTelefono2.Text = "0461 999999"
                                         f.LantaviaPulsantiera1.btnDue.PerformClick()
                                     End Sub)
            Clienti(d, Sub(f) f.MI4.PerformClick())
            Assert.Equal({"Vuoi modificare il cliente con questi dati?"}, d.Messaggi)
        End Using
        Assert.Equal({"0461 999999"}, Testi(Riga("SELECT * FROM ClientiAltro WHERE Cliente = 1"), "Telefono2"))
    End Sub

    <Fact>
    Public Sub EliminaSoloIlNuovoCliente()
        Sede()
        ' A customer flagged Nuovo=1 and InHost=0, the only kind the list lets be deleted.
        Main.EseguiSQL("INSERT INTO Clienti (Agente, Cliente, TipoCliente, Annullato, Selezionabile, Codice, RagioneSociale1, Nuovo, Modificato, InHost) " &
                       "VALUES (1, 99901, 'P', 0, 1, '99901', 'Trattoria Al Ponte', 1, 0, 0)")
        Main.EseguiSQL("INSERT INTO ClientiAltro (Agente, Cliente, Telefono1) VALUES (1, 99901, '0464 555123')")
        Dim Rimasti As String = Nothing
        ' OK closes the refusal for the head-office customer, and Yes confirms the deletion of the
        ' new one.
        Using d As New Dialoghi(DialogResult.OK, DialogResult.Yes)
            Clienti(d, Sub(f)
                           ' Bar Centrale comes from head office; then the new customer, last by code.
                           f.MI5.PerformClick()
                           ' Row 2 is the third row of the view (codes 1001/0, 1002/1, then
                           ' 99901), which is the new customer.
                           f.dgClienti.CurrentRowIndex = 2
                           f.MI5.PerformClick()
                           Rimasti = Elenco(f, "Codice")
                       End Sub)
            Assert.Equal({"Si possono cancellare solo i NUOVI clienti inseriti!",
                          "Sei sicuro di voler cancellare il cliente selezionato? Azione non reversibile!"}, d.Messaggi)
        End Using

        Assert.Equal("1001/0,1002/1", Rimasti)
        Assert.Equal(0, Conta("SELECT COUNT(*) FROM Clienti WHERE Cliente = 99901"))
        Assert.Equal(0, Conta("SELECT COUNT(*) FROM ClientiAltro WHERE Cliente = 99901"))
        ' Three rows left are exactly the package's customers, the unselectable one included, so
        ' only the new customer was removed.
        Assert.Equal(3, Conta("SELECT COUNT(*) FROM Clienti"))
    End Sub

    <Fact>
    Public Sub MessaggioDelClienteScrittoRilettoECancellato()
        Sede()
        Dim Letto As String = Nothing
        Using d As New Dialoghi()
            ' Ready once the customer code is on screen.
            Pronta(Of frmMessaggiClienti)(d, Function(f) f.cCodice.Text <> "",
                                          Sub(f)
                                              ' Two lines are typed; the stored text in the next
                                              ' check has "|" where the line break was.
                                              f.cMessCliente.Text = "Pagare entro" & vbCrLf & "fine mese"
                                              f.LantaviaPulsantiera1.btnDue.PerformClick()
                                          End Sub)
            Clienti(d, Sub(f) f.MI6.PerformClick())
            Assert.Empty(d.Messaggi)
        End Using
        ' The message is stored under agent 1 and customer 1, with the CRLF turned into "|" and
        ' InHost false.
        Assert.Equal({"1", "1", "Pagare entro|fine mese", "False"}, Testi(Riga("SELECT * FROM MessaggiClienti"), "Agente", "Cliente", "Messaggio", "InHost"))

        ' Opened again it shows the two lines; emptied and saved, the message is gone.
        Using d As New Dialoghi()
            Pronta(Of frmMessaggiClienti)(d, Function(f) f.cCodice.Text <> "",
                                          Sub(f)
                                              ' Read back on the second opening, the "|" is shown
                                              ' as a line break again, as the later assertion
                                              ' checks.
                                              Letto = f.cMessCliente.Text
                                              ' Saving an empty text deletes the message row, and
                                              ' the final count of 0 checks this.
                                              f.cMessCliente.Text = ""
                                              f.LantaviaPulsantiera1.btnDue.PerformClick()
                                          End Sub)
            Clienti(d, Sub(f) f.MI6.PerformClick())
            Assert.Empty(d.Messaggi)
        End Using
        Assert.Equal("Pagare entro" & vbCrLf & "fine mese", Letto)
        Assert.Equal(0, Conta("SELECT COUNT(*) FROM MessaggiClienti"))
    End Sub

    <Fact>
    Public Sub AssegnoDellIncassoDelCliente()
        Sede()
        ' A collection of 125.5 for customer 1. Its amount is what the cheque window first shows
        ' as the residual.
        Main.EseguiSQL("INSERT INTO Incassi (Incasso, Annullato, Agente, Cliente, Importo, DocumentoTestaStampa, RifSospeso, Stampato, InHost) " &
                       "VALUES (1, 0, 1, 1, 125.5, -1, 1, 0, 0)")
        Dim Residuo As String = Nothing
        Dim Totale As String = Nothing
        Using d As New Dialoghi()
            ' Ready once the amount box holds the residual; the 100 typed next replaces it.
            Pronta(Of frmAssegno)(d, Function(f) f.cImporto.Text <> "",
                                  Sub(f)
                                      Residuo = f.cImporto.Text
                                      f.cImporto.Text = "100"
                                      ' Index 3 of the day combo makes DataAssegno three days
                                      ' after DataIncasso, which is the package's Giorno.
                                      f.cGiornoMese.SelectedIndex = 3
                                      f.txtEstremi.Text = "BCA 12345"
                                      f.cmdConferma.PerformClick()
                                  End Sub)
            ' Ready once the total label has been written. The total is read after btnDue's click
            ' returns, and the test expects it to already include the 100 cheque.
            Pronta(Of frmAssegni)(d, Function(f) f.lTotAssegni.Text.StartsWith("Totale assegni ="),
                                  Sub(f)
                                      f.LantaviaPulsantiera1.btnDue.PerformClick()
                                      Totale = f.lTotAssegni.Text
                                      f.LantaviaPulsantiera1.btnUno.PerformClick()
                                  End Sub)
            Clienti(d, Sub(f) f.MI7.PerformClick())
            Assert.Empty(d.Messaggi)
        End Using

        ' The residual is the full 125.5, shown with a comma and two decimals.
        Assert.Equal("125,50", Residuo)
        Assert.Equal("Totale assegni = " & 100D.ToString("C"), Totale)
        Dim r As DataRow = Riga("SELECT * FROM Assegni")
        Assert.Equal({"1", "1", "1", "BCA 12345", "False", "False"}, Testi(r, "Assegno", "Agente", "Cliente", "Estremi", "Annullato", "InHost"))
        Assert.Equal(100D, CDec(r("Importo")))
        Assert.Equal(PacchettoSede.Giorno, CDate(r("DataIncasso")))
        Assert.Equal(PacchettoSede.Giorno.AddDays(3), CDate(r("DataAssegno")))
    End Sub

    <Fact>
    Public Sub ClientiConDocumentiEPezziVenduti()
        Sede()
        ' Sale 1 of Bar Centrale: 6 sold, 1 gift, 2 returned; sale 2 annulled; order 3 of Alimentari Bianchi.
        For Each t As String In {"1, 0, 1, 'B'", "2, 1, 1, 'B'", "3, 0, 2, 'O'"}
            ' Each t supplies DocumentoTesta, Annullato, Cliente and TipoDocumento. The agent,
            ' year, number and date are the same for all three heads.
            Main.EseguiSQL("INSERT INTO DocumentiTeste (DocumentoTesta, Annullato, Cliente, TipoDocumento, Agente, AnnoDocumento, NumeroDocumento, DataDocumento) " &
                           "VALUES (" & t & ", 1, '2026', 13, '20261214')")
        Next
        For Each r As String In {"1, 1, '1', 6", "1, 2, '2', 1", "1, 3, '4', 2", "2, 4, '1', 9", "3, 5, '1', 5"}
            ' Each r supplies DocumentoTesta, DocumentoRiga, TipoRiga and Quantita1. Every row is
            ' then not annulled, agent 1, row number 1 and article 1.
            Main.EseguiSQL("INSERT INTO DocumentiRighe (DocumentoTesta, DocumentoRiga, TipoRiga, Quantita1, Annullato, Agente, NumeroRiga, Articolo) VALUES (" & r & ", 0, 1, 1, 1)")
        Next
        Dim Righe As String = Nothing
        Dim Totale As String = Nothing
        Using d As New Dialoghi()
            ' Ready once the grid has a DataView bound.
            Pronta(Of frmClientiConDoc)(d, Function(f) f.dgClientiConDoc.DataSource IsNot Nothing,
                                        Sub(f)
                                            Righe = String.Join(",", CType(f.dgClientiConDoc.DataSource, DataView).Cast(Of DataRowView).Select(
                                                                Function(r) r("RagioneSociale1").ToString.Trim & " " & r("QtaVENDITA").ToString & "/" & r("QtaOMAGGIO").ToString & "/" & r("QtaRESO").ToString))
                                            Totale = f.lTotPezziVal.Text
                                            f.LantaviaPulsantiera1.btnUno.PerformClick()
                                        End Sub)
            ' As the menu's DOCUMENTICLIENTE opens it.
            Using f As New frmClientiConDoc
                ' ShowDialog blocks until the action above presses btnUno.
                f.ShowDialog()
            End Using
            Assert.Empty(d.Messaggi)
        End Using
        ' Customer 2 appears with zeros, because the 5 pieces of its order count as none of the
        ' three kinds. The 9 pieces of the annulled sale 2 also do not appear.
        Assert.Equal("Bar Centrale 6/1/2,Alimentari Bianchi 0/0/0", Righe)
        ' The total is 6, the sold quantity alone: the gift and the returned pieces are not added.
        ' It is formatted with three decimals in the current culture.
        Assert.Equal(6D.ToString("#,##0.000"), Totale)
    End Sub

End Class
