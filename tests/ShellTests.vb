Imports System.Reflection
Imports System.Xml.Linq
Imports Dorvalin

''' <summary>
''' The program's shell (J1-J11): the start as Dorvalin.exe runs it (Main.Main: the splash, the
''' menu, the exit), and the menu, opened as the splash opens it and left by Uscita: its levels,
''' device panel, printer, date and settings.
''' </summary>
Public Class ShellTests

    Private Shared ReadOnly Domani As Date = Today.AddDays(1)

    ''' <summary>The answer to the password Uscita asks: the administrator's.</summary>
    Private Shared ReadOnly Amministratore As Action(Of frmSetup) = Sub(s) Password(s, "9999")

    ''' <summary>
    ''' Runs Main.Main with a lock folder of its own for the single-instance mutex (the coredll
    ''' stand-in's lock lives in $TMPDIR for the whole process, so every start needs another one).
    ''' A start that does not end in 20 s is ended, so the test fails instead of hanging. The
    ''' connection and the client object Main's Finally drops are given back to the next tests.
    ''' </summary>
    Private Shared Function Avvia() As Boolean
        Dim Tmp As String = Environment.GetEnvironmentVariable("TMPDIR")
        Dim Blocco As String = Path.Combine(Path.GetTempPath, "ShellTests" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Blocco)
        Dim Scaduto As Boolean = False
        Dim Guardia As New Timer With {.Interval = 20000}
        AddHandler Guardia.Tick, Sub()
                                     Scaduto = True
                                     Guardia.Stop()
                                     Application.ExitThread()
                                 End Sub
        Environment.SetEnvironmentVariable("TMPDIR", Blocco)
        ' No head-office package waits (left by an earlier test, the login would import it and warm-boot).
        For Each f As String In Directory.GetFiles(Main.gImportPath)
            File.Delete(f)
        Next
        ' The splash Ricrea_DATABASE showed for Ambiente is loaded already: Main starts a new one.
        Global.Dorvalin.My.MyProject.Forms.frmSplash = Nothing
        Try
            Guardia.Start()
            Main.Main()
        Finally
            Guardia.Dispose()
            Environment.SetEnvironmentVariable("TMPDIR", Tmp)
            Fermo()
            Main.gCliente = New clCliente
            Main.OpenDBConnection()
        End Try
        Return Not Scaduto
    End Function

    ''' <summary>
    ''' Answers frmSetup (password, settings, date and time in one form, shown again for each
    ''' panel) with the next of Passi each time it shows.
    ''' </summary>
    Private Shared Sub Setup(ByVal d As Dialoghi, ByVal ParamArray Passi() As Action(Of frmSetup))
        Dim Coda As New Queue(Of Action(Of frmSetup))(Passi)
        d.Quando(Of frmSetup)(Sub(f)
                                  AddHandler f.VisibleChanged, Sub() If f.Visible AndAlso Coda.Count > 0 Then f.BeginInvoke(New MethodInvoker(Sub() Coda.Dequeue()(f)))
                                  f.BeginInvoke(New MethodInvoker(Sub() Coda.Dequeue()(f)))
                              End Sub)
    End Sub

    Private Shared Sub Password(ByVal f As frmSetup, ByVal Pw As String)
        f.cPW.Text = Pw
        f.cmdSI.PerformClick()
    End Sub

    ''' <summary>The login: Pw typed in the password field, then Avvia.</summary>
    Private Shared Sub Entra(ByVal f As frmSplash, ByVal Pw As String)
        f.cPassword.Text = Pw
        f.cmdStart.PerformClick()
    End Sub

    ''' <summary>
    ''' Login acts on the splash once its Start has filled it and opened the database, then Menu
    ''' acts on the menu once it has loaded.
    ''' </summary>
    Private Shared Sub Accesso(ByVal d As Dialoghi, ByVal Login As Action(Of frmSplash), ByVal Menu As Action(Of frmMenu))
        d.Quando(Of frmSplash)(Sub(f) Appena(Function() f.Visible AndAlso f.Enabled AndAlso f.cmdStart.Enabled AndAlso Main.gConn.State = ConnectionState.Open,
                                             Sub() Login(f)))
        d.Quando(Of frmMenu)(Sub(f) Appena(Function() f.Enabled, Sub() Menu(f)))
    End Sub

    ''' <summary>Uscita on the ROOT level: the password Amministratore, then Yes, ends the program.</summary>
    Private Shared Sub Esci(ByVal f As frmMenu)
        f.btnVoce5.PerformClick()
    End Sub

    ''' <summary>
    ''' The menu opened as the splash opens it after the login; Menu acts on it once loaded, then
    ''' Uscita.
    ''' </summary>
    Private Shared Sub ApriMenu(ByVal d As Dialoghi, ByVal Menu As Action(Of frmMenu))
        d.Quando(Of frmMenu)(Sub(f) Appena(Function() f.Enabled, Sub()
                                                                     Menu(f)
                                                                     Esci(f)
                                                                 End Sub))
        modForms.formMENU_New(New frmSplash)
        modForms.formMENU.ShowDialog()
        Fermo()
        ' frmSetup is kept for the next call: disposed, no later test meets it with these answers.
        modForms.formSETUP.Dispose()
    End Sub

    ''' <summary>
    ''' The menu's refresh timer is no component of the form and outlives it (on the device the
    ''' program ends with the menu): stopped, it ticks on no disposed menu during later tests.
    ''' </summary>
    Private Shared Sub Fermo()
        If modForms.formMENU IsNot Nothing Then modForms.formMENU.TimerRefresh.Enabled = False
    End Sub

    ''' <summary>A tap: the control's Click as the tap raises it.</summary>
    Private Shared Sub Clic(ByVal c As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' J1, J3, J10: a new installation starts, creates its database from TabelleDB.xml, logs in
    ''' with the user's password and opens the menu; Uscita with the administrator password and
    ''' Yes ends the program without the warm boot (which would end this process).
    ''' </summary>
    <Fact>
    Public Sub J1_J3_J10_NuovaInstallazioneCreaIlDatabaseEntraEdEsce()
        Ambiente.NuovoDatabase()
        Main.CloseDBConnection()
        File.Delete(Main.gDatabaseFile)
        File.Delete(Path.Combine(Main.gBackUpPath, Path.GetFileName(Main.gDatabaseFile)))
        Dim Titoli As String = ""
        Using d As New Dialoghi(DialogResult.Yes)
            Accesso(d, Sub(f) Entra(f, "1234"), Sub(f)
                                   Titoli = String.Join("|", {f.lbTitolo, f.btnVoce1, f.btnVoce2, f.btnVoce3, f.btnVoce4, f.btnVoce5}.Select(Function(c) c.Text))
                                   Esci(f)
                               End Sub)
            Setup(d, Amministratore)
            Assert.True(Avvia())
            Assert.Equal({"Si desidera uscire dall'applicazione?"}, d.Messaggi)
        End Using
        Assert.Equal("Dorvalin Menu principale|Inizio giornata|Visite|Fine giornata|Invia / Ricevi|Uscita", Titoli)
        Assert.True(modForms.formMENU.IsDisposed)
        Assert.Equal("1.0.5", Convert.ToString(PacchettoSede.Valore("SELECT Version FROM DBVersion")).Trim)
        Assert.Equal(0, CInt(PacchettoSede.Valore("SELECT COUNT(*) FROM Clienti")))
    End Sub

    ''' <summary>
    ''' J2: the database gone and its copy in the backup folder, the start offers the copy; Yes
    ''' puts it back and the program starts on it.
    ''' </summary>
    <Fact>
    Public Sub J2_RipristinaIlDatabaseDalBackup()
        Ambiente.NuovoDatabase()
        Main.EseguiSQL("INSERT INTO Agenti (Agente, Annullato, RagioneSociale) VALUES (1, 0, 'Mario Rossi')")
        Assert.True(Main.BackupDB())
        Main.CloseDBConnection()
        File.Delete(Main.gDatabaseFile)
        Dim Agente As String = ""
        Using d As New Dialoghi(DialogResult.Yes, DialogResult.Yes)
            Accesso(d, Sub(f)
                           Agente = f.cAgenteS.Text
                           Entra(f, "1234")
                       End Sub, AddressOf Esci)
            Setup(d, Amministratore)
            Assert.True(Avvia())
            Assert.Equal(2, d.Messaggi.Count)
            Assert.Contains("Database non trovato", d.Messaggi(0))
        End Using
        File.Delete(Path.Combine(Main.gBackUpPath, Path.GetFileName(Main.gDatabaseFile)))
        Assert.Equal("001-Mario Rossi", Agente)
        Assert.Equal("Mario Rossi", Convert.ToString(PacchettoSede.Valore("SELECT RagioneSociale FROM Agenti")).Trim)
    End Sub

    ''' <summary>
    ''' J4: a wrong password is refused on the splash; the user's password with another date takes
    ''' that date as the working day and opens the menu.
    ''' </summary>
    <Fact>
    Public Sub J4_AccessoConLaPasswordUtenteEUnAltraData()
        Ambiente.NuovoDatabase()
        Dim Giorno As Date
        Using d As New Dialoghi(DialogResult.OK, DialogResult.Yes)
            Accesso(d, Sub(f)
                           Entra(f, "4321")
                           f.DTPicker.Value = Domani
                           Entra(f, "1234")
                       End Sub, Sub(f)
                                    Giorno = Main.gDataDocumenti
                                    Esci(f)
                                End Sub)
            Setup(d, Amministratore)
            Assert.True(Avvia())
            Assert.Equal({"Utente NON ABILITATO!", "Si desidera uscire dall'applicazione?"}, d.Messaggi)
        End Using
        Assert.Equal(Domani, Giorno)
    End Sub

    ''' <summary>
    ''' J6: the slots, walked level by level (and back with Indietro), and the context menu reach
    ''' every command of VociMenu.xml for the management type T; the keys run the slots.
    ''' </summary>
    <Fact>
    Public Sub J6_IlMenuRaggiungeOgniComandoDiVociMenu()
        Ambiente.NuovoDatabase()
        Main.gTipoGestione = "T"
        Dim Voci As IEnumerable(Of XElement) = XDocument.Load(Path.Combine(Main.gPath, "VociMenu.xml")).Descendants("VOCE").Where(Function(v) v.Attribute("Versione").Value.Contains("T") AndAlso v.Attribute("Comando").Value <> "")
        Dim Livelli As String() = Voci.Where(Function(v) v.Attribute("Contenitore").Value = "S").Select(Function(v) v.Attribute("Comando").Value).ToArray
        Dim Pulsanti As New SortedSet(Of String)
        Dim Contestuale As New SortedSet(Of String)
        Dim Titolo As String = ""
        Using d As New Dialoghi(DialogResult.Yes)
            Setup(d, Amministratore)
            ApriMenu(d, Sub(f)
                            Dim Percorri As Action = Nothing
                            Percorri = Sub()
                                           Dim Slot As Button() = {f.btnVoce1, f.btnVoce2, f.btnVoce3, f.btnVoce4, f.btnVoce5}
                                           For Each b As Button In Slot.Where(Function(x) x.Visible)
                                               Pulsanti.Add(CStr(b.Tag))
                                           Next
                                           For Each b As Button In Slot.Take(4).Where(Function(x) x.Visible AndAlso Livelli.Contains(CStr(x.Tag)))
                                               b.PerformClick()
                                               Percorri()
                                               f.btnVoce5.PerformClick()
                                           Next
                                       End Sub
                            Percorri()
                            Dim Raccogli As Action(Of Menu.MenuItemCollection) = Nothing
                            Raccogli = Sub(m)
                                           For Each mi As MenuItem In m
                                               Contestuale.Add(CStr(CType(mi, LANTAVIAMenuItem).Tag))
                                               Raccogli(mi.MenuItems)
                                           Next
                                       End Sub
                            Raccogli(f.CM.MenuItems)
                            Dim Tasto As MethodInfo = GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance)
                            Tasto.Invoke(f, {New KeyPressEventArgs("2"c)})
                            Titolo = f.lbTitolo.Text
                            Tasto.Invoke(f, {New KeyPressEventArgs("0"c)})
                            Titolo &= "|" & f.lbTitolo.Text
                        End Sub)
            Assert.Equal({"Si desidera uscire dall'applicazione?"}, d.Messaggi)
        End Using
        Assert.Equal(New SortedSet(Of String)(Voci.Select(Function(v) v.Attribute("Comando").Value)), Pulsanti)
        Assert.Equal(New SortedSet(Of String)(Voci.Where(Function(v) v.Attribute("Contestuale").Value = "S").Select(Function(v) v.Attribute("Comando").Value)), Contestuale)
        Assert.Equal("Dorvalin Visite|Dorvalin Menu principale", Titolo)
    End Sub

    ''' <summary>
    ''' J6: Enter, which reaches the slot that has the focus, opens the context menu; closed with no
    ''' choice, the slots answer again; an item chosen in it runs its command (Uscita, declined).
    ''' </summary>
    <Fact>
    Public Sub J6_InvioApreIlMenuContestuale()
        Ambiente.NuovoDatabase()
        Dim Visti As New List(Of String)
        Using d As New Dialoghi(DialogResult.No, DialogResult.No, DialogResult.Yes)
            Setup(d, Amministratore, Amministratore)
            ApriMenu(d, Sub(f)
                            ' The person at the open context menu closes it with no choice, or chooses Scelta.
                            Dim Tracker As Object = GetType(Menu).GetField("tracker", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f.CM)
                            Dim Scelta As MenuItem = Nothing
                            AddHandler f.CM.Popup, Sub() Appena(Function() True, Sub()
                                                                                     Visti.Add("menu")
                                                                                     If Scelta Is Nothing Then
                                                                                         Tracker.GetType.GetMethod("Deactivate", BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Tracker, Nothing)
                                                                                     Else
                                                                                         Tracker.GetType.GetMethod("ExecFocusedItem", BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Tracker, {f.CM, Scelta})
                                                                                     End If
                                                                                 End Sub)
                            Dim Invio As Message = Message.Create(f.btnVoce5.Handle, &H100, New IntPtr(Keys.Enter), IntPtr.Zero)
                            f.btnVoce5.PreProcessMessage(Invio)
                            Clic(f.btnVoce2)
                            Visti.Add(f.lbTitolo.Text)
                            Clic(f.btnVoce5)
                            Scelta = f.CM.MenuItems(4)
                            f.btnVoce5.PreProcessMessage(Invio)
                        End Sub)
            Assert.Equal({"Si desidera uscire dall'applicazione?", "Accedere ai SETTAGGI?", "Si desidera uscire dall'applicazione?"}, d.Messaggi)
        End Using
        Assert.Equal({"menu", "Dorvalin Visite", "menu"}, Visti)
    End Sub

    ''' <summary>
    ''' J7: once the menu is shown, the panel shows the device's battery (the stand-in's: full, on mains),
    ''' the active printer, the agent and today's date, in the portrait layout of the screen.
    ''' </summary>
    <Fact>
    Public Sub J7_IlPannelloMostraBatteriaStampanteAgenteEData()
        Ambiente.NuovoDatabase()
        Main.EseguiSQL("INSERT INTO Agenti (Agente, Annullato, RagioneSociale) VALUES (1, 0, 'Mario Rossi')")
        Main.gBTPrinterAttiva = "AUTO"
        Dim Pannello As String = ""
        Using d As New Dialoghi(DialogResult.Yes)
            Setup(d, Amministratore)
            ApriMenu(d, Sub(f) Pannello = String.Join("|", f.prgBatteriaV.Value, f.pbBatteriaV.Image IsNot Nothing, f.lbStampanteAttivaV.Text, f.lbAgenteV.Text, f.btnDataV.Text, f.panelInfoV.Visible, f.panelInfoO.Visible))
            Assert.Equal({"Si desidera uscire dall'applicazione?"}, d.Messaggi)
        End Using
        Assert.Equal(String.Join("|", 100, True, "AUTO", "001 Mario Rossi", Today.ToShortDateString, True, False), Pannello)
    End Sub

    ''' <summary>
    ''' J8: a tap on the printer switches the active printer between SEDE and AUTO and forgets the
    ''' chosen one; with CambiaStampante off the tap does nothing.
    ''' </summary>
    <Fact>
    Public Sub J8_IlTocoSullaStampanteCambiaLaStampanteAttiva()
        Ambiente.NuovoDatabase()
        Main.gCambiaStampante = True
        Main.gBTPrinterAttiva = "SEDE"
        Main.cApp.StampanteSelezionata = 0
        Dim Stampanti As New List(Of String)
        Using d As New Dialoghi(DialogResult.Yes)
            Setup(d, Amministratore)
            ApriMenu(d, Sub(f)
                            Clic(f.pbStampanteV)
                            Stampanti.Add(Main.gBTPrinterAttiva & "/" & f.lbStampanteAttivaV.Text & "/" & Main.cApp.StampanteSelezionata)
                            Clic(f.pbStampanteV)
                            Stampanti.Add(Main.gBTPrinterAttiva & "/" & f.lbStampanteAttivaV.Text)
                            Main.gCambiaStampante = False
                            Clic(f.pbStampanteV)
                            Stampanti.Add(Main.gBTPrinterAttiva)
                        End Sub)
        End Using
        Assert.Equal({"AUTO/AUTO/-1", "SEDE/SEDE", "SEDE"}, Stampanti)
    End Sub

    ''' <summary>
    ''' J9: the date button asks a password (the user's is enough), then Ok on the date and time
    ''' makes the date picked the working day.
    ''' </summary>
    <Fact>
    Public Sub J9_IlPulsanteDataCambiaIlGiornoDiLavoro()
        Ambiente.NuovoDatabase()
        Main.gDataDocumenti = Today
        Using d As New Dialoghi(DialogResult.Yes)
            Setup(d, Sub(s) Password(s, "1234"), Sub(s)
                                                     s.DTPicker.Value = Domani
                                                     s.cmdSI.PerformClick()
                                                 End Sub, Amministratore)
            ApriMenu(d, Sub(f) f.btnDataV.PerformClick())
            Assert.Equal({"Si desidera uscire dall'applicazione?"}, d.Messaggi)
        End Using
        Assert.Equal(Domani, Main.gDataDocumenti)
    End Sub

    ''' <summary>
    ''' J11: Uscita, the administrator password, No to leaving and Yes to the settings open them;
    ''' Ok writes what was changed (the timeout through its own small panel) to the INI, and the
    ''' plate to the agent's row.
    ''' </summary>
    <Fact>
    Public Sub J11_ISettaggiScrivonoLIniELaTarga()
        Ambiente.NuovoDatabase()
        Main.EseguiSQL("INSERT INTO Agenti (Agente, Annullato, RagioneSociale) VALUES (1, 0, 'Mario Rossi')")
        Dim Ini As String = File.ReadAllText(Main.gFileIni)
        Try
            Using d As New Dialoghi(DialogResult.No, DialogResult.Yes, DialogResult.Yes)
                Setup(d, Amministratore, Sub(s)
                                             s.cUtente.Text = "MARIO"
                                             s.cPassword.Text = "4321"
                                             s.cTargaAutomezzo.Text = "AB123CD"
                                             s.chkGestMag.Checked = False
                                             s.cCopie.Text = "2"
                                             s.TabCtrlSETUP.SelectedTab = s.TabTXRX
                                             s.btnTimeout.PerformClick()
                                             s.txtUP1.Text = "45"
                                             s.btnOk.PerformClick()
                                             s.cmdSI.PerformClick()
                                         End Sub, Amministratore)
                ApriMenu(d, AddressOf Esci)
                Assert.Equal({"Si desidera uscire dall'applicazione?", "Accedere ai SETTAGGI?", "Si desidera uscire dall'applicazione?"}, d.Messaggi)
            End Using
            Assert.Equal("AB123CD", Convert.ToString(PacchettoSede.Valore("SELECT TargaCamion FROM Agenti")).Trim)
            Main.LeggiParametriFileINI()
            Assert.Equal({"MARIO", "4321", "False", "2", "45"}, {Main.gUtente, Main.gPassword, Main.gGestioneMagazzino.ToString, Main.gNumeroCopie.ToString, Main.gConnessioneTimeOut.ToString})
        Finally
            File.WriteAllText(Main.gFileIni, Ini)
            Main.LeggiParametriFileINI()
        End Try
    End Sub

    ''' <summary>
    ''' J11: a document type's key of an older INI, without the copy count, is completed from the
    ''' default and read.
    ''' </summary>
    <Fact>
    Public Sub J11_TipoDocumentoDiUnIniSenzaNumeroCopie()
        Ambiente.NuovoDatabase()
        Dim Ini As String = File.ReadAllText(Main.gFileIni)
        Dim Chiave As String = "TipoDocumento" & Main.gTipoDocumento(0).Sigla
        Try
            Dim Vecchio As New clINIFile(Main.gFileIni)
            Vecchio.SetStringValue("SetUp", Chiave, "10000000")
            Vecchio.Update()
            Main.LeggiParametriFileINI()
            Assert.Equal("10000000" & Main.gNumeroCopie, New clINIFile(Main.gFileIni).GetValue("SetUp", Chiave, ""))
            Assert.False(Main.gTipoDocumento(0).GestionePagamenti)
        Finally
            File.WriteAllText(Main.gFileIni, Ini)
            Main.LeggiParametriFileINI()
        End Try
    End Sub

    ''' <summary>
    ''' J11a: the Flags tab shows the date of the last document; DUD and Yes clear it, in the flags
    ''' file too.
    ''' </summary>
    <Fact>
    Public Sub J11a_DUDAzzeraLaDataDellUltimoDocumento()
        Ambiente.NuovoDatabase()
        Main.Aggiorna_Flags(Main.AggiornaFlags.Dopo_Salva_Doc, True, "F", 7, New Date(2026, 12, 10))
        Dim Mostrata As String = ""
        Using d As New Dialoghi(DialogResult.Yes)
            Setup(d, Sub(s)
                         s.TabCtrlSETUP.SelectedTab = s.TabFlags
                         Mostrata = s.btnDUD.Text
                         s.btnDUD.PerformClick()
                         Mostrata &= "|" & s.btnDUD.Text
                         s.cmdNO.PerformClick()
                     End Sub)
            Assert.False(modForms.formSETTAGGI_ShowDialog())
            modForms.formSETUP.Dispose()
            Assert.Equal({"Azzerare DATA ULTIMO DOCUMENTO emesso?"}, d.Messaggi)
        End Using
        Assert.Equal("10/12/2026|", Mostrata)
        Assert.Equal("", Main.gDataUltimoDoc)
        Assert.Contains("DataUltimoDoc=", File.ReadAllLines(Main.gFileFlags))
    End Sub
End Class
