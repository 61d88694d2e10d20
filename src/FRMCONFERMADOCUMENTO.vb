''' <summary>
''' Shows the confirmation dialog at the end of document entry. The caller sets the document
''' properties (type, number, customer, totals, payments flag) and then calls LoadMe. LoadMe fills
''' the labels, tallies the document rows, and chooses between showing collection fields for the
''' customer's open balance or just the already-collected total. The outcome goes back through the
''' shared gRisposta: Yes on confirm, No on delete or a rejected over-collection, Cancel on rework
''' or any other close. Confirming also publishes the collected amounts in gImportoMonteSospeso and
''' gImportoTicket. The check boxes and Validating handlers keep gImportoCommissione and
''' gImportoTicket in step with the two amount boxes. Number keys, menu items and buttons all funnel
''' into the same three click handlers.
''' </summary>
Public Class frmConfermaDocumento

    ''' <summary>
    ''' After the window handle is obtained and the full-screen bar drawn, sets the three menu
    ''' captions and gives the two total labels a white background.
    ''' </summary>
    Friend Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent

        ' INIZIO TEST
        Me.Capture = True  ' porta in primo piano form
        ' The handle is read while Me.Capture is True, so the window holding mouse capture is this
        ' form; capture is released only after the handle is stored.
        hWndConfermaDocumento = FullScreen.GetCapture() ' ottiene handle
        Me.Capture = False ' ripristina

        FullScreen.InitializeFullScreen(hWndConfermaDocumento) ' disegna barra
        ' FINE TEST

        MI1.Text = "Conferma documento"
        MI2.Text = "Annulla documento"
        MI3.Text = "Rielabora documento"

        lTotDocumento.BackColor = Color.White
        lIncassato.BackColor = Color.White

    End Sub

    ''' <summary>
    ''' Window handle of this form, filled in the constructor and passed to the full-screen setup.
    ''' </summary>
    Friend hWndConfermaDocumento As IntPtr
    Dim pTipoDoc As String
    Dim pNumDoc As Integer
    Dim pCliente As Integer
    Dim pRagSociale As String
    ''' <summary>
    ''' Totals arrive as strings and are converted with CDec wherever they are used, so they must
    ''' parse as decimals in the current culture.
    ''' </summary>
    Dim pTotDoc As String
    Dim pTotInc As String
    ''' <summary>
    ''' Together with gMonteSospesiSuConfermaDocumento, this decides in LoadMe whether the
    ''' collection check boxes and amount boxes are shown.
    ''' </summary>
    Private pGestionePagamenti As Boolean
    Private pProcessKey As Boolean


    Friend Property TipoDoc() As String
        Get
            Return pTipoDoc
        End Get
        Set(ByVal value As String)
            pTipoDoc = value
        End Set
    End Property


    Friend Property NumDoc() As Integer
        Get
            Return pNumDoc
        End Get
        Set(ByVal value As Integer)
            pNumDoc = value
        End Set
    End Property

    Friend Property Cliente() As Integer
        Get
            Return pCliente
        End Get
        Set(ByVal value As Integer)
            pCliente = value
        End Set
    End Property

    Friend Property RagSociale() As String
        Get
            Return pRagSociale
        End Get
        Set(ByVal value As String)
            pRagSociale = value
        End Set
    End Property

    Friend Property TotDoc() As String
        Get
            Return pTotDoc
        End Get
        Set(ByVal value As String)
            pTotDoc = value
        End Set
    End Property

    Friend Property TotInc() As String
        Get
            Return pTotInc
        End Get
        Set(ByVal value As String)
            pTotInc = value
        End Set
    End Property

    Friend Property GestionePagamenti() As Boolean
        Get
            Return pGestionePagamenti
        End Get
        Set(ByVal value As Boolean)
            pGestionePagamenti = value
        End Set
    End Property

    ''' <summary>
    ''' Hides the on-screen keypad on every activation, so it reappears only when an amount box
    ''' receives focus, then refreshes the keyboard info in the title control.
    ''' </summary>
    Private Sub frmConfermaDocumento_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        LantaviaTastierino1.Visible() = False
        Refresh()
        cApp.InfoTastiera(Me.LantaviaTitolo1)
    End Sub

    Private Sub frmConfermaDocumento_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        cApp.InfoTastiera(Me.LantaviaTitolo1)
    End Sub

    ''' <summary>
    ''' Publishes this instance in the shared formConfermaDocumento so other code can reach the open
    ''' dialog.
    ''' </summary>
    Private Sub frmConfermaDocumento_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        formConfermaDocumento = Me

    End Sub

    ''' <summary>
    ''' Must run after the properties are set, because it reads every backing field. The form stays
    ''' disabled while it fills, so no button can be pressed on half-loaded data. Unchecking the
    ''' boxes here can fire their CheckStateChanged handlers, which reset the amounts and the shared
    ''' ticket and commission values.
    ''' </summary>
    Friend Sub LoadMe()
        Me.Enabled = False
        Me.cbIncasso.Checked = False
        Me.cbTicket.Checked = False
        Me.cImporto.Text = "0,00"
        Me.cImportoTicket.Text = "0,00"

        pProcessKey = False
        'controllo sulla data
        If Check_DataeAnno() Then
            cmdConferma.Enabled = True
        Else
            cmdConferma.Enabled = False
        End If

        lData.Text = gDataDocumenti.ToShortDateString
        lTipoDoc.Text = pTipoDoc
        ' The number is shown as number/series, e.g. document 125 with agent 3 gives "125/3" and
        ' with agent 12 gives "125/C".
        lNumDoc.Text = CStr(pNumDoc) & "/" & Serie(gAgente)
        lRagioneSociale1.Text = pRagSociale
        lTipoPag.Text = gCliente.DesPagamento()

        cImporto.Enabled = False
        cImportoTicket.Enabled = False

        ' A "DDT nome/conto" document cannot be sent back for rework.
        If pTipoDoc.Trim = "DDT nome/conto" Then
            cmdRielabora.Enabled = False
        Else
            cmdRielabora.Enabled = True
        End If

        Me.lTotDocumento.Text = CDec(pTotDoc).ToString("C")
        ' Because VB And does not short-circuit, Substring(0, 4) always runs, so pTipoDoc must be
        ' at least four characters long. The ticket controls appear only for customers with a
        ' commission above zero.
        If gMonteSospesiSuConfermaDocumento = 1 And pGestionePagamenti And pTipoDoc.Substring(0, 4).ToUpper <> "NOTA" Then 'verifico se è gestito il monte sospesi e se il tipo documento non è una nota (perché le note non hanno il pagamento)
            Me.cbIncasso.Visible = True
            Me.lEuro.Visible = True
            Me.cImporto.Visible = True
            Me.lFixInc.Text = "Sospesi:"
            ' In collection mode the label shows the customer's current open balance read from the
            ' database instead of the passed-in collected total.
            Me.lIncassato.Text = TotSospesi.ToString("C")
            Me.cbTicket.Visible = gCliente.Commissione > 0
            Me.cImportoTicket.Visible = gCliente.Commissione > 0
            Me.lEuroTicket.Visible = gCliente.Commissione > 0
        Else
            Me.lFixInc.Text = "Sosp. Incassati:"
            Me.lIncassato.Text = CDec(pTotInc).ToString("C")
            Me.cbIncasso.Visible = False
            Me.lEuro.Visible = False
            Me.cImporto.Visible = False
            Me.cbTicket.Visible = False
            Me.cImportoTicket.Visible = False
            Me.lEuroTicket.Visible = False
        End If

        ' Default answer is Cancel, so closing the form by any path other than confirm or delete
        ' is treated as rework.
        gRisposta = Windows.Forms.DialogResult.Cancel


        ' With gTotaleQtaRiep the tally sums Quantita1 per row type; otherwise it counts rows.
        ' Types 4 and 6 share one counter, and types 4 to 6 use absolute quantities. Example: type
        ' 1 rows of 3 and 2 plus a type 5 row of -4 give Vendi. 5 and R.n.v. 4 when summing, but 2
        ' and 1 when counting. Other types are ignored.
        Dim NoPrezziEs, NoPrezziAg, RigheVen, RigheOm, RigheSc As Integer
        If gTotaleQtaRiep Then
            For Each dRighe As DataRow In gds.Tables("DocumentiRighe").Rows
                Select Case Convert.ToString(dRighe("TipoRiga"))
                    Case "1"
                        RigheVen += Convert.ToInt32(dRighe("Quantita1"))
                    Case "2"
                        RigheOm += Convert.ToInt32(dRighe("Quantita1"))
                    Case "3"
                        RigheSc += Convert.ToInt32(dRighe("Quantita1"))
                    Case "4", "6"
                        NoPrezziEs += Math.Abs(Convert.ToInt32(dRighe("Quantita1")))
                    Case "5"
                        NoPrezziAg += Math.Abs(Convert.ToInt32(dRighe("Quantita1")))
                End Select
            Next
        Else
            For Each dRighe As DataRow In gds.Tables("DocumentiRighe").Rows
                Select Case Convert.ToString(dRighe("TipoRiga"))
                    Case "1"
                        RigheVen += 1
                    Case "2"
                        RigheOm += 1
                    Case "3"
                        RigheSc += 1
                    Case "4", "6"
                        NoPrezziEs += 1
                    Case "5"
                        NoPrezziAg += 1
                End Select
            Next
        End If

        ' Builds a four-line summary; the last line combines both counters for rows without
        ' prices.
        Me.lbRiepRighe.Text = "Vendi.: " & RigheVen.ToString() & vbCrLf
        Me.lbRiepRighe.Text &= "Omagg.: " & RigheOm.ToString() & vbCrLf
        Me.lbRiepRighe.Text &= "Sc.Mer: " & RigheSc.ToString() & vbCrLf
        Me.lbRiepRighe.Text &= "R.v.: " & NoPrezziEs.ToString() & " R.n.v.: " & NoPrezziAg.ToString() & vbCrLf
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' If either box is ticked but both amounts read exactly "0,00", the user is stopped. The
    ''' comparison is on the literal text, so "0" would pass.
    ''' </summary>
    Private Sub cmdConferma_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConferma.Click
        If Me.cbIncasso.Checked Or Me.cbTicket.Checked Then
            If Me.cImporto.Text = "0,00" And Me.cImportoTicket.Text = "0,00" Then
                MsgBox("Specificare un incasso o togliere la spunta!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Documenti")
                Return
            End If
        End If
        ' A negative total only shows a warning: the form stays open and gRisposta is unchanged.
        If CDec(pTotDoc) < 0 Then
            MsgBox("Valore documento negativo NON PERMESSO!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Documenti")
        Else
            ' The net collection (cash plus ticket minus commission) may not exceed balance plus
            ' document. Example: balance 100 and document 50 give 150. A ticket of 153 with
            ' commission 3 nets 150 and is accepted, while cash of 160 is rejected and the box is
            ' refilled with 150,00.
            Dim los As Decimal = TotSospesi() + CDec(pTotDoc)
            If los < CDec(Me.cImporto.Text) + CDec(Me.cImportoTicket.Text) - gImportoCommissione Then
                MsgBox("Valore incasso superiore al sospeso!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Incasso")
                gRisposta = Windows.Forms.DialogResult.No
                Me.cImporto.Text = (TotSospesi() + CDec(pTotDoc)).ToString("N2")
                Me.cImportoTicket.Text = "0,00"
                Me.cbTicket.Checked = False
                Me.cImporto.SelectAll()
                Return
            Else
                gRisposta = Windows.Forms.DialogResult.Yes
                ' Net amount handed to the caller. The ticket amount is kept separately, gross of
                ' commission.
                gImportoMonteSospeso = CDec(Me.cImporto.Text) + CDec(Me.cImportoTicket.Text) - gImportoCommissione
                gImportoTicket = CDec(Me.cImportoTicket.Text)
                Me.cImporto.Text = "0,00"
                Me.cImportoTicket.Text = "0,00"
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The warning about deleting collected payments is added only when management type is not "P",
    ''' something was collected, and payments are generated. That means gStampaIncassi is not 0 or
    ''' 3, or cheque management is on. The default button is No.
    ''' </summary>
    Private Sub cmdAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnulla.Click
        Dim msg As String
        Dim msgDeleteAndBack As System.Windows.Forms.DialogResult
        Dim NoGeneraPagamento As Boolean = (gStampaIncassi = 0 Or gStampaIncassi = 3) And Not (gGestioneAssegni)

        If gTipoGestione <> "P" And Utility.strToDouble(pTotInc) > 0 Then
            If Not NoGeneraPagamento Then
                msg = "Il documento, gli incassi di SOSPESI per un importo pari a" & vbCrLf & "€ " & pTotInc
                If gGestioneAssegni Then msg = msg & " e tutti gli assegni del cliente verranno eliminati!" & vbCrLf Else msg = msg & " del cliente verranno eliminati!" & vbCrLf
            Else
                msg = ""
            End If
        Else
            msg = ""
        End If
        msg = msg & "Sei sicuro di voler eliminare il documento?"

        msgDeleteAndBack = MessageBox.Show(msg, "Attenzione", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        ' Processes pending window messages after the message box before acting on the answer.
        Application.DoEvents()
        If msgDeleteAndBack = Windows.Forms.DialogResult.Yes Then
            gRisposta = Windows.Forms.DialogResult.No
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Closes with Cancel, which the caller receives as the request to go back and rework the
    ''' document.
    ''' </summary>
    Private Sub cmdRielabora_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRielabora.Click
        gRisposta = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Attached only to the three buttons' KeyPress, so digits typed into the amount boxes are not
    ''' intercepted.
    ''' </summary>
    Private Sub frmConfermaDocumento_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdConferma.KeyPress, cmdAnnulla.KeyPress, cmdRielabora.KeyPress
        TastoPremuto(e)
    End Sub

    ''' <summary>
    ''' Works only when gTastiera is set. The characters '1' to '3' have the same codes as Keys.D1
    ''' to Keys.D3, so each key runs its button's handler if that button is enabled. Space is marked
    ''' handled so it is not passed on.
    ''' </summary>
    Private Sub TastoPremuto(ByRef e As System.Windows.Forms.KeyPressEventArgs)
        If gTastiera Then
            Select Case CType(Asc(e.KeyChar), Keys)

                    'aggiungere qui tutte le didascalie della Barra menu
                Case Keys.D1
                    e.Handled = True
                    If cmdConferma.Enabled Then
                        Dim MI1 As New System.EventArgs
                        cmdConferma_Click(cmdConferma, MI1)
                    End If
                Case Keys.D2
                    e.Handled = True
                    If cmdAnnulla.Enabled Then
                        Dim MI2 As New System.EventArgs
                        cmdAnnulla_Click(cmdAnnulla, MI2)
                    End If
                Case Keys.D3
                    e.Handled = True
                    If cmdRielabora.Enabled Then
                        Dim MI3 As New System.EventArgs
                        cmdRielabora_Click(cmdRielabora, MI3)
                    End If

                Case Keys.Space
                    e.Handled = True

            End Select
        End If
    End Sub

    Private Sub MI1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI1.Click
        If Me.cmdConferma.Enabled Then
            Dim e2 As New System.EventArgs
            cmdConferma_Click(sender, e2)
        End If
    End Sub

    ''' <summary>
    ''' No Enabled check is needed, since nothing in this form disables cmdAnnulla.
    ''' </summary>
    Private Sub MI2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI2.Click
        Dim e2 As New System.EventArgs
        cmdAnnulla_Click(sender, e2)
    End Sub

    Private Sub MI3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI3.Click
        If Me.cmdRielabora.Enabled Then
            Dim e2 As New System.EventArgs
            cmdRielabora_Click(sender, e2)
        End If
    End Sub

    ''' <summary>
    ''' Agents 0 to 9 map to their digit and 10 upward to letters counting from A, e.g. 10 gives "A"
    ''' and 12 gives "C".
    ''' </summary>
    Private Function Serie(ByVal Agente As Integer) As String
        If Agente < 10 Then
            Serie = Agente.ToString
        End If
        If Agente >= 10 Then
            Dim c As Char
            c = Chr(Asc("A") + Agente - 10)
            Serie = CStr(c)
        End If
    End Function

    ''' <summary>
    ''' Adds the non-cancelled open items of the customer in two queries, one for type "N" and one
    ''' for all other types. ChkNull turns an empty SUM into 0. Each call runs both queries again.
    ''' </summary>
    Private Function TotSospesi() As Decimal
        Dim aSQL As String
        Dim v As Decimal
        Dim v2 As Decimal
        Dim s As Decimal = 0
        aSQL = "SELECT SUM(Importo) AS Tot FROM Sospesi WHERE TipoDocumento<>'N' and Cliente = " & pCliente.ToString & " AND Annullato = 0"
        v = Main.ChkNull(EseguiSQL(aSQL, True), 0)
        aSQL = "SELECT SUM(Importo) AS Tot FROM Sospesi WHERE TipoDocumento='N' and Cliente = " & pCliente.ToString & " AND Annullato = 0"
        v2 = Main.ChkNull(EseguiSQL(aSQL, True), 0)
        v = v + v2
        s = v
        Return s
    End Function

#Region "Sospesi e Ticket"
    ''' <summary>
    ''' Ticking pre-fills the whole balance plus document and clears the ticket amount and
    ''' commission. If that total is negative, the box stays disabled and shows the negative value.
    ''' </summary>
    Private Sub cbIncasso_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIncasso.CheckStateChanged
        If cbIncasso.Checked Then
            cImporto.Enabled = True
            cImportoTicket.Text = "0,00"
            gImportoTicket = 0
            gImportoCommissione = 0
            cImporto.Text = (TotSospesi() + CDec(pTotDoc)).ToString("N2")
            If CSng(TotSospesi()) + CSng(pTotDoc) < 0 Then
                cImporto.Enabled = False
            End If
            cImporto.Focus()
        Else
            cImporto.Enabled = False
            cImporto.Text = "0,00"
        End If
    End Sub

    ''' <summary>
    ''' Commission is the rounded percentage of balance plus document, added on top for the ticket.
    ''' Example: total 150 at 2 percent gives 3,00, so the ticket box shows 153,00 and nets exactly
    ''' the total in cmdConferma. The cash box is zeroed.
    ''' </summary>
    Private Sub cbTicket_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbTicket.CheckStateChanged
        If cbTicket.Checked Then
            cImporto.Text = "0,00"
            cImportoTicket.Enabled = True
            Dim d As Decimal = Utility.RoundCent(((TotSospesi() + CDec(pTotDoc)) * Main.gCliente.Commissione) / 100, 2)
            gImportoCommissione = d
            cImportoTicket.Text = (TotSospesi() + CDec(pTotDoc) + d).ToString("N2")
            gImportoTicket = CDec(Me.cImportoTicket.Text)
            If CSng(TotSospesi()) + CSng(pTotDoc) < 0 Then
                cImportoTicket.Enabled = False
            End If
            cImportoTicket.Focus()
        Else
            cImportoTicket.Text = "0,00"
            gImportoTicket = 0
            gImportoCommissione = 0
            cImportoTicket.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Shows the on-screen keypad when there is no physical keyboard or the numeric keypad is
    ''' forced. It is sized 150 by 180 scaled to the screen, anchored bottom-right, and bound to
    ''' this box. It allows six integer digits and the current currency's decimal digits.
    ''' </summary>
    Private Sub cImporto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cImporto.GotFocus
        Me.cImporto.SelectAll()
        If gTastiera = False Or gTastierinoNumerico = 1 Then
            LantaviaTastierino1.NumInteri = 6
            LantaviaTastierino1.NumDecimali = System.Globalization.NumberFormatInfo.CurrentInfo.CurrencyDecimalDigits
            LantaviaTastierino1.Width = CInt(150 * cApp.Risoluzione(Me))
            LantaviaTastierino1.Height = CInt(180 * cApp.Risoluzione(Me))
            LantaviaTastierino1.Left = CInt(Me.ClientSize.Width - 150 * cApp.Risoluzione(Me))
            LantaviaTastierino1.Top = CInt(Me.ClientSize.Height - 180 * cApp.Risoluzione(Me))
            LantaviaTastierino1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            LantaviaTastierino1.Visible = True

            LantaviaTastierino1.CasellaTesto = cImporto
        End If
    End Sub

    ''' <summary>
    ''' Same keypad setup as the cash box, bound to the ticket box instead.
    ''' </summary>
    Private Sub cImportoTicket_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cImportoTicket.GotFocus
        Me.cImportoTicket.SelectAll()
        If gTastiera = False Or gTastierinoNumerico = 1 Then
            LantaviaTastierino1.NumInteri = 6
            LantaviaTastierino1.NumDecimali = System.Globalization.NumberFormatInfo.CurrentInfo.CurrencyDecimalDigits
            LantaviaTastierino1.Width = CInt(150 * cApp.Risoluzione(Me))
            LantaviaTastierino1.Height = CInt(180 * cApp.Risoluzione(Me))
            LantaviaTastierino1.Left = CInt(Me.ClientSize.Width - 150 * cApp.Risoluzione(Me))
            LantaviaTastierino1.Top = CInt(Me.ClientSize.Height - 180 * cApp.Risoluzione(Me))
            LantaviaTastierino1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            LantaviaTastierino1.Visible = True

            LantaviaTastierino1.CasellaTesto = cImportoTicket
        End If
    End Sub

    Private Sub cImporto_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cImporto.TextChanged

        ' After each change the caret is moved to the end, so further typed digits append.
        Utility.DecimalTextBox_TextChanged(Me.cImporto, 5, 2)

        Me.cImporto.SelectionStart = Me.cImporto.Text.Length
    End Sub

    Private Sub cImportoTicket_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cImportoTicket.TextChanged
        Utility.DecimalTextBox_TextChanged(Me.cImportoTicket, 5, 2)
        Me.cImportoTicket.SelectionStart = Me.cImportoTicket.Text.Length
    End Sub

    ''' <summary>
    ''' A blank box becomes "0,00" so the CDec calls do not fail on empty text. When the amounts no
    ''' longer exactly cover the balance, the commission is recomputed from the typed ticket amount.
    ''' Example: 100 at 2 percent gives 2,00. Otherwise the value set by the check box is kept.
    ''' </summary>
    Private Sub cImportoTicket_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cImportoTicket.Validating
        If Trim(Me.cImportoTicket.Text) = "" Then
            Me.cImportoTicket.Text = "0,00"
        End If
        If Not (TotSospesi() + CDec(pTotDoc) = CDec(Me.cImporto.Text) + CDec(Me.cImportoTicket.Text) - gImportoCommissione) Then
            gImportoCommissione = Utility.RoundCent(gCliente.Commissione * CDec(Me.cImportoTicket.Text) / 100, 2)
            gImportoTicket = CDec(Me.cImportoTicket.Text)
        End If

    End Sub

    ''' <summary>
    ''' A blank box is reset to "0,00" because CDec on empty text throws during confirmation.
    ''' </summary>
    Private Sub cImporto_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cImporto.Validating

        If Trim(Me.cImporto.Text) = "" Then
            Me.cImporto.Text = "0,00"
        End If
    End Sub

#End Region

End Class
