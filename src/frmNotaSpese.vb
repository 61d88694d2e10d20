' Edits a single expense note of six amount rows alongside the total of non-cancelled receipts,
' reading and writing the NotaSpese row whose IDNota is 1 through the shared connection gConn and
' the EseguiSQL helper. Load sets the captions and hides each row whose global standard
' description is blank. LoadMe is Friend and none of the form's own handlers call it; it fills the
' receipts total and the stored amounts and decides between insert and update through giaPresente.
' Each amount box trims and selects its text on focus, can show the numeric keypad, and recomputes
' the expense total on leaving when all six boxes parse. Confirming validates through ChkData,
' writes with an INSERT or an UPDATE, and closes the form.
Imports System.Data.SqlServerCe
Imports System.Globalization

Public Class frmNotaSpese

    ''' <summary>
    ''' Builds the designer controls first, because cApp.PosizionaControlliCE works on the controls
    ''' of Me and they exist only after InitializeComponent has run.
    ''' </summary>
    Sub New()
        MyBase.New()
        InitializeComponent()

        cApp.PosizionaControlliCE(Me, "", False)
    End Sub

    ''' <summary>
    ''' Shared by LoadMe and cmdConferma_Click, which each overwrite it before use, so no statement
    ''' text carries over from one call to the next.
    ''' </summary>
    Private sql As String
    Private cmdSql As SqlCeCommand
    ''' <summary>
    ''' Opened and closed within LoadMe only; the command in cmdSql is disposed right after the
    ''' reader is closed.
    ''' </summary>
    Private dr As SqlCeDataReader
    ''' <summary>
    ''' Chooses between INSERT and UPDATE in cmdConferma_Click. Only LoadMe sets it True, when the
    ''' NotaSpese query returns a row, so if LoadMe never runs the confirm path always inserts a new
    ''' row with IDNota 1.
    ''' </summary>
    Private giaPresente As Boolean = False
    Private pProcessKey As Boolean
    ''' <summary>
    ''' Sum of Importo over the Incassi rows with Annullato = 0. It is shown read-only in
    ''' txtTotIncasso and saved back from that box's text, not from this field.
    ''' </summary>
    Private TotIncasso As Double = 0
    ''' <summary>
    ''' No shown code assigns it, so it stays 0 and only supplies the zero fallback text for
    ''' txtTotSpese when the stored TotSpese is null.
    ''' </summary>
    Private totSpese As Double = 0

    ''' <summary>
    ''' Runs on form-level key presses and, through Activated below, on every activation, so
    ''' cApp.InfoTastiera receives the title control both when the form returns to the front and
    ''' when keys arrive.
    ''' </summary>
    Private Sub frmNotaSpese_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    Private Sub frmNotaSpese_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    ''' <summary>
    ''' Sets up captions and row visibility only; the amounts and totals are filled by LoadMe, so at
    ''' this stage the boxes still hold their designer text.
    ''' </summary>
    Private Sub frmNotaSpese_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Processes pending window messages before the controls are changed, so earlier paint and
        ' input is handled first.
        Application.DoEvents()

        MI1.Text = "Conferma"
        MI2.Text = "Annulla"
        '
        ' metto le descrizioni delle voci da standard e poi recupero quelle personalizzate
        '
        lbVoce1.Text = gDesVoce1
        lbVoce2.Text = gDesVoce2
        lbVoce3.Text = gDesVoce3
        lbVoce4.Text = gDesVoce4
        lbVoce5.Text = gDesVoce5
        lbVoce6.Text = gDesVoce6

        ' A description that is empty after trimming hides the whole row: its label, its amount
        ' box and its currency label. For example, gDesVoce3 = "   " hides row 3. A hidden box
        ' keeps its text, so it still takes part in the LostFocus totals and in ChkData.
        If gDesVoce1.Trim = "" Then
            lbVoce1.Visible = False
            txtVoce1.Visible = False
            lEuro1.Visible = False
        End If

        If gDesVoce2.Trim = "" Then
            lbVoce2.Visible = False
            txtVoce2.Visible = False
            lEuro2.Visible = False
        End If

        If gDesVoce3.Trim = "" Then
            lbVoce3.Visible = False
            txtVoce3.Visible = False
            lEuro3.Visible = False
        End If

        If gDesVoce4.Trim = "" Then
            lbVoce4.Visible = False
            txtVoce4.Visible = False
            lEuro4.Visible = False
        End If

        If gDesVoce5.Trim = "" Then
            lbVoce5.Visible = False
            txtVoce5.Visible = False
            lEuro5.Visible = False
        End If

        If gDesVoce6.Trim = "" Then
            lbVoce6.Visible = False
            txtVoce6.Visible = False
            lEuro6.Visible = False
        End If

        ' Leaves the form enabled at the end of set-up so the controls accept input once loading
        ' is done.
        Me.Enabled = True

        ' Publishes this instance through the global formNotaSpese, so code outside the form can
        ' reach it (for example to call LoadMe) once Load has run.
        formNotaSpese = Me
    End Sub

    ''' <summary>
    ''' Must run after Load, because the descriptions it writes replace the standard ones set there,
    ''' and it ends by focusing txtVoce1, which fires that box's GotFocus handling. A stored null
    ''' description falls back to the global standard text, and a null amount falls back to "0,00".
    ''' </summary>
    Friend Sub LoadMe()

        sql = "SELECT SUM(Importo) AS Tot FROM Incassi WHERE Annullato = 0"
        ' SUM over no matching rows yields NULL, which ChkNull turns into 0D before the
        ' conversion, so an empty Incassi table gives a total of 0.
        TotIncasso = Convert.ToDouble(ChkNull(EseguiSQL(sql, True), 0D))

        '
        ' recupero lo storico della spesa
        '
        sql = "SELECT * FROM NotaSpese WHERE IDNota = 1"

        ' The reader stays open until every column below has been copied into the controls; only
        ' then are the reader and command released.
        cmdSql = New SqlCeCommand(sql, gConn)
        dr = cmdSql.ExecuteReader()

        ' Format with "#,##0.00" always gives two decimals with grouping. For example, 1234.5
        ' becomes "1.234,50" under a culture that uses the comma as decimal separator, or
        ' "1,234.50" under one that uses the point.
        txtTotIncasso.Text = Format(TotIncasso, "#,##0.00")

        ' With no stored row, the labels keep the standard descriptions, the amounts keep their
        ' "0,00" defaults, and giaPresente stays False, so confirming will insert.
        If dr.Read Then
            ' Stored descriptions override the standard ones set in Load, but visibility is not
            ' recomputed here. A row hidden because its standard description is blank stays hidden
            ' even if a stored description exists.
            lbVoce1.Text = ChkNull(dr("DesVoce1"), gDesVoce1)
            lbVoce2.Text = ChkNull(dr("DesVoce2"), gDesVoce2)
            lbVoce3.Text = ChkNull(dr("DesVoce3"), gDesVoce3)
            lbVoce4.Text = ChkNull(dr("DesVoce4"), gDesVoce4)
            lbVoce5.Text = ChkNull(dr("DesVoce5"), gDesVoce5)
            lbVoce6.Text = ChkNull(dr("DesVoce6"), gDesVoce6)

            ' Amounts come back as the stored values converted to text, so their format follows
            ' the current culture rather than the "#,##0.00" pattern used for the receipts total.
            txtVoce1.Text = ChkNull(dr("Voce1"), "0,00")
            txtVoce2.Text = ChkNull(dr("Voce2"), "0,00")
            txtVoce3.Text = ChkNull(dr("Voce3"), "0,00")
            txtVoce4.Text = ChkNull(dr("Voce4"), "0,00")
            txtVoce5.Text = ChkNull(dr("Voce5"), "0,00")
            txtVoce6.Text = ChkNull(dr("Voce6"), "0,00")

            ' The stored total is shown as saved; it is recomputed only when an amount box loses
            ' focus or ChkData runs.
            txtTotSpese.Text = ChkNull(dr("TotSpese"), Format(totSpese, "#,##0.00"))

            If dr("IDNota") Is DBNull.Value Then
                giaPresente = False
            Else
                giaPresente = True
            End If

        End If

        ' Closing the reader before disposing its command frees the connection for later
        ' statements such as the INSERT or UPDATE issued on confirm.
        dr.Close()
        cmdSql.Dispose()

        txtVoce1.Focus()
    End Sub

    ''' <summary>
    ''' When gTastiera is False and the title control reports the soft keyboard as active,
    ''' AttivaTastiera is called before the form goes away. This mirrors the focus handlers, which
    ''' call it only when the keyboard is not active.
    ''' </summary>
    Private Sub frmNotaspese_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Not gTastiera Then
            If LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
        End If
    End Sub

    ''' <summary>
    ''' The sequence is validate, write, close. If ChkData returns False, nothing is written and the
    ''' form stays open, so the user can correct the value named in the message.
    ''' </summary>
    Private Sub cmdConferma_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConferma.Click
        ' ChkData also trims the six boxes and rewrites txtTotSpese, so the statement below always
        ' uses the validated, rounded total rather than whatever LostFocus last left there.
        If ChkData() Then

            ' The note is a single row keyed by IDNota = 1. The insert creates it with that fixed
            ' key, and the update targets the same key, so the two branches handle the same
            ' record.
            If giaPresente = False Then
                ' Rows 7 and 8 have no boxes on this form, so their amounts are written as zero
                ' while their descriptions come from gDesVoce7 and gDesVoce8. Description columns
                ' are filled from the global standard descriptions, not from the label texts that
                ' LoadMe may have replaced. Amounts go through SQLDoubleP with 2 decimals, and
                ' InHost starts at 0.
                sql = "INSERT INTO NotaSpese (" & _
                    "Agente, " & _
                    "IDNota, " & _
                    "DesVoce1, " & _
                    "DesVoce2, " & _
                    "DesVoce3, " & _
                    "DesVoce4, " & _
                    "DesVoce5, " & _
                    "DesVoce6, " & _
                    "DesVoce7, " & _
                    "DesVoce8, " & _
                    "Voce1, " & _
                    "Voce2, " & _
                    "Voce3, " & _
                    "Voce4, " & _
                    "Voce5, " & _
                    "Voce6, " & _
                    "Voce7, " & _
                    "Voce8, " & _
                    "TotIncasso, " & _
                    "TotSpese, " & _
                    "InHost " & _
                ") VALUES (" & _
                    gAgente & ", " & _
                    "1" & ", " & _
                    DApice(gDesVoce1) & ", " & _
                    DApice(gDesVoce2) & ", " & _
                    DApice(gDesVoce3) & ", " & _
                    DApice(gDesVoce4) & ", " & _
                    DApice(gDesVoce5) & ", " & _
                    DApice(gDesVoce6) & ", " & _
                    DApice(gDesVoce7) & ", " & _
                    DApice(gDesVoce8) & ", " & _
                    SQLDoubleP(txtVoce1.Text, 2) & ", " & _
                    SQLDoubleP(txtVoce2.Text, 2) & ", " & _
                    SQLDoubleP(txtVoce3.Text, 2) & ", " & _
                    SQLDoubleP(txtVoce4.Text, 2) & ", " & _
                    SQLDoubleP(txtVoce5.Text, 2) & ", " & _
                    SQLDoubleP(txtVoce6.Text, 2) & ", " & _
                    SQLDoubleP("0", 2) & ", " & _
                    SQLDoubleP("0", 2) & ", " & _
                    SQLDoubleP(txtTotIncasso.Text, 2) & ", " & _
                    SQLDoubleP(txtTotSpese.Text, 2) & ", " & _
                    "0" & " )"
            Else
                ' Rewrites every column except IDNota and sets InHost back to 0 on each save, so a
                ' note changed after a previous save carries InHost = 0 again. The WHERE clause
                ' limits the change to the single note row.
                sql = "UPDATE NotaSpese set " & _
                    "Agente" & " = " & gAgente & ", " & _
                    "DesVoce1" & " = " & DApice(gDesVoce1) & ", " & _
                    "DesVoce2" & " = " & DApice(gDesVoce2) & ", " & _
                    "DesVoce3" & " = " & DApice(gDesVoce3) & ", " & _
                    "DesVoce4" & " = " & DApice(gDesVoce4) & ", " & _
                    "DesVoce5" & " = " & DApice(gDesVoce5) & ", " & _
                    "DesVoce6" & "= " & " " & DApice(gDesVoce6) & ", " & _
                    "DesVoce7" & " = " & DApice(gDesVoce7) & ", " & _
                    "DesVoce8" & " = " & DApice(gDesVoce8) & ", " & _
                    "Voce1" & "= " & SQLDoubleP(txtVoce1.Text, 2) & ", " & _
                    "Voce2" & "= " & SQLDoubleP(txtVoce2.Text, 2) & ", " & _
                    "Voce3" & "= " & SQLDoubleP(txtVoce3.Text, 2) & ", " & _
                    "Voce4" & "= " & SQLDoubleP(txtVoce4.Text, 2) & ", " & _
                    "Voce5" & "= " & SQLDoubleP(txtVoce5.Text, 2) & ", " & _
                    "Voce6" & "= " & SQLDoubleP(txtVoce6.Text, 2) & ", " & _
                    "Voce7" & "= " & SQLDoubleP("0", 2) & ", " & _
                    "Voce8" & "= " & SQLDoubleP("0", 2) & ", " & _
                    "TotIncasso" & "= " & SQLDoubleP(txtTotIncasso.Text, 2) & ", " & _
                    "TotSpese" & "= " & SQLDoubleP(txtTotSpese.Text, 2) & ", " & _
                    "InHost" & " = 0" & _
                    " WHERE IDNota=1"
            End If
            ' The second argument True is the same one used for the scalar SUM query in LoadMe;
            ' here the result is ignored and the statement runs only for its effect.
            EseguiSQL(sql, True)

            ' Closing raises the Closing handler, which deals with the soft keyboard before the
            ' form disappears.
            Close()
        End If

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' One handler serves both buttons and all six amount boxes, so Escape and Enter behave the
    ''' same wherever the focus is.
    ''' </summary>
    Private Sub Control_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmdConferma.KeyDown, cmdCancel.KeyDown, txtVoce1.KeyDown, txtVoce2.KeyDown, txtVoce3.KeyDown, txtVoce4.KeyDown, txtVoce5.KeyDown, txtVoce6.KeyDown
        GesTasto(e.KeyCode)
    End Sub

    ''' <summary>
    ''' Only three keys are acted on. Escape closes without saving, the same as Annulla. Enter
    ''' either opens the CM context menu, when gTastiera is True, or calls AttivaTastiera when the
    ''' soft keyboard is active. Every other key only clears pProcessKey.
    ''' </summary>
    Private Sub GesTasto(ByVal Key As System.Windows.Forms.Keys)

        pProcessKey = False

        Select Case Key
            Case Keys.ProcessKey
                pProcessKey = True
            Case Keys.Escape
                Close()
            Case Keys.Enter
                If gTastiera Then
                    Dim p As New Point
                    p.X = 0
                    p.Y = 0
                    ' The menu is anchored to the top-left corner of the first row's label, at
                    ' offset (0, 0) within lbVoce1.
                    CM.Show(lbVoce1, p)
                Else
                    If LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
                End If
        End Select

    End Sub

    ''' <summary>
    ''' The menu items set up in Load as "Conferma" and "Annulla" reuse the button handlers, so
    ''' validation and closing behave identically from either the menu or the buttons.
    ''' </summary>
    Private Sub MI1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI1.Click
        cmdConferma_Click(sender, e)
    End Sub

    Private Sub MI2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI2.Click
        cmdCancel_Click(sender, e)
    End Sub

    ''' <summary>
    ''' The six focus handlers differ only in the box they use; a change to one must be repeated in
    ''' the other five.
    ''' </summary>
    Private Sub txtVoce1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVoce1.GotFocus
        If Not gTastiera Then
            If Not LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
        End If

        ' Trimming first removes padding before the keypad or the user edits the value. SelectAll
        ' then selects the whole text, so the first key typed replaces the old amount.
        txtVoce1.Text = txtVoce1.Text.Trim
        txtVoce1.SelectionStart = txtVoce1.TextLength
        txtVoce1.SelectAll()

        ' The keypad is used only when gTastierinoNumerico is 1, and it is reattached to whichever
        ' amount box has the focus.
        If gTastierinoNumerico = 1 Then
            LantaviaTastierino1.NumInteri = 6
            ' Integer digits are limited to 6, and decimal digits follow the current culture's
            ' currency setting, which is 2 for the euro.
            LantaviaTastierino1.NumDecimali = NumberFormatInfo.CurrentInfo.CurrencyDecimalDigits

            ' The 150 by 180 base size is multiplied by the factor returned by cApp(Me); the same
            ' products are used below for positioning, so size and position stay consistent.
            LantaviaTastierino1.Width = 150 * cApp(Me)
            LantaviaTastierino1.Height = 180 * cApp(Me)

            ' Places the keypad flush with the bottom-right corner of the client area. For
            ' example, a 240 by 294 client area with a factor of 1 gives Left = 90 and Top = 114.
            ' The Anchor set next keeps it in that corner when the form is resized.
            LantaviaTastierino1.Left = Me.ClientSize.Width - (150 * cApp(Me))
            LantaviaTastierino1.Top = Me.ClientSize.Height - (180 * cApp(Me))
            LantaviaTastierino1.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
            LantaviaTastierino1.Visible = True
            ' CasellaTesto tells the keypad which box receives its input, and it is reset on each
            ' focus change so keys go to the active row.
            LantaviaTastierino1.CasellaTesto = txtVoce1
        End If
    End Sub

    ''' <summary>
    ''' The six KeyUp handlers are identical except for the box. Both rewrites run after the key has
    ''' already changed the text, and setting Text again also fires TextChanged.
    ''' </summary>
    Private Sub txtVoce1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtVoce1.KeyUp
        If e.KeyCode = Keys.NumLock Then
        End If

        ' Lets the space key act as the decimal comma. Every space in the box is replaced, not
        ' just the one just typed, so "12 50" becomes "12,50".
        If e.KeyCode = Keys.Space Then
            txtVoce1.Text = txtVoce1.Text.Replace(" ", ",")
        End If

        ' F11 appends a comma at the end of the text, regardless of where the caret is; for
        ' example, "7" becomes "7,".
        If e.KeyCode = Keys.F11 Then
            txtVoce1.Text = txtVoce1.Text & ","
        End If
    End Sub

    Private Sub txtVoce2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVoce2.GotFocus
        If Not gTastiera Then
            If Not LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
        End If

        txtVoce2.Text = txtVoce2.Text.Trim
        txtVoce2.SelectionStart = txtVoce2.TextLength
        txtVoce2.SelectAll()

        If gTastierinoNumerico = 1 Then
            LantaviaTastierino1.NumInteri = 6
            LantaviaTastierino1.NumDecimali = NumberFormatInfo.CurrentInfo.CurrencyDecimalDigits

            LantaviaTastierino1.Width = 150 * cApp(Me)
            LantaviaTastierino1.Height = 180 * cApp(Me)

            LantaviaTastierino1.Left = Me.ClientSize.Width - (150 * cApp(Me))
            LantaviaTastierino1.Top = Me.ClientSize.Height - (180 * cApp(Me))
            LantaviaTastierino1.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
            LantaviaTastierino1.Visible = True
            LantaviaTastierino1.CasellaTesto = txtVoce2
        End If
    End Sub

    Private Sub txtVoce2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtVoce2.KeyUp
        If e.KeyCode = Keys.NumLock Then
        End If

        If e.KeyCode = Keys.Space Then
            txtVoce2.Text = txtVoce2.Text.Replace(" ", ",")
        End If

        If e.KeyCode = Keys.F11 Then
            txtVoce2.Text = txtVoce2.Text & ","
        End If
    End Sub

    Private Sub txtVoce3_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVoce3.GotFocus
        If Not gTastiera Then
            If Not LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
        End If

        txtVoce3.Text = txtVoce3.Text.Trim
        txtVoce3.SelectionStart = txtVoce3.TextLength
        txtVoce3.SelectAll()

        If gTastierinoNumerico = 1 Then
            LantaviaTastierino1.NumInteri = 6
            LantaviaTastierino1.NumDecimali = NumberFormatInfo.CurrentInfo.CurrencyDecimalDigits

            LantaviaTastierino1.Width = 150 * cApp(Me)
            LantaviaTastierino1.Height = 180 * cApp(Me)

            LantaviaTastierino1.Left = Me.ClientSize.Width - (150 * cApp(Me))
            LantaviaTastierino1.Top = Me.ClientSize.Height - (180 * cApp(Me))
            LantaviaTastierino1.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
            LantaviaTastierino1.Visible = True
            LantaviaTastierino1.CasellaTesto = txtVoce3
        End If
    End Sub

    Private Sub txtVoce3_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtVoce3.KeyUp
        If e.KeyCode = Keys.NumLock Then
        End If

        If e.KeyCode = Keys.Space Then
            txtVoce3.Text = txtVoce3.Text.Replace(" ", ",")
        End If

        If e.KeyCode = Keys.F11 Then
            txtVoce3.Text = txtVoce3.Text & ","
        End If
    End Sub

    Private Sub txtVoce4_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVoce4.GotFocus
        If Not gTastiera Then
            If Not LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
        End If

        txtVoce4.Text = txtVoce4.Text.Trim
        txtVoce4.SelectionStart = txtVoce4.TextLength
        txtVoce4.SelectAll()

        If gTastierinoNumerico = 1 Then
            LantaviaTastierino1.NumInteri = 6
            LantaviaTastierino1.NumDecimali = NumberFormatInfo.CurrentInfo.CurrencyDecimalDigits

            LantaviaTastierino1.Width = 150 * cApp(Me)
            LantaviaTastierino1.Height = 180 * cApp(Me)

            LantaviaTastierino1.Left = Me.ClientSize.Width - (150 * cApp(Me))
            LantaviaTastierino1.Top = Me.ClientSize.Height - (180 * cApp(Me))
            LantaviaTastierino1.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
            LantaviaTastierino1.Visible = True
            LantaviaTastierino1.CasellaTesto = txtVoce4
        End If
    End Sub

    Private Sub txtVoce4_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtVoce4.KeyUp
        If e.KeyCode = Keys.NumLock Then
        End If

        If e.KeyCode = Keys.Space Then
            txtVoce4.Text = txtVoce4.Text.Replace(" ", ",")
        End If

        If e.KeyCode = Keys.F11 Then
            txtVoce4.Text = txtVoce4.Text & ","
        End If
    End Sub

    Private Sub txtVoce5_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVoce5.GotFocus
        If Not gTastiera Then
            If Not LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
        End If

        txtVoce5.Text = txtVoce5.Text.Trim
        txtVoce5.SelectionStart = txtVoce5.TextLength
        txtVoce5.SelectAll()

        If gTastierinoNumerico = 1 Then
            LantaviaTastierino1.NumInteri = 6
            LantaviaTastierino1.NumDecimali = NumberFormatInfo.CurrentInfo.CurrencyDecimalDigits

            LantaviaTastierino1.Width = 150 * cApp(Me)
            LantaviaTastierino1.Height = 180 * cApp(Me)

            LantaviaTastierino1.Left = Me.ClientSize.Width - (150 * cApp(Me))
            LantaviaTastierino1.Top = Me.ClientSize.Height - (180 * cApp(Me))
            LantaviaTastierino1.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
            LantaviaTastierino1.Visible = True
            LantaviaTastierino1.CasellaTesto = txtVoce5
        End If
    End Sub

    Private Sub txtVoce5_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtVoce5.KeyUp
        If e.KeyCode = Keys.NumLock Then
        End If

        If e.KeyCode = Keys.Space Then
            txtVoce5.Text = txtVoce5.Text.Replace(" ", ",")
        End If

        If e.KeyCode = Keys.F11 Then
            txtVoce5.Text = txtVoce5.Text & ","
        End If
    End Sub

    Private Sub txtVoce6_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVoce6.GotFocus
        If Not gTastiera Then
            If Not LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
        End If

        txtVoce6.Text = txtVoce6.Text.Trim
        txtVoce6.SelectionStart = txtVoce6.TextLength
        txtVoce6.SelectAll()

        If gTastierinoNumerico = 1 Then
            LantaviaTastierino1.NumInteri = 6
            LantaviaTastierino1.NumDecimali = NumberFormatInfo.CurrentInfo.CurrencyDecimalDigits

            LantaviaTastierino1.Width = 150 * cApp(Me)
            LantaviaTastierino1.Height = 180 * cApp(Me)

            LantaviaTastierino1.Left = Me.ClientSize.Width - (150 * cApp(Me))
            LantaviaTastierino1.Top = Me.ClientSize.Height - (180 * cApp(Me))
            LantaviaTastierino1.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
            LantaviaTastierino1.Visible = True
            LantaviaTastierino1.CasellaTesto = txtVoce6
        End If
    End Sub

    Private Sub txtVoce6_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtVoce6.KeyUp
        If e.KeyCode = Keys.NumLock Then
        End If

        If e.KeyCode = Keys.Space Then
            txtVoce6.Text = txtVoce6.Text.Replace(" ", ",")
        End If

        If e.KeyCode = Keys.F11 Then
            txtVoce6.Text = txtVoce6.Text & ","
        End If
    End Sub

    ''' <summary>
    ''' The value 2 here matches the two decimals used by RoundCent and SQLDoubleP elsewhere in the
    ''' form; the same call is repeated for each of the six boxes.
    ''' </summary>
    Private Sub txtVoce1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVoce1.TextChanged
        DecimalTextBox_TextChanged(txtVoce1, 13, 2)
    End Sub

    Private Sub txtVoce2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVoce2.TextChanged
        DecimalTextBox_TextChanged(txtVoce2, 13, 2)
    End Sub

    Private Sub txtVoce3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVoce3.TextChanged
        DecimalTextBox_TextChanged(txtVoce3, 13, 2)
    End Sub

    Private Sub txtVoce4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVoce4.TextChanged
        DecimalTextBox_TextChanged(txtVoce4, 13, 2)
    End Sub

    Private Sub txtVoce5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVoce5.TextChanged
        DecimalTextBox_TextChanged(txtVoce5, 13, 2)
    End Sub

    Private Sub txtVoce6_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVoce6.TextChanged
        DecimalTextBox_TextChanged(txtVoce6, 13, 2)
    End Sub

    ''' <summary>
    ''' Leaving any amount box refreshes the expense total. The six handlers are identical, so a
    ''' change to the formula must be made in all of them.
    ''' </summary>
    Private Sub txtVoce1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVoce1.LostFocus
        ' If any box, including one on a hidden row, fails IsNumeric, the total is left as it was.
        ' ChkData recomputes it on confirm anyway.
        If IsNumeric(txtVoce1.Text) And IsNumeric(txtVoce2.Text) And IsNumeric(txtVoce3.Text) And _
                        IsNumeric(txtVoce4.Text) And IsNumeric(txtVoce5.Text) And IsNumeric(txtVoce6.Text) Then

            ' The total is the sum of the six amounts converted to Decimal, rounded to 2 places
            ' and shown without grouping. For example, "10,50", "2,25" and four "0,00" give
            ' "12,75" under a comma-decimal culture.
            txtTotSpese.Text = RoundCent(Convert.ToDecimal(txtVoce1.Text) + Convert.ToDecimal(txtVoce2.Text) + _
                    Convert.ToDecimal(txtVoce3.Text) + Convert.ToDecimal(txtVoce4.Text) + _
                    Convert.ToDecimal(txtVoce5.Text) + Convert.ToDecimal(txtVoce6.Text), 2).ToString
        End If
    End Sub

    Private Sub txtVoce2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVoce2.LostFocus
        If IsNumeric(txtVoce1.Text) And IsNumeric(txtVoce2.Text) And IsNumeric(txtVoce3.Text) And _
                        IsNumeric(txtVoce4.Text) And IsNumeric(txtVoce5.Text) And IsNumeric(txtVoce6.Text) Then

            txtTotSpese.Text = RoundCent(Convert.ToDecimal(txtVoce1.Text) + Convert.ToDecimal(txtVoce2.Text) + _
                    Convert.ToDecimal(txtVoce3.Text) + Convert.ToDecimal(txtVoce4.Text) + _
                    Convert.ToDecimal(txtVoce5.Text) + Convert.ToDecimal(txtVoce6.Text), 2).ToString
        End If
    End Sub

    Private Sub txtVoce3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVoce3.LostFocus
        If IsNumeric(txtVoce1.Text) And IsNumeric(txtVoce2.Text) And IsNumeric(txtVoce3.Text) And _
                        IsNumeric(txtVoce4.Text) And IsNumeric(txtVoce5.Text) And IsNumeric(txtVoce6.Text) Then

            txtTotSpese.Text = RoundCent(Convert.ToDecimal(txtVoce1.Text) + Convert.ToDecimal(txtVoce2.Text) + _
                    Convert.ToDecimal(txtVoce3.Text) + Convert.ToDecimal(txtVoce4.Text) + _
                    Convert.ToDecimal(txtVoce5.Text) + Convert.ToDecimal(txtVoce6.Text), 2).ToString
        End If
    End Sub

    Private Sub txtVoce4_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVoce4.LostFocus
        If IsNumeric(txtVoce1.Text) And IsNumeric(txtVoce2.Text) And IsNumeric(txtVoce3.Text) And _
                        IsNumeric(txtVoce4.Text) And IsNumeric(txtVoce5.Text) And IsNumeric(txtVoce6.Text) Then

            txtTotSpese.Text = RoundCent(Convert.ToDecimal(txtVoce1.Text) + Convert.ToDecimal(txtVoce2.Text) + _
                    Convert.ToDecimal(txtVoce3.Text) + Convert.ToDecimal(txtVoce4.Text) + _
                    Convert.ToDecimal(txtVoce5.Text) + Convert.ToDecimal(txtVoce6.Text), 2).ToString
        End If
    End Sub

    Private Sub txtVoce5_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVoce5.LostFocus
        If IsNumeric(txtVoce1.Text) And IsNumeric(txtVoce2.Text) And IsNumeric(txtVoce3.Text) And _
                        IsNumeric(txtVoce4.Text) And IsNumeric(txtVoce5.Text) And IsNumeric(txtVoce6.Text) Then

            txtTotSpese.Text = RoundCent(Convert.ToDecimal(txtVoce1.Text) + Convert.ToDecimal(txtVoce2.Text) + _
                    Convert.ToDecimal(txtVoce3.Text) + Convert.ToDecimal(txtVoce4.Text) + _
                    Convert.ToDecimal(txtVoce5.Text) + Convert.ToDecimal(txtVoce6.Text), 2).ToString
        End If
    End Sub

    Private Sub txtVoce6_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVoce6.LostFocus
        If IsNumeric(txtVoce1.Text) And IsNumeric(txtVoce2.Text) And IsNumeric(txtVoce3.Text) And _
                        IsNumeric(txtVoce4.Text) And IsNumeric(txtVoce5.Text) And IsNumeric(txtVoce6.Text) Then

            txtTotSpese.Text = RoundCent(Convert.ToDecimal(txtVoce1.Text) + Convert.ToDecimal(txtVoce2.Text) + _
                    Convert.ToDecimal(txtVoce3.Text) + Convert.ToDecimal(txtVoce4.Text) + _
                    Convert.ToDecimal(txtVoce5.Text) + Convert.ToDecimal(txtVoce6.Text), 2).ToString
        End If
    End Sub

    ''' <summary>
    ''' Returns False at the first problem and shows one message for it. Non-numeric text is checked
    ''' in all six boxes before any sign check, in row order 1 to 6. Returning True also leaves the
    ''' boxes trimmed and txtTotSpese holding the fresh total.
    ''' </summary>
    Private Function ChkData() As Boolean
        ' Trimming here writes back to the boxes, so the IsNumeric checks and the saved values
        ' both see text without surrounding blanks; this also fires each TextChanged handler.
        txtVoce1.Text = txtVoce1.Text.Trim
        txtVoce2.Text = txtVoce2.Text.Trim
        txtVoce3.Text = txtVoce3.Text.Trim
        txtVoce4.Text = txtVoce4.Text.Trim
        txtVoce5.Text = txtVoce5.Text.Trim
        txtVoce6.Text = txtVoce6.Text.Trim

        ' Hidden rows are checked too, so a hidden box must still hold numeric text, as its "0,00"
        ' default does.
        If Not IsNumeric(txtVoce1.Text) Then
            MsgBox("Le voci di spesa devono contenere un valore numerico!", MsgBoxStyle.Exclamation, "Attenzione")
            Return False
        End If

        If Not IsNumeric(txtVoce2.Text) Then
            MsgBox("Le voci di spesa devono contenere un valore numerico!", MsgBoxStyle.Exclamation, "Attenzione")
            Return False
        End If

        If Not IsNumeric(txtVoce3.Text) Then
            MsgBox("Le voci di spesa devono contenere un valore numerico!", MsgBoxStyle.Exclamation, "Attenzione")
            Return False
        End If

        If Not IsNumeric(txtVoce4.Text) Then
            MsgBox("Le voci di spesa devono contenere un valore numerico!", MsgBoxStyle.Exclamation, "Attenzione")
            Return False
        End If

        If Not IsNumeric(txtVoce5.Text) Then
            MsgBox("Le voci di spesa devono contenere un valore numerico!", MsgBoxStyle.Exclamation, "Attenzione")
            Return False
        End If

        If Not IsNumeric(txtVoce6.Text) Then
            MsgBox("Le voci di spesa devono contenere un valore numerico!", MsgBoxStyle.Exclamation, "Attenzione")
            Return False
        End If

        ' Each amount is rounded to 2 decimals before the sign test and the sum. The SQL statement
        ' later still reads the box text through SQLDoubleP, not these rounded locals.
        Dim Voce1 As Decimal = RoundCent(Convert.ToDecimal(txtVoce1.Text), 2)
        Dim Voce2 As Decimal = RoundCent(Convert.ToDecimal(txtVoce2.Text), 2)
        Dim Voce3 As Decimal = RoundCent(Convert.ToDecimal(txtVoce3.Text), 2)
        Dim Voce4 As Decimal = RoundCent(Convert.ToDecimal(txtVoce4.Text), 2)
        Dim Voce5 As Decimal = RoundCent(Convert.ToDecimal(txtVoce5.Text), 2)
        Dim Voce6 As Decimal = RoundCent(Convert.ToDecimal(txtVoce6.Text), 2)


        ' The test is strictly less than zero, so an amount of exactly 0 passes. A value such as
        ' "-0,004", if RoundCent rounds it to 0, also passes.
        If Voce1 < 0 Then
            MsgBox("Le voci di spesa valorizzate devono essere superiori a zero!", MsgBoxStyle.Exclamation, "Attenzione")
            Return False
        End If

        If Voce2 < 0 Then
            MsgBox("Le voci di spesa valorizzate devono essere superiori a zero!", MsgBoxStyle.Exclamation, "Attenzione")
            Return False
        End If

        If Voce3 < 0 Then
            MsgBox("Le voci di spesa valorizzate devono essere superiori a zero!", MsgBoxStyle.Exclamation, "Attenzione")
            Return False
        End If

        If Voce4 < 0 Then
            MsgBox("Le voci di spesa valorizzate devono essere superiori a zero!", MsgBoxStyle.Exclamation, "Attenzione")
            Return False
        End If

        If Voce5 < 0 Then
            MsgBox("Le voci di spesa valorizzate devono essere superiori a zero!", MsgBoxStyle.Exclamation, "Attenzione")
            Return False
        End If

        If Voce6 < 0 Then
            MsgBox("Le voci di spesa valorizzate devono essere superiori a zero!", MsgBoxStyle.Exclamation, "Attenzione")
            Return False
        End If

        ' Rewrites the total from the rounded amounts. For example, 10,50 + 2,25 + 0 + 0 + 0 + 0
        ' gives "12,75", so the saved TotSpese matches the amounts even when no box lost focus
        ' after its last edit.
        txtTotSpese.Text = RoundCent(Voce1 + Voce2 + Voce3 + Voce4 + Voce5 + Voce6, 2).ToString

        Return True
    End Function

End Class
