Imports Dorvalin

''' <summary>
''' J23/J24/J16: collections of open items (modDocumenti GestioneINCASSO through frmAccontoSaldo,
''' RipristinaSospesi, LoadSOSPESI, Assegni, CTRLCodiceScelto) for customer 7.
''' </summary>
Public Class IncassiTests

    ''' <summary>
    ''' Each call builds a fresh database holding only the given items, all for customer 7, agent 1,
    ''' year 2024, numerator A, TipoScaduto 1 and not annulled. For example, "1;F;15;20240110;100"
    ''' becomes item 1, type F, number 15, dated 20240110, for 100.
    ''' </summary>
    Private Sub Prepara(ByVal PartiteAperte As Boolean, ByVal ParamArray Sospesi() As String)
        Ambiente.NuovoDatabase()
        ' Main.gDS outlives the new database, so a Sospesi table filled by an earlier test is
        ' dropped here.
        If Main.gDS.Tables.Contains("Sospesi") Then Main.gDS.Tables.Remove("Sospesi")
        Main.gGestionePartiteAperte = PartiteAperte
        ' The flag starts True so a test can tell whether the collection cleared it (confirmed) or
        ' left it (cancelled).
        Main.gFineGiorno = True
        For Each S As String In Sospesi
            ' Sospeso, TipoDocumento, NumeroDocumento, DataDocumento, Importo
            Dim v() As String = S.Split(";"c)
            ' Numbers and the date are spliced straight into the SQL, so each field must already
            ' be valid SQL text.
            Main.EseguiSQL("INSERT INTO Sospesi (Agente, Sospeso, Annullato, Cliente, TipoDocumento, AnnoDocumento, NumeratoreDocumento, " &
                           "NumeroDocumento, DataDocumento, TipoScaduto, Importo, ClienteRiferimento, SiglaDocumento, Divisore) VALUES (1, " &
                           v(0) & ", 0, 7, '" & v(1) & "', '2024', 'A', " & v(2) & ", '" & v(3) & "', '1', " & v(4) & ", 0, 'FT', 0)")
        Next
    End Sub

    ''' <summary>
    ''' EseguiSQL can return null, for example a SUM over no rows, and ChkNull turns that into 0.
    ''' </summary>
    Private Function Valore(ByVal SQL As String) As Decimal
        Return Main.ChkNull(Main.EseguiSQL(SQL), 0D)
    End Function

    ''' <summary>The agent takes a down payment ("Acconto") of an amount he types, and confirms.</summary>
    Private Sub Acconto(ByVal d As Dialoghi, ByVal Importo As String)
        ' The handler runs when frmAccontoSaldo opens, so it must be registered before
        ' GestioneINCASSO is called.
        d.Quando(Of frmAccontoSaldo)(Sub(f)
                                         ' MI2 is clicked only when the panel is shown; otherwise
                                         ' the amount is typed directly.
                                         If f.pnlTipoIncasso.Visible Then f.MI2.PerformClick()
                                         f.cImporto.Text = Importo
                                         ' Clicked from the form's own loop, so a question it asks gets answered.
                                         f.BeginInvoke(New Action(AddressOf f.cmdConferma.PerformClick))
                                     End Sub)
    End Sub

    <Fact>
    Public Sub IncassoDiUnSospesoInAcconto()
        ' With two items of 100 and 50 and per-item mode off, typing 40 should settle part of item
        ' 1 only.
        Prepara(True, "1;F;15;20240110;100", "2;F;16;20240111;50")
        Main.gIncassoTotDettPartite = False
        Dim Ok As Boolean
        Using d As New Dialoghi()
            Acconto(d, "40")
            Ok = modDocumenti.GestioneINCASSO(1, 7, "ROSSI", 0)
            Assert.Empty(d.Messaggi)
        End Using

        Assert.True(Ok)
        Assert.Equal(1D, Valore("SELECT COUNT(*) FROM Incassi"))
        ' The collection is tied to item 1 and is still pending: DocumentoTestaStampa is -1 and
        ' Stampato is 0.
        Assert.Equal(40D, Valore("SELECT Importo FROM Incassi WHERE RifSospeso = 1 AND Cliente = 7 AND DocumentoTestaStampa = -1 AND Annullato = 0 AND Stampato = 0"))
        ' ImportoOriginale keeps the item's full 100 beside the 40 collected, and the row carries
        ' the item's document number, 15.
        Assert.Equal(100D, Valore("SELECT ImportoOriginale FROM Incassi"))
        Assert.Equal("15", Convert.ToString(Main.EseguiSQL("SELECT NumeroDocumento FROM Incassi")).Trim)
        Assert.Equal(1D, Valore("SELECT COUNT(*) FROM Sospesi WHERE Sospeso = 1 AND Annullato = 1"))
        Assert.Equal(0D, Valore("SELECT COUNT(*) FROM Sospesi WHERE Sospeso = 2 AND Annullato = 1"))
        ' A confirmed collection clears gFineGiorno, which Prepara had set.
        Assert.False(Main.gFineGiorno)
    End Sub

    <Fact>
    Public Sub IncassoAMonteSuPiuSospesi()
        ' Credit note 3 first, then the oldest items; 80 + 30 covers item 1 and 50 of item 2.
        Prepara(True, "1;F;15;20240110;60", "2;F;16;20240111;70", "3;N;17;20240112;-30", "4;F;18;20240113;20")
        ' Here per-item mode is on, and GestioneINCASSO gets 2 and 120 instead of 1 and 0.
        Main.gIncassoTotDettPartite = True
        Dim Ok As Boolean
        Using d As New Dialoghi()
            Acconto(d, "80")
            Ok = modDocumenti.GestioneINCASSO(2, 7, "ROSSI", 120)
            Assert.Empty(d.Messaggi)
        End Using

        Assert.True(Ok)
        ' The credit note is taken at its own -30. That lifts the 80 typed to 110, of which 60
        ' goes to item 1 and 50 to item 2.
        Assert.Equal(-30D, Valore("SELECT Importo FROM Incassi WHERE RifSospeso = 3"))
        Assert.Equal(60D, Valore("SELECT Importo FROM Incassi WHERE RifSospeso = 1"))
        Assert.Equal(50D, Valore("SELECT Importo FROM Incassi WHERE RifSospeso = 2"))
        Assert.Equal(3D, Valore("SELECT COUNT(*) FROM Incassi WHERE DocumentoTestaStampa = -1"))
        ' Only item 4's 20 is still open. Item 2 is annulled as well, although only 50 of its 70
        ' was collected.
        Assert.Equal(20D, Valore("SELECT SUM(Importo) FROM Sospesi WHERE Annullato = 0"))
    End Sub

    <Fact>
    Public Sub RipristinaSospesiDiUnDocumentoAnnullato()
        ' Item 1 collected during the document being annulled, item 2 collected and printed before.
        Prepara(True, "1;F;15;20240110;100", "2;F;16;20240111;50")
        ' This rebuilds the state after both items were collected. Collection 1 is pending;
        ' collection 2 already belongs to a printed document (DocumentoTestaStampa -999999,
        ' Stampato 1).
        Main.EseguiSQL("UPDATE Sospesi SET Annullato = 1")
        Main.EseguiSQL("INSERT INTO Incassi (Incasso, Annullato, Cliente, Importo, DocumentoTestaStampa, RifSospeso, Stampato) VALUES (1, 0, 7, 100, -1, 1, 0)")
        Main.EseguiSQL("INSERT INTO Incassi (Incasso, Annullato, Cliente, Importo, DocumentoTestaStampa, RifSospeso, Stampato) VALUES (2, 0, 7, 50, -999999, 2, 1)")
        modDocumenti.LoadSOSPESI()
        ' The cache is empty before the restore, so the row found at the end proves that
        ' RipristinaSospesi reloaded it.
        Assert.Equal(0, Main.gDS.Tables("Sospesi").Rows.Count)

        modDocumenti.RipristinaSospesi(7)

        ' Only collection 2 is left, so the pending collection was removed.
        Assert.Equal(2D, Valore("SELECT SUM(Incasso) FROM Incassi"))
        ' Item 1 reopens; item 2 stays annulled because its collection was printed.
        Assert.Equal(1D, Valore("SELECT Sospeso FROM Sospesi WHERE Annullato = 0"))
        Dim R As DataRow = Assert.Single(Main.gDS.Tables("Sospesi").Select())
        Assert.Equal(1, CInt(R("Sospeso")))
        ' ImportoS holds the amount formatted with two decimals and padded on the left to 10
        ' characters.
        Assert.Equal(Format(100D, "#,##0.00").PadLeft(10), R("ImportoS"))
    End Sub

    <Fact>
    Public Sub NienteDaIncassareOIncassoAnnullato()
        Prepara(True, "1;F;15;20240110;100")
        Main.EseguiSQL("UPDATE Sospesi SET Annullato = 1")
        Using d As New Dialoghi()
            Main.gIncassoTotDettPartite = False
            Assert.False(modDocumenti.GestioneINCASSO(1, 7, "ROSSI", 0))
            Main.gIncassoTotDettPartite = True
            Assert.False(modDocumenti.GestioneINCASSO(1, 7, "ROSSI", 0))
            ' Whether per-item mode is on or off, a customer with nothing open gets the same
            ' message and False.
            Assert.Equal({"Nessun sospeso da incassare!", "Nessun sospeso da incassare!"}, d.Messaggi)
        End Using

        ' The agent leaves the form without confirming.
        Main.EseguiSQL("UPDATE Sospesi SET Annullato = 0")
        Main.gIncassoTotDettPartite = False
        Using d As New Dialoghi()
            ' Cancelling must leave everything as it was: no collection, no item annulled, and
            ' gFineGiorno still True.
            d.Quando(Of frmAccontoSaldo)(Sub(f) f.cmdCancel.PerformClick())
            Assert.False(modDocumenti.GestioneINCASSO(1, 7, "ROSSI", 0))
        End Using
        Assert.Equal(0D, Valore("SELECT COUNT(*) FROM Incassi"))
        Assert.Equal(0D, Valore("SELECT COUNT(*) FROM Sospesi WHERE Annullato = 1"))
        Assert.True(Main.gFineGiorno)
    End Sub

    <Fact>
    Public Sub IncassoInContoSenzaPartiteAperteSiVaria()
        ' frmCreditori without open-item management: a second collection replaces the first one
        ' not printed yet, once the agent confirms the change.
        Prepara(False, "1;F;15;20240110;100")
        Main.gIncassoTotDettPartite = True
        ' The Yes given here answers the question raised by the second collection.
        Using d As New Dialoghi(DialogResult.Yes)
            Acconto(d, "30")
            Assert.True(modDocumenti.GestioneINCASSO(-1, 7, "ROSSI", 0))
            Acconto(d, "50")
            Assert.True(modDocumenti.GestioneINCASSO(-1, 7, "ROSSI", 0))
            ' Only the second call asks; the first collection creates its row without any
            ' question.
            Assert.Equal({"Confermi variazione incasso?"}, d.Messaggi)
        End Using

        ' The 30 row is annulled rather than deleted, and the replacement row holds 50 with no
        ' ImportoOriginale.
        Assert.Equal(50D, Valore("SELECT SUM(Importo) FROM Incassi WHERE Annullato = 0 AND RifSospeso = -1"))
        Assert.Equal(0D, Valore("SELECT SUM(ImportoOriginale) FROM Incassi"))
        Assert.Equal(1D, Valore("SELECT COUNT(*) FROM Incassi WHERE Annullato = 1"))
        Assert.Equal(0D, Valore("SELECT COUNT(*) FROM Sospesi WHERE Annullato = 1"))
    End Sub

    <Fact>
    Public Sub AssegniSulTotaleIncassato()
        Prepara(True)
        Using d As New Dialoghi()
            ' With no collections, Assegni only shows its message and never opens frmAssegni.
            modDocumenti.Assegni(7, "ROSSI", True)
            Assert.Equal({"Non ci sono incassi per il cliente selezionato!"}, d.Messaggi)
        End Using

        Main.EseguiSQL("INSERT INTO Incassi (Incasso, Annullato, Cliente, Importo, InHost) VALUES (1, 0, 7, 30, 0)")
        Main.EseguiSQL("INSERT INTO Incassi (Incasso, Annullato, Cliente, Importo, InHost) VALUES (2, 0, 7, 20, 0)")
        Dim Totale As String = Nothing
        Using d As New Dialoghi()
            ' The form fills its fields in Load after letting events run: read them once there.
            d.Quando(Of frmAssegni)(Sub(f) Appena(Function() f.cTotIncasso.Text <> "", Sub()
                                                                                  Totale = f.cTotIncasso.Text
                                                                                  f.Close()
                                                                              End Sub))
            modDocumenti.Assegni(7, "ROSSI", True)
        End Using
        ' The total is 30 + 20, shown in the current culture's currency format.
        Assert.Equal(50D.ToString("C"), Totale)
    End Sub

    <Fact>
    Public Sub CodiceSceltoDiversoDaQuelloDigitato()
        Using d As New Dialoghi(DialogResult.No)
            ' An identical code, and "12" against "000012", both pass without any question.
            Assert.True(modDocumenti.CTRLCodiceScelto("000012", "000012", "ROSSI", "Cliente", True))
            Assert.True(modDocumenti.CTRLCodiceScelto("12", "000012", "ROSSI", "Cliente", True))
            Assert.Empty(d.Messaggi)
            ' A different code raises one question, which is answered No here, so the choice is
            ' refused.
            Assert.False(modDocumenti.CTRLCodiceScelto("13", "000015", "BIANCHI", "Cliente", True))
            Assert.Single(d.Messaggi)
        End Using
    End Sub

End Class
