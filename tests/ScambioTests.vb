Imports System.Diagnostics
Imports Dorvalin

''' <summary>
''' The exchange with head office from the menu's Invia / Ricevi level (J35, J43-J46), as the agent
''' runs it on the imported package: the full send, the documents-only send, the reorder, the
''' transfer in each mode and the receive that ends in the warm boot. Head office is the FTP server
''' tests/run.sh starts (root RadiceFTP) and the share folder named by the INI's WNETShare.
''' </summary>
Public Class ScambioTests
    Private Const RadiceFTP As String = "/tmp/DorvalinFTP"
    ''' <summary>Set in the process J46 starts to run the receive, which its warm boot ends.</summary>
    Private Const Riavvio As String = "DORVALIN_RICEZIONE_RIAVVIO"

    Private Shared ReadOnly Estratti As String = Path.Combine(Path.GetTempPath, "ScambioTests")
    Private ReadOnly CartellaFTP As String = Path.Combine(RadiceFTP, "Agenti", "001")
    Private ReadOnly Condivisa As String
    ''' <summary>The lines of the last transfer's result list.</summary>
    Private Esito As String = ""
    ''' <summary>The messages of the last send.</summary>
    Private Messaggi As List(Of String)

    Public Sub New()
        Directory.CreateDirectory(CartellaFTP)
        For Each f As String In Directory.GetFiles(CartellaFTP)
            File.Delete(f)
        Next
        Assert.True(PacchettoSede.Importa(New List(Of String)))
        Condivisa = Path.Combine(Main.gWNETShare, "Agenti", "001")
        For Each Cartella As String In {Condivisa, Main.gImportPath, Main.gExportPath, Main.gBackUpPath}
            Directory.CreateDirectory(Cartella)
            For Each f As String In Directory.GetFiles(Cartella)
                File.Delete(f)
            Next
        Next
        ' The transfer writes its semaphore beside the program.
        Directory.SetCurrentDirectory(Main.gAppPath)
        Main.gTipoTX = Main.gConnType.GPRS_FTP
        Main.gTipoRX = Main.gConnType.GPRS_FTP
        Main.gSovrascriviFileAP = True
        Main.gNoReinvioASede = 0
        Main.gExportMode = Main.gExpMode.TUTTO
        Main.gInviaSoloDocumenti = 0
        Main.gEseguitaTX = False
    End Sub

    ''' <summary>A document of type Tipo to customer 2 with one row, not yet sent.</summary>
    Private Shared Sub Documento(ByVal Id As Integer, ByVal Tipo As String)
        Main.EseguiSQL("INSERT INTO DocumentiTeste (Agente, DocumentoTesta, Annullato, Cliente, AnnoDocumento, NumeratoreDocumento, NumeroDocumento, TipoDocumento, DataDocumento, DataConsegna, Pagamento, TotaleNettoDocumento, TotaleLordoDocumento, QtaTotale1, QtaTotale2, ScontoPagamento, Incassato, Incasso, Stampato, InHost, Pagine) " &
                       "VALUES (1, " & Id & ", 0, 2, '2026', 'VE', " & (12 + Id) & ", '" & Tipo & "', '20261214 10:30:15', '20261215', '002', 16.00, 19.52, 4.000, 0, 0, 0, 0, -1, 0, 1)")
        Main.EseguiSQL("INSERT INTO DocumentiRighe (DocumentoTesta, DocumentoRiga, Annullato, Agente, NumeroRiga, TipoRiga, TipoOmaggio, Articolo, Lotto, AliquotaIva, Quantita1, Quantita2, PrezzoCliente, PrezzoUnitario, CausaleSconto1, CausaleSconto2, CausaleSconto3, PercSconto1, PercSconto2, PercSconto3, TipoSconto1, TipoSconto2, TipoSconto3, CampagnaOmaggio, CampagnaSconto, QtaMinCampagna, PrendiXperY, QtaVenditaXperY, QtaOmaggioXperY, DocRigaLegameXperY, Importo, ImportoIvato, CodiceFornitore, PercSconto4, PercSconto5, PercSconto6, ScontoValore) " &
                       "VALUES (" & Id & ", " & Id & ", 0, 1, 1, '1', '', 2, '', 22, 4, 0, 4.00, 4.00, '', '', '', 0, 0, 0, '', '', '', '      ', '      ', 0, 0, 0, 0, 0, 16.00, 19.52, 'F-CAF250', 0, 0, 0, 0)")
    End Sub

    ''' <summary>
    ''' The menu as the splash opens it after the login (shown here without a modal loop of its
    ''' own, as it is left by disposing it): Invia / Ricevi (slot 4), then the command of slot Voce
    ''' (1 INVIADATI, 2 INVIADATIPARZIALI, 3 INVIARIORDINO, 4 RICEVIDATI).
    ''' </summary>
    Private Shared Sub Menu(ByVal Voce As Integer)
        modForms.formMENU_New(New frmSplash)
        Dim f As frmMenu = modForms.formMENU
        f.Show()
        f.btnVoce4.PerformClick()
        Dim Voci As Button() = {f.btnVoce1, f.btnVoce2, f.btnVoce3, f.btnVoce4}
        Voci(Voce - 1).PerformClick()
        f.Dispose()
        ' The refresh timer is no component of the menu, and its closing turns it on again.
        f.TimerRefresh.Enabled = False
    End Sub

    ''' <summary>
    ''' Answers a send's screens: the export screen waiting for the agent gets Commento and the
    ''' send's mode Modo and is started; the review of the collections is left once it has loaded
    ''' them; the transfer's result list goes to Esito before Chiudi (after 30 s the transfer's
    ''' screen is closed anyway, so a transfer that never ends fails instead of hanging).
    ''' </summary>
    Private Sub Invio(ByVal d As Dialoghi, Optional ByVal Modo As Main.gConnType = Main.gConnType.GPRS_FTP, Optional ByVal Commento As String = "")
        Esito = ""
        Messaggi = d.Messaggi
        d.Quando(Of frmExport)(Sub(x)
                                   If Not x.cmdStart.Visible Then Return
                                   x.cCommento.Text = Commento
                                   x.cmbTX.SelectedIndex = Modo
                                   x.BeginInvoke(New MethodInvoker(AddressOf x.cmdStart.PerformClick))
                               End Sub)
        d.Quando(Of frmIncassi)(Sub(x) Appena(Function() x.Enabled AndAlso x.dgIncassi.DataSource IsNot Nothing, AddressOf x.Close))
        d.Quando(Of frmTrasfer)(Sub(f)
                                    Dim Inizio As Date = Now
                                    Dim Attesa As New Timer With {.Interval = 100, .Enabled = True}
                                    AddHandler Attesa.Tick, Sub()
                                                                If Not f.btnOK.Visible AndAlso Now < Inizio.AddSeconds(30) Then Return
                                                                Attesa.Dispose()
                                                                Esito = String.Join(vbLf, f.lstResult.Items.Cast(Of Object))
                                                                If f.btnOK.Visible Then f.btnOK.PerformClick() Else f.Close()
                                                            End Sub
                                End Sub)
    End Sub

    ''' <summary>The last send's transfer reported the data sent.</summary>
    Private Sub Inviato()
        Assert.True(Esito.Contains("Scarico dati verso sede:  OK"), Esito & " | " & String.Join(" | ", Messaggi))
    End Sub

    ''' <summary>The names of the files in the archive Zip, sorted; the files are left in Estratti.</summary>
    Private Shared Function Contenuto(ByVal Zip As String) As String()
        If Directory.Exists(Estratti) Then Directory.Delete(Estratti, True)
        CompressVB.ZipConstants.UnZipToDirectory(Zip, Estratti, True)
        Return Directory.GetFiles(Estratti).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal).ToArray
    End Function

    ''' <summary>Head office's package of tests/Sede put on the FTP server as PA001.xip.</summary>
    Private Sub PacchettoInFTP()
        Dim Cartella As String = Path.Combine(Path.GetTempPath, "ScambioSede")
        If Directory.Exists(Cartella) Then Directory.Delete(Cartella, True)
        Directory.CreateDirectory(Cartella)
        For Each f As String In Directory.GetFiles(PacchettoSede.Cartella, "PA*." & Main.gCodAgente)
            File.Copy(f, Path.Combine(Cartella, Path.GetFileName(f)))
        Next
        CompressVB.ZipConstants.ZipDirectory(Cartella, Path.Combine(CartellaFTP, "PA001.xip"), Main.gCodAgente)
    End Sub

    Private Shared Function Conta(ByVal Sql As String) As Integer
        Return CInt(PacchettoSede.Valore(Sql))
    End Function

    ''' <summary>
    ''' J43: the route not all visited is confirmed, the comment typed, the collections reviewed,
    ''' and the day goes to head office over FTP, a copy kept in the backup folder; the rows are
    ''' marked sent. The next INVIADATI finds nothing new and sends it all again only after both
    ''' confirmations.
    ''' </summary>
    <Fact>
    Public Sub J43_InviaDati_PoiLoRitrasmetteConDoppiaConferma()
        Documento(1, "F")
        Using d As New Dialoghi(DialogResult.Yes)
            Invio(d, Commento:="Consegnati i resi")
            Menu(1)
            Assert.Equal({"Non tutti i giri di visita sono stati completati." & vbCrLf & "Continuare?"}, d.Messaggi)
        End Using
        Inviato()
        Assert.Equal({"PACAG.001", "PAGIR.001", "PARI2.001", "PATE2.001"}, Contenuto(Path.Combine(CartellaFTP, "AP001.xip")))
        Assert.Equal({"AP001.xip"}, Directory.GetFiles(Main.gBackUpPath, "*.xip").Select(Function(f) Path.GetFileName(f)))
        Assert.Empty(Directory.GetFiles(Main.gExportPath))
        Assert.Equal("Consegnati i resi", Convert.ToString(PacchettoSede.Valore("SELECT Commento FROM CommentiAgente WHERE InHost <> 0")))
        Assert.Equal(0, Conta("SELECT COUNT(*) FROM DocumentiTeste WHERE InHost = 0"))
        Assert.Equal(0, Conta("SELECT COUNT(*) FROM Giri WHERE InHost = 0"))
        Assert.True(Main.gEseguitaTX)

        File.Delete(Path.Combine(CartellaFTP, "AP001.xip"))
        Using d As New Dialoghi(DialogResult.Yes, DialogResult.Yes, DialogResult.No)
            Invio(d)
            Menu(1)
            Assert.Equal(3, d.Messaggi.Count)
            Assert.StartsWith("Nessun nuovo dato da inviare alla sede. RITRASMETTERE", d.Messaggi(1))
        End Using
        Assert.False(File.Exists(Path.Combine(CartellaFTP, "AP001.xip")))
        Using d As New Dialoghi(DialogResult.Yes, DialogResult.Yes, DialogResult.Yes)
            Invio(d)
            Menu(1)
            Assert.StartsWith("RITRASMETTERE i dati solo se la trasmissione precedente non è riuscita.", d.Messaggi(2))
        End Using
        Inviato()
        Assert.Equal({"PACAG.001", "PAGIR.001", "PARI2.001", "PATE2.001"}, Contenuto(Path.Combine(CartellaFTP, "AP001.xip")))
    End Sub

    ''' <summary>
    ''' J44: the documents-only send needs no summary prints, which the full send stops for, and
    ''' sends and marks only the documents: the collection stays to be sent.
    ''' </summary>
    <Fact>
    Public Sub J44_InviaSoloDocumenti_SenzaStampeDiRiepilogo()
        Documento(1, "F")
        Main.EseguiSQL("INSERT INTO Incassi (Agente, Incasso, Annullato, Cliente, TipoDocumento, AnnoDocumento, NumeratoreDocumento, NumeroDocumento, DataDocumento, TipoScaduto, Importo, ClienteRiferimento, DataIncasso, DocumentoTestaStampa, RifSospeso, Stampato, SiglaDocumento, Divisore, ImportoOriginale, InHost, ImportoCommissione, ImportoTicket) " &
                       "VALUES (1, 1, 0, 1, 'F', '2026', 'VE', '105', '20261015', '2', 125.50, '0', '20261214 11:05:00', -1, 1, 0, 'FT', 0, 125.50, 0, 0, 0)")
        Main.Aggiorna_Flags(Main.AggiornaFlags.Fine_Giorno, False)
        Main.gStampeRiepilogo(0).Obbligatoria = True
        Using d As New Dialoghi(DialogResult.Yes)
            Menu(1)
            Assert.Equal("Effettuare le STAMPE di RIEPILOGO!", d.Messaggi.Last)
        End Using
        Using d As New Dialoghi(DialogResult.Yes)
            Invio(d)
            Menu(2)
            Assert.Single(d.Messaggi)
        End Using
        Inviato()
        Assert.Equal({"PARI2.001", "PATE2.001"}, Contenuto(Path.Combine(CartellaFTP, "AP001.xip")))
        Assert.Equal(0, Conta("SELECT COUNT(*) FROM DocumentiTeste WHERE InHost = 0"))
        Assert.Equal(1, Conta("SELECT COUNT(*) FROM Incassi WHERE InHost = 0"))
    End Sub

    ''' <summary>
    ''' J35: the reorder goes alone, as APR001.xip, over TipoTXRiordino (here the share, while the
    ''' day's data go over FTP), with no comment or review; it is marked sent but is not the day's
    ''' send.
    ''' </summary>
    <Fact>
    Public Sub J35_InviaRiordino_SulCanaleDelRiordino()
        Documento(1, "F")
        Documento(2, "C")
        Main.gTipoTXRiordino = Main.gConnType.RADIO_NetShare
        Using d As New Dialoghi(DialogResult.Yes)
            Invio(d)
            Menu(3)
            Assert.Equal({"Trasmettere il Riordino Merce?"}, d.Messaggi)
        End Using
        Inviato()
        Assert.Equal({"PARI2.001", "PATE2.001"}, Contenuto(Path.Combine(Condivisa, "APR001.xip")))
        Assert.Equal("C ", Assert.Single(File.ReadAllLines(Path.Combine(Estratti, "PATE2.001"))).Substring(22, 2))
        Assert.False(File.Exists(Path.Combine(CartellaFTP, "APR001.xip")))
        Assert.Equal(0, Conta("SELECT COUNT(*) FROM DocumentiTeste WHERE TipoDocumento = 'C' AND InHost = 0"))
        Assert.False(Main.gEseguitaTX)
    End Sub

    ''' <summary>
    ''' J45: the send in each mode the export screen offers besides GPRS_FTP (J43): TEST leaves the
    ''' archive in the export folder to be carried by hand, RADIO_FTP and ActiveSync put it on the
    ''' internal FTP server, RADIO_NetShare in the share folder; each time the rows are marked sent.
    ''' </summary>
    <Fact>
    Public Sub J45_TrasferimentoInOgniModo()
        Documento(1, "F")
        Dim Modi As New Dictionary(Of Main.gConnType, String) From {
            {Main.gConnType.TEST, Main.gExportPath}, {Main.gConnType.RADIO_FTP, CartellaFTP},
            {Main.gConnType.RADIO_NetShare, Condivisa}, {Main.gConnType.ActiveSync, CartellaFTP}}
        For Each Modo As KeyValuePair(Of Main.gConnType, String) In Modi
            Main.EseguiSQL("UPDATE DocumentiTeste SET InHost = 0")
            Using d As New Dialoghi(DialogResult.Yes)
                Invio(d, Modo.Key)
                Menu(1)
            End Using
            Inviato()
            Dim Archivio As String = Path.Combine(Modo.Value, "AP001.xip")
            Assert.Equal({"PAGIR.001", "PARI2.001", "PATE2.001"}, Contenuto(Archivio))
            File.Delete(Archivio)
            Assert.Equal(0, Conta("SELECT COUNT(*) FROM DocumentiTeste WHERE InHost = 0"))
        Next
    End Sub

    ''' <summary>
    ''' J46: with a document not yet sent the receive is refused. Once all is sent, the package is
    ''' fetched, the database made anew with head office's data, the post-import screen shown and
    ''' the handheld warm-booted. As the warm boot ends the process, that part runs in a process of
    ''' its own (this same test, started with the same runner), and its outcome is read here.
    ''' </summary>
    <Fact>
    Public Sub J46_RiceviDati_SoloSenzaDatiDaInviare_ImportaERiavvia()
        If Environment.GetEnvironmentVariable(Riavvio) = "1" Then
            ' The day already sent, and the agent's name changed since on the handheld.
            PacchettoInFTP()
            Documento(1, "F")
            Main.EseguiSQL("UPDATE DocumentiTeste SET InHost = 1")
            Main.EseguiSQL("UPDATE Agenti SET RagioneSociale = 'Da sostituire'")
            Main.Aggiorna_Flags(Main.AggiornaFlags.Eseguita_TX, True)
            Using d As New Dialoghi(DialogResult.Yes)
                d.Quando(Of frmMultiUso)(Sub(f) f.Close())
                Menu(4)
                Assert.True(False, "Nessun riavvio dopo la ricezione: " & String.Join(" | ", d.Messaggi))
            End Using
        End If

        PacchettoInFTP()
        Documento(1, "F")
        Using d As New Dialoghi()
            Menu(4)
            Assert.Equal({"Sono presenti dati non ancora inviati alla sede." & vbCrLf & "Occorre effettuare l'invio, prima della ricezione dati!"}, d.Messaggi)
        End Using
        Assert.True(File.Exists(Path.Combine(CartellaFTP, "PA001.xip")))

        Dim Avvio As New ProcessStartInfo(Process.GetCurrentProcess.MainModule.FileName,
                                          String.Format("""{0}"" ""{1}"" -noshadow -parallel none -method ""{2}.{3}""", Environment.GetCommandLineArgs()(0),
                                                        GetType(ScambioTests).Assembly.Location, GetType(ScambioTests).FullName, NameOf(J46_RiceviDati_SoloSenzaDatiDaInviare_ImportaERiavvia))) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Avvio.EnvironmentVariables(Riavvio) = "1"
        Main.CloseDBConnection()
        Dim Uscita As Integer
        Dim Testo As String
        Using p As Process = Process.Start(Avvio)
            Dim Errori As Threading.Tasks.Task(Of String) = p.StandardError.ReadToEndAsync
            Dim Output As Threading.Tasks.Task(Of String) = p.StandardOutput.ReadToEndAsync
            If Not p.WaitForExit(180000) Then p.Kill()
            p.WaitForExit()
            Uscita = p.ExitCode
            Testo = Output.Result & Errori.Result
        End Using
        Main.OpenDBConnection()
        Assert.True(Testo.Contains("coredll: KernelIoControl(IOCTL_HAL_REBOOT): warm boot"), Testo)
        Assert.Equal(0, Uscita)

        Assert.False(File.Exists(Path.Combine(CartellaFTP, "PA001.xip")))
        Assert.Empty(Directory.GetFiles(Main.gImportPath, "PA*"))
        Assert.Equal(0, Conta("SELECT COUNT(*) FROM DocumentiTeste"))
        Assert.Equal("Mario Rossi", Convert.ToString(PacchettoSede.Valore("SELECT RagioneSociale FROM Agenti")).Trim)
        Assert.Contains("EseguitaTX=0", File.ReadAllText(Main.gFileFlags))
    End Sub
End Class
