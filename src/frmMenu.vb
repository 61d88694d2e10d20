' Drives the main menu of a handheld application: five slots (button, picture and label) and a
' nested set of contextual items are filled from the VOCE elements of VociMenu.xml, filtered by
' level and by the current gTipoGestione. Slot clicks, the digit and Esc keys and contextual items
' all end in GestoreMenu, which checks an optional per-item password and then either loads another
' level or runs a Menu_ handler. The Menu_ handlers disable the form's buttons, panels and refresh
' timer through FormAbilitata while their dialog or job runs, and re-enable them in Finally. A
' timer, activation and repaint keep the battery, printer, date and agent indicators current.
' Closing is intercepted, so leaving the application needs a password and a confirmation.
Imports System.ComponentModel
Imports InTheHand.Net.Sockets
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe
Imports System.Threading
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.IO
Imports Microsoft.WindowsCE.Forms
Imports System.Linq
Imports System.Xml.Linq
Imports System.Xml.Serialization

Public Class frmMenu
    ''' <summary>
    ''' Set to True while GestioneChiusura runs and back to False when the exit is abandoned.
    ''' </summary>
    Private pOnClosing As Boolean
    ''' <summary>
    ''' Path of VociMenu.xml under gPath. CaricaMenu and CaricaMenuContestuale reload this file on
    ''' every call, so a changed file takes effect at the next level change.
    ''' </summary>
    Private mFileMenu As String
    ''' <summary>
    ''' Result of the last Check_GiriVisitaAgente: True when the agent has at least one row in Giri.
    ''' </summary>
    Private pGiriVisita As Boolean
    ''' <summary>
    ''' Splash form passed in by the caller. It stays visible until the first activation of this
    ''' form hides it.
    ''' </summary>
    Private mfSplash As frmSplash
    ''' <summary>
    ''' Last screen width seen. frmMenu_Paint compares against it to detect rotation; 800 holds only
    ''' until frmMenu_Load stores the real width.
    ''' </summary>
    Private mWidth As Integer = 800

    ''' <summary>
    ''' True only while Menu_Esporta or Menu_RiceviDati runs; their Finally blocks reset it.
    ''' </summary>
    Private bTrasferimento As Boolean = False
    ''' <summary>
    ''' Raised around the Enter-key display in frmMenu_KeyPress and tested by Pulsanti_Click;
    ''' MenuContestuale_Click clears it again after running the chosen command.
    ''' </summary>
    Private bMenuContestualeAttivo As Boolean = False

    ''' <summary>
    ''' gPath must already be set when the form is built, because the menu file path is fixed here
    ''' once and never recomputed.
    ''' </summary>
    Public Sub New(ByVal fSplash As frmSplash)

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le istruzioni di inizializzazione dopo la chiamata a InitializeComponent()
        Me.Text = gAppName
        mfSplash = fSplash
        mFileMenu = gPath & "\VociMenu.xml"
        bTrasferimento = False
    End Sub

    ''' <summary>
    ''' Dispatcher for every menu command. The string is a Tag of the form COMMAND or
    ''' COMMAND|password, as built by ImpostaVoceMenu and CaricaMenuContestuale. Commands that name
    ''' a level (ROOT, VISITE, STAMPE and the like) reload the five slots through CaricaMenu, using
    ''' the command itself as the Livello to match. All the other commands run a Menu_ handler.
    ''' gTipoGestione is read once on entry and passed as the Versione filter.
    ''' </summary>
    Private Sub GestoreMenu(ByVal Comando As String)
        Dim TipoGestione As String = gTipoGestione
        Dim Password As String = ""
        Dim PasswordDigitata As String = ""

        ' Ricavo la password del comando
        If Comando.Contains("|") Then
            Password = Comando.Substring(Comando.IndexOf("|"c) + 1).Trim
            Comando = Comando.Substring(0, Comando.IndexOf("|"c))
            If Password > "" Then
                ' Richiedo e confronto le password
                Dim formPwd As New frmPassword
                formPwd.EtichettaPassword = "Inserire la password per accedere al programma"
                formPwd.ShowDialog()
                PasswordDigitata = formPwd.PasswordDigitata
                formPwd.Dispose()
                ' Repaints the menu after the dialog closes, so the area it covered is redrawn
                ' before the command runs.
                Me.Refresh()
                If Password <> PasswordDigitata Then
                    MessageBox.Show("Password non corretta", "Dorvalin")
                    Comando = ""
                End If
            End If
        End If

        ' Controllo se c'è un comando principale da gestire
        If Comando > "" Then
            ' INCASSI and ASSEGNI both open frmIncassi, while SOSPESI goes to Menu_Incassi.
            ' INVIADATIPARZIALI passes TipoInvio 1, which skips the end-of-day print check in
            ' Menu_Esporta. VENDITE and ORDINI share Menu_Vendite.
            Select Case Comando
                Case "USCITA"
                    ' Close raises Closing, which frmMenu_Closing always cancels and hands to
                    ' GestioneChiusura. So this command still goes through the password and
                    ' confirmation prompts.
                    Me.Close()
                Case "ROOT"
                    CaricaMenu(Comando, TipoGestione)
                Case "INIZIOGIORNATA"
                    CaricaMenu(Comando, TipoGestione)
                Case "VISITE"
                    CaricaMenu(Comando, TipoGestione)
                Case "INCASSOSOSPESI"
                    CaricaMenu(Comando, TipoGestione)
                Case "INTERROGA"
                    CaricaMenu(Comando, TipoGestione)
                Case "FINEGIORNATA"
                    CaricaMenu(Comando, TipoGestione)
                Case "INVIARICEVI"
                    CaricaMenu(Comando, TipoGestione)
                Case "BOLLAXE"
                    Menu_BollaXE()
                Case "ARTICOLI"
                    Menu_Articoli()
                Case "INCASSI"
                    Menu_Assegni()
                Case "ASSEGNI"
                    Menu_Assegni()
                Case "DOCUMENTICLIENTE"
                    Menu_DocumentiCliente()
                Case "DISTINTAVERSAMENTO"
                    Menu_DistintaVersamento()
                Case "INVIADATI"
                    Menu_Esporta()
                Case "INVIADATIPARZIALI"
                    Menu_Esporta(1)
                Case "INVIARIORDINO"
                    Menu_InviaRiordino()
                Case "GIRIVISITA"
                    Menu_GiriVisita()
                Case "RICEVIDATI"
                    Menu_RiceviDati()
                Case "SOSPESI"
                    Menu_Incassi()
                Case "INTEGRAZIONE"
                    Menu_Integrazione()
                Case "INVENTARIO"
                    Menu_Inventario()
                Case "RIORDINO"
                    Menu_Riordino()
                Case "MOVMERCE"
                    Menu_MovMerce()
                Case "NOTASPESE"
                    Menu_NotaSpese()
                Case "GIACENZE"
                    Menu_Giacenze()
                Case "STAMPE"
                    CaricaMenu(Comando, TipoGestione)
                Case "STAMPEFINE"
                    Menu_Stampe()
                Case "VENDITE", "ORDINI"
                    Menu_Vendite()
                Case "ASSEGNICIRCOLARI"
                    Menu_AssegniCircolari()
                Case "STAMPAGIACENZE"
                    Menu_StampaGiacenze()

                Case Else
                    ' An unknown command is shown as its raw text in a message box.
                    MsgBox(Comando)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' panelElabora is brought to the front while BollaXE runs and hidden again in Finally, so it
    ''' disappears even when BollaXE throws. The Integrazione, Inventario, Riordino and MovMerce
    ''' handlers follow the same pattern.
    ''' </summary>
    Private Sub Menu_BollaXE()
        Try
            FormAbilitata(False)
            Me.panelElabora.Visible = True
            Me.panelElabora.BringToFront()
            Me.BollaXE()
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Me.panelElabora.Visible = False
            Me.panelElabora.SendToBack()
            FormAbilitata(True)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the article search in ARTICOLI mode with empty filters. Any exception is caught
    ''' without a message, and the form is still re-enabled in Finally.
    ''' </summary>
    Private Sub Menu_Articoli()
        Try
            FormAbilitata(False)
            ' Ricerca su prodotto da codice di barre 
            formRicArticoli_ShowDialog("", 0, 0, "ARTICOLI", 0, 0, "", "", "", "+"c)
        Catch ex As Exception

        Finally

            FormAbilitata(True)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the INCASSI and ASSEGNI commands. The form is disposed explicitly because
    ''' ShowDialog does not dispose a modal form when it closes.
    ''' </summary>
    Private Sub Menu_Assegni()
        Try
            FormAbilitata(False)
            Dim formElenco As New frmIncassi
            formElenco.ShowDialog()
            formElenco.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            FormAbilitata(True)
        End Try
    End Sub

    Private Sub Menu_DocumentiCliente()
        Try
            FormAbilitata(False)
            Dim formElenco As New frmClientiConDoc
            formElenco.ShowDialog()
            formElenco.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            FormAbilitata(True)
        End Try
    End Sub

    Private Sub Menu_DistintaVersamento()
        ' Check_di_InizioGiorno runs before the Try, so when it fails the form is never disabled
        ' and nothing opens.
        If Check_di_InizioGiorno() Then
            Try
                FormAbilitata(False)
                formCassa_ShowDialog()
            Catch ex As Exception
                MsgBox(ex.Message)
            Finally

                FormAbilitata(True)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Parameterless overload used by INVIADATI. It is the full send, TipoInvio 0.
    ''' </summary>
    Private Sub Menu_Esporta()
        gInviaSoloDocumenti = 0
        Menu_Esporta(0)
    End Sub

    ''' <summary>
    ''' Sends data to head office. It warns about unvisited rounds, counts the pending rows, chooses
    ''' between a new send and a resend, requires the summary prints for the full send, and finally
    ''' opens formImportExport with the chosen flags.
    ''' </summary>
    Private Sub Menu_Esporta(ByVal TipoInvio As Short)

        Dim bInviaSoloDocumenti As Boolean
        Dim bOK As Boolean
        Dim bInviaSoloNonTrasmessi As Boolean
        Dim bTrasmettiTutto As Boolean

        ' Global flag set before Check_Dati runs, so the queries PreparaQuery_Export builds below
        ' already see whether this is the partial or the full send.
        If TipoInvio = 1 Then
            gInviaSoloDocumenti = 1
        Else
            gInviaSoloDocumenti = 0
        End If
        bTrasferimento = True

        Try
            FormAbilitata(False)

            Dim TotRighe As Integer
            ' Controllo che TUTTI i giri siano stati completati
            TotRighe = CInt(ChkNull(EseguiSQL("SELECT COUNT(*) AS Num FROM Giri WHERE Visitato = 0 AND Agente = " & gAgente, True), 0))
            ' Unvisited rounds only produce a warning: No aborts and Yes continues. The Return
            ' still passes through Finally, which re-enables the form and clears bTrasferimento.
            If TotRighe > 0 Then
                If MessageBox.Show("Non tutti i giri di visita sono stati completati." & vbCrLf & "Continuare?", "ATTENZIONE", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                    Return
                End If
            End If

            ' Prelevo il numero di dati da inviare
            Dim tutti As Integer
            Dim nonTX As Integer
            ' tutti receives all exportable rows and nonTX those still marked InHost = 0.
            Check_Dati(tutti, nonTX)
            If tutti = 0 Then
                MessageBox.Show("Non ci sono dati da inviare alla sede!", "ATTENZIONE", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                bOK = False
            Else
                ' There are three outcomes. Nothing at all (tutti = 0) stops. Everything already
                ' sent (nonTX = 0) offers a resend only when gNoReinvioASede is 0, behind two
                ' confirmations that both default to No. Otherwise new data go out without asking.
                ' For example, tutti 12 and nonTX 0 takes the resend path, while tutti 12 and
                ' nonTX 3 sends directly. The two flags are swapped between these cases: a resend
                ' passes False/True and a new send passes True/False.
                If nonTX = 0 Then
                    bInviaSoloDocumenti = False
                    bInviaSoloNonTrasmessi = True
                    bTrasmettiTutto = False
                    If gNoReinvioASede = 0 Then
                        bOK = (MessageBox.Show("Nessun nuovo dato da inviare alla sede. RITRASMETTERE comunque?", "TRASMISSIONE", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes)
                        If bOK Then
                            bOK = (MessageBox.Show("RITRASMETTERE i dati solo se la trasmissione precedente non è riuscita. Prima di continuare verificare la situazione con la sede.", "ATTENZIONE", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes)
                        End If
                    Else
                        MessageBox.Show("Nessun nuovo dato da inviare a sede!", "CONTROLLO ESPORTAZIONE DATI", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
                        bOK = False
                    End If
                Else
                    bInviaSoloDocumenti = True
                    bInviaSoloNonTrasmessi = False
                    bTrasmettiTutto = False
                    bOK = True
                End If

                If bOK Then
                    ' Only the full send (TipoInvio 0) requires the summary prints.
                    ' Check_FineGiorno sets gFineGiorno, and a False value blocks the send; the
                    ' partial send skips this check.
                    If TipoInvio = 0 Then
                        Check_FineGiorno()
                        If gFineGiorno = False Then
                            MessageBox.Show("Effettuare le STAMPE di RIEPILOGO!", "CONTROLLO ESPORTAZIONE DATI", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
                            bOK = False
                        End If
                    End If
                End If
            End If

            If bOK Then
                ' bTrasmettiTutto is False on every path that reaches this call.
                ' Menu_InviaRiordino passes True as the third argument, and Menu_RiceviDati passes
                ' True as the fourth.
                formImportExport_ShowDialog(bInviaSoloDocumenti, bInviaSoloNonTrasmessi, False, bTrasmettiTutto)
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            FormAbilitata(True)
            bTrasferimento = False
        End Try
    End Sub

    ''' <summary>
    ''' Sends only the reorder data. The command does nothing when gTipoGestione is "P"; that Return
    ''' still re-enables the form in Finally. Check_Dati gets SoloRiordino True, so both counts
    ''' cover only reorder rows.
    ''' </summary>
    Private Sub Menu_InviaRiordino()
        Dim msg As String
        Dim bInviaSoloNonTrasmessi As Boolean
        Try
            FormAbilitata(False)

            If gTipoGestione = "P" Then
                Return
            End If

            Dim tutti As Integer
            Dim nonTX As Integer
            Check_Dati(tutti, nonTX, True)
            If tutti = 0 Then
                MessageBox.Show("Riordino Merce non presente!", "INVIA RIORDINO", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Else
                ' COMPOSIZIONE MESSAGGIO
                Dim bInviaSoloDocumenti As Boolean
                ' The same flag pairing as Menu_Esporta applies here. When nothing is new the user
                ' is asked to resend (False/True); otherwise the question confirms a new send
                ' (True/False). Either way the question defaults to No.
                If nonTX = 0 Then
                    msg = "ATTENZIONE!" & vbCrLf & "Nessun nuovo dato da trasmettere." & vbCrLf & "Si desidera ritrasmettere il Riordino Merce?"
                    bInviaSoloDocumenti = False
                    bInviaSoloNonTrasmessi = True
                Else
                    msg = "Trasmettere il Riordino Merce?"
                    bInviaSoloDocumenti = True
                    bInviaSoloNonTrasmessi = False
                End If

                If MessageBox.Show(msg, "INVIA RIORDINO", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    ' The reorder sends its documents only: PreparaQuery_Export builds no query of
                    ' collections for it.
                    gInviaSoloDocumenti = 1
                    formImportExport_ShowDialog(bInviaSoloDocumenti, bInviaSoloNonTrasmessi, True, False)
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            FormAbilitata(True)
        End Try
    End Sub

    Private Sub Menu_GiriVisita()
        Try
            FormAbilitata(False)
            ' Both the start-of-day check and Check_GestioneBollaXE must pass before the rounds
            ' are even counted.
            If Check_di_InizioGiorno() AndAlso Check_GestioneBollaXE(True) Then
                If Check_GiriVisitaAgente() Then
                    ' The head-office message in gMessaggioAgente is shown each time the rounds
                    ' list opens, provided it is not blank.
                    If Trim(gMessaggioAgente) <> "" Then
                        MessageBox.Show(gMessaggioAgente, "MESSAGGIO DALLA SEDE!!!", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If
                    formGiri_ShowDialog()
                Else
                    MessageBox.Show("Non ci sono giri visita programmati!", "GIRI VISITA", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            FormAbilitata(True)
        End Try
    End Sub

    ''' <summary>
    ''' Imports from head office. Receiving is refused while any row is still untransmitted (nonTX
    ''' &gt; 0), so the user must send first. bTrasferimento is raised for the duration and cleared
    ''' in Finally.
    ''' </summary>
    Private Sub Menu_RiceviDati()
        Dim risposta As Boolean
        bTrasferimento = True
        Try
            FormAbilitata(False)

            ' Prelevo il numero di dati da inviare
            Dim tutti As Integer
            Dim nonTX As Integer
            Check_Dati(tutti, nonTX)
            If nonTX = 0 Then
                risposta = (MessageBox.Show("Avviare la ricezione dati dalla sede?", "ATTENZIONE", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes)
                If risposta Then
                    ' The only call here with the fourth argument True and the first three False.
                    formImportExport_ShowDialog(False, False, False, True)
                End If
            Else
                MessageBox.Show("Sono presenti dati non ancora inviati alla sede." & vbCrLf & "Occorre effettuare l'invio, prima della ricezione dati!", "ATTENZIONE", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
                risposta = False
            End If


        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            FormAbilitata(True)
            bTrasferimento = False
        End Try
    End Sub

    ''' <summary>
    ''' SOSPESI command: opens formCreditori only after the start-of-day check passes.
    ''' </summary>
    Private Sub Menu_Incassi()
        Try
            FormAbilitata(False)
            If Check_di_InizioGiorno() Then
                formCreditori_ShowDialog()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            FormAbilitata(True)
        End Try
    End Sub

    Private Sub Menu_Integrazione()
        Try
            FormAbilitata(False)
            Me.panelElabora.Visible = True
            Me.panelElabora.BringToFront()
            Gestione_Integrazione()
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Me.panelElabora.Visible = False
            Me.panelElabora.SendToBack()
            FormAbilitata(True)
        End Try
    End Sub

    Private Sub Menu_Inventario()
        Try
            FormAbilitata(False)
            Me.panelElabora.Visible = True
            Me.panelElabora.BringToFront()
            Gestione_Inventario()
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Me.panelElabora.Visible = False
            Me.panelElabora.SendToBack()
            FormAbilitata(True)
        End Try
    End Sub

    Private Sub Menu_Riordino()
        Try
            FormAbilitata(False)
            Me.panelElabora.Visible = True
            Me.panelElabora.BringToFront()
            Gestione_Riordino()
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Me.panelElabora.Visible = False
            Me.panelElabora.SendToBack()
            FormAbilitata(True)
        End Try
    End Sub

    Private Sub Menu_MovMerce()
        Try
            FormAbilitata(False)
            Me.panelElabora.Visible = True
            Me.panelElabora.BringToFront()
            Gestione_MovimentiMerce()
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Me.panelElabora.Visible = False
            Me.panelElabora.SendToBack()
            FormAbilitata(True)
        End Try
    End Sub

    ''' <summary>
    ''' The expense note opens only after the start-of-day check passes.
    ''' </summary>
    Private Sub Menu_NotaSpese()
        Try
            FormAbilitata(False)
            If Check_di_InizioGiorno() Then
                formNotaSpese_ShowDialog()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            FormAbilitata(True)
        End Try
    End Sub

    ''' <summary>
    ''' Opens frmQuantita with no database or start-of-day check.
    ''' </summary>
    Private Sub Menu_Giacenze()
        Try
            FormAbilitata(False)
            Dim formElenco As New frmQuantita
            formElenco.ShowDialog()
            formElenco.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            FormAbilitata(True)
        End Try
    End Sub

    Private Sub Menu_Stampe()
        Try
            FormAbilitata(False)
            ' Check_DB(True) must succeed before the summary prints open. Menu_StampaGiacenze
            ' applies the same guard to the category prints.
            If Check_DB(True) Then
                formStampeRIEPILOGO_ShowDialog()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            FormAbilitata(True)
        End Try
    End Sub

    Private Sub Menu_StampaGiacenze()
        Try
            FormAbilitata(False)
            If Check_DB(True) Then
                formStampeARTICOLICATEGORIE_ShowDialog()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            FormAbilitata(True)
        End Try
    End Sub

    ''' <summary>
    ''' Opens frmAssegni in ASSEGNO CIRCOLARE mode. The grid dgAssegni is disposed before the form
    ''' itself.
    ''' </summary>
    Private Sub Menu_AssegniCircolari()
        Try
            FormAbilitata(False)
            Dim formElenco As New frmAssegni(0, "ASSEGNO CIRCOLARE", 0)
            formElenco.ShowDialog()
            formElenco.dgAssegni.Dispose()
            formElenco.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            FormAbilitata(True)
        End Try
    End Sub

    ''' <summary>
    ''' Handles both VENDITE and ORDINI. It uses the same checks and head-office message as
    ''' Menu_GiriVisita, but opens the customer list without requiring any programmed rounds.
    ''' </summary>
    Private Sub Menu_Vendite()
        Try
            FormAbilitata(False)
            If Check_di_InizioGiorno() AndAlso Check_GestioneBollaXE(True) Then
                If Trim(gMessaggioAgente) <> "" Then
                    MessageBox.Show(gMessaggioAgente, "MESSAGGIO DALLA SEDE!!!", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                End If
                formClienti_ShowDialog()
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            FormAbilitata(True)
        End Try
    End Sub


    Private Sub frmMenu_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated, Me.Shown
        ' The splash is hidden on the first activation. The device info is refreshed on every
        ' activation and when the menu is first shown (Mono may raise no Activated for it).
        If (mfSplash.Visible) Then
            mfSplash.Visible = False
        End If

        InformazioniPalmare()
    End Sub

    Private Sub frmMenu_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Cancel is always set, so the framework never closes the window itself. GestioneChiusura
        ' disposes the form when the exit is confirmed, and its return value is not used here.
        e.Cancel = True

        GestioneChiusura()
    End Sub
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' Enter reaches frmMenu_KeyPress, as on the handheld, instead of clicking the focused slot.
        If keyData = Keys.Enter Then
            frmMenu_KeyPress(Me, New KeyPressEventArgs(ChrW(13)))
            Return True
        End If
        ' Every key other than Enter keeps the default dialog-key handling.
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    Private Sub frmMenu_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' Keys map to slots by character code. Codes 49-52 are the digits 1-4 for slots 1-4, while
        ' 48 (digit 0) and 27 (Esc) both go to slot 5. A key whose slot button is disabled does
        ' nothing but is still marked handled.
        Select Case Asc(e.KeyChar)
            Case 27
                e.Handled = True
                If Me.btnVoce5.Enabled = True Then
                    GestoreMenu(Me.btnVoce5.Tag.ToString)
                End If
            Case 13
                e.Handled = True

                Dim p As Point
                p.X = 5
                p.Y = 5

                ' While the context menu is open, Pulsanti_Click ignores button and picture clicks.
                Me.bMenuContestualeAttivo = True
                Me.CM.Show(Me, p)
                Me.bMenuContestualeAttivo = False

            Case 49
                e.Handled = True
                If Me.btnVoce1.Enabled = True Then
                    GestoreMenu(Me.btnVoce1.Tag.ToString)
                End If
            Case 50
                e.Handled = True
                If Me.btnVoce2.Enabled = True Then
                    GestoreMenu(Me.btnVoce2.Tag.ToString)
                End If
            Case 51
                e.Handled = True
                If Me.btnVoce3.Enabled = True Then
                    GestoreMenu(Me.btnVoce3.Tag.ToString)
                End If
            Case 52
                e.Handled = True
                If Me.btnVoce4.Enabled = True Then
                    GestoreMenu(Me.btnVoce4.Tag.ToString)
                End If
            Case 48
                e.Handled = True
                If Me.btnVoce5.Enabled = True Then
                    GestoreMenu(Me.btnVoce5.Tag.ToString)
                End If
        End Select
    End Sub


    ''' <summary>
    ''' Startup order: record the real width for the rotation check in frmMenu_Paint, build the
    ''' contextual items and the ROOT slots, then call Start. Both menus are built from
    ''' gTipoGestione as it stands before Start calls GetTipoGestioneFromDB.
    ''' </summary>
    Private Sub frmMenu_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        mWidth = Screen.PrimaryScreen.Bounds.Width

        Dim Tipogestione As String = gTipoGestione

        CaricaMenuContestuale("ROOT", Tipogestione, Me.CM.MenuItems)
        CaricaMenu("ROOT", Tipogestione)

        Start()

        ' Slot 5 takes the initial focus; InformazioniPalmare sets it again on every refresh.
        Me.btnVoce5.Focus()


    End Sub


    ''' <summary>
    ''' Only direct children of the form whose type is exactly Button or Panel are toggled.
    ''' GetType.Equals does not match derived types, and controls inside a panel follow their
    ''' panel's Enabled state. The refresh timer is switched together with them, so
    ''' InformazioniPalmare does not fire while a dialog is open.
    ''' </summary>
    Private Sub FormAbilitata(ByVal Abilitata As Boolean)
        Dim ctl As Control

        For Each ctl In Me.Controls
            If ctl.GetType.Equals(GetType(Button)) Or ctl.GetType.Equals(GetType(Panel)) Then
                ctl.Enabled = Abilitata
            End If
        Next
        Me.TimerRefresh.Enabled = Abilitata
    End Sub

    ''' <summary>
    ''' Prints and confirms the latest integration load document (type 11). It creates a first one
    ''' when none exists, then decides from gUltimaBollaXE and the Stampato flag whether to print,
    ''' reprint or do nothing. Conferma_BollaXE runs only when bInitMascheraInSessioneStampa is set
    ''' and no print attempt failed.
    ''' </summary>
    Private Sub BollaXE()

        Dim bOK As Boolean
        Dim bStampa As Boolean

        ' The whole feature is off in management type "P", when document type 11 is disabled, or
        ' when gGestioneBollaXE is NO.
        If (gTipoGestione = "P") Or (gTipoDocumento(11).Abilitato = False) Or (gGestioneBollaXE = gBollaXE.NO) Then
            Return
        End If

        If Check_DB(True) = False Then
            Return
        End If

        If Check_di_InizioGiorno() = False Then
            Return
        End If

        Dim TipoDocumento As String
        Dim DocINT As Integer
        TipoDocumento = gTipoDocumento(11).Sigla

        ' A 0 from UltimoDocINTEGRAZIONE is treated as "no document", and Genera_PrimaBollaXE is
        ' then asked to create one. If it still yields 0, only a warning is shown.
        DocINT = UltimoDocINTEGRAZIONE()

        bStampa = False
        bOK = False

        If DocINT = 0 Then
            DocINT = Genera_PrimaBollaXE()
        End If

        If DocINT = 0 Then
            MessageBox.Show("Nessun documento di INTEGRAZIONE CARICO presente!", "STAMPA BOLLA XE", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        Else
            Dim bInitMascheraInSessioneStampa As Boolean = False
            bStampa = False
            bOK = False
            ' The id is compared with gUltimaBollaXE. For example, with gUltimaBollaXE 40, a
            ' DocINT of 42 takes this branch and a DocINT of 40 takes the ElseIf below. An id
            ' below 40 matches neither branch, so bOK stays False and nothing happens.
            If (DocINT > 0) And (DocINT > gUltimaBollaXE) Then
                ' Stampa incrementale
                ' ==========================
                If ChkNull(EseguiSQL("SELECT Stampato FROM DocumentiTeste WHERE DocumentoTesta = " & DocINT, True), False) Then
                    bOK = (MessageBox.Show("Ristampare BOLLA XE?", "RISTAMPA BOLLA XE", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes)
                    bInitMascheraInSessioneStampa = True
                Else
                    If gSaltaBollaXE = False Then
                        bOK = (MessageBox.Show("Stampare BOLLA XE?", "STAMPA BOLLA XE", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes)
                        bInitMascheraInSessioneStampa = bOK
                    Else
                        bOK = True
                        bInitMascheraInSessioneStampa = True
                    End If
                End If
            ElseIf (DocINT > 0) And (DocINT = gUltimaBollaXE) Then
                bOK = (MessageBox.Show("Ristampare BOLLA XE?", "RISTAMPA BOLLA XE", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes)
                bInitMascheraInSessioneStampa = False
            End If

            ' A failed or cancelled print (formSTAMPA_ShowDialog returning False) exits before
            ' Conferma_BollaXE. gSaltaBollaXE treats the print as done without opening the dialog.
            If bOK Then
                If gSaltaBollaXE = False Then
                    bStampa = formSTAMPA_ShowDialog(TipoDocumento, DocINT, 0)
                    If Not bStampa Then
                        Exit Sub
                    End If
                Else
                    bStampa = True
                End If
            End If

            If bInitMascheraInSessioneStampa Then
                Conferma_BollaXE(DocINT)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Refreshes the status strip: the battery bar and icon, the printer icon and name, the date
    ''' and the agent. It also shows the panel that matches the current orientation. It is called on
    ''' activation, by the timer, on rotation, after a printer switch and after leaving the
    ''' settings.
    ''' </summary>
    Private Sub InformazioniPalmare()
        Dim BatteriaPercentuale As Double
        Dim AlimentazioneEsterna As Boolean = False

        ' Batteria - barra progresso
        BatteriaPercentuale = GetBatteryStatus(AlimentazioneEsterna)

        ' Each indicator exists twice, with a V and an O suffix; both copies are updated, and the
        ' orientation test below decides which panel is visible. The bars start at 1, which is why
        ' GetBatteryStatus maps 0 to 1.
        prgBatteriaV.Minimum = 1
        prgBatteriaV.Maximum = 100
        prgBatteriaV.Value = BatteriaPercentuale

        prgBatteriaO.Minimum = 1
        prgBatteriaO.Maximum = 100
        prgBatteriaO.Value = BatteriaPercentuale

        ' Mains power takes precedence over the charge level; otherwise any value below 20 shows
        ' the low-battery icon. For example, 15% on battery gives BatteriaBassa, while 15% on
        ' mains gives BatteriaAlimentata. The 32 files are used when cApp(Me) reports ALTO, and
        ' the 16 files otherwise. Every call loads new bitmaps from disk.
        If AlimentazioneEsterna Then
            If cApp(Me) = ApparatoTipo.ALTO Then
                pbBatteriaV.Image = New Bitmap(IO.Path.Combine(gAppPath, "Immagini", "BatteriaAlimentata32.png"))
                pbBatteriaO.Image = New Bitmap(IO.Path.Combine(gAppPath, "Immagini", "BatteriaAlimentata32.png"))
            Else
                pbBatteriaV.Image = New Bitmap(IO.Path.Combine(gAppPath, "Immagini", "BatteriaAlimentata16.png"))
                pbBatteriaO.Image = New Bitmap(IO.Path.Combine(gAppPath, "Immagini", "BatteriaAlimentata16.png"))
            End If
        Else
            If BatteriaPercentuale < 20 Then
                If cApp(Me) = ApparatoTipo.ALTO Then
                    pbBatteriaV.Image = New Bitmap(IO.Path.Combine(gAppPath, "Immagini", "BatteriaBassa32.png"))
                    pbBatteriaO.Image = New Bitmap(IO.Path.Combine(gAppPath, "Immagini", "BatteriaBassa32.png"))
                Else
                    pbBatteriaV.Image = New Bitmap(IO.Path.Combine(gAppPath, "Immagini", "BatteriaBassa16.png"))
                    pbBatteriaO.Image = New Bitmap(IO.Path.Combine(gAppPath, "Immagini", "BatteriaBassa16.png"))
                End If
            Else
                If cApp(Me) = ApparatoTipo.ALTO Then
                    pbBatteriaV.Image = New Bitmap(IO.Path.Combine(gAppPath, "Immagini", "Batteria32.png"))
                    pbBatteriaO.Image = New Bitmap(IO.Path.Combine(gAppPath, "Immagini", "Batteria32.png"))
                Else
                    pbBatteriaV.Image = New Bitmap(IO.Path.Combine(gAppPath, "Immagini", "Batteria16.png"))
                    pbBatteriaO.Image = New Bitmap(IO.Path.Combine(gAppPath, "Immagini", "Batteria16.png"))
                End If
            End If
        End If

        If cApp(Me) = ApparatoTipo.ALTO Then
            pbStampanteV.Image = New Bitmap(IO.Path.Combine(gAppPath, "Immagini", "Stampa32.png"))
            pbStampanteO.Image = New Bitmap(IO.Path.Combine(gAppPath, "Immagini", "Stampa32.png"))
        Else
            pbStampanteV.Image = New Bitmap(IO.Path.Combine(gAppPath, "Immagini", "Stampa16.png"))
            pbStampanteO.Image = New Bitmap(IO.Path.Combine(gAppPath, "Immagini", "Stampa16.png"))
        End If
        ' gBTPrinterAttiva is shown as-is; CambiaStampante switches it between "AUTO" and "SEDE".
        lbStampanteAttivaV.Text = gBTPrinterAttiva
        lbStampanteAttivaO.Text = gBTPrinterAttiva

        lbStatoApplicazioneV.Text = ""
        lbStatoApplicazioneO.Text = ""

        ' Form in Verticale/Orizzontale
        If Screen.PrimaryScreen.Bounds.Width >= Screen.PrimaryScreen.Bounds.Height Then
            Me.panelInfoO.Visible = True
            Me.panelInfoV.Visible = False
        Else
            Me.panelInfoO.Visible = False
            Me.panelInfoV.Visible = True
        End If

        btnDataV.Text = Today.ToShortDateString
        btnDataO.Text = Today.ToShortDateString
        ' Agent data are read only over an open gConn. Otherwise the business name is cleared, and
        ' only gCodAgente is shown.
        If gConn.State = ConnectionState.Open Then
            GetDatiAgente()
        Else
            gAgenteRagSociale = ""
        End If
        ' PadRight(20).Substring(0, 20) makes any name exactly 20 characters long before Trim. A
        ' 25-character name is therefore cut to its first 20, and a short name comes back without
        ' padding.
        lbAgenteV.Text = gCodAgente & " " & gAgenteRagSociale.PadRight(20).Substring(0, 20).Trim()
        lbAgenteO.Text = gCodAgente & " " & gAgenteRagSociale.PadRight(20).Substring(0, 20).Trim()

        btnVoce5.Focus()
    End Sub

    ''' <summary>
    ''' Reads the charge through GetSystemPowerStatusEx and, when that works, refines it with
    ''' GetSystemPowerStatusEx2. AlimentazioneEsterna is only ever set to True here, so the caller
    ''' must pass it in as False.
    ''' </summary>
    Private Function GetBatteryStatus(ByRef AlimentazioneEsterna As Boolean) As Double
        Dim sysPwrStatusEx As New SYSTEM_POWER_STATUS_EX
        Dim SysPwrStatusEx2 As New SYSTEM_POWER_STATUS_EX2
        Dim rc As UInteger
        Dim battery As Double = -1

        rc = GetSystemPowerStatusEx(sysPwrStatusEx, False)
        ' A return of 1 from the Ex call means the structure was filled.
        If rc = 1 Then
            battery = sysPwrStatusEx.BatteryLifePercent
            If sysPwrStatusEx.ACLineStatus = 1 Then AlimentazioneEsterna = True
        End If

        ' The Ex2 call is tried only after the Ex call succeeded. Its reading replaces the first
        ' one only when it reports having filled the whole structure, that is, when it returns the
        ' structure size.
        If battery >= 0 Then
            rc = GetSystemPowerStatusEx2(SysPwrStatusEx2, CType(Marshal.SizeOf(SysPwrStatusEx2), UInteger), False)
            If rc = Marshal.SizeOf(SysPwrStatusEx2) Then
                battery = SysPwrStatusEx2.BatteryLifePercent
                If SysPwrStatusEx2.ACLineStatus = 1 Then AlimentazioneEsterna = True
            End If
        End If

        If battery = 0 Then
            ' Visualizza dal valore 1
            battery = 1
        End If

        ' For example, a reading of 150 is shown as 100.
        If battery > 100 Then
            ' Inesistente se conosciuto il valore percentuale!!! (185)
            battery = 100
        End If

        ' Returns -1 when GetSystemPowerStatusEx fails, otherwise a value from 1 to 100.
        Return battery
    End Function

    ''' <summary>
    ''' Fills one slot. An empty Comando hides the button, picture and label and clears the tags and
    ''' image, which is how a level leaves a slot unused. Otherwise the button and the picture
    ''' receive the same tag, with "|password" appended when a password is set, so clicking either
    ''' one runs the same command through GestoreMenu. The label only changes visibility; its text
    ''' is not set here.
    ''' </summary>
    Private Sub ImpostaVoceMenu(ByVal Pulsante As Button, ByVal Immagine As PictureBox, ByVal Etichetta As Label, ByVal Comando As String, ByVal Titolo As String, ByVal FileImmagine As String, ByVal Password As String)
        Try
            If Comando = "" Then
                Pulsante.Visible = False
                Pulsante.Text = ""
                Pulsante.Tag = Comando

                Immagine.Visible = False
                Immagine.Image = Nothing
                Immagine.Tag = Comando

                Etichetta.Visible = False
            Else
                Pulsante.Visible = True
                Pulsante.Text = Titolo
                Pulsante.Tag = Comando
                If Password > "" Then
                    Pulsante.Tag = Pulsante.Tag & "|" & Password
                End If

                Immagine.Visible = True
                ' The path is gAppPath concatenated directly with the Immagine attribute, so the
                ' attribute must start with a path separator. A missing file throws, and the
                ' exception is reported by the catch below.
                Immagine.Image = New Bitmap(gAppPath & FileImmagine)
                Immagine.Tag = Comando
                If Password > "" Then
                    Immagine.Tag = Immagine.Tag & "|" & Password
                End If

                Etichetta.Visible = True
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the contextual items for one level, recursing into containers. An item is included
    ''' when its Livello matches, its Versione contains the management type, its Comando is not
    ''' empty, and Contestuale is "S". For example, Versione "PV" is included for both "P" and "V".
    ''' </summary>
    Private Sub CaricaMenuContestuale(ByVal Livello As String, ByVal Versione As String, ByVal Menu As Menu.MenuItemCollection)
        Dim Password As String = ""

        ' The collection is cleared first, so a reload replaces the items instead of appending to
        ' them.
        Menu.Clear()

        Try
            Dim doc As XDocument = XDocument.Load(mFileMenu)

            Dim mVoci As IEnumerable(Of XElement) = doc.Descendants("VOCE")
            For Each child As XElement In mVoci
                If child.Attribute("Livello").Value = Livello Then
                    If child.Attribute("Versione").Value.Contains(Versione) And _
                        child.Attribute("Comando").Value <> "" And _
                        child.Attribute("Contestuale").Value = "S" Then

                        Password = ""
                        ' A missing Password attribute makes Attribute return Nothing, so reading
                        ' .Value throws. Here that silently counts as no password, whereas
                        ' CaricaMenu shows a warning in the same case.
                        Try
                            Password = child.Attribute("Password").Value
                        Catch ex As Exception
                            Password = ""
                        End Try
                        ' The item text is the element's text content, and the Tag uses the same
                        ' COMMAND|password format as the slots.
                        Dim mi As New LANTAVIAMenuItem
                        mi.Text = child.Value
                        mi.Tag = child.Attribute("Comando").Value
                        If Password > "" Then
                            mi.Tag = mi.Tag & "|" & Password
                        End If

                        ' Container items get the click handler too, so choosing a container runs
                        ' its own command in GestoreMenu as well.
                        AddHandler mi.Click, AddressOf MenuContestuale_Click

                        ' A container's children are the VOCE elements whose Livello equals its
                        ' Comando. For example, an item with Comando "STAMPE" and Contenitore "S"
                        ' collects every element with Livello "STAMPE" into its own MenuItems.
                        If child.Attribute("Contenitore").Value = "S" Then
                            CaricaMenuContestuale(child.Attribute("Comando").Value, Versione, mi.MenuItems)
                        End If
                        ' Items are added after their children are built, in document order.
                        Menu.Add(mi)
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Fills the five slots for one level. An element is used when its Versione contains the
    ''' management type and its Livello matches exactly.
    ''' </summary>
    Private Sub CaricaMenu(ByVal Livello As String, ByVal Versione As String)
        Dim Password As String = ""

        ' Only the Password read below is guarded. A missing Versione, Livello, Sequenza, Comando
        ' or Immagine attribute throws out of this method to the caller.
        Dim doc As XDocument = XDocument.Load(mFileMenu)

        Dim mVoci As IEnumerable(Of XElement) = doc.Descendants("VOCE")
        For Each child As XElement In mVoci
            If child.Attribute("Versione").Value.Contains(Versione) And child.Attribute("Livello").Value = Livello Then

                Password = ""
                Try
                    Password = child.Attribute("Password").Value
                Catch ex As Exception
                    MessageBox.Show("File VociMenù non aggiornato. Manca nuovo attributo: Password", "Dorvalin")
                    Password = ""
                End Try

                ' Sequenza 1-5 selects the slot, and the title takes DesLivello from the slot 1
                ' element. A slot with no matching element for this level keeps what the previous
                ' level put there. Each level therefore needs entries for all five sequences,
                ' using an empty Comando to hide a slot.
                If child.Attribute("Sequenza").Value = "1" Then
                    ImpostaVoceMenu(Me.btnVoce1, Me.pbVoce1, Me.lbVoce1, child.Attribute("Comando").Value, child.Value, child.Attribute("Immagine").Value, Password)
                    lbTitolo.Text = "Dorvalin " & child.Attribute("DesLivello").Value
                End If
                If child.Attribute("Sequenza").Value = "2" Then
                    ImpostaVoceMenu(Me.btnVoce2, Me.pbVoce2, Me.lbVoce2, child.Attribute("Comando").Value, child.Value, child.Attribute("Immagine").Value, Password)
                End If
                If child.Attribute("Sequenza").Value = "3" Then
                    ImpostaVoceMenu(Me.btnVoce3, Me.pbVoce3, Me.lbVoce3, child.Attribute("Comando").Value, child.Value, child.Attribute("Immagine").Value, Password)
                End If
                If child.Attribute("Sequenza").Value = "4" Then
                    ImpostaVoceMenu(Me.btnVoce4, Me.pbVoce4, Me.lbVoce4, child.Attribute("Comando").Value, child.Value, child.Attribute("Immagine").Value, Password)
                End If
                If child.Attribute("Sequenza").Value = "5" Then
                    ImpostaVoceMenu(Me.btnVoce5, Me.pbVoce5, Me.lbVoce5, child.Attribute("Comando").Value, child.Value, child.Attribute("Immagine").Value, Password)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Buttons and pictures of all five slots share this handler; the Tag on the sender carries the
    ''' command.
    ''' </summary>
    Private Sub Pulsanti_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbVoce1.Click, pbVoce2.Click, pbVoce3.Click, pbVoce4.Click, pbVoce5.Click, btnVoce1.Click, btnVoce2.Click, btnVoce3.Click, btnVoce4.Click, btnVoce5.Click
        If Me.bMenuContestualeAttivo = False Then
            GestoreMenu(CType(sender, Control).Tag.ToString)
        End If
    End Sub

    Private Sub MenuContestuale_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Runs the chosen command, then lowers bMenuContestualeAttivo so the slots respond to
        ' clicks again.
        GestoreMenu(CType(sender, LANTAVIAMenuItem).Tag.ToString)
        Me.bMenuContestualeAttivo = False
    End Sub

    ''' <summary>
    ''' Switching printers by tapping the icon works only when gCambiaStampante is set.
    ''' </summary>
    Private Sub pbStampante_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbStampanteV.Click, pbStampanteO.Click
        If gCambiaStampante Then
            CambiaStampante()
        End If
    End Sub

    ''' <summary>
    ''' Toggles the active printer: "SEDE" becomes "AUTO", and any other value becomes "SEDE". Both
    ''' branches set gBTPrinterGV and gBTPrinterFG to the same pair and reset
    ''' cApp.StampanteSelezionata to -1. InformazioniPalmare then shows the new name.
    ''' </summary>
    Private Sub CambiaStampante()
        If gBTPrinterAttiva = "SEDE" Then
            gBTPrinterGV = "AUTO"
            gBTPrinterFG = "SEDE"
            gBTPrinterAttiva = "AUTO"
            cApp.StampanteSelezionata = -1
        Else
            gBTPrinterGV = "AUTO"
            gBTPrinterFG = "SEDE"
            gBTPrinterAttiva = "SEDE"
            cApp.StampanteSelezionata = -1
        End If
        InformazioniPalmare()
    End Sub

    ''' <summary>
    ''' Rotation is detected as a change of screen width between paints. For example, going from 480
    ''' to 800 stores 800 and refreshes the indicators, while later paints at 800 do nothing.
    ''' </summary>
    Private Sub frmMenu_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        If Screen.PrimaryScreen.Bounds.Width <> mWidth Then
            mWidth = Screen.PrimaryScreen.Bounds.Width
            InformazioniPalmare()
        End If
    End Sub

    ''' <summary>
    ''' Runs whenever the window is asked to close. It requires the password dialog to succeed, then
    ''' asks whether to exit; if not, it offers the settings. It returns True, after disposing the
    ''' form, only when the user exits directly or the settings dialog returns True.
    ''' </summary>
    Private Function GestioneChiusura() As Boolean
        Dim Uscita As Boolean
        Dim OK As Boolean

        Try
            Uscita = False
            pOnClosing = True
            ' The timer is stopped for the whole procedure and restarted in Finally only when the
            ' form stays open.
            TimerRefresh.Enabled = False
            Try
                FormAbilitata(False)
                Dim PasswordDigitata As String = ""
                OK = formPASSWORD_ShowDialog(PasswordDigitata, True)
            Catch ex As Exception
                ' A failure inside the password dialog counts as a refused password. The catch
                ' also closes, disposes and clears formSETUP when it is set.
                MsgBox(ex.Message)
                OK = False
                If Not formSETUP Is Nothing Then
                    formSETUP.Close()
                    formSETUP.Dispose()
                    formSETUP = Nothing
                End If
            Finally
                FormAbilitata(True)
            End Try

            If OK Then
                If MessageBox.Show("Si desidera uscire dall'applicazione?", gAppName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    Uscita = True
                Else
                    If MessageBox.Show("Accedere ai SETTAGGI?", gAppName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        ' A True from the settings dialog ends the application too. A False result
                        ' refreshes the indicators and the rounds count before returning to the
                        ' menu.
                        OK = formSETTAGGI_ShowDialog()
                        If OK Then
                            Uscita = True
                        Else
                            InformazioniPalmare()
                            Check_GiriVisitaAgente()
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Uscita = False
            MessageBox.Show("Gestione Chiusura. Errore: " & ex.Message)
        Finally
            ' Exiting disposes the form rather than closing it, because a Close would raise
            ' Closing and be cancelled again.
            If Uscita Then
                Me.Dispose()
            Else
                TimerRefresh.Enabled = True
                pOnClosing = False
                Me.Focus()
            End If

            GestioneChiusura = Uscita
        End Try
    End Function


    ''' <summary>
    ''' Counts the agent's rows in Giri and caches the result in pGiriVisita.
    ''' </summary>
    Private Function Check_GiriVisitaAgente() As Boolean
        Dim TotRighe As Integer
        ' Controllo che nella tabella GIRI VISITA ci sia almeno un Giro
        TotRighe = CInt(ChkNull(EseguiSQL("SELECT COUNT(*) AS Num FROM Giri WHERE Agente = " & gAgente, True), 0))
        pGiriVisita = (TotRighe > 0)
        Return pGiriVisita
    End Function

    ''' <summary>
    ''' Shows the form disabled and lets it paint through DoEvents. It then loads the document types
    ''' and the management type from the database, counts the rounds, and starts the timer before
    ''' enabling input.
    ''' </summary>
    Private Sub Start()

        Dim ReInvioNecessario As Boolean = False
        Me.Visible = True
        Me.Enabled = False
        System.Windows.Forms.Application.DoEvents()
        GetTipiDocumentiFromDB()
        GetTipoGestioneFromDB()

        Check_GiriVisitaAgente()

        ' Attivo il timer
        Me.TimerRefresh.Enabled = True

        Me.Enabled = True
    End Sub
    ''' <summary>
    ''' Counts the rows to export. TotRighe sums the COUNT(*) results of the up to two queries built
    ''' by PreparaQuery_Export, and TotRigheNonTX repeats them with " AND InHost = 0" appended. For
    ''' example, counts of 5 and 3 give TotRighe 8, and if 2 and 0 of those are untransmitted,
    ''' TotRigheNonTX is 2. An empty query string is skipped. The appended clause needs each query
    ''' to end with a WHERE condition.
    ''' </summary>
    Private Sub Check_Dati(ByRef TotRighe As Integer, ByRef TotRigheNonTX As Integer, Optional ByVal SoloRiordino As Boolean = False)
        Dim sel1 As String
        Dim sel2 As String
        Dim sSQL As String
        Dim sqlAppend As String

        TotRighe = 0
        TotRigheNonTX = 0
        sqlAppend = " AND InHost = 0"

        ' Preparazione selezioni e conteggio NON Inviati
        PreparaQuery_Export(SoloRiordino, "COUNT(*) AS Num", sel1, sel2)

        If sel1 <> "" Then
            TotRighe = CInt(ChkNull(EseguiSQL(sel1, True), 0))
        End If
        If sel2 <> "" Then
            TotRighe = CInt(TotRighe + ChkNull(EseguiSQL(sel2, True), 0))
        End If

        If sel1 <> "" Then
            sSQL = sel1 & sqlAppend
            TotRigheNonTX = CInt(ChkNull(EseguiSQL(sSQL, True), 0))
        End If
        If sel2 <> "" Then
            sSQL = sel2 & sqlAppend
            TotRigheNonTX = CInt(TotRigheNonTX + ChkNull(EseguiSQL(sSQL, True), 0))
        End If

    End Sub


    ''' <summary>
    ''' Opens the integration load document (type 11) for editing. It applies the same guards as
    ''' BollaXE plus Check_GestioneBollaXE, creates the first document when none exists, and decides
    ''' between a new document and the existing one.
    ''' </summary>
    Private Sub Gestione_Integrazione()
        Dim bOK As Boolean
        Dim nDocIntegrazione As Integer
        Dim bNewDoc As Boolean
        Dim NumeroDocumento As Integer
        Dim InHost As Boolean
        Dim TipoDocumento As String

        If (gTipoGestione = "P") Or (gTipoDocumento(11).Abilitato = False) Or (gGestioneBollaXE = gBollaXE.NO) Then
            Return
        End If

        If Check_DB(True) = False Then
            Return
        End If

        If Check_di_InizioGiorno() = False Then
            Return
        End If

        If Check_GestioneBollaXE(True) = False Then
            Return
        End If

        Try
            bOK = False
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            TipoDocumento = gTipoDocumento(11).Sigla

            ' Lettura di Data e ora di Export
            Dim strSQL As String
            Dim ds As DataSet

            ' Leggo il Documento INTEGRAZIONE CARICO, 
            ' che ha data/ora di EXPORT INSERIMENTO MODIFICA SUCCESSIVI A DATA/ORA EXPORT
            nDocIntegrazione = UltimoDocINTEGRAZIONE()
            ' Preparo/carico la Maschera e metto in Sessione Import il nuovo DOC.
            If nDocIntegrazione = 0 Then
                ' Cerca Copia DI un ORDINE/VENDITA/NOTA CREDITO, genera il DOCUMENTO INTEGRAZIONE CARICO con le stesse righe, o quasi, 
                ' ma in qta aumentate di 1/3 o min 1, arrotondato per eccesso.
                nDocIntegrazione = Genera_PrimaBollaXE()
                ' The wait cursor is set again after Genera_PrimaBollaXE returns, so it shows
                ' during the query below whatever that call left.
                Cursor.Current = Cursors.WaitCursor
                Cursor.Show()
            End If

            ' A missing document, or one equal to gUltimaBollaXE, opens a new document (id -1,
            ' number 0). An id above gUltimaBollaXE reopens that document. An id below it matches
            ' neither branch, and nothing opens.
            If nDocIntegrazione = 0 OrElse (nDocIntegrazione > 0 AndAlso nDocIntegrazione = gUltimaBollaXE) Then
                nDocIntegrazione = -1
                NumeroDocumento = 0
                bNewDoc = True
                InHost = True
                bOK = True

            ElseIf nDocIntegrazione > 0 AndAlso nDocIntegrazione > gUltimaBollaXE Then
                ' Caso NORMALE!!! (E' ultimo, ma precedente a Data/ora di Export Inserimento o Modifica)
                strSQL = "SELECT DocumentoTesta, NumeroDocumento, InHost FROM DocumentiTeste WHERE DocumentoTesta = " & nDocIntegrazione
                ds = New DataSet
                FillDataSet(ds, strSQL, "Integrazione")
                ' If the row is not found, bOK stays False and no document mask is opened.
                If ds.Tables("Integrazione").Rows.Count > 0 Then
                    nDocIntegrazione = CInt(ChkNull(ds.Tables("Integrazione").Rows(0)("DocumentoTesta"), -1))
                    NumeroDocumento = CInt(ChkNull(ds.Tables("Integrazione").Rows(0)("NumeroDocumento"), 0))
                    bNewDoc = False
                    ' The InHost variable holds the negation of the stored flag, so an already
                    ' transmitted document is passed as False. It is passed in the same position
                    ' where Gestione_DocumentoMagazzino passes bDocEnabled.
                    InHost = Not CBool(ChkNull(ds.Tables("Integrazione").Rows(0)("InHost"), False))
                    bOK = True
                End If
                ds = Nothing
            End If

            If bOK Then
                 LoadDocumentiCliente(0, nDocIntegrazione, TipoDocumento)
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
            bOK = False
        Finally
            Cursor.Current = Cursors.Default
            Cursor.Show()

            ' The mask is opened in Finally, after the cursor is restored, and only when
            ' LoadDocumentiCliente completed without an exception.
            If bOK Then
                InsMod_Documento(bNewDoc, TipoDocumento, nDocIntegrazione, NumeroDocumento, -1, "", InHost, 0, 0, "+")
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Opens the single inventory adjustment document (type 13). It needs the database, the
    ''' start-of-day check, the BollaXE check, gFineGiorno True and, when one is configured, the
    ''' warehouse password.
    ''' </summary>
    Private Sub Gestione_Inventario()
        Dim password As String
        If gTipoDocumento(13).Abilitato = False Then
            Return
        End If

        If Check_DB(True) = False Then
            Return
        End If

        If Check_di_InizioGiorno() = False Then
            Return
        End If

        If Check_GestioneBollaXE(True) = False Then
            Return
        End If

        ' gFineGiorno is set by Check_FineGiorno, which runs in this form only during the full
        ' send. Until the summary prints are done, inventory stays blocked.
        If gFineGiorno = False Then
            MessageBox.Show("Effettuare le STAMPE di RIEPILOGO!", "RETTIFICHE d'INVENTARIO", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
            Return
        End If

        ' Richiesta Password
        If gPWMagProtetto > "" Then
            ' When gPWMagProtetto is set, the dialog must succeed and the typed value must equal
            ' either gPWMagProtetto or gPWAdmin; any other value exits without a message.
            Dim perm As Boolean
            perm = formPASSWORD_ShowDialog(password, False)
            If Not perm OrElse (password <> gPWMagProtetto And password <> gPWAdmin) Then
                Exit Sub
            End If
        End If

        ' DocumentoUnico True reuses the one existing inventory document when there is one.
        Gestione_DocumentoMagazzino(gTipoDocumento(13).Sigla, gTD.INVENTARIO, True, "")

    End Sub

    ''' <summary>
    ''' With gStampaRiordino equal to 1 this command only prints, after a confirmation. Otherwise it
    ''' opens the single document of the type flagged RabboccoCamion, subject to the type 10 and
    ''' management type guards.
    ''' </summary>
    Private Sub Gestione_Riordino()

        If gStampaRiordino = 1 Then
            If MessageBox.Show("Avviare la stampa Riordino?", "Stampa Riordino", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                System.Windows.Forms.Application.DoEvents()
                Dim r As Boolean
                r = StampaRiepilogo(98, 0, "")
            End If
        Else
            Dim sel As String
            Dim TipoDocumentoRabbocco As String

            If (gTipoGestione = "P") Or (gTipoDocumento(10).Abilitato = False) Then
                Return
            End If

            If Check_DB(True) = False Then
                Return
            End If

            If Check_di_InizioGiorno() = False Then
                Return
            End If

            ' E' possibile fare CARICO (MM e VALORIZZARE A PREZZO ZERO)
            sel = "SELECT TipoDocumento FROM TipiDocumento WHERE RabboccoCamion <> 0"
            ' The first TipoDocumento with RabboccoCamion set is used; when none exists, the
            ' command ends without a message.
            TipoDocumentoRabbocco = ChkNull(EseguiSQL(sel, True), "")
            If TipoDocumentoRabbocco = "" Then
                Exit Sub
            End If

            Gestione_DocumentoMagazzino(TipoDocumentoRabbocco, gTD.FirstTDMag, True)
        End If

    End Sub

    ''' <summary>
    ''' Loads and opens a warehouse document of the given type. With DocumentoUnico it reuses the
    ''' first existing document of that type and locks it when already transmitted; otherwise it
    ''' always starts a new one (id -1, number 0). idxTipiDoc only supplies the description for the
    ''' warning, and the optional arguments are passed through to InsMod_Documento.
    ''' </summary>
    Private Sub Gestione_DocumentoMagazzino(ByVal TipoDocumento As String, ByVal idxTipiDoc As gTD, ByVal DocumentoUnico As Boolean, Optional ByVal InfoTestata As String = "", Optional ByVal MM_Causale As Integer = 0, Optional ByVal MM_AgenteScambio As Integer = 0, Optional ByVal MM_Segno As String = "")
        Dim nDocMagazzino As Integer
        Dim bNewDoc As Boolean
        Dim NumeroDocumento As Integer
        Dim InHost As Boolean
        Dim bLoadMaschera As Boolean
        Dim bDocEnabled As Boolean

        Try
            bLoadMaschera = False
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()

            ' Lettura di Data e ora di Export
            Dim strSQL As String
            Dim ds As DataSet

            ' Leggo il Documento di MAGAZZINO - se esiste
            ' che ha data/ora di EXPORT INSERIMENTO MODIFICA successivo a data/ora EXPORT
            nDocMagazzino = -1
            NumeroDocumento = 0
            InHost = False
            bNewDoc = True
            bDocEnabled = True

            ' Carico solo SINGOLO documento di MAGAZZINO
            If DocumentoUnico Then
                ' Single quotes in the type are doubled, so the value stays inside the SQL string
                ' literal.
                strSQL = "SELECT DocumentoTesta, NumeroDocumento, InHost FROM DocumentiTeste WHERE TipoDocumento = '" & Replace(TipoDocumento, "'", "''") & "'"
                ds = New DataSet
                FillDataSet(ds, strSQL, "DocMagUnico")
                ' Only the first row is used if several documents of the type exist.
                If ds.Tables("DocMagUnico").Rows.Count > 0 Then
                    With ds.Tables("DocMagUnico").Rows(0)
                        nDocMagazzino = CInt(ChkNull(.Item("DocumentoTesta"), -1))
                        NumeroDocumento = CInt(ChkNull(.Item("NumeroDocumento"), 0))
                        InHost = CBool(ChkNull(.Item("InHost"), False))
                        bNewDoc = False
                    End With
                End If
                ' Outside the DocumentoUnico branch InHost stays False, so a new movement document
                ' is always editable.
                bDocEnabled = Not InHost
                If Not bDocEnabled Then
                    MessageBox.Show("Il documento " & gTipoDocumento(idxTipiDoc).Descrizione & " non sarà modificabile poichè è già stato trasmesso!", gTipoDocumento(idxTipiDoc).Descrizione, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                End If
            End If

            ' nDocMagazzino is -1 when no document was found or none was looked for.
            LoadDocumentiCliente(0, nDocMagazzino, TipoDocumento)
            bLoadMaschera = True

        Catch ex As Exception
            MsgBox(ex.Message)
            bLoadMaschera = False
        Finally
            Cursor.Current = Cursors.Default
            Cursor.Show()

            ' As in Gestione_Integrazione, the mask opens from Finally only when loading
            ' succeeded, after the normal cursor is restored.
            If bLoadMaschera Then
                InsMod_Documento(bNewDoc, TipoDocumento, nDocMagazzino, NumeroDocumento, -1, InfoTestata, bDocEnabled, MM_Causale, MM_AgenteScambio, MM_Segno)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Creates a new goods movement document (type 12). After the same checks and password rule as
    ''' Gestione_Inventario, the user picks a causale in formMovMerce. Its id, description, exchange
    ''' agent and sign are then passed on.
    ''' </summary>
    Private Sub Gestione_MovimentiMerce()
        Dim password As String
        Dim perm As Boolean
        Dim MM_Causale As Integer
        Dim MM_CausaleDes As String
        Dim MM_AgenteScambio As Integer
        Dim MM_Segno As String

        If gTipoDocumento(12).Abilitato = False Then
            Return
        End If

        If Check_DB(True) = False Then
            Return
        End If

        If Check_di_InizioGiorno() = False Then
            Return
        End If

        If Check_GestioneBollaXE(True) = False Then
            Return
        End If


        ' Richiesta Password
        If gPWMagProtetto > "" Then
            perm = formPASSWORD_ShowDialog(password, False)
            If Not perm OrElse (password <> gPWMagProtetto And password <> gPWAdmin) Then
                Exit Sub
            End If
        End If

        formMovMerce_ShowDialog()
        ' A CausaleID of 0 or less means nothing was chosen, and no document is opened.
        If formMovMerce.CausaleID > 0 Then

            MM_Causale = formMovMerce.CausaleID
            MM_CausaleDes = formMovMerce.CausaleDes
            MM_AgenteScambio = formMovMerce.AgenteID
            MM_Segno = formMovMerce.Segno

            ' The causale description becomes the document's InfoTestata, and DocumentoUnico False
            ' always starts a new document.
            Gestione_DocumentoMagazzino(gTipoDocumento(12).Sigla, gTD.MOVIMENTO_MERCE, False, MM_CausaleDes, MM_Causale, MM_AgenteScambio, MM_Segno)
        End If

    End Sub

    Private Sub TimerRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerRefresh.Tick
        ' The timer is stopped while InformazioniPalmare runs, so a slow refresh cannot trigger
        ' another tick, and it is restarted afterwards.
        Me.TimerRefresh.Enabled = False

        ' Aggiorno dati
        InformazioniPalmare()

        Me.TimerRefresh.Enabled = True
    End Sub

    ''' <summary>
    ''' Serves both date buttons. After a password check it opens the date and time dialog and shows
    ''' the new date on both buttons when that dialog reports success.
    ''' </summary>
    Private Sub btnDataV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDataV.Click, btnDataO.Click
        ' Only btnDataV's Enabled state is tested, even when btnDataO was clicked.
        If Me.btnDataV.Enabled = False Then
            Return
        End If

        Dim perm As Boolean
        Dim password As String

        Try
            FormAbilitata(False)
            perm = formPASSWORD_ShowDialog(password, False)
            ' Minimo o Admin
            If perm And (password = gPWAdmin Or password = gPassword) Then
                If formDATAORA_ShowDialog(password) Then
                    Me.btnDataV.Text = Today.ToShortDateString
                    Me.btnDataO.Text = Today.ToShortDateString
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            FormAbilitata(True)
            Me.Focus()
        End Try
    End Sub


End Class
