' Provides the field handlers of the article quantity form: checking a quantity against stock,
' reacting to price and discount edits, stepping the quantity with the arrow keys, placing the
' on-screen keypad, routing Escape and Enter, and confirming the row. Each price or discount
' TextChanged first passes the box to DecimalTextBox_TextChanged and then to a Controllo_ routine,
' while LostFocus re-runs that routine only if the text differs from the stored value and then
' always calls CalcTot. The pScriveCalcTot flag keeps CalcTot's own writes from counting as user
' edits. pSottoGiacSegnalato limits stock warnings to one per state. cmdConferma.Enabled doubles
' as a guard against confirming twice.
Partial Public Class frmQtaArticolo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False only when a stock rule rejects Qta; on False the Finally block selects and
    ''' focuses cQuantita so the user can retype. The result starts True, so every early exit
    ''' accepts the quantity.
    ''' </summary>
    Private Function CheckGiacenza(ByVal Qta As Decimal) As Boolean
        Try
            CheckGiacenza = True
            ' With no document, or a document of type "N", no stock check is made.
            If pClDocumento Is Nothing Then Exit Function
            If pClDocumento.pTipoDocumento = "N" Then Exit Function

            ' For a warehouse document that is not pRabboccoCamion and whose row cause equals
            ' gCausaleRiga(8).TipoRiga, going over pMaxQuantita is a hard stop with no
            ' confirmation: for example, pMaxQuantita 5 and Qta 6 clears the box and returns
            ' False. VB And does not short-circuit, so every operand is evaluated.
            If pClDocumento.pDocMagazzino And Not pClDocumento.pRabboccoCamion _
               And pCausaleRiga = gCausaleRiga(8).TipoRiga _
               And Qta > pMaxQuantita Then
                MessageBox.Show("Impossibile scaricare oltre la DISPONIBILITA'!", "GIACENZA ARTICOLO", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                cQuantita.Text = ""
                CheckGiacenza = False
                Exit Function
            End If

            ' The second rule applies only to non-warehouse documents with stock management and a
            ' pSegnoScarico of zero or more.
            If Not pClDocumento.pDocMagazzino And pClDocumento.pGestioneGiacenze _
               And pClDocumento.pSegnoScarico >= 0 Then
                ' And binds tighter than Or, so this reads as "V", or "O" only when
                ' gGiacenzeGadget is set.
                If pTipoArticolo = "V" Or (pTipoArticolo = "O") And (gGiacenzeGadget) Then
                    ' Again And binds first: (pInLoad And pMaxQuantita <= 0) Or Qta >
                    ' pMaxQuantita. While loading with pMaxQuantita 0, even Qta 0 enters the
                    ' block; after loading, only Qta above pMaxQuantita does, for example 3
                    ' against 2.
                    If pInLoad And pMaxQuantita <= 0 Or Qta > pMaxQuantita Then
                        ' A gGiacenzaSuperabile of 0 rejects the quantity outright, 2 asks for
                        ' confirmation, and any other value falls through with True.
                        If gGiacenzaSuperabile = 0 Then
                            ' Disabling the button during load blocks confirmation, because
                            ' cmdConferma_Click exits at once while it is disabled.
                            If pInLoad Then cmdConferma.Enabled = False
                            ' The flag keeps the message from repeating, but the result is False
                            ' on every call while the condition holds.
                            If Not pSottoGiacSegnalato Then
                                pSottoGiacSegnalato = True
                                If pInLoad Then
                                    If Qta <> 0 Then MessageBox.Show("Articolo non più DISPONIBILE!", "GIACENZA ARTICOLO", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                                    ' The quantity-zero message is skipped when the row cause
                                    ' matches gCausaleRiga(4), (5) or (6).
                                    If Qta = 0 And pCausaleRiga <> gCausaleRiga(5).TipoRiga And pCausaleRiga <> gCausaleRiga(4).TipoRiga And pCausaleRiga <> gCausaleRiga(6).TipoRiga Then MessageBox.Show("Articolo non DISPONIBILE! Possibile solo RESO MERCE", "GIACENZA ARTICOLO", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                                Else
                                    MessageBox.Show("Quantità movimentata per l'articolo non DISPONIBILE!", "GIACENZA ARTICOLO", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                                End If
                            End If
                            CheckGiacenza = False
                        ElseIf gGiacenzaSuperabile = 2 Then
                            ' Dr starts at Yes, so when the warning was already shown, or only an
                            ' informational message is shown during load, the result is True.
                            Dim Dr As DialogResult = System.Windows.Forms.DialogResult.Yes
                            If Not pSottoGiacSegnalato Then
                                pSottoGiacSegnalato = True
                                If pInLoad Then
                                    ' During load the warning's wording depends on whether
                                    ' pDocumentoRiga is positive; both are warnings only, and the
                                    ' quantity is accepted.
                                    If pDocumentoRiga > 0 Then
                                        MessageBox.Show("Articolo movimentato in quantità superiore alla DISPONIBILITA'!", "GIACENZA ARTICOLO", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                                    Else
                                        MessageBox.Show("Articolo non più DISPONIBILE!", "GIACENZA ARTICOLO", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                                    End If
                                Else
                                    ' Outside load the user decides, and No is the default button.
                                    Dr = MessageBox.Show("Quantità movimentata per l'articolo non DISPONIBILE! Confermi comunque la quantità?", "GIACENZA ARTICOLO", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                                    If Dr = DialogResult.No Then
                                        ' On No the flag is reset so the next over-stock attempt
                                        ' asks again, and the box goes back to gQtaDefault.
                                        pSottoGiacSegnalato = False
                                        cQuantita.Text = FormatQta(gQtaDefault)
                                    End If
                                End If
                            End If
                            CheckGiacenza = (Dr = DialogResult.Yes)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception is shown and treated as a rejection, which also triggers the refocus
            ' in Finally.
            MsgBox(ex.Message)
            CheckGiacenza = False
        Finally
            If Not CheckGiacenza Then
                cQuantita.SelectAll()
                cQuantita.Focus()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Zero formats to an empty string, so the box shows blank rather than 0; other values use the
    ''' pFmtQta format string.
    ''' </summary>
    Private Function FormatQta(ByVal Value As Decimal) As String
        If Value = 0 Then
            Return ""
        End If
        Return Value.ToString(pFmtQta)
    End Function

    ''' <summary>
    ''' Runs on every text change of the price; a change that is not CalcTot's own write drops the
    ''' promotion, its discount causes and discount types, and the X-for-Y flag. The three
    ''' discount percentages are kept.
    ''' </summary>
    Private Sub Controllo_CambioPrezzo()
        Dim NewPrezzo As Decimal
        ' Trimming comes before the pScriveCalcTot guard, so CalcTot's writes are trimmed as well.
        cPrezzoUnitario.Text = cPrezzoUnitario.Text.Trim
        If pScriveCalcTot Then Return
        NewPrezzo = strToDecimal(cPrezzoUnitario.Text)
        pPrezzoModificato = True
        pCampagnaSconto = ""
        pCausaleSconto1 = ""
        pCausaleSconto2 = ""
        pCausaleSconto3 = ""
        pTipoSconto1 = ""
        pTipoSconto2 = ""
        pTipoSconto3 = ""
        pXperY = False
        lPromo.Text = ""
        lPromo.Visible = False
        ' pPrezzoUnitario is updated last; cPrezzoUnitario_LostFocus compares the text with it to
        ' decide whether to run this routine again.
        pPrezzoUnitario = NewPrezzo
    End Sub

    ''' <summary>
    ''' Unlike a price edit, a discount edit clears only the campaign and X-for-Y. The discount
    ''' causes and types stay. CalcTot's own writes are only trimmed.
    ''' </summary>
    Private Sub Controllo_CambioSconti(ByVal Num As Integer)
        ' The three blocks are identical apart from the box and field; a Num outside 1 to 3 does
        ' nothing.
        If Num = 1 Then
            cPercSconto1.Text = cPercSconto1.Text.Trim
            If pScriveCalcTot Then Return
            Dim Sconto As Decimal = strToDecimal(cPercSconto1.Text)
            pScontoModificato = True
            pCampagnaSconto = ""
            pXperY = False
            lPromo.Text = ""
            lPromo.Visible = False
            ' Storing the parsed value lets the matching LostFocus handler tell whether the text
            ' has moved away from it.
            pPercSconto1 = Sconto
        End If
        If Num = 2 Then
            cPercSconto2.Text = cPercSconto2.Text.Trim
            If pScriveCalcTot Then Return
            Dim Sconto As Decimal = strToDecimal(cPercSconto2.Text)
            pScontoModificato = True
            pCampagnaSconto = ""
            pXperY = False
            lPromo.Text = ""
            lPromo.Visible = False
            pPercSconto2 = Sconto
        End If
        If Num = 3 Then
            cPercSconto3.Text = cPercSconto3.Text.Trim
            If pScriveCalcTot Then Return
            Dim Sconto As Decimal = strToDecimal(cPercSconto3.Text)
            pScontoModificato = True
            pCampagnaSconto = ""
            pXperY = False
            lPromo.Text = ""
            lPromo.Visible = False
            pPercSconto3 = Sconto
        End If
    End Sub

    ''' <summary>
    ''' Steps the quantity by one, recalculating totals only when the value actually changes.
    ''' </summary>
    Private Sub QtaPiuMeno(ByVal Piu As Boolean)
        Dim Qta As Decimal
        ' Text that is present but not numeric is replaced by the last accepted pQta, or by
        ' gQtaDefault when pQta is 0.
        If cQuantita.Text.Trim <> "" And Not IsNumeric(cQuantita.Text) Then
            MsgBox("La quantità deve contenere un valore numerico!", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Attenzione")
            If pQta = 0 Then
                cQuantita.Text = FormatQta(gQtaDefault)
            Else
                cQuantita.Text = FormatQta(pQta)
            End If
            cQuantita.SelectAll()
            cQuantita.Focus()
            Exit Sub
        End If
        Qta = strToDecimal(cQuantita.Text)
        If Piu Then
            ' Stock is checked against the prospective value before anything is written: with Qta
            ' 4 and a rejecting CheckGiacenza(5), the box keeps 4 and CalcTot is not called.
            If CheckGiacenza(Qta + 1) Then
                Qta += 1
                cQuantita.Text = FormatQta(Qta)
                cQuantita.SelectAll()
                Call CalcTot()
            End If
        Else
            ' Rows in a gift campaign cannot go below pQtaMinCampagnaOmaggio: with a minimum of 6
            ' and Qta 6, the test 5 < 6 resets the box to 6 and stops.
            If pCampagnaOmaggio <> "" Then
                If Qta - 1 < pQtaMinCampagnaOmaggio Then
                    MsgBox("Non è possibile ordinare una quantità inferiore a quella visualizzata perchè l'articolo fa parte di una promozione!", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Attenzione")
                    cQuantita.Text = FormatQta(pQtaMinCampagnaOmaggio)
                    cQuantita.SelectAll()
                    cQuantita.Focus()
                    Exit Sub
                End If
            End If
            ' Only values above 1 are decremented, so 1 stays 1 and 1.5 becomes 0.5. The decrement
            ' makes no stock check.
            If Qta > 1 Then
                Qta -= 1
                cQuantita.Text = FormatQta(Qta)
                cQuantita.SelectAll()
                Call CalcTot()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Focus given to the form is passed straight to the quantity box.
    ''' </summary>
    Private Sub frmQtaArticolo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        cQuantita.Focus()
    End Sub
    ''' <summary>
    ''' The lot and second quantity boxes open the on-screen keyboard. AttivaTastiera is called here
    ''' only when TastieraAttiva is False, and in Object_LostFocus only when it is True.
    ''' </summary>
    Private Sub Object_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cLotto.GotFocus, cQuantita2.GotFocus
        If Not gTastiera Then
            If Not LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
        End If
    End Sub
    ''' <summary>
    ''' Selecting all lets typing replace the discount. With gTastierinoNumerico = 1 the keypad is
    ''' bound to this box through CasellaTesto, allows 2 integer and 2 decimal digits, and sits in
    ''' the bottom-right corner at 129 by 172, scaled by cApp(Me).
    ''' </summary>
    Private Sub cPercSconto1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cPercSconto1.GotFocus
        cPercSconto1.Text = cPercSconto1.Text.Trim
        cPercSconto1.SelectionStart = cPercSconto1.TextLength
        cPercSconto1.SelectAll()
        If gTastierinoNumerico = 1 Then
            LantaviaTastierino1.NumInteri = 2
            LantaviaTastierino1.NumDecimali = 2
            LantaviaTastierino1.Width = 129 * cApp(Me)
            LantaviaTastierino1.Height = 172 * cApp(Me)
            LantaviaTastierino1.Left = Me.ClientSize.Width - 129 * cApp(Me)
            LantaviaTastierino1.Top = Me.ClientSize.Height - 172 * cApp(Me)
            LantaviaTastierino1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            LantaviaTastierino1.Visible = True
            LantaviaTastierino1.BringToFront()
            LantaviaTastierino1.CasellaTesto = cPercSconto1
        End If
        If Not gTastiera Then
            If Not LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
        End If
    End Sub
    ''' <summary>
    ''' A click re-runs the focus logic, so tapping a box that already has focus still selects its
    ''' text and shows the keypad.
    ''' </summary>
    Private Sub cPercSconto1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cPercSconto1.Click
        cPercSconto1_GotFocus(Nothing, System.EventArgs.Empty)
    End Sub
    Private Sub cPercSconto1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cPercSconto1.TextChanged
        ' The digit limits 2 and 2 match those given to the keypad in the focus handler.
        DecimalTextBox_TextChanged(cPercSconto1, 2, 2)
        Call Controllo_CambioSconti(1)
    End Sub
    Private Sub cPercSconto1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cPercSconto1.LostFocus
        ' Totals are recalculated every time the box loses focus, even when the discount did not
        ' change.
        If strToDecimal(cPercSconto1.Text.Trim) <> pPercSconto1 Then Call Controllo_CambioSconti(1)
        Call CalcTot()
    End Sub

    ''' <summary>
    ''' Same as the first discount, but the keypad here is 150 by 180.
    ''' </summary>
    Private Sub cPercSconto2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cPercSconto2.GotFocus
        cPercSconto2.Text = cPercSconto2.Text.Trim
        cPercSconto2.SelectionStart = cPercSconto2.TextLength
        cPercSconto2.SelectAll()
        If gTastierinoNumerico = 1 Then
            LantaviaTastierino1.NumInteri = 2
            LantaviaTastierino1.NumDecimali = 2
            LantaviaTastierino1.Width = 150 * cApp(Me)
            LantaviaTastierino1.Height = 180 * cApp(Me)
            LantaviaTastierino1.Left = Me.ClientSize.Width - 150 * cApp(Me)
            LantaviaTastierino1.Top = Me.ClientSize.Height - 180 * cApp(Me)
            LantaviaTastierino1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            LantaviaTastierino1.Visible = True
            LantaviaTastierino1.BringToFront()
            LantaviaTastierino1.CasellaTesto = cPercSconto2
        End If
        If Not gTastiera Then
            If Not LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
        End If
    End Sub
    Private Sub cPercSconto2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cPercSconto2.Click
        cPercSconto2_GotFocus(Nothing, System.EventArgs.Empty)
    End Sub
    Private Sub cPercSconto2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cPercSconto2.TextChanged
        DecimalTextBox_TextChanged(cPercSconto2, 2, 2)
        Call Controllo_CambioSconti(2)
    End Sub
    Private Sub cPercSconto2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cPercSconto2.LostFocus
        If strToDecimal(cPercSconto2.Text.Trim) <> pPercSconto2 Then Call Controllo_CambioSconti(2)
        Call CalcTot()
    End Sub

    ''' <summary>
    ''' Same as the second discount, including the 150 by 180 keypad.
    ''' </summary>
    Private Sub cPercSconto3_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cPercSconto3.GotFocus
        cPercSconto3.Text = cPercSconto3.Text.Trim
        cPercSconto3.SelectionStart = cPercSconto3.TextLength
        cPercSconto3.SelectAll()
        If gTastierinoNumerico = 1 Then
            LantaviaTastierino1.NumInteri = 2
            LantaviaTastierino1.NumDecimali = 2
            LantaviaTastierino1.Width = 150 * cApp(Me)
            LantaviaTastierino1.Height = 180 * cApp(Me)
            LantaviaTastierino1.Left = Me.ClientSize.Width - 150 * cApp(Me)
            LantaviaTastierino1.Top = Me.ClientSize.Height - 180 * cApp(Me)
            LantaviaTastierino1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            LantaviaTastierino1.Visible = True
            LantaviaTastierino1.BringToFront()
            LantaviaTastierino1.CasellaTesto = cPercSconto3
        End If
        If Not gTastiera Then
            If Not LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
        End If
    End Sub
    Private Sub cPercSconto3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cPercSconto3.Click
        cPercSconto3_GotFocus(Nothing, System.EventArgs.Empty)
    End Sub
    Private Sub cPercSconto3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cPercSconto3.TextChanged
        DecimalTextBox_TextChanged(cPercSconto3, 2, 2)
        Call Controllo_CambioSconti(3)

    End Sub
    Private Sub cPercSconto3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cPercSconto3.LostFocus
        If strToDecimal(cPercSconto3.Text.Trim) <> pPercSconto3 Then Call Controllo_CambioSconti(3)
        Call CalcTot()
    End Sub

    ''' <summary>
    ''' Unlike the discount boxes, the price shows the keypad also whenever gTastiera is False. It
    ''' allows 3 integer digits and gNumDecimaliPrezzo decimals.
    ''' </summary>
    Private Sub cPrezzoUnitario_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cPrezzoUnitario.GotFocus
        cPrezzoUnitario.Text = cPrezzoUnitario.Text.Trim
        cPrezzoUnitario.SelectionStart = cPrezzoUnitario.TextLength
        cPrezzoUnitario.SelectAll()
        If Not gTastiera Or gTastierinoNumerico = 1 Then
            LantaviaTastierino1.NumInteri = 3
            LantaviaTastierino1.NumDecimali = gNumDecimaliPrezzo
            LantaviaTastierino1.Width = 150 * cApp(Me)
            LantaviaTastierino1.Height = 180 * cApp(Me)
            LantaviaTastierino1.Left = Me.ClientSize.Width - 150 * cApp(Me)
            LantaviaTastierino1.Top = Me.ClientSize.Height - 180 * cApp(Me)
            LantaviaTastierino1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            LantaviaTastierino1.Visible = True
            LantaviaTastierino1.BringToFront()
            LantaviaTastierino1.CasellaTesto = cPrezzoUnitario
        End If
        If Not gTastiera Then
            If Not LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
        End If
    End Sub
    Private Sub cPrezzoUnitario_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cPrezzoUnitario.Click
        cPrezzoUnitario_GotFocus(Nothing, System.EventArgs.Empty)
    End Sub
    Private Sub cPrezzoUnitario_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cPrezzoUnitario.TextChanged
        ' The digit limits match the keypad settings in cPrezzoUnitario_GotFocus.
        DecimalTextBox_TextChanged(cPrezzoUnitario, 3, gNumDecimaliPrezzo)
        Call Controllo_CambioPrezzo()
    End Sub
    Private Sub cPrezzoUnitario_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cQuantita.KeyUp, cPercSconto1.KeyUp, cPercSconto2.KeyUp, cPercSconto3.KeyUp, cLotto.KeyUp, cPrezzoUnitario.KeyUp
        ' Up and Down change the quantity only while the quantity box has focus.
        If e.KeyCode = Keys.Up And Me.cQuantita.Focused Then Call QtaPiuMeno(True)
        If e.KeyCode = Keys.Down And Me.cQuantita.Focused Then Call QtaPiuMeno(False)
    End Sub
    Private Sub cPrezzoUnitario_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cPrezzoUnitario.LostFocus
        ' As with the discounts, the price routine runs again only when the text differs from
        ' pPrezzoUnitario, and CalcTot always runs.
        If strToDecimal(cPrezzoUnitario.Text.Trim) <> pPrezzoUnitario Then Call Controllo_CambioPrezzo()
        Call CalcTot()
    End Sub

    Private Sub cQuantita_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cQuantita.GotFocus
        cQuantita.Text = cQuantita.Text.Trim
        ' An empty quantity becomes "0" on entry, the reverse of FormatQta, which shows zero as
        ' blank.
        If cQuantita.Text.Trim = "" Then cQuantita.Text = "0"
        cQuantita.SelectionStart = cQuantita.TextLength
        cQuantita.SelectAll()
        If gTastierinoNumerico = 1 Then
            ' The keypad's digit limits for quantity come from pNumInteri and pNumDecimali, the
            ' same values passed to DecimalTextBox_TextChanged.
            LantaviaTastierino1.NumInteri = pNumInteri
            LantaviaTastierino1.NumDecimali = pNumDecimali
            LantaviaTastierino1.Width = 129 * cApp(Me)
            LantaviaTastierino1.Height = 172 * cApp(Me)
            LantaviaTastierino1.Left = Me.ClientSize.Width - 129 * cApp(Me)
            LantaviaTastierino1.Top = Me.ClientSize.Height - 172 * cApp(Me)
            LantaviaTastierino1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            LantaviaTastierino1.Visible = True
            LantaviaTastierino1.BringToFront()
            LantaviaTastierino1.CasellaTesto = cQuantita
        End If
        If Not gTastiera Then
            If Not LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
        End If
    End Sub
    ''' <summary>
    ''' Quantity edits only limit digits; totals are refreshed by QtaPiuMeno, the confirm button or
    ''' other fields losing focus.
    ''' </summary>
    Private Sub cQuantita_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cQuantita.TextChanged
        DecimalTextBox_TextChanged(cQuantita, pNumInteri, pNumDecimali)
    End Sub
    Private Sub cQuantita2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cQuantita2.TextChanged
        DecimalTextBox_TextChanged(cQuantita2, pNumInteri2, pNumDecimali2)
    End Sub
    ''' <summary>
    ''' Both quantity boxes share this handler, but only cQuantita is reset to "0" when empty; any
    ''' active on-screen keyboard is closed.
    ''' </summary>
    Private Sub Object_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cQuantita.LostFocus, cQuantita2.LostFocus
        If cQuantita.Text = "" Then cQuantita.Text = "0"
        If LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
    End Sub

    ''' <summary>
    ''' All six editable boxes send their key presses through TastoPremuto.
    ''' </summary>
    Private Sub cQuantita_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cQuantita.KeyPress, cPercSconto1.KeyPress, cPercSconto2.KeyPress, cPercSconto3.KeyPress, cLotto.KeyPress, cPrezzoUnitario.KeyPress
        Call TastoPremuto(e)
    End Sub
    Private Sub TastoPremuto(ByRef e As System.Windows.Forms.KeyPressEventArgs)
        Dim TP As Integer
        ' The typed character code is compared against Keys values for Escape and Enter.
        TP = Asc(e.KeyChar)
        Select Case CType(TP, Keys)
            ' Escape is swallowed and acts as the cancel button.
            Case Keys.Escape
                e.Handled = True
                cmdCancel_Click(Nothing, System.EventArgs.Empty)
            ' Character code 134 is handled exactly like Enter.
            Case Keys.Enter, 134
                ' With no on-screen keyboard visible, Enter moves to the next field, as Tab
                ' would. Otherwise it only closes the keyboard.
                If Not LantaviaTitolo1.pbTastiera.Visible Then
                    e.Handled = True
                    Dim TB As Byte
                    TB = Keys.Tab
                    ' Focus moves forward to the next tab-stop control, looking into nested
                    ' containers and wrapping after the last.
                    Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                Else
                    e.Handled = True
                    If LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The Enabled check blocks a second click while a confirmation is in progress; every path that
    ''' does not close the form enables the button again.
    ''' </summary>
    Private Sub cmdConferma_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdConferma.Click
        If Not cmdConferma.Enabled Then Exit Sub
        cmdConferma.Enabled = False

        ' For row causes gCausaleRiga(6) or (5), a positive quantity is negated, for example "3"
        ' to "-3". AndAlso evaluates CDec only when the cause matches.
        If (pCausaleRiga = gCausaleRiga(6).TipoRiga Or pCausaleRiga = gCausaleRiga(5).TipoRiga) AndAlso CDec(cQuantita.Text) > 0 Then
            cQuantita.Text = String.Concat(CDec("-" & cQuantita.Text).ToString)
        End If

        'Tipo documento "X"
        'o "P" con modifica lotto
        Dim AL As ArticoliLotti = Nothing
        Dim R As MsgBoxResult
        ' The lot step applies only to document types "X" or "P", with pGestioneLotto 1 and
        ' pDocumentoRiga -1.
        If pTipoDocumento = "X" Or pTipoDocumento = "P" Then
            If pGestioneLotto = 1 And pDocumentoRiga = -1 Then
                AL = cbLotti.SelectedItem
                Try
                    ' When no lot is selected, or the selected one is marked lNuovoLotto, the
                    ' typed combo text becomes the lot, and the user is asked whether to insert
                    ' it.
                    If AL Is Nothing OrElse AL.lNuovoLotto Then
                        ' pFromScanner is True only while cLotto.Text is written from the combo.
                        pFromScanner = True
                        cLotto.Text = cbLotti.Text
                        pFromScanner = False
                        R = MsgBox("Inserisco nuovo lotto?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Integrazione")
                        If R = MsgBoxResult.Yes Then
                            ' Yes replaces pArticolo with the result of InserisciNuovoArticolo; No
                            ' aborts the save with the button enabled again.
                            pArticolo = InserisciNuovoArticolo()
                        Else
                            cmdConferma.Enabled = True
                            Exit Sub
                        End If
                    Else
                        cLotto.Text = AL.lLotto
                    End If
                Catch Ex As Exception
                    ' The flag is reset here as well, in case the exception was thrown during the
                    ' cLotto write.
                    pFromScanner = False
                    MsgBox(Ex.Message)
                    cmdConferma.Enabled = True
                    Exit Sub
                End Try
                ' Exceptions in the lot step are reported, and the row is not saved.
                Err.Clear()
            End If
        End If

        ' CalcTot runs after the sign flip and the lot step, so SalvaRiga sees the final totals;
        ' the form closes only when the save succeeds.
        Call CalcTot()
        If SalvaRiga() Then
            Call CloseMe(True)
        Else
            cmdConferma.Enabled = True
        End If
    End Sub


End Class
