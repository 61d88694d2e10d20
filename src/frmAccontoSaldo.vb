' Dialog that collects an amount for an open item or a document, either as full settlement (saldo)
' or as a partial payment (acconto), optionally split into a ticket part with a customer
' commission. The constructor stores the item data; Load derives the minimum amount and configures
' labels and radio buttons. The check boxes, radio buttons and Validating handlers keep the text
' boxes and the shared gImportoTicket and gImportoCommissione values aligned. Confirm runs ChkData
' and then writes the final amount to gImportoIncassato, which stays zero on cancel or Escape
' because Load resets it.
Imports System.ComponentModel
Imports System.Globalization

Partial Public Class frmAccontoSaldo
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Filled in the parameterless constructor from FullScreen.GetCapture while this form holds
    ''' mouse capture.
    ''' </summary>
    Friend hWndAccontoSaldo As IntPtr
    ''' <summary>
    ''' Used as a Boolean in Load: any nonzero value selects the open-item layout, and zero selects
    ''' the document layout.
    ''' </summary>
    Private pSospeso As Long
    Private pRifSospeso As String
    Private pCliente As Integer
    Private pRagSociale As String
    Private pImportoOriginale As Decimal
    ''' <summary>
    ''' Derived in Load from pImportoOriginale and pDivisore. It is the lowest amount ChkData
    ''' accepts for a positive total and the value proposed for an acconto.
    ''' </summary>
    Private pImportoMINIMO As Decimal
    ''' <summary>
    ''' A value of 1 or more divides the total to give the minimum. Zero or a negative value gives a
    ''' fixed minimum of 0.01.
    ''' </summary>
    Private pDivisore As Short
    ''' <summary>
    ''' When the saldo/acconto panel is hidden this is the starting amount. ChkData also compares
    ''' against it to ask for confirmation when the amount changes.
    ''' </summary>
    Private pImportoGiaIncassato As Decimal
    ''' <summary>
    ''' When the value is "N", the titles and the panel label use payment wording ("Pagamento") in
    ''' place of collection wording ("Incasso").
    ''' </summary>
    Private pTipodocumento As String
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Aggiungere il codice di inizializzazione dopo la chiamata InitializeComponent
        Me.Capture = True
        ' Capture is set just before this call and released just after, so the handle is read only
        ' while this form owns the mouse capture.
        hWndAccontoSaldo = FullScreen.GetCapture
        Me.Capture = False
    End Sub

    ''' <summary>
    ''' Chains to the parameterless constructor first, so InitializeComponent and the handle capture
    ''' run before the fields are assigned. Load reads these fields, so they must be set before the
    ''' form is shown.
    ''' </summary>
    Public Sub New(ByVal aSospeso As Long, ByVal aRifSospeso As String, ByVal aCliente As Integer, ByVal aRagioneSociale As String, ByVal aImportoOriginale As Decimal, ByVal aDivisore As Short, ByVal aImportoGiaIncassato As Decimal, ByVal aTipoDocumeto As String)
        Me.New()
        pSospeso = aSospeso
        pRifSospeso = aRifSospeso
        pCliente = aCliente
        pRagSociale = aRagioneSociale
        pDivisore = aDivisore
        pImportoOriginale = aImportoOriginale
        pImportoGiaIncassato = aImportoGiaIncassato
        pTipodocumento = aTipoDocumeto
    End Sub

#End Region

#Region "Procedure Private"

    ''' <summary>
    ''' The keypad is hidden on every activation and shown again only by a text box GotFocus handler
    ''' when gTastierinoNumerico is 1.
    ''' </summary>
    Private Sub frmAccontoSaldo_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        LantaviaTastierino1.Visible = False
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub


    Private Sub frmAccontoSaldo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub


    Private Sub frmAccontoSaldo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MI1.Text = "Conferma"
        MI2.Text = "Acconto/Saldo"
        MI3.Text = "Annulla"
        cbTicket.Visible = False
        cImportoTicket.Visible = False
        lEuroTicket.Visible = False
        ' Resetting the shared result here means that any exit other than a successful confirm
        ' leaves gImportoIncassato at zero.
        gImportoIncassato = 0
        cbIncasso.Checked = True

        ' Example: a total of 90.00 with pDivisore 3 gives a minimum of 30.00. With pDivisore 0
        ' the minimum is 0.01.
        If pDivisore >= 1 Then
            pImportoMINIMO = RoundCent(pImportoOriginale / pDivisore, 2)
        Else
            pImportoMINIMO = 0.01D
        End If
        cRagioneSociale1.Text = pRagSociale
        cRifSospeso.Text = pRifSospeso
        cTotSospeso.Text = CStr(pImportoOriginale.ToString("C"))
        cImpMinimo.Text = CStr(pImportoMINIMO.ToString("C"))

        ' The ticket controls are revealed only in the open-item case and only when the current
        ' customer has a positive commission. In every other case they stay hidden, as set above.
        If pSospeso Then ' INCASSO DA SOSPESO
            If gCliente.Commissione > 0 Then
                cbTicket.Visible = True
                cImportoTicket.Visible = True
                lEuroTicket.Visible = True
            End If

            ' Without open-item management, the saldo/acconto choice is removed. The radio buttons
            ' are set to acconto and the amount box stays editable, which makes ChkData and the
            ' confirm handler treat the typed amount as final.
            If gGestionePartiteAperte Then
                MI2.Text = "Acconto/Saldo"
                MI2.Enabled = True
                If pTipodocumento = "N" Then
                    LantaviaTitolo1.Titolo = "Pagamento sospeso"
                    lTipoIncasso.Text = "Tipo Pagam."
                Else
                    LantaviaTitolo1.Titolo = "Incasso sospeso"
                    lTipoIncasso.Text = "Tipo Incasso"
                End If
                lRifSospeso.Text = "Rif. Sospeso"
                lTotSospeso.Text = "Totale Sospeso"
                lTotSospeso.Visible = True
                cTotSospeso.Visible = True
                lTipoIncasso.Visible = True
                pnlTipoIncasso.Visible = True
                rbSaldo.Checked = True
                rbAcconto.Checked = False
                ' In saldo mode the amount is locked to the full total. MI2, the acconto/saldo
                ' toggle, unlocks it by switching the radio buttons.
                cImporto.Enabled = False
            Else
                MI2.Text = "________"
                MI2.Enabled = False
                LantaviaTitolo1.Titolo = "Incasso"
                lRifSospeso.Text = "Rif. Incasso"
                lTotSospeso.Text = "Saldo Contabile"
                lTotSospeso.Visible = True
                cTotSospeso.Visible = True
                lTipoIncasso.Visible = False
                pnlTipoIncasso.Visible = False
                rbSaldo.Checked = False
                rbAcconto.Checked = True
                cImporto.Enabled = True
            End If
        Else 'INCASSO DA FATTURA
            MI2.Text = "Acconto/Saldo"
            MI2.Enabled = True
            If pTipodocumento = "N" Then
                LantaviaTitolo1.Titolo = "Pagamento documento"
                lTipoIncasso.Text = "Tipo Pagam."
            Else
                LantaviaTitolo1.Titolo = "Incasso documento"
                lTipoIncasso.Text = "Tipo Incasso"
            End If
            lRifSospeso.Text = "Rif. Doc."
            lTotSospeso.Text = "Totale Doc."
            lTotSospeso.Visible = True
            cTotSospeso.Visible = True
            lTipoIncasso.Visible = True
            pnlTipoIncasso.Visible = True
            rbSaldo.Checked = True
            rbAcconto.Checked = False
            cImporto.Enabled = False
        End If

        ' A visible panel proposes the total for saldo or the minimum for acconto. A hidden panel
        ' proposes the amount already collected.
        If pnlTipoIncasso.Visible Then
            If rbSaldo.Checked Then
                cImporto.Text = Format(pImportoOriginale, "###0.00")
            Else
                cImporto.Text = Format(pImportoMINIMO, "###0.00")
            End If
        Else
            cImporto.Text = Format(pImportoGiaIncassato, "###0.00")
        End If

        If pnlTipoIncasso.Visible Then
            If rbSaldo.Checked Then
                cImporto.Text = Format(pImportoOriginale, "###0.00")
            Else
                cImporto.Text = Format(pImportoMINIMO, "###0.00")
            End If
        End If
        ' The amount box is focused last so that its GotFocus handler can show the keypad and the
        ' on-screen keyboard.
        Me.Enabled = True
        cImporto.SelectAll()
        cImporto.Focus()

    End Sub

    Private Sub CloseMe()
        Me.Close()
    End Sub


    ''' <summary>
    ''' Sets the result to zero explicitly because the caller reads gImportoIncassato after the form
    ''' closes.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        gImportoIncassato = 0
        CloseMe()
    End Sub

    ''' <summary>
    ''' In saldo mode the result is the exact total, whatever the text box holds. Otherwise it is
    ''' cash plus ticket minus commission. Example: cash 0, ticket 102.00, commission 2.00 gives
    ''' 100.00. When validation fails the form stays open and the amount is reselected for
    ''' correction.
    ''' </summary>
    Private Sub cmdConferma_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConferma.Click
        If ChkData() Then
            If pnlTipoIncasso.Visible Then
                If rbSaldo.Checked Then
                    gImportoIncassato = pImportoOriginale

                Else
                    gImportoIncassato = Convert.ToDecimal(cImporto.Text) + gImportoTicket - gImportoCommissione
                End If

            Else
                gImportoIncassato = Convert.ToDecimal(cImporto.Text) + gImportoTicket - gImportoCommissione
            End If

            CloseMe()
        Else
            cImporto.Focus()
            cImporto.SelectAll()
        End If
    End Sub


    ''' <summary>
    ''' Runs on both check and uncheck of rbSaldo, so it handles switching in either direction.
    ''' Saldo locks the active field to the full total. Acconto proposes pImportoMINIMO and gives
    ''' the field focus so the user can edit it.
    ''' </summary>
    Private Sub rbSaldo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbSaldo.CheckedChanged
        Dim wCommissione As Decimal

        If pnlTipoIncasso.Visible Then
            If rbSaldo.Checked Then 'SALDO
                If cbTicket.Checked Then
                    cImportoTicket.Text = Format(pImportoOriginale, "###0.00")
                    ' Example: a total of 100.00 and a commission of 2 give a commission of 2.00
                    ' and a ticket field of 102.00. The ticket field carries the total plus the
                    ' commission.
                    wCommissione = (pImportoOriginale * gCliente.Commissione) / 100
                    gImportoCommissione = RoundCent(wCommissione, 2)
                    cImportoTicket.Text = (pImportoOriginale + wCommissione).ToString("N2")
                    cImportoTicket.Enabled = False
                    ' Changing these check boxes runs their CheckStateChanged handlers, which can
                    ' rewrite the text boxes and the shared ticket and commission values again.
                    cbIncasso.Checked = False
                    cbTicket.Checked = True
                Else
                    cImporto.Text = Format(pImportoOriginale, "###0.00")
                    cImporto.Enabled = False
                    cbIncasso.Checked = True
                    cbTicket.Checked = False
                End If
            Else 'ACCONTO

                If cbTicket.Checked Then 'c'e' il ticket 
                    cImportoTicket.Text = Format(pImportoMINIMO, "###0.00")
                    ' The commission is recomputed on the proposed ticket amount. Example: a
                    ' minimum of 30.00 at 2 gives 0.60.
                    gImportoCommissione = RoundCent(gCliente.Commissione * CType(cImportoTicket.Text, Decimal) / 100, 2)
                    gImportoTicket = CType(cImportoTicket.Text, Decimal)
                    cImportoTicket.Enabled = True
                    cImportoTicket.Focus()
                    cImportoTicket.SelectAll()

                Else
                    cImporto.Text = Format(pImportoMINIMO, "###0.00")
                    cImporto.Enabled = True
                    cImporto.Focus()
                    cImporto.SelectAll()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Validates the text of whichever field is active and builds the effective amount wAcconto. It
    ''' then applies the business rules in order and stops at the first failure, showing a message.
    ''' All comparisons use Single values derived from the rounded Decimals.
    ''' </summary>
    Private Function ChkData() As Boolean
        Dim wAcconto As Single
        Dim wImportoGiaIncassato As Single
        Dim ws As String
        Dim wImportoMINIMO As Single
        Dim wMsg As String
        Dim wImportoOriginale As Single

        ' In the ticket path a blank cash field counts as zero. The effective amount is cash plus
        ' ticket minus commission, so a ticket of 102.00 with a commission of 2.00 counts as
        ' 100.00 against the total.
        If cbTicket.Checked Then 'c'e' il ticket 
            cImportoTicket.Text = cImportoTicket.Text.Trim
            If cImportoTicket.Text = "" Then
                MsgBox("Occorre specificare un importo!", MsgBoxStyle.Exclamation, "Attenzione")
                Return False
            Else
                If Not IsNumeric(cImportoTicket.Text) Then
                    MsgBox("L'importo deve contenere un valore numerico!", MsgBoxStyle.Exclamation, "Attenzione")
                    Return False
                End If
            End If
            wImportoOriginale = CType(RoundCent(pImportoOriginale, 2), Single)
            wImportoGiaIncassato = CType(RoundCent(pImportoGiaIncassato, 2), Single)
            wImportoMINIMO = CType(RoundCent(pImportoMINIMO, 2), Single)
            cImporto.Text = cImporto.Text.Trim()
            If cImporto.Text = "" Then cImporto.Text = "0,00"
            ' In acconto mode with an editable ticket, the commission is recomputed from the
            ' ticket amount the user typed. In saldo mode the value already set from the total is
            ' kept.
            If Not rbSaldo.Checked AndAlso cImportoTicket.Enabled Then gImportoCommissione = RoundCent(gCliente.Commissione * CType(cImportoTicket.Text, Decimal) / 100, 2)
            wAcconto = CType(RoundCent(CType(cImporto.Text, Decimal) + Convert.ToDecimal(cImportoTicket.Text) - gImportoCommissione, 2), Single)
            gImportoTicket = CType(cImportoTicket.Text, Decimal)
        Else 'non c'e' il ticket 
            cImporto.Text = cImporto.Text.Trim
            If cImporto.Text = "" Then
                MsgBox("Occorre specificare un importo!", MsgBoxStyle.Exclamation, "Attenzione")
                Return False
            Else
                If Not IsNumeric(cImporto.Text) Then
                    MsgBox("L'importo deve contenere un valore numerico!", MsgBoxStyle.Exclamation, "Attenzione")
                    Return False
                End If
            End If
            ' Without a ticket no commission or ticket part applies, so both shared values are
            ' cleared before the confirm handler adds them to the amount.
            gImportoCommissione = 0
            gImportoTicket = 0
            wImportoOriginale = CType(RoundCent(pImportoOriginale, 2), Single)
            wImportoGiaIncassato = CType(RoundCent(pImportoGiaIncassato, 2), Single)
            wImportoMINIMO = CType(RoundCent(pImportoMINIMO, 2), Single)
            wAcconto = CType(RoundCent(Convert.ToDecimal(cImporto.Text), 2), Single)
        End If

        ' For a negative total, only the exact total is accepted, so no partial amount or minimum
        ' check applies.
        If wImportoOriginale < 0 Then 'ACCONTO NEGATIVO
            If wAcconto <> wImportoOriginale Then
                wMsg = "L'importo deve essere uguale al pagamento da effettuare!"
                MsgBox(wMsg, MsgBoxStyle.Exclamation, "Attenzione")
                Return False
            End If
        Else 'ACCONTO POSITIVO 
            If wAcconto <= 0 Then
                wMsg = "L'importo deve essere superiore a zero!"
                MsgBox(wMsg, MsgBoxStyle.Exclamation, "Attenzione")
                Return False
            End If
            If wAcconto < wImportoMINIMO Then
                wMsg = "L'importo minimo da incassare è di " & Format(wImportoMINIMO, "#,##0.00") & "!"
                MsgBox(wMsg, MsgBoxStyle.Exclamation, "Attenzione")
                Return False
            End If

            ' These two checks apply only with open-item management. The first forbids collecting
            ' more than a positive total. The second forbids an acconto equal to the total, which
            ' must be entered as saldo instead.
            If gGestionePartiteAperte And wAcconto > wImportoOriginale And wImportoOriginale > 0 Then
                wMsg = "L'importo incassato non può essere superiore all'importo da incassare!"
                MsgBox(wMsg, MsgBoxStyle.Exclamation, "Attenzione")
                Return False
            End If
            If gGestionePartiteAperte And wAcconto = wImportoOriginale And rbAcconto.Checked Then
                wMsg = "L'acconto non può essere uguale al saldo!"
                MsgBox(wMsg, MsgBoxStyle.Exclamation, "Attenzione")
                Return False
            End If

            ' Without open-item management, entering an amount different from the one already
            ' collected needs explicit confirmation. The dialog defaults to No, so pressing Enter
            ' rejects the change.
            If Not gGestionePartiteAperte And wImportoGiaIncassato > 0 Then
                If wAcconto <> wImportoGiaIncassato Then
                    ws = "Confermi variazione incasso?"
                    Dim dr As DialogResult
                    dr = MessageBox.Show(ws, "Attenzione", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                    If dr = DialogResult.No Then
                        ChkData = False
                        Exit Function
                    End If
                End If
            End If

        End If
        Return True
    End Function
    ''' <summary>
    ''' Shows the keypad only when gTastierinoNumerico is 1. It is sized 150 by 180 scaled by
    ''' cApp.Dpi, placed at the bottom-left of the client area and anchored there so it stays put on
    ''' resize. It is bound to this box, with the decimal digits taken from the current culture's
    ''' currency format.
    ''' </summary>
    Private Sub cImporto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cImporto.GotFocus
        ' 08/10/2010
        cImporto.SelectAll()

        If gTastierinoNumerico = 1 Then
            LantaviaTastierino1.NumInteri = 6
            LantaviaTastierino1.NumDecimali = CShort(System.Globalization.NumberFormatInfo.CurrentInfo.CurrencyDecimalDigits)
            LantaviaTastierino1.Width = Convert.ToInt32(150 * cApp.Dpi(Me))
            LantaviaTastierino1.Height = Convert.ToInt32(180 * cApp.Dpi(Me))
            ' 03/06/2013
            LantaviaTastierino1.Left = 0
            LantaviaTastierino1.Top = Me.ClientSize.Height - Convert.ToInt32(180 * cApp.Dpi(Me))
            LantaviaTastierino1.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
            LantaviaTastierino1.Visible = True
            LantaviaTastierino1.CasellaTesto = cImporto
        End If

        ' The title bar's keyboard is activated only when gTastiera is off and it is not already
        ' active, so repeated focus does not toggle it back.
        If Not gTastiera Then
            If Not (LantaviaTitolo1.TastieraAttiva) Then
                LantaviaTitolo1.AttivaTastiera()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same keypad and keyboard setup as the amount box, but bound to the ticket field.
    ''' </summary>
    Private Sub cImportoTicket_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cImportoTicket.GotFocus
        ' 08/10/2010
        cImportoTicket.SelectAll()

        If gTastierinoNumerico = 1 Then
            LantaviaTastierino1.NumInteri = 6
            LantaviaTastierino1.NumDecimali = CShort(System.Globalization.NumberFormatInfo.CurrentInfo.CurrencyDecimalDigits)
            LantaviaTastierino1.Width = Convert.ToInt32(150 * cApp.Dpi(Me))
            LantaviaTastierino1.Height = Convert.ToInt32(180 * cApp.Dpi(Me))
            ' 03/06/2013
            LantaviaTastierino1.Left = 0
            LantaviaTastierino1.Top = Me.ClientSize.Height - Convert.ToInt32(180 * cApp.Dpi(Me))
            LantaviaTastierino1.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
            LantaviaTastierino1.Visible = True
            LantaviaTastierino1.CasellaTesto = cImportoTicket
        End If

        If Not gTastiera Then
            If Not (LantaviaTitolo1.TastieraAttiva) Then
                LantaviaTitolo1.AttivaTastiera()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The text is passed through DecimalTextBox_TextChanged on every change. The caret is then
    ''' moved to the end so the next typed or keypad digit is appended.
    ''' </summary>
    Private Sub cImporto_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cImporto.TextChanged
        DecimalTextBox_TextChanged(Me.cImporto, 5, 2)
        Me.cImporto.SelectionStart = Me.cImporto.Text.Length
    End Sub

    Private Sub cImporto_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cImporto.KeyUp
    End Sub

    ''' <summary>
    ''' One handler serves both text boxes and both radio buttons, so Escape and Enter behave the
    ''' same wherever the focus is.
    ''' </summary>
    Private Sub cImporto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cImporto.KeyPress, cImportoTicket.KeyPress, rbAcconto.KeyPress, rbSaldo.KeyPress
        TastoPremuto(e)
    End Sub
    Private Sub TastoPremuto(ByRef e As System.Windows.Forms.KeyPressEventArgs)
        Select Case CType(Asc(e.KeyChar), System.Windows.Forms.Keys)
            ' Escape closes the form without a result. gImportoIncassato keeps the zero set in
            ' Load.
            Case System.Windows.Forms.Keys.Escape
                e.Handled = True
                CloseMe()
            ' When the keyboard button in the title bar is hidden, Enter opens the CM context menu
            ' at the form's top-left corner. Otherwise Enter only turns off an active on-screen
            ' keyboard.
            Case System.Windows.Forms.Keys.Enter
                If Not LantaviaTitolo1.pbTastiera.Visible Then
                    e.Handled = True

                    Dim puntoZero As Point
                    puntoZero.X = 0
                    puntoZero.Y = 0
                    CM.Show(Me, puntoZero)
                Else
                    e.Handled = True
                    If LantaviaTitolo1.TastieraAttiva Then
                        LantaviaTitolo1.AttivaTastiera()
                    End If
                End If
        End Select
    End Sub
    Private Sub MI1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI1.Click
        Dim evento As System.EventArgs = New System.EventArgs
        cmdConferma_Click(Me, evento)
    End Sub

    ''' <summary>
    ''' Toggles between saldo and acconto only when the panel is shown. Changing the radio buttons
    ''' drives rbSaldo_CheckedChanged, which resets the proposed amounts.
    ''' </summary>
    Private Sub MI2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI2.Click
        If pnlTipoIncasso.Visible Then
            If rbAcconto.Checked Then
                rbSaldo.Checked = True
            Else
                rbAcconto.Checked = True
            End If
        End If
    End Sub

    Private Sub MI3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI3.Click
        Dim evento As System.EventArgs = New System.EventArgs
        cmdCancel_Click(Me, evento)
    End Sub

    ''' <summary>
    ''' Checking the cash box clears the ticket part and its commission, then restores the cash
    ''' amount for the current mode. Unchecking it locks the cash field at zero. The literal "0,00"
    ''' uses a comma as decimal separator.
    ''' </summary>
    Private Sub cbIncasso_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIncasso.CheckStateChanged
        If cbIncasso.Checked Then 'incasso in contanti
            cImportoTicket.Text = "0,00"
            gImportoTicket = 0
            gImportoCommissione = 0
            cImportoTicket.Enabled = False
            If rbSaldo.Checked Then
                cImporto.Text = Format(pImportoOriginale, "###0.00")
                cImporto.Enabled = False
            Else
                cImporto.Text = Format(pImportoMINIMO, "###0.00")
                cImporto.Enabled = True
            End If
            cImporto.Focus()
        Else
            cImporto.Enabled = False
            cImporto.Text = "0,00"
        End If
    End Sub

    ''' <summary>
    ''' Checking the ticket box zeroes the cash field and sets the shared ticket value to the total
    ''' plus commission. In acconto mode with a positive total, the field is then cleared to "0,00"
    ''' and enabled for typing, while gImportoTicket keeps the full value until Validating or
    ''' ChkData recomputes it.
    ''' </summary>
    Private Sub cbTicket_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbTicket.CheckStateChanged
        Dim wCommissione As Decimal

        If cbTicket.Checked Then 'incasso con ticket 
            cImporto.Text = "0,00"
            wCommissione = (pImportoOriginale * gCliente.Commissione) / 100
            gImportoCommissione = RoundCent(wCommissione, 2)
            cImportoTicket.Text = (pImportoOriginale + wCommissione).ToString("N2")
            gImportoTicket = CType(cImportoTicket.Text, Decimal)
            If pImportoOriginale < 0 Then
                cImportoTicket.Enabled = False
            End If
            cImportoTicket.Focus()
            ' Saldo and negative totals keep the ticket amount fixed at the computed value,
            ' matching ChkData's rule that a negative total must be paid exactly.
            If rbSaldo.Checked Or pImportoOriginale < 0 Then
                cImportoTicket.Enabled = False
            Else
                cImportoTicket.Enabled = True
                cImportoTicket.Text = "0,00"
            End If
        Else
            cImportoTicket.Enabled = False
            cImportoTicket.Text = "0,00"
            gImportoTicket = 0
            gImportoCommissione = 0
        End If
    End Sub

    Private Sub cImportoTicket_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cImportoTicket.TextChanged
        DecimalTextBox_TextChanged(Me.cImportoTicket, 5, 2)
        Me.cImportoTicket.SelectionStart = Me.cImportoTicket.Text.Length
    End Sub

    ''' <summary>
    ''' In saldo mode the ticket value is always rebuilt from the total, whatever was typed.
    ''' Example: 100.00 at 2 gives a commission of 2.00 and a ticket of 102.00. In acconto mode a
    ''' blank field becomes "0,00"; otherwise the commission is computed on the typed ticket amount.
    ''' </summary>
    Private Sub cImportoTicket_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cImportoTicket.Validating
        If rbSaldo.Checked Then
            gImportoCommissione = RoundCent(gCliente.Commissione * pImportoOriginale / 100, 2)
            gImportoTicket = pImportoOriginale + gImportoCommissione
        Else
            If Trim(cImportoTicket.Text) = "" Then
                cImportoTicket.Text = "0,00"
            Else
                gImportoCommissione = RoundCent(gCliente.Commissione * CType(cImportoTicket.Text, Decimal) / 100, 2)
                gImportoTicket = CType(cImportoTicket.Text, Decimal)
            End If
        End If

    End Sub

    ''' <summary>
    ''' A blank field is replaced with "0,00" so that the Decimal conversions in ChkData and the
    ''' confirm handler have a value to parse.
    ''' </summary>
    Private Sub cImporto_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cImporto.Validating
        If Trim(cImporto.Text) = "" Then
            cImporto.Text = "0,00"
        End If
    End Sub


#End Region
End Class
