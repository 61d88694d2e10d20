' Lists the receipts not marked as cancelled, with the customer name, and shows their overall
' total. From the selected row the user can open frmAssegni for that customer or cancel the
' receipt. Load fills the "Incassi" table in pDs, adds two computed display columns, binds the
' grid and applies a column style, then TotIncassi asks the database for the total. The menu items
' and the three buttons lead to the same Esci, ChiamaAssegni and ChiamaEliminaIncasso methods. The
' two action methods disable the button bar while they run and re-enable it before returning.
Option Strict Off
Option Explicit On

Public Class frmIncassi
    '********************************************************************'
    '   Form gestione incassi                                            '
    '********************************************************************'
    Dim XdimColonne As Short

    ''' <summary>
    ''' Holds the "Incassi" table loaded at start-up; the grid shows its DefaultView, and the
    ''' handlers read Rows(dgIncassi.CurrentRowIndex), treating grid position and table index as the
    ''' same row.
    ''' </summary>
    Private pDs As New DataSet

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        dgIncassi.RowHeadersVisible = False
    End Sub

    Private Sub frmIncassi_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.Refresh()
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    Private Sub frmIncassi_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Carica dati
        Dim i As Integer
        Dim vB As String
        Dim vTipo As String
        Dim ts As New DataGridTableStyle
        Dim tc As New DataGridTextBoxColumn

        ' Posizionamento controlli
        cApp.PosizionaControlliCE(Me, "dgIncassi", False)

        ' The same value is passed to the button bar as its DPI correction, so buttons and columns
        ' scale together.
        If cApp(Me) = 2 Then
            XdimColonne = 2
        Else
            XdimColonne = 1
        End If

        With LantaviaPulsantiera1
            .CartellaApplicazione = gAppPath
            .CorrezioneDPI = cApp(Me)
            .PulsantiAbilitati = 3
            .TestoPulsante01 = "Esci"
            .TestoPulsante02 = "Assegni"
            .TestoPulsante03 = "Elim."
        End With
        Application.DoEvents()

        ' Input stays blocked until the grid is bound and the total is shown; the form is
        ' re-enabled at the end of Load.
        Me.Enabled = False

        ' Context Menu
        MI1.Text = "Assegni"
        MI1.Enabled = True
        LantaviaPulsantiera1.btnDue.Enabled = True
        ' gAnnullaIncassi governs both ways of cancelling, menu item MI2 and button 3, so they are
        ' always enabled or disabled together.
        If gAnnullaIncassi Then
            MI2.Text = "Annulla Incasso"
            MI2.Enabled = True
            LantaviaPulsantiera1.btnTre.Enabled = True
        Else
            MI2.Text = "__________"
            MI2.Enabled = False
            LantaviaPulsantiera1.btnTre.Enabled = False
        End If
        MI3.Text = "Esci"

        ' Carica dati incassi
        vTipo = ""
        ' Cancelled receipts are excluded. The left outer join keeps receipts with no matching
        ' customer, whose RagioneSociale1 is then null and shows blank through NullText.
        vB = "SELECT Incassi.Incasso, Incassi.Cliente, Incassi.TipoDocumento, Incassi.AnnoDocumento, Incassi.NumeroDocumento, " & _
             "Incassi.DataDocumento, Incassi.Importo, Incassi.SiglaDocumento, Incassi.RifSospeso, Incassi.InHost, Clienti.RagioneSociale1 " & _
              "FROM Incassi LEFT OUTER JOIN Clienti ON Incassi.Cliente = Clienti.Cliente " & _
              "WHERE Incassi.Annullato = 0 ORDER BY Incasso"
        LoadDSTable(pDs, vB, "Incassi")

        ' Display-only columns that exist only in the local table, never in the database.
        pDs.Tables("Incassi").Columns.Add("ImportoS", Type.GetType("System.String"))
        pDs.Tables("Incassi").Columns.Add("TipoIncasso", Type.GetType("System.String"))
        For i = 0 To pDs.Tables("Incassi").Rows.Count - 1
            pDs.Tables("Incassi").Rows(i).BeginEdit()
            ' For example, an Importo of 1234.5 becomes "1,234.50" (separators follow the current
            ' culture), then is padded on the left to "  1,234.50", ten characters wide.
            vTipo = Format(pDs.Tables("Incassi").Rows(i)("Importo"), "#,##0.00")
            vTipo = vTipo.PadLeft(10, " "c)
            pDs.Tables("Incassi").Rows(i)("ImportoS") = vTipo
            ' A null or zero RifSospeso marks the row "D"; any other value marks it "S".
            ' ChiamaEliminaIncasso refuses to cancel "D" rows.
            If ChkNull(pDs.Tables("Incassi").Rows(i)("RifSospeso"), 0D) = 0 Then
                pDs.Tables("Incassi").Rows(i)("TipoIncasso") = "D"
            Else
                pDs.Tables("Incassi").Rows(i)("TipoIncasso") = "S"
            End If
            pDs.Tables("Incassi").Rows(i).EndEdit()
        Next i

        dgIncassi.DataSource = pDs.Tables("Incassi").DefaultView

        ts.MappingName = "Incassi"

        tc = New DataGridTextBoxColumn
        tc.MappingName = "TipoIncasso"
        tc.HeaderText = "T."
        ' With a factor of 1 the column widths are 14 for T. and 60 for Importo; with 2 they are
        ' 28 and 120.
        tc.Width = 14 * XdimColonne
        tc.NullText = ""
        ts.GridColumnStyles.Add(tc)

        tc = New DataGridTextBoxColumn
        tc.MappingName = "RagioneSociale1"
        tc.HeaderText = "Cliente"
        If Not pDs.Tables("Incassi") Is Nothing Then
            ' Cliente takes the space the other columns leave. For example, with a client width of
            ' 240 and a factor of 1: 240-14-70 = 156 for up to 11 rows, and 15 less (141) above 11
            ' rows.
            If pDs.Tables("Incassi").DefaultView.Count <= 11 Then
                tc.Width = dgIncassi.ClientSize.Width - (14 * XdimColonne) - (70 * XdimColonne)
            Else
                tc.Width = dgIncassi.ClientSize.Width - (14 * XdimColonne) - (70 * XdimColonne) - (15 * XdimColonne)
            End If
        Else
            tc.Width = 160 * XdimColonne
        End If
        tc.NullText = ""
        ts.GridColumnStyles.Add(tc)

        tc = New DataGridTextBoxColumn
        tc.MappingName = "ImportoS"
        tc.HeaderText = "Importo"
        tc.Width = 60 * XdimColonne
        tc.NullText = ""
        ts.GridColumnStyles.Add(tc)

        ' The style's MappingName matches the table name, so the grid shows only these three
        ' columns and hides the rest of the query's fields.
        dgIncassi.TableStyles.Add(ts)

        ' Somma incassi
        TotIncassi()

        Application.DoEvents()

        Me.Enabled = True

        dgIncassi.Focus()
    End Sub

    Private Sub TotIncassi()
        Dim vB As String
        Dim importo As Double

        ' The total is read from the database rather than summed over pDs, so the local table does
        ' not need to be in step. A null SUM on an empty table becomes 0 through ChkNull.
        vB = "SELECT SUM(Importo) AS Tot FROM Incassi WHERE Annullato = 0"
        importo = CDbl(ChkNull(EseguiSQL(vB, True), 0D))
        ' "C" formats the total in the current culture's currency format.
        lTotIncassi.Text = "Totale incassato = " & importo.ToString("C")

    End Sub

    Private Sub frmIncassi_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Clears the local data and disposes the grid while the form closes.
        pDs.Clear()
        pDs = Nothing

        dgIncassi.Dispose()
    End Sub

    Private Sub dgIncassi_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dgIncassi.KeyPress
        ' Key presses that reach the grid while the form is hidden are ignored.
        If Me.Visible = False Then
            Exit Sub
        End If
        TastoPremuto(e)
        Exit Sub
    End Sub

    Private Sub TastoPremuto(ByRef e As System.Windows.Forms.KeyPressEventArgs)
        ' Gestione tasto premuto
        Dim pTasto As Keys

        ' When gTastiera is False, no key handling is done here.
        If gTastiera = False Then
            Exit Sub
        End If
        ' The character code is compared with Keys values; Escape (27) and Enter (13) coincide
        ' with their character codes.
        pTasto = Asc(e.KeyChar)
        Select Case pTasto
            Case Keys.Escape
                ' Escape closes the form only while the button panel is enabled.
                If LantaviaPulsantiera1.pnPulsanti.Enabled Then
                    e.Handled = True
                    Close()
                End If
            Case Keys.Enter
                ' Enter opens the context menu at the title's top-left corner, unless the title's
                ' keyboard picture is visible, in which case it activates the keyboard instead.
                If Not LantaviaTitolo1.pbTastiera.Visible Then
                    e.Handled = True
                    Dim P As New System.Drawing.Point
                    P.X = 0 : P.Y = 0
                    CM.Show(LantaviaTitolo1, P)
                Else
                    e.Handled = True
                    LantaviaTitolo1.AttivaTastiera()
                End If
        End Select
    End Sub

    Private Sub MI1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI1.Click
        ChiamaAssegni()

    End Sub

    Private Sub MI2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI2.Click
        ChiamaEliminaIncasso()
    End Sub

    Private Sub MI3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI3.Click
        Esci()

    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante01(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante01
        Esci()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante02(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante02
        ChiamaAssegni()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante03(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante03
        ChiamaEliminaIncasso()
    End Sub

    Private Sub Esci()
        Close()
    End Sub

    Private Sub ChiamaAssegni()
        Dim sql As String
        Dim fChiamaAssegni As frmAssegni
        Dim Importo As Decimal
        Dim bAss As Boolean

        LantaviaPulsantiera1.Disabilita()
        ' bAss means "show the no-receipts message". It stays True when the table is missing, the
        ' grid is empty, or the customer's total is zero. It is cleared once frmAssegni has been
        ' shown or the already-transmitted warning has been given.
        bAss = True
        If Not pDs.Tables("Incassi") Is Nothing Then
            If dgIncassi.BindingContext(dgIncassi.DataSource).Count > 0 Then
                ' Rows already transmitted (InHost True) are blocked; a null InHost counts as not
                ' transmitted.
                If Not ChkNull(pDs.Tables("Incassi").Rows(dgIncassi.CurrentRowIndex)("InHost"), False) = True Then
                    ' The total covers every receipt of the selected row's customer that is not
                    ' cancelled, not just the selected one. For example, two receipts of 50 and 30
                    ' pass 80 to frmAssegni.
                    sql = "SELECT SUM(Importo) AS Imp FROM Incassi WHERE Annullato = 0 AND Cliente = " & CStr(pDs.Tables("Incassi").Rows(dgIncassi.CurrentRowIndex)("Cliente"))
                    Importo = ChkNull(EseguiSQL(sql, True), 0D)
                    If Importo <> 0 Then
                        fChiamaAssegni = New frmAssegni(CInt(pDs.Tables("Incassi").Rows(dgIncassi.CurrentRowIndex)("Cliente")), CStr(ChkNull(pDs.Tables("Incassi").Rows(dgIncassi.CurrentRowIndex)("RagioneSociale1"), "")), Importo)
                        fChiamaAssegni.ShowDialog()
                        fChiamaAssegni.Dispose()
                        bAss = False
                    End If
                Else
                    MessageBox.Show("Impossibile modificare l'incasso già trasmesso!", "INCASSI", _
                        MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    bAss = False
                End If
            End If
        End If

        If bAss Then
            MessageBox.Show("Non ci sono incassi per il cliente selezionato!", "INCASSI", _
                        MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End If
        LantaviaPulsantiera1.Abilita()
    End Sub

    Private Sub ChiamaEliminaIncasso()
        Dim vTipo As String
        Dim isInHost As Boolean
        Dim CodIncasso As Integer
        Dim CodCliente As Integer
        Dim CodSospeso As Integer
        Dim nRes As Integer
        Dim NR As Integer

        LantaviaPulsantiera1.Disabilita()

        ' Both guards re-enable the button bar before leaving, because the normal exit at the end
        ' of the method is skipped.
        If pDs.Tables("Incassi").Rows.Count <= 0 Then
            LantaviaPulsantiera1.Abilita()
            Exit Sub
        End If
        NR = dgIncassi.CurrentRowIndex
        If NR < 0 Or NR > pDs.Tables("Incassi").Rows.Count - 1 Then
            LantaviaPulsantiera1.Abilita()
            Exit Sub
        End If

        vTipo = ChkNull(pDs.Tables("Incassi").Rows(NR)("TipoIncasso"), "")
        isInHost = ChkNull(pDs.Tables("Incassi").Rows(NR)("InHost"), False)
        CodIncasso = CInt(ChkNull(pDs.Tables("Incassi").Rows(NR)("Incasso"), 0D))

        If isInHost Then
            MessageBox.Show("Impossibile annullare un incasso già trasmesso!", "Annulla Incasso", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        Else
            If vTipo = "D" Then
                MessageBox.Show("Impossibile annullare l'incasso di un documento emesso!", "Annulla Incasso", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Else
                ' Only non-transmitted "S" rows get this far; the confirmation defaults to No.
                If MessageBox.Show("Sei sicuro di voler eliminare l'incasso?", "Annulla Incasso", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    ' The UPDATE's result is read as a Boolean; only when it is True do the
                    ' Sospesi update and the local row removal follow.
                    If CBool(EseguiSQL("UPDATE Incassi SET Annullato = 1 WHERE Incasso = " & CodIncasso, True)) Then

                        'Se gestione partite aperte.
                        'Aggiorna tabella Sospesi.
                        '*********************************************
                        If gGestionePartiteAperte Then
                            CodCliente = CInt(ChkNull(pDs.Tables("Incassi").Rows(NR)("Cliente"), 0D))
                            CodSospeso = CInt(ChkNull(pDs.Tables("Incassi").Rows(NR)("RifSospeso"), 0D))
                            ' With open-items management on, the linked Sospesi row of the same
                            ' customer is set back to Annullato = 0. A zero RifSospeso skips this
                            ' step.
                            If CodSospeso > 0 Then
                                nRes = CInt(EseguiSQL("UPDATE Sospesi SET Annullato = 0 WHERE " & _
                                                 "Cliente = " & CodCliente & " AND Sospeso = " & CodSospeso, True))

                                ' The global Sospesi table is rebuilt only when the update changed
                                ' rows and the table was already loaded in gDS; it is removed
                                ' first, then LoadSOSPESI loads it again.
                                If nRes <> 0 Then
                                    ' Aggiorna DataSetGlobale
                                    If Not gDS Is Nothing Then
                                        If gDS.Tables.Contains("Sospesi") Then
                                            gDS.Tables.Remove("Sospesi")

                                            LoadSOSPESI()
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        '*********************************************


                        dgIncassi.UnSelect(NR)
                        Dim MyRows() As DataRow
                        ' The row is removed by its Incasso key rather than by NR, and an empty
                        ' match is skipped.
                        MyRows = pDs.Tables("Incassi").Select("Incasso =" & CodIncasso)
                        If MyRows.GetUpperBound(0) >= 0 Then
                            pDs.Tables("Incassi").Rows.Remove(MyRows(0))
                        End If
                        ' The selection moves to the first row, and the total is read again from
                        ' the database.
                        If pDs.Tables("Incassi").Rows.Count > 0 Then dgIncassi.Select(0)
                        TotIncassi()
                    End If
                End If
            End If
        End If
        LantaviaPulsantiera1.Abilita()
    End Sub

    Private Sub frmIncassi_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' Any key pressed on the form updates the keyboard state shown in the title, as Activated
        ' does.
        cApp.InfoTastiera(LantaviaTitolo1)

    End Sub

End Class
