Imports Dorvalin

''' <summary>
''' J43-J46: the exchange with head office through frmTrasfer, as modForms.formImportExport_ShowDialog
''' runs it (database closed around Lancia), against the FTP server that tests/run.sh starts on
''' 127.0.0.1 (user dorvalin, root RadiceFTP) and the share folder named by the INI's WNETShare.
''' A received package holds PAAGE.002, another agent's archive: the program downloads and unpacks
''' it, then refuses it, so the test stops before the import and the warm boot.
''' </summary>
Public Class TrasferimentoTests
    Private Const RadiceFTP As String = "/tmp/DorvalinFTP"

    Private ReadOnly CartellaFTP As String = Path.Combine(RadiceFTP, "Agenti", "001")
    Private ReadOnly Export As String
    Private ReadOnly Import As String

    Public Sub New()
        Ambiente.NuovoDatabase()
        Directory.SetCurrentDirectory(Main.gAppPath)
        Main.gSovrascriviFileAP = True
        Import = Path.Combine(Main.gImportPath, "PA001.xip")
        Export = Path.Combine(Main.gExportPath, "AP001.xip")
        For Each Cartella As String In {CartellaFTP, Path.Combine(Main.gWNETShare, "Agenti", "001"), Main.gImportPath, Main.gExportPath}
            Directory.CreateDirectory(Cartella)
            For Each f As String In Directory.GetFiles(Cartella)
                File.Delete(f)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Lancia with the answers of d; once the summary shows, its OK closes the form (after 30 s
    ''' the form is closed anyway, so a transfer that never ends fails instead of hanging).
    ''' Returns the lines of the result list.
    ''' </summary>
    Private Function Trasferisci(ByVal d As Dialoghi, ByVal Tipo As Main.gTipoCOM, ByVal Connessione As Main.gConnType) As String
        Dim Righe As String = ""
        d.Quando(Of frmTrasfer)(Sub(f)
                                    Dim Inizio As Date = Now
                                    Dim Attesa As New Timer With {.Interval = 100}
                                    AddHandler Attesa.Tick, Sub()
                                                                If Not f.btnOK.Visible AndAlso Now < Inizio.AddSeconds(30) Then Return
                                                                Attesa.Stop()
                                                                Righe = String.Join(vbLf, f.lstResult.Items.Cast(Of Object))
                                                                If f.btnOK.Visible Then f.btnOK.PerformClick() Else f.Close()
                                                            End Sub
                                    Attesa.Start()
                                End Sub)
        Main.gTipoTX = Connessione
        Main.gTipoRX = Connessione
        Main.CloseDBConnection()
        Dim ftrasfer As New frmTrasfer()
        If Tipo = Main.gTipoCOM.RICEZIONE Then
            ftrasfer.Lancia(Tipo, "", "")
        Else
            ftrasfer.Lancia(Tipo, Export, Path.GetFileName(Export))
        End If
        ftrasfer.Dispose()
        Main.OpenDBConnection("")
        Return Righe
    End Function

    ''' <summary>Head office's package for agent 002 (one tiny file), as the file NomeFile.</summary>
    Private Sub PacchettoAltroAgente(ByVal NomeFile As String)
        Dim Sorgente As String = Path.Combine(Main.gAppPath, "PacchettoAltroAgente")
        If Directory.Exists(Sorgente) Then Directory.Delete(Sorgente, True)
        Directory.CreateDirectory(Sorgente)
        File.WriteAllText(Path.Combine(Sorgente, "PAAGE.002"), "x")
        CompressVB.ZipConstants.ZipDirectory(Sorgente, NomeFile, "002")
        Directory.Delete(Sorgente, True)
    End Sub

    <Fact>
    Public Sub InviaIDatiAllaSedeViaFTP()
        Main.EseguiSQL("INSERT INTO CommentiAgente (CommentoAgente, Agente, Commento, InHost) VALUES (1, 1, 'ok', 0)")
        File.WriteAllText(Export, "AP")
        Main.gEseguitaTX = False
        Using d As New Dialoghi()
            Dim Righe As String = Trasferisci(d, Main.gTipoCOM.TRASMISSIONE, Main.gConnType.GPRS_FTP)
            Assert.Empty(d.Messaggi)
            Assert.Contains("Scarico dati verso sede:  OK", Righe)
        End Using
        Assert.Equal({"AP001.xip"}, Directory.GetFiles(CartellaFTP).Select(Function(f) Path.GetFileName(f)))
        Assert.Equal("AP", File.ReadAllText(Path.Combine(CartellaFTP, "AP001.xip")))
        Assert.False(File.Exists(Export))
        Assert.True(Main.gEseguitaTX)
        Assert.Equal(True, Main.EseguiSQL("SELECT InHost FROM CommentiAgente"))
    End Sub

    <Fact>
    Public Sub RiceveIDatiDallaSedeViaFTP()
        PacchettoAltroAgente(Path.Combine(CartellaFTP, "PA001.XIP"))
        Using d As New Dialoghi()
            Dim Righe As String = Trasferisci(d, Main.gTipoCOM.RICEZIONE, Main.gConnType.GPRS_FTP)
            Assert.Equal({"Trovato il file " & Import & " che non contiene archivi validi!"}, d.Messaggi)
            Assert.Contains("Acquisisce i nuovi dati", Righe)
            Assert.Contains("Carico dati da sede:  NON riuscito", Righe)
        End Using
        Assert.Empty(Directory.GetFiles(CartellaFTP))
        Assert.Equal("x", File.ReadAllText(Path.Combine(Main.gImportPath, "PAAGE.002")))
        Assert.False(File.Exists(Import))
    End Sub

    ''' <summary>
    ''' RADIO_NetShare: the transfer runs to its result and closes; the package is taken from the
    ''' share whatever the case of its name.
    ''' </summary>
    <Fact>
    Public Sub RiceveIDatiDallaCartellaCondivisa()
        Dim Condivisa As String = Path.Combine(Main.gWNETShare, "Agenti", "001")
        PacchettoAltroAgente(Path.Combine(Condivisa, "PA001.XIP"))
        Using d As New Dialoghi()
            Dim Righe As String = Trasferisci(d, Main.gTipoCOM.RICEZIONE, Main.gConnType.RADIO_NetShare)
            Assert.Equal({"Trovato il file " & Import & " che non contiene archivi validi!"}, d.Messaggi)
            Assert.Contains("Carico dati da sede:  NON riuscito", Righe)
        End Using
        Assert.Empty(Directory.GetFiles(Condivisa))
        Assert.Equal("x", File.ReadAllText(Path.Combine(Main.gImportPath, "PAAGE.002")))
    End Sub

    ''' <summary>
    ''' TEST: the package put by hand in the import folder, under the name the import at start looks
    ''' for, is taken.
    ''' </summary>
    <Fact>
    Public Sub RiceveInModoTestIlPacchettoMessoAMano()
        PacchettoAltroAgente(Import)
        Using d As New Dialoghi()
            Trasferisci(d, Main.gTipoCOM.RICEZIONE, Main.gConnType.TEST)
            Assert.Equal({"Trovato il file " & Import & " che non contiene archivi validi!"}, d.Messaggi)
        End Using
        Assert.Equal("x", File.ReadAllText(Path.Combine(Main.gImportPath, "PAAGE.002")))
    End Sub

    ''' <summary>RADIO_FTP with nothing on the server: no error, the receive is reported as failed.</summary>
    <Fact>
    Public Sub SenzaDatiDallaSedeLaRicezioneNonRiesce()
        Using d As New Dialoghi()
            Dim Righe As String = Trasferisci(d, Main.gTipoCOM.RICEZIONE, Main.gConnType.RADIO_FTP)
            Assert.Empty(d.Messaggi)
            Assert.Contains("Nuovi dati NON PRESENTI.", Righe)
            Assert.Contains("Carico dati da sede:  NON riuscito", Righe)
        End Using
        Assert.Empty(Directory.GetFiles(CartellaFTP))
    End Sub

    ''' <summary>
    ''' ActiveSync (server given by its IP address) with a password the server refuses: the program's
    ''' error, the export stays to be sent again, the import folder is emptied.
    ''' </summary>
    <Fact>
    Public Sub LoginRifiutatoDalServer()
        File.WriteAllText(Export, "AP")
        File.WriteAllText(Path.Combine(Main.gImportPath, "PAART.001"), "x")
        Main.gPasswordFTPInterno = "sbagliata"
        Using d As New Dialoghi()
            Dim Righe As String = Trasferisci(d, Main.gTipoCOM.TRASMISSIONE, Main.gConnType.ActiveSync)
            Assert.Single(d.Messaggi)
            Assert.StartsWith("Errore generico durante il trasferimento dei dati!" & vbCrLf & "Exception: 530", d.Messaggi(0))
            Assert.Contains("Scarico dati verso sede:  NON riuscito", Righe)
        End Using
        Assert.True(File.Exists(Export))
        Assert.Empty(Directory.GetFiles(Main.gImportPath))
        Assert.Empty(Directory.GetFiles(CartellaFTP))
    End Sub

    ''' <summary>
    ''' Without SovrascriviFileAP the data sent last time and not yet taken by head office stop the
    ''' send; with it they are replaced.
    ''' </summary>
    <Fact>
    Public Sub DatiPrecedentiNonAcquisitiDallaSede()
        File.WriteAllText(Path.Combine(CartellaFTP, "AP001.xip"), "vecchi")
        File.WriteAllText(Export, "AP")
        Main.gSovrascriviFileAP = False
        Using d As New Dialoghi()
            Dim Righe As String = Trasferisci(d, Main.gTipoCOM.TRASMISSIONE, Main.gConnType.GPRS_FTP)
            Assert.Equal({"I dati trasmessi la volta precedente non sono ancora stati acquisiti!" & vbCrLf & "Impossibile continuare."}, d.Messaggi)
            Assert.Contains("Scarico dati verso sede:  NON riuscito", Righe)
        End Using
        Assert.Equal("vecchi", File.ReadAllText(Path.Combine(CartellaFTP, "AP001.xip")))
        Assert.True(File.Exists(Export))
        Main.gSovrascriviFileAP = True
        Using d As New Dialoghi()
            Trasferisci(d, Main.gTipoCOM.TRASMISSIONE, Main.gConnType.GPRS_FTP)
            Assert.Empty(d.Messaggi)
        End Using
        Assert.Equal("AP", File.ReadAllText(Path.Combine(CartellaFTP, "AP001.xip")))
    End Sub
End Class
