' Shows and edits a free-text message attached to one customer, whose key comes from the public
' constructor. Load reads the customer's header fields and the message, which lives in
' ClientiAltro.Note when gUsaNoteLunghe is set and in MessaggiClienti.Messaggio otherwise. Line
' breaks are stored as "|" and shown as CR/LF. messIniziale keeps the loaded text and giaPresente
' records whether a message row existed; saving, closing and restoring all compare against or
' reuse these. The button bar and the Enter-key context menu call the same save, restore and exit
' routines.
Imports System.Data.SqlServerCe
Public Class frmMessaggiClienti


    ''' <summary>
    ''' Customer key, concatenated directly into every SQL statement this form builds.
    ''' </summary>
    Private prCliente As Integer
    ''' <summary>
    ''' Baseline for change detection: the text as loaded, or as last saved. It is compared with the
    ''' trimmed current text.
    ''' </summary>
    Private messIniziale As String
    ''' <summary>
    ''' Builds the Enter-key context menu. It is private, so it runs only through the public
    ''' constructor's Me.New() call.
    ''' </summary>
    Private Sub New()
        MyBase.New()
        InitializeComponent()
        CM = New System.Windows.Forms.ContextMenu()
        MI1 = New System.Windows.Forms.MenuItem()
        MI2 = New System.Windows.Forms.MenuItem()
        MI3 = New System.Windows.Forms.MenuItem()
        CM.MenuItems.Add(MI1)
        CM.MenuItems.Add(MI2)
        CM.MenuItems.Add(MI3)
        MI1.Text = "Salva"
        MI2.Text = "Ripristina"
        MI3.Text = "Esci"
    End Sub
    Public Sub New(ByVal pcliEnte As Integer)
        Me.New()
        prCliente = pcliEnte
    End Sub
    Private Sub frmMessaggiClienti_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        cApp.InfoTastiera(Me.LantaviaTitolo1)
    End Sub

    Private Sub MessaggiClienti_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim cmd1 As SqlCeCommand
        Dim reader As SqlCeDataReader
        cApp.PosizionaControlliCE(Me, "cMessCliente", False)
        Me.LantaviaPulsantiera1.CartellaApplicazione = gAppPath
        Me.LantaviaPulsantiera1.CorrezioneDPI = cApp(Me)
        Me.LantaviaPulsantiera1.PulsantiAbilitati = 3
        Me.LantaviaPulsantiera1.TestoPulsante01 = "Esci"
        Me.LantaviaPulsantiera1.TestoPulsante02 = "Salva"
        Me.LantaviaPulsantiera1.TestoPulsante03 = "Ripr."

        ' Shows the on-screen keyboard when the global flag is off and it is not already up.
        ' Closing toggles it off again.
        If gTastiera = False Then
            If Me.LantaviaTitolo1.TastieraAttiva = False Then
                Me.LantaviaTitolo1.AttivaTastiera()
            End If
        End If
        ' Lets pending UI work run before the blocking query.
        Application.DoEvents()
        cmd1 = gConn.CreateCommand
        If gUsaNoteLunghe Then
            cmd1.CommandText = "SELECT Codice, RagioneSociale1, Indirizzo, Localita, Provincia, Note FROM Clienti " & _
            "LEFT JOIN ClientiAltro ON Clienti.Cliente = ClientiAltro.Cliente WHERE Clienti.Cliente = " & prCliente
            cmd1.CommandType = CommandType.Text
            reader = cmd1.ExecuteReader
            ' When no customer row matches, the fields stay empty and giaPresente stays False, so
            ' a later save would INSERT.
            If reader.Read Then
                Me.cProvincia.Text = ChkNull(reader("Provincia"), "")
                Me.cIndirizzo.Text = ChkNull(reader("Indirizzo"), "")
                Me.cLocalita.Text = ChkNull(reader("Localita"), "")
                Me.cRagioneSociale1.Text = ChkNull(reader("RagioneSociale1"), "")
                Me.cCodice.Text = ChkNull(reader("Codice"), "")

                ' Because of the LEFT JOIN, a customer with no message row returns DBNull here.
                ' giaPresente then steers Salva towards INSERT rather than UPDATE/DELETE.
                If reader("Note") Is DBNull.Value Then
                    giaPresente = False
                Else
                    giaPresente = True
                End If
                ' For example, a stored "first|second" is displayed as two lines.
                Me.cMessCliente.Text = Trim(ChkNull(reader("Note"), "")).Replace("|", vbCrLf)


            End If
        Else
            cmd1.CommandText = "SELECT Codice, RagioneSociale1, Indirizzo, Localita, Provincia, Messaggio FROM Clienti " & _
            "LEFT JOIN MessaggiClienti ON Clienti.Cliente = MessaggiClienti.Cliente WHERE Clienti.Cliente = " & prCliente
            cmd1.CommandType = CommandType.Text
            reader = cmd1.ExecuteReader
            If reader.Read Then
                Me.cProvincia.Text = ChkNull(reader("Provincia"), "")
                Me.cIndirizzo.Text = ChkNull(reader("Indirizzo"), "")
                Me.cLocalita.Text = ChkNull(reader("Localita"), "")
                Me.cRagioneSociale1.Text = ChkNull(reader("RagioneSociale1"), "")
                Me.cCodice.Text = ChkNull(reader("Codice"), "")
                If reader("Messaggio") Is DBNull.Value Then
                    giaPresente = False
                Else
                    giaPresente = True
                End If
                Me.cMessCliente.Text = Trim(ChkNull(reader("Messaggio"), "")).Replace("|", vbCrLf)
            End If
        End If


        reader.Close()
        cmd1.Dispose()
        ' Taken after the "|" to CR/LF conversion, so it matches what the user sees.
        messIniziale = Me.cMessCliente.Text

        Application.DoEvents()
        Me.Enabled = True
        Me.cMessCliente.Focus()
    End Sub
    ''' <summary>
    ''' True when a message row existed at load time.
    ''' </summary>
    Dim giaPresente As Boolean = False

    ''' <summary>
    ''' Writes only in MessaggiClienti mode. An existing row with non-blank text is UPDATEd. An
    ''' existing row with blank text is DELETEd. With no row, non-blank text is INSERTed with InHost
    ''' 0, and blank text writes nothing. Text is trimmed and CR/LF turned back into "|".
    ''' </summary>
    Private Sub Salva()
        If gUsaNoteLunghe = False Then
            Dim strSQL As String

            If giaPresente Then
                If Trim(Me.cMessCliente.Text) <> "" Then
                    strSQL = "UPDATE MessaggiClienti SET Messaggio = " & DApice(Me.cMessCliente.Text.Trim).Replace(vbCrLf, "|") & " WHERE Cliente = " & prCliente
                Else
                    strSQL = "DELETE FROM MessaggiClienti WHERE Cliente = " & prCliente
                End If
                EseguiSQL(strSQL, True)
            Else
                If Trim(Me.cMessCliente.Text) <> "" Then
                    strSQL = "INSERT INTO MessaggiClienti (Agente, Cliente, Messaggio, InHost) VALUES (" & _
                    gAgente & ", " & prCliente & ", " & DApice(Me.cMessCliente.Text.Trim).Replace(vbCrLf, "|") & ", 0)"
                    EseguiSQL(strSQL, True)
                End If
            End If
            ' Resetting the baseline means the Close that follows in ChiamaSalva does not trigger
            ' the unsaved-changes prompt.
            messIniziale = Trim(Me.cMessCliente.Text)
        End If
    End Sub
    ''' <summary>
    ''' Only in MessaggiClienti mode does a changed text ask for confirmation; in Note mode closing
    ''' is never cancelled here. The keyboard toggle runs after the prompt, whatever the answer.
    ''' </summary>
    Private Sub MessaggiClienti_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If gUsaNoteLunghe = False Then
            If Trim(Me.cMessCliente.Text) <> messIniziale Then
                Dim ris As MsgBoxResult
                ris = MsgBox("Si sta uscendo senza salvare il messaggio. Uscire ?", MsgBoxStyle.YesNo)
                If ris = MsgBoxResult.Yes Then
                    e.Cancel = False
                Else
                    e.Cancel = True
                End If
            Else
                e.Cancel = False
            End If
            If gTastiera = False Then
                If Me.LantaviaTitolo1.TastieraAttiva = True Then
                    Me.LantaviaTitolo1.AttivaTastiera()
                End If
            End If
        End If

    End Sub
    Private Sub cMessCliente_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cMessCliente.KeyPress
        TastoPremuto(e)
    End Sub
    Private Sub TastoPremuto(ByRef e As System.Windows.Forms.KeyPressEventArgs)

        ' Asc of the typed character matches the Keys values for Escape (27) and Enter (13).
        Dim KeyAsc As Keys = Asc(e.KeyChar)
        Select Case KeyAsc
            Case Keys.Escape
                ' The panel is disabled while ChiamaSalva runs, so Escape is ignored during a
                ' save.
                If Me.LantaviaPulsantiera1.pnPulsanti.Enabled Then
                    e.Handled = True
                    Me.Close()
                End If

            Case Keys.Enter
                ' Enter is always consumed. With the keyboard icon hidden it opens the
                ' Salva/Ripristina/Esci menu at the text box's top-left corner. Otherwise it only
                ' hides an active on-screen keyboard.
                If Me.LantaviaTitolo1.pbTastiera.Visible = False Then
                    Dim p As Point
                    e.Handled = True
                    p.X = 0
                    p.Y = 0
                    CM.Show(Me.cMessCliente, p)
                Else
                    e.Handled = True
                    If Me.LantaviaTitolo1.TastieraAttiva = True Then
                        Me.LantaviaTitolo1.AttivaTastiera()
                    End If
                End If


        End Select
    End Sub
    Private Sub MI1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI1.Click
        ChiamaSalva()
    End Sub
    Private Sub MI2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI2.Click
        Ripristina()
    End Sub
    Private Sub MI3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI3.Click
        Esci()
    End Sub
    Private Sub LantaviaPulsantiera1_EseguiPulsante01(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante01
        Esci()
    End Sub
    Private Sub LantaviaPulsantiera1_EseguiPulsante02(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante02
        ChiamaSalva()
    End Sub
    Private Sub LantaviaPulsantiera1_EseguiPulsante03(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante03
        Ripristina()
        Me.cMessCliente.Focus()
    End Sub
    Private Sub Esci()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Saves only when the trimmed text differs from the baseline, then closes either way. In Note
    ''' mode Salva writes nothing, yet the form still closes.
    ''' </summary>
    Private Sub ChiamaSalva()
        Me.LantaviaPulsantiera1.Disabilita()
        If Trim(Me.cMessCliente.Text) <> messIniziale Then
            Salva()
            Me.Close()
        Else
            Me.Close()
        End If
        Me.LantaviaPulsantiera1.Abilita()
    End Sub
    ''' <summary>
    ''' Discards edits. After a save the baseline is the saved text, so this restores that.
    ''' </summary>
    Private Sub Ripristina()
        Me.cMessCliente.Text = messIniziale
    End Sub
    ''' <summary>
    ''' Refreshes the keyboard indicator on each key, the same call Activated makes.
    ''' </summary>
    Private Sub frmMessaggiClienti_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        cApp.InfoTastiera(Me.LantaviaTitolo1)
    End Sub
End Class
