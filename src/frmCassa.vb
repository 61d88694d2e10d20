' Counts the cash drawer by banknote and coin. LoadMe totals uncancelled Incassi minus uncancelled
' Assegni to show the expected cash, then loads the single Distinta row with IDDistinta 1 into the
' count fields. RicalcolaTotale refreshes the counted total whenever a count changes, a field
' loses focus or the coin amount changes. Confirm writes that one row back and closes the form,
' and giaPresente decides whether this is an INSERT or an UPDATE. LoadMe has to run before
' confirming, because giaPresente starts False and the form would otherwise always insert.
Imports System.Data.SqlServerCe
Partial Public Class frmCassa

    Private sql As String
    Private cmdSql As SqlCeCommand
    Private dr As SqlCeDataReader
   
    ''' <summary>
    ''' Set only by LoadMe. It stays False when no Distinta row is read, so cmdConferma_Click
    ''' inserts instead of updating.
    ''' </summary>
    Private giaPresente As Boolean = False

    Private pProcessKey As Boolean

    Private TotIncasso As Double = 0
    Private TotIncassoAssegni As Double = 0

    Friend Sub LoadMe()
        sql = "SELECT SUM(Importo) AS Tot FROM Incassi WHERE Annullato = 0"
        ' SUM returns NULL when no uncancelled rows match, so the result passes through ChkNull
        ' with a default of 0 before conversion.
        TotIncasso = Convert.ToDouble(ChkNull(EseguiSQL(sql, True), 0))

        sql = "SELECT SUM(Importo) AS Incasso FROM Assegni WHERE Annullato = 0"
        TotIncassoAssegni = Convert.ToDouble(ChkNull(EseguiSQL(sql, True), 0))

        ' Only the non-cheque part is shown. For example, 1,000.00 collected with 300.00 of it in
        ' cheques displays 700.00.
        txtTotIncasso.Text = Format(TotIncasso - TotIncassoAssegni, "#,##0.00")

        sql = "SELECT * FROM Distinta WHERE IDDistinta = 1"
        cmdSql = New SqlCeCommand(sql, gConn)
        dr = cmdSql.ExecuteReader()

        ' With no row, the fields keep their designer values and giaPresente stays False.
        If dr.Read Then
            nud500.Text = ChkNull(dr("num500"), "0")
            nud200.Text = ChkNull(dr("num200"), "0")
            nud100.Text = ChkNull(dr("num100"), "0")
            nud50.Text = ChkNull(dr("num50"), "0")
            nud20.Text = ChkNull(dr("num20"), "0")
            nud10.Text = ChkNull(dr("num10"), "0")
            nud5.Text = ChkNull(dr("num5"), "0")
            nud2.Text = ChkNull(dr("num2"), "0")
            nud1.Text = ChkNull(dr("num1"), "0")
            cImporto.Text = ChkNull(dr("Moneta"), 0).ToString("N2")

            If dr("IDDistinta") Is DBNull.Value Then
                giaPresente = False
            Else
                giaPresente = True
            End If
        End If

        ' The reader is closed and the command disposed before focus moves, so the connection is
        ' free for later EseguiSQL calls.
        dr.Close()
        cmdSql.Dispose()
        nud500.Focus()
    End Sub

    Private Sub frmCassa_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    Private Sub frmCassa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    Private Sub frmCassa_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Application.DoEvents()
        MI1.Text = "Conferma"
        MI2.Text = "Annulla"

        Enabled = True
        formCassa = Me

    End Sub
 
    Private Function ChkData() As Boolean
        Return True
    End Function

    Private Sub cmdConferma_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConferma.Click
        If giaPresente = False Then
            ' The count texts go into the SQL exactly as typed, so they must be plain numbers.
            ' Moneta is formatted by SQLDoubleP to 2 decimals, and InHost starts at 0.
            sql = "INSERT INTO Distinta (Agente, IDDistinta, num500, num200, num100, num50, num20, num10, num5, num2, num1, Moneta, NumDistinta, InHost ) VALUES (" + CStr(gAgente) + ", 1, " + nud500.Text + ", "
            sql = sql + nud200.Text + ", " + nud100.Text + ", " + nud50.Text + ", " + nud20.Text + ", " + nud10.Text + ", " + nud5.Text + ", "
            sql = sql + nud2.Text + ", " + nud1.Text + ", " + SQLDoubleP(cImporto.Text, 2) + ", " + CStr(gNumeroDistinta) + ", " + CStr(0) + ")"

        Else
            ' Same columns as the insert, always on row 1. InHost is reset to 0 so the updated
            ' count is marked again.
            sql = "UPDATE Distinta set Agente = " + CStr(gAgente) + ", num500 = " + nud500.Text + ", num200 = " + nud200.Text + ", num100 = " + nud100.Text + ", num50 = " + nud50.Text + ", num20 = " + nud20.Text
            sql = sql + ", num10 = " + nud10.Text + ", num5 = " + nud5.Text + ", num2 = " + nud2.Text + ", num1 = " + nud1.Text + ", Moneta = " + SQLDoubleP(cImporto.Text, 2)
            sql = sql + ", NumDistinta = " + CStr(gNumeroDistinta) + ", InHost = 0 WHERE IDDistinta=1"
        End If

        EseguiSQL(sql, True)
        Close()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Close()
    End Sub

    Private Sub nud1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdConferma.KeyPress, cmdCancel.KeyPress, nud1.KeyPress, nud2.KeyPress, nud5.KeyPress, nud10.KeyPress, nud20.KeyPress, nud50.KeyPress, nud100.KeyPress, nud200.KeyPress, nud500.KeyPress
        TastoPremuto(e)
    End Sub

    ''' <summary>
    ''' Acts only when gTastiera is set. Escape closes the form. Enter opens the CM menu at the
    ''' corner of label0 while pbTastiera is hidden, otherwise it switches the active keyboard via
    ''' AttivaTastiera.
    ''' </summary>
    Private Sub TastoPremuto(ByRef e As System.Windows.Forms.KeyPressEventArgs)

        Dim k As Keys
        Dim p As Point

        If gTastiera Then
            ' The character code is compared with Keys values. Escape is character 27 and
            ' Keys.Escape is 27, and Enter is character 13 and Keys.Enter is 13.
            k = Asc(e.KeyChar)
            Select Case k
                Case Keys.Escape
                    e.Handled = True
                    Me.Close()
                Case Keys.Enter
                    If Not LantaviaTitolo1.pbTastiera.Visible Then
                        e.Handled = True
                        p = New Point(0, 0)
                        CM.Show(label0, p)
                    Else
                        e.Handled = True
                        If LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()
                    End If
            End Select
        End If
    End Sub

    Private Sub MI1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI1.Click
        cmdConferma_Click(sender, e)
    End Sub

    Private Sub MI2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI2.Click
        cmdCancel_Click(sender, e)
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        cApp.PosizionaControlliCE(Me, "", False)

    End Sub

    ''' <summary>
    ''' Without gTastiera, the on-screen keyboard is switched on. When gTastierinoNumerico is 1, the
    ''' numeric keypad is docked bottom-right and writes into cImporto, allowing 6 integer digits
    ''' and the culture's currency decimals.
    ''' </summary>
    Private Sub cImporto_GotFocus(sender As Object, e As System.EventArgs) Handles cImporto.GotFocus
        If Not gTastiera Then
            If LantaviaTitolo1.TastieraAttiva = False Then
                LantaviaTitolo1.AttivaTastiera()
            End If
        End If

        cImporto.Text = cImporto.Text.Trim
        cImporto.SelectAll()

        If gTastierinoNumerico = 1 Then
            LantaviaTastierino1.NumInteri = 6
            LantaviaTastierino1.NumDecimali = Convert.ToInt16(System.Globalization.NumberFormatInfo.CurrentInfo.CurrencyDecimalDigits)
            LantaviaTastierino1.Width = Convert.ToInt32(150 * cApp(Me))
            LantaviaTastierino1.Height = Convert.ToInt32(180 * cApp(Me))
            ' The keypad's right edge sits on the client edge. For example, a client width of 240
            ' with a scale of 1 gives Left = 90.
            LantaviaTastierino1.Left = Convert.ToInt32(ClientSize.Width - (150 * cApp(Me)))
            LantaviaTastierino1.Top = Convert.ToInt32(ClientSize.Height - (180 * cApp(Me)))
            LantaviaTastierino1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            LantaviaTastierino1.Visible = True
            LantaviaTastierino1.CasellaTesto = cImporto
        End If

    End Sub

    Private Sub cImporto_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cImporto.TextChanged
        DecimalTextBox_TextChanged(CType(sender, TextBox), 13, 2)

        ' This is a string comparison, not a numeric one, so an empty text or exactly "0" skips
        ' the recalculation.
        If cImporto.Text > "0" Then
            RicalcolaTotale()
        End If
    End Sub

    Private Sub nud1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles nud1.LostFocus, nud2.LostFocus, nud5.LostFocus, nud10.LostFocus, nud20.LostFocus, nud50.LostFocus, nud100.LostFocus, nud200.LostFocus, nud500.LostFocus, cImporto.LostFocus
        RicalcolaTotale()
    End Sub

    Private Sub nud_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nud1.ValueChanged, nud2.ValueChanged, nud5.ValueChanged, nud10.ValueChanged, nud20.ValueChanged, nud50.ValueChanged, nud100.ValueChanged, nud200.ValueChanged, nud500.ValueChanged
        RicalcolaTotale()
    End Sub

    Private Sub RicalcolaTotale()
        ' Each count is multiplied by its face value and the coin amount is added, with an empty
        ' coin field counting as 0. For example, 2 × 50 + 3 × 1 + 1.25 gives 104.25. A non-numeric
        ' count text makes CDec throw.
        txtSomma.Text = (CDec(nud1.Text) + CDec(nud10.Text) * 10 + CDec(nud100.Text) * 100 + CDec(nud2.Text) * 2 + CDec(nud20.Text) * 20 + CDec(nud200.Text) * 200 + CDec(nud5.Text) * 5 + CDec(nud50.Text) * 50 + CDec(nud500.Text) * 500 + If(cImporto.Text.Trim = "", 0D, CDec(cImporto.Text))).ToString("N2")
    End Sub

End Class
