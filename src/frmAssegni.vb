' Shows the cheques recorded for one customer in a grid, with the cheque total and the amount
' collected, and lets the user add or delete cheques. On load the form fills its labels, builds
' the grid through RigeneraAssegni and reads the Assegni table once to decide whether changes are
' allowed (pModificabile). Menu items, the button bar and the keyboard handler all go through
' ChiamaAggiungi, ChiamaElimina or Esci. The first two check pModificabile before calling Aggiungi
' or Elimina. After every add or delete, RigeneraAssegni reloads the table and recomputes the
' total.
Imports Microsoft.WindowsCE.Forms
Public Class frmAssegni

    ''' <summary>
    ''' Window handle of this form, taken while the form holds mouse capture and passed to
    ''' FullScreen.
    ''' </summary>
    Friend hWndAssegni As IntPtr

    ''' <summary>
    ''' Holds the single "Assegni" table. RigeneraAssegni replaces that table on each reload, and
    ''' Closing clears the set and releases it.
    ''' </summary>
    Private pDs As New DataSet
    Private pCliente As Integer
    Private pRagSociale As String
    Private pTotInc As Decimal
    ''' <summary>
    ''' Set once in Load and read by ChiamaAggiungi and ChiamaElimina to allow or refuse changes.
    ''' </summary>
    Private pModificabile As Boolean
    Private pProcessKey As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Me.Capture = True
        ' The handle is read while Capture is True, and capture is released straight afterwards.
        hWndAssegni = FullScreen.GetCapture
        Me.Capture = False
        FullScreen.InitializeFullScreen(hWndAssegni)
        dgAssegni.RowHeadersVisible = False

    End Sub
    ''' <summary>
    ''' Chains to the parameterless constructor, then stores the customer code, name and collected
    ''' total that Load and Aggiungi read.
    ''' </summary>
    Public Sub New(ByVal aCliente As Integer, ByVal aRagSociale As String, ByVal aTotInc As Decimal)
        Me.New()
        Me.Capture = True

        hWndAssegni = FullScreen.GetCapture
        Me.Capture = False
        FullScreen.InitializeFullScreen(hWndAssegni)
        dgAssegni.RowHeadersVisible = False
        pCliente = aCliente
        pRagSociale = aRagSociale
        pTotInc = aTotInc
    End Sub

    Private Sub frmAssegni_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub
    Private Sub frmAssegni_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LantaviaPulsantiera1.CartellaApplicazione = gAppPath

        LantaviaPulsantiera1.CorrezioneDPI = cApp.Dpi(Me)

        LantaviaPulsantiera1.PulsantiAbilitati = 3
        LantaviaPulsantiera1.TestoPulsante01 = "Esci"
        LantaviaPulsantiera1.TestoPulsante02 = "Nuovo"
        LantaviaPulsantiera1.TestoPulsante03 = "Elim."
        Application.DoEvents()
        MI1.Text = "Nuovo assegno"
        MI2.Text = "Elimina assegno"
        MI3.Text = "Esci"
        cRagioneSociale1.Text = pRagSociale
        cTotIncasso.Text = pTotInc.ToString("C")
        RigeneraAssegni()
        ' The negated InHost value for this customer's non-cancelled cheques, with False passed to
        ' ChkNull as the fallback, so a null result leaves the form modifiable.
        pModificabile = Not ChkNull(EseguiSQL("SELECT InHost FROM Assegni WHERE Annullato = 0 AND Cliente = " & pCliente), False)
        Application.DoEvents()
        Me.Enabled = True
        dgAssegni.Focus()

    End Sub
    Private Sub frmAssegni_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.Refresh()
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub
    Private Function TotAssegni() As Decimal
        Dim strSQL As String
        Dim vTotale As Decimal
        ' Sums only cheques with Annullato = 0. The grid built by RigeneraAssegni lists every
        ' cheque for the customer.
        strSQL = "SELECT SUM(Importo) AS Tot FROM Assegni WHERE Annullato = 0 AND Cliente = " & pCliente
        ' A null sum, as when there are no cheques, becomes 0.
        vTotale = ChkNull(EseguiSQL(strSQL, True), 0)
        lTotAssegni.Text = "Totale assegni = " & vTotale.ToString("C")

        Return vTotale
    End Function

    Private Sub frmAssegni_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        pDs.Clear()
        pDs = Nothing
        dgAssegni.Dispose()
    End Sub

    Private Sub Aggiungi()
        ' A real customer with nothing collected cannot receive cheques. Customer 0 skips this
        ' check.
        If pTotInc = 0 And pCliente <> 0 Then
            MsgBox("Non è stato effettuato alcun incasso per il cliente in esame. Impossibile aggiungere assegni!", MsgBoxStyle.Exclamation, "Attenzione")
            Exit Sub
        End If
        If Not Check_DataeAnno() Then Exit Sub
        ' The last argument is the amount still to be covered. With pTotInc = 500 and existing
        ' cheques summing to 300, frmAssegno receives 200. For customer 0 it receives 0.
        Dim vI As New frmAssegno(pCliente, pRagSociale, CSng(pTotInc), CDec(IIf(pCliente = 0, 0, pTotInc - TotAssegni())))
        vI.ShowDialog()
        vI.Dispose()
        RigeneraAssegni()
        dgAssegni.Refresh()
        ' RigeneraAssegni has already replaced the table, so the grid is bound again to the new
        ' table's view.
        dgAssegni.DataSource = pDs.Tables("Assegni").DefaultView
    End Sub
    Private Sub Elimina()
        ' With no rows there is no current row to delete.
        If pDs.Tables("Assegni").DefaultView.Count = 0 Then Exit Sub
        If MessageBox.Show("Sei sicuro di voler eliminare l'assegno?", "Attenzione", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            Dim strSQL As String
            ' The cheque number is taken from the grid's current row. The delete is further
            ' limited to this customer and the global agent.
            strSQL = "DELETE FROM Assegni WHERE Assegno = " & Convert.ToString(pDs.Tables("Assegni").Rows(dgAssegni.CurrentRowIndex).Item("Assegno")) & " AND Cliente = " & pCliente.ToString & " AND Agente = " & gAgente.ToString
            EseguiSQL(strSQL, True)
            RigeneraAssegni()
        End If
    End Sub
    Private Sub RigeneraAssegni()
        Dim AssegniTableStyle As New DataGridTableStyle
        Dim strSQL As String
        Dim i As Integer
        Dim Importo As String
        Dim AssegniTextBoxColumn As New DataGridTextBoxColumn
        strSQL = "SELECT Assegno, DataAssegno, Importo FROM Assegni WHERE Cliente = " & pCliente & " ORDER BY Assegno"
        ' The old table is removed first, so LoadDSTable can add a new one under the same name.
        If Not IsNothing(pDs.Tables("Assegni")) Then pDs.Tables.Remove("Assegni")
        LoadDSTable(pDs, strSQL, "Assegni")
        ' ImportoS holds a text copy of each amount, padded on the left to 10 characters so the
        ' column lines up on the right. For example, 1234.5 formats as "1,234.50" (separators
        ' follow the current culture) and becomes "  1,234.50".
        pDs.Tables("Assegni").Columns.Add("ImportoS", Type.GetType("System.String"))
        For i = 0 To pDs.Tables("Assegni").Rows.Count - 1
            pDs.Tables("Assegni").Rows(i).BeginEdit()
            Importo = Format(pDs.Tables("Assegni").Rows(i).Item("Importo"), "#,##0.00")
            Importo = Importo.PadLeft(10, " "c)
            pDs.Tables("Assegni").Rows(i).Item("ImportoS") = Importo
            pDs.Tables("Assegni").Rows(i).EndEdit()
        Next
        ' The style's MappingName must equal the table name "Assegni" for the grid to apply it.
        ' Only Data and ImportoS are styled, so Assegno and the numeric Importo are not shown.
        dgAssegni.TableStyles.Clear()
        dgAssegni.DataSource = pDs.Tables("Assegni").DefaultView
        AssegniTableStyle.MappingName = "Assegni"
        AssegniTextBoxColumn = New DataGridTextBoxColumn
        AssegniTextBoxColumn.MappingName = "DataAssegno"
        AssegniTextBoxColumn.HeaderText = "Data"
        AssegniTextBoxColumn.Width = 77
        AssegniTextBoxColumn.NullText = ""
        AssegniTableStyle.GridColumnStyles.Add(AssegniTextBoxColumn)
        AssegniTextBoxColumn = New DataGridTextBoxColumn
        AssegniTextBoxColumn.MappingName = "ImportoS"
        AssegniTextBoxColumn.HeaderText = "Importo"
        AssegniTextBoxColumn.Width = 155
        AssegniTextBoxColumn.NullText = ""
        AssegniTableStyle.GridColumnStyles.Add(AssegniTextBoxColumn)
        dgAssegni.TableStyles.Add(AssegniTableStyle)
        dgAssegni.Refresh()
        ' Reselects the grid's current row after rebinding. When the index is -1, SelezionaRiga
        ' does nothing.
        SelezionaRiga(dgAssegni.CurrentRowIndex)
        ' Called here so the total label always matches the reloaded rows.
        TotAssegni()
    End Sub
    Private Sub dgAssegni_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgAssegni.CurrentCellChanged
        If Me.dgAssegni.CurrentRowIndex > -1 Then
            SelezionaRiga(dgAssegni.CurrentRowIndex)
        End If
    End Sub
    ''' <summary>
    ''' The default of -1 means no row, and no selection is made.
    ''' </summary>
    Private Sub SelezionaRiga(Optional ByVal Idx As Int32 = -1)
        If Idx > -1 Then Me.dgAssegni.Select(Idx)
    End Sub
    Private Sub dgAssegni_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dgAssegni.KeyPress
        TastoPremuto(e)
    End Sub
    Private Sub TastoPremuto(ByRef e As KeyPressEventArgs)
        Dim vPP As Point
        Dim vkCode As Integer
        If gTastiera Then
            ' The key character is compared with Keys values: Keys.Escape is 27 and Keys.Enter is
            ' 13, the same as the ASCII codes of those characters.
            vkCode = Asc(e.KeyChar)
            Select Case vkCode
                Case Keys.Escape
                    ' Closes only while the button panel is enabled, so Escape has no effect while
                    ' ChiamaAggiungi or ChiamaElimina has disabled it.
                    If LantaviaPulsantiera1.pnPulsanti.Enabled Then Me.Close()
                    e.Handled = True
                Case Keys.Enter
                    If Not LantaviaTitolo1.pbTastiera.Visible Then
                        e.Handled = True
                        vPP = New Point()
                        vPP.X = 0
                        vPP.Y = 0
                        ' Shows CM at the top-left corner of cRagioneSociale1.
                        CM.Show(cRagioneSociale1, vPP)
                    Else
                        e.Handled = True
                        LantaviaTitolo1.AttivaTastiera()
                    End If
            End Select
        End If
    End Sub
    Private Sub MI1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI1.Click
        ChiamaAggiungi()
    End Sub
    Private Sub MI2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI2.Click
        ChiamaElimina()
    End Sub
    Private Sub MI3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI3.Click
        Esci()
    End Sub
    Private Sub LantaviaPulsantiera1_EseguiPulsante01(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante01
        Call Esci()
    End Sub
    Private Sub LantaviaPulsantiera1_EseguiPulsante02(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante02
        Call ChiamaAggiungi()
    End Sub
    Private Sub LantaviaPulsantiera1_EseguiPulsante03(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante03
        Call ChiamaElimina()
    End Sub
    Private Sub Esci()
        Me.Close()
    End Sub
    Private Sub ChiamaAggiungi()
        ' The button bar stays disabled while the add runs, including any message or dialog. It is
        ' re-enabled after focus returns to the grid.
        LantaviaPulsantiera1.Disabilita()
        If pModificabile Then
            Call Aggiungi()
        Else
            MessageBox.Show("Impossibile aggiungere assegni in un incasso già trasmesso!", "ASSEGNI", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If
        dgAssegni.Focus()
        LantaviaPulsantiera1.Abilita()
    End Sub
    Private Sub ChiamaElimina()
        LantaviaPulsantiera1.Disabilita()
        ' Follows the same pattern as ChiamaAggiungi: the bar is disabled for the duration, and
        ' deletion is refused when pModificabile is False.
        If pModificabile Then
            Call Elimina()
        Else
            MessageBox.Show("Impossibile eliminare assegni da un incasso già trasmesso!", "ASSEGNI", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If
        dgAssegni.Focus()
        LantaviaPulsantiera1.Abilita()
    End Sub

End Class
