' Records a cheque received from a customer. Load shows the customer name, the total collected and
' the residual, prefills the amount with the residual, and fills a due-date list with day offsets
' from gDataDocumenti. Confirming runs ChkData, takes the next cheque number from Assegni and
' inserts one row; Escape, Cancel or MI2 close without writing. Only the four-argument constructor
' sets the fields that Load and ChkData read.
Imports System.Globalization

Public Class frmAssegno

	Friend hWndAssegno As System.IntPtr

	Private pCliente As Integer
	Private pRagSociale As String
	Private pTotInc As Single
	Private pTotRes As Single
	Private pProcessKey As Boolean

	Public Sub New()
		MyBase.New()

		'Chiamata richiesta da Progettazione Windows Form.
		InitializeComponent()

		'Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent
		Me.Capture = True
		' The form holds mouse capture only while the handle is read from
		' Dorvalin.FullScreen.GetCapture, then releases it.
		hWndAssegno = Dorvalin.FullScreen.GetCapture
		Me.Capture = False

		Main.cApp.PosizionaControlliCE(Me, "", False)

	End Sub

	Public Sub New(ByVal aCliente As Integer, ByVal aRagSociale As String, ByVal aTotInc As Single, ByVal aTotRes As Single)
		' Me.New runs InitializeComponent and control layout before the customer fields are
		' assigned.
		Me.New
		pCliente = aCliente
		pRagSociale = aRagSociale
		pTotInc = aTotInc
		pTotRes = aTotRes
	End Sub

	Private Sub frmAssegno_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		' AttivaTastiera is called only while TastieraAttiva is true, so a keyboard left on by a
		' field is switched off as the form closes.
		If LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera
	End Sub

	Private Sub frmAssegno_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		Main.cApp.InfoTastiera(LantaviaTitolo1)
	End Sub

	Private Sub frmAssegno_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

		Application.DoEvents()

		MI1.Text = "Conferma"
		MI2.Text = "Annulla"

		cRagioneSociale1.Text = pRagSociale
		cTotIncasso.Text = Format(pTotInc, "#,##0.00") + " €"
		cTotResiduo.Text = Format(pTotRes, "#,##0.00") + " €"
		' The amount has no thousands separator so that IsNumeric and CSng in ChkData can read it,
		' e.g. 1234.5 shows as "1234.50" here but as "1,234.50 €" in the residual label.
		cImporto.Text = Format(pTotRes, "##0.00")
		txtEstremi.Text = " "

		Dim aData As Date

		Dim oDt As New DataTable, oRow As DataRow
		oDt.Columns.Add("Valore", Type.GetType("System.Int16"))
		oDt.Columns.Add("Descrizione", Type.GetType("System.String"))

		Dim iDay, iLast As Int16
		' iLast is the number of days to the same day next month, and the loop runs from 0 to
		' iLast inclusive. For a document date of 31 January in a non-leap year, AddMonths gives
		' 28 February, so iLast is 28 and there are 29 rows.
		iLast = DateDiff(DateInterval.Day, gDataDocumenti, gDataDocumenti.AddMonths(1))
		For iDay = 0 To iLast
			oRow = oDt.NewRow
			' Valore holds the day offset from gDataDocumenti, not the day of the month.
			oRow("Valore") = iDay
			aData = gDataDocumenti.AddDays(iDay)
			oRow("Descrizione") = Format(aData.Day, "00") + " " + DecMese(aData.Month) + " '" + aData.Year.ToString.Substring(2, 2)
			oDt.Rows.Add(oRow)
		Next
		oRow = oDt.NewRow
		' 999 marks "beyond the month"; cmdConferma_Click tests for it and stores a fixed far date
		' instead of an offset date.
		oRow("Valore") = 999
		oRow("Descrizione") = "Oltre il mese"
		oDt.Rows.Add(oRow)

		cGiornoMese.DataSource = oDt
		cGiornoMese.DisplayMember = "Descrizione"
		cGiornoMese.ValueMember = "Valore"
		' Index 0 is offset 0, which is the document date itself.
		cGiornoMese.SelectedIndex = 0

		Me.Enabled = True
		cImporto.Focus()
	End Sub

	Private Sub frmAssegno_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
		Main.cApp.InfoTastiera(LantaviaTitolo1)
	End Sub

	''' <summary>
	''' Returns the Italian month name; any value outside 1 to 12 falls through and returns Nothing.
	''' </summary>
	Private Function DecMese(ByVal m As Int16) As String
		Select Case m
			Case 1
				Return "Gennaio"
			Case 2
				Return "Febbraio"
			Case 3
				Return "Marzo"
			Case 4
				Return "Aprile"
			Case 5
				Return "Maggio"
			Case 6
				Return "Giugno"
			Case 7
				Return "Luglio"
			Case 8
				Return "Agosto"
			Case 9
				Return "Settembre"
			Case 10
				Return "Ottobre"
			Case 11
				Return "Novembre"
			Case 12
				Return "Dicembre"
		End Select
	End Function

	Private Sub cImporto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cImporto.GotFocus
		cImporto.SelectAll()
		' The numeric keypad appears only when gTastierinoNumerico is 1. It allows 6 integer
		' digits and the culture's currency decimals, is sized 150 by 180 scaled by Main.cApp(Me),
		' and sits in the bottom-right corner.
		If gTastierinoNumerico = 1 Then
			LantaviaTastierino1.NumInteri = 6
			LantaviaTastierino1.NumDecimali = NumberFormatInfo.CurrentInfo.CurrencyDecimalDigits
			LantaviaTastierino1.Width = 150 * Main.cApp(Me)
			LantaviaTastierino1.Height = 180 * Main.cApp(Me)
			LantaviaTastierino1.Left = Me.ClientSize.Width - (150 * Main.cApp(Me))
			LantaviaTastierino1.Top = Me.ClientSize.Height - (180 * Main.cApp(Me))
			LantaviaTastierino1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
			LantaviaTastierino1.Visible = True
			LantaviaTastierino1.CasellaTesto = cImporto
		End If
		If Not gTastiera And Not LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera
	End Sub
	Private Sub cImporto_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cImporto.TextChanged
		DecimalTextBox_TextChanged(cImporto, 5, 2)
	End Sub

	''' <summary>
	''' The amount is trimmed in place, then it must be non-empty, numeric and above zero after
	''' rounding to 2 decimals. For example, with a residual of 100 and an amount of 120, a Yes/No
	''' prompt appears, and No returns False. With pCliente 0 the prompt is skipped.
	''' </summary>
	Private Function ChkData() As Boolean
		cImporto.Text = cImporto.Text.Trim
		If cImporto.Text = "" Then
			MsgBox("Occorre specificare un importo!", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Attenzione")
			Return False
		End If
		If Not IsNumeric(cImporto.Text) Then
			MsgBox("L'importo deve contenere un valore numerico!", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Attenzione")
			Return False
		End If
		Dim rImporto As Single = RoundCent(CSng(cImporto.Text), 2)
		Dim rResiduo As Single = RoundCent(pTotRes, 2)
		If rImporto <= 0 Then
			MsgBox("L'importo deve essere superiore a zero!", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Attenzione")
			Return False
		End If
		If rImporto > rResiduo And pCliente <> 0 Then
			If MsgBox("L'importo dell'assegno eccede l'importo incassato. Confermi?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Attenzione") = MsgBoxResult.No Then
				Return False
			End If
		End If
		Return True
	End Function

	Private Sub cmdConferma_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdConferma.Click

		If ChkData() Then

			Dim SQLString As String = "SELECT MAX(Assegno) AS Num FROM Assegni"
			' The new number is the highest existing Assegno plus one, and ChkNull supplies 1 as
			' the fallback.
			Dim Num As Int16 = ChkNull(EseguiSQL(SQLString, True) + 1, 1)

			' For "beyond the month" the cheque date is the literal 20990101, and the amount's
			' comma is replaced with a dot directly rather than going through SQLDoubleP.
			If cGiornoMese.SelectedValue = 999 Then
				SQLString = "INSERT INTO Assegni (Agente, Assegno, Annullato, Cliente, DataIncasso, DataAssegno, Importo, InHost, Estremi ) VALUES (" & gAgente & ", " & Num & ", 0, " & pCliente & ", '" & Format(gDataDocumenti, "yyyyMMdd") & "', " & "'20990101', " & cImporto.Text.Replace(",", ".") & ", 0," & DApice(txtEstremi.Text) & ")"
			Else
				' Otherwise the cheque date is gDataDocumenti plus the chosen offset, e.g. offset
				' 10 gives ten days after the document date. All dates are written as yyyyMMdd
				' strings.
				SQLString = "INSERT INTO Assegni (Agente, Assegno, Annullato, Cliente, DataIncasso, DataAssegno, Importo, InHost, Estremi ) VALUES (" & gAgente & ", " & Num & ", 0, " & pCliente & ", '" & Format(gDataDocumenti, "yyyyMMdd") & "', " & "'" & Format(gDataDocumenti.AddDays(cGiornoMese.SelectedValue), "yyyyMMdd") & "', " & SQLDoubleP(cImporto.Text, 2) & ",0," & DApice(txtEstremi.Text) & ")"
			End If
			EseguiSQL(SQLString, True)
			' The form closes only after the insert has run.
			Me.Close()

		Else
			' On a failed check the whole amount is reselected so the user can retype it.
			cImporto.SelectionStart = 0
			cImporto.SelectionLength = cImporto.Text.Length
			cImporto.Focus()
			Exit Sub
		End If

	End Sub

	Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub

	''' <summary>
	''' One handler covers every input control, so Escape and Enter behave the same wherever the
	''' focus is.
	''' </summary>
	Private Sub cImporto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdCancel.KeyPress, cmdConferma.KeyPress, cImporto.KeyPress, cGiornoMese.KeyPress, txtEstremi.KeyPress
		TastoPremuto(e)
	End Sub

	Private Sub TastoPremuto(ByRef e As System.Windows.Forms.KeyPressEventArgs)

		Dim KeyASCII As Short = Microsoft.VisualBasic.Asc(e.KeyChar)
		Dim pntImposta As Point
		Select Case KeyASCII

			' Escape is 27, the same as the Escape character code, so Escape closes the form
			' without saving.
			Case System.Windows.Forms.Keys.Escape
				e.Handled = True
				Me.Close()

			Case System.Windows.Forms.Keys.Enter
				' When the on-screen keyboard picture is hidden, Enter opens the CM menu at the
				' top-left of the name label, offering Conferma or Annulla. Otherwise Enter only
				' turns the keyboard off.
				If Not LantaviaTitolo1.pbTastiera.Visible Then
					e.Handled = True
					pntImposta.X = 0
					pntImposta.Y = 0
					CM.Show(cRagioneSociale1, pntImposta)
				Else
					e.Handled = True
					If LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
				End If

		End Select

	End Sub

	Private Sub MI1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI1.Click
		' The menu items reuse the button handlers, so validation and saving follow one path.
		cmdConferma_Click(sender, e)
	End Sub

	Private Sub MI2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI2.Click
		cmdCancel_Click(sender, e)
	End Sub

	''' <summary>
	''' Leaving the date list sends focus back to the amount with its text selected.
	''' </summary>
	Private Sub cGiornoMese_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cGiornoMese.LostFocus
		Try
			cImporto.Focus()
			cImporto.SelectAll()
		Catch ex As Exception
			MsgBox(ex.Message)
		End Try

	End Sub


	Private Sub cImporto_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cImporto.KeyUp

	End Sub

	Private Sub txtEstremi_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEstremi.GotFocus
		' The keyboard is turned on for the free-text field only when gTastiera is false and the
		' keyboard is not already active.
		If Not Main.gTastiera And Not LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera
	End Sub

	Private Sub txtEstremi_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEstremi.LostFocus
		' The keyboard is turned off again on leaving, and the active check keeps the call from
		' running when it is already off.
		If LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera
	End Sub

End Class
