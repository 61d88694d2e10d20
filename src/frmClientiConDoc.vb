' Shows a full-screen list of customers who have document lines on non-cancelled document heads,
' with the quantities each has on sale, gift and return lines, plus a label with the overall sold
' quantity. Load builds the "ClientiConDoc" table in the shared dataset gDS, fills three quantity
' columns with one scalar query per customer, styles the grid and binds it through the DataView
' pDs. ChiamaDocumento opens document management for the selected row, then rebuilds the table,
' view and total. Closing removes the table from gDS and disposes the grid and view before the
' form closes.
Imports System.Data.SqlServerCe

Public Class frmClientiConDoc

    Private hWndClientiConDoc As IntPtr
    Private XdimColonne As Short
    Private pDs As DataView 'Dataset contenente l'elenco dei Documenti trovati in base al filtro

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' While the form holds mouse capture, FullScreen.GetCapture is read to get this form's
        ' window handle; the earlier capture state is then restored.
        Dim myCapture As Boolean
        myCapture = Me.Capture
        Me.Capture = True
        hWndClientiConDoc = FullScreen.GetCapture
        Me.Capture = myCapture
        FullScreen.InitializeFullScreen(hWndClientiConDoc)


        'hides the row header row in the grid
        dgClientiConDoc.RowHeadersVisible = False

        'Creo un Context menu
        CM = New ContextMenu
        MI1 = New MenuItem()
        MI2 = New MenuItem()

        CM.MenuItems.Add(MI1)
        CM.MenuItems.Add(MI2)

        MI1.Text = "Gestione Documenti"
        MI2.Text = "Esci"

        ' XdimColonne multiplies every column width in SettaGrid: at resolution code 2 each
        ' quantity column is 45 * 2 = 90 wide, otherwise 45.
        If cApp.GetRisoluzioneApplicazione(Me) = 2 Then 'gestione Trolley 640x480
            XdimColonne = 2
        Else
            XdimColonne = 1
        End If
    End Sub

    Private Sub frmClientiConDoc_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        'verifica se il titolo e' attivo
        Me.Refresh()
        cApp.InfoTastiera(Me.LantaviaTitolo1)
    End Sub

    Private Sub frmClientiConDoc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        cApp.InfoTastiera(Me.LantaviaTitolo1) 'deve comparire sempre
    End Sub

    Private Sub frmClientiConDoc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cApp.PosizionaControlliCE(Me, "dgClientiConDoc", False)
        LantaviaPulsantiera1.CartellaApplicazione = gAppPath
        LantaviaPulsantiera1.CorrezioneDPI = cApp.GetRisoluzioneApplicazione(Me)
        ' Two buttons are enabled: the first ("Esci") closes the form and the second ("Docum.")
        ' opens document management.
        LantaviaPulsantiera1.PulsantiAbilitati = 2
        LantaviaPulsantiera1.TestoPulsante01 = "Esci"
        LantaviaPulsantiera1.TestoPulsante02 = "Docum."

        ' The form and grid stay disabled under a wait cursor while the per-customer queries run.
        Application.DoEvents()
        Me.Enabled = False
        dgClientiConDoc.Enabled = False
        Cursor.Current = Cursors.WaitCursor
        Cursor.Show()
        ' LoadClientiConDoc must run before SettaGrid, because SettaGrid reads pDs.Count to size
        ' the name column.
        LoadClientiConDoc()

        SettaGrid()

        'carica la griglia
        dgClientiConDoc.DataSource = pDs

        AggiornaTotPezzi()

        Cursor.Current = Cursors.Default
        Cursor.Show()
        dgClientiConDoc.Enabled = True
        Me.Enabled = True
        dgClientiConDoc.Focus()
    End Sub

    Private Sub LoadClientiConDoc()
        Dim mId As Integer

        ' Any earlier table is dropped so that it is built fresh and the three quantity columns
        ' below are not added twice.
        If Not IsNothing(gDS.Tables("ClientiConDoc")) Then
            gDS.Tables.Remove("ClientiConDoc")
        End If

        Dim sSQL As String = "SELECT Clienti.Cliente, Clienti.Codice, Clienti.RagioneSociale1 FROM Clienti, DocumentiTeste, DocumentiRighe " & _
                             "WHERE Clienti.Cliente = DocumentiTeste.Cliente AND DocumentiTeste.DocumentoTesta = DocumentiRighe.DocumentoTesta " & _
                             "AND DocumentiTeste.Annullato = 0 AND " & _
                             sql_EscludiDocumentiMagazzino("DocumentiTeste.TipoDocumento") & _
                             " GROUP BY Clienti.Cliente, Clienti.Codice, Clienti.RagioneSociale1"

        'aggiunto il 15/08/2012
        LoadData.LoadDSTable(gDS, sSQL, "ClientiConDoc")

        'aggiunge i campi al dataset
        gDS.Tables!ClientiConDoc.Columns.Add("QtaVENDITA", Type.GetType("System.String"))
        ' The quantity columns are strings, so the grid shows the summed values as they come back.
        gDS.Tables!ClientiConDoc.Columns.Add("QtaOMAGGIO", Type.GetType("System.String"))
        gDS.Tables!ClientiConDoc.Columns.Add("QtaRESO", Type.GetType("System.String"))

        'carica le quantita'
        Dim fSql_Q_VEND As String
        Dim fSql_Q_OMA As String
        Dim fSql_Q_RESO As String

        ' This text is a shared prefix ending in "AND "; each of the three variants below appends
        ' its own line-type condition.
        sSQL = "SELECT SUM(DR.Quantita1) FROM DocumentiRighe DR " & _
               "INNER JOIN DocumentiTeste DT ON DT.DocumentoTesta = DR.DocumentoTesta " & _
               "WHERE DT.Annullato = 0 AND "

        'fino al 7/8/7 barra si e' tolta senza modificare le parentesi
        If gTipoGestione <> "P" Then
            sSQL = sSQL & sql_EscludiDocumentiOrdine("DT.TipoDocumento") & " AND "
        End If

        ' %CLIENTE% is a placeholder that the loop below replaces with each customer's id.
        sSQL = sSQL & "DR.Annullato = 0 AND DT.Cliente = %CLIENTE% AND "

        fSql_Q_VEND = sSQL & "DR.TipoRiga = '" & gCausaleRiga(1).TipoRiga & "'"  'solo VENDITA
        fSql_Q_OMA = sSQL & "DR.TipoRiga = '" & gCausaleRiga(2).TipoRiga & "'"  'solo OMAGGIO
        ' Returns add up lines of two types, causali 4 and 5; the parentheses keep the OR inside
        ' the preceding AND chain.
        fSql_Q_RESO = sSQL & "(DR.TipoRiga = '" & gCausaleRiga(4).TipoRiga & "' OR DR.TipoRiga = '" & gCausaleRiga(5).TipoRiga & "')"  'RESO e reso positivo

        ' Each row costs three scalar queries, so 20 customers mean 60 queries. ChkNull gets 0D as
        ' its fallback for a null sum, which SUM gives when no line matches.
        For i = 0 To gDS.Tables("ClientiConDoc").Rows.Count - 1

            ' The id is read before BeginEdit and reused in all three queries for this row.
            mId = ChkNull(gDS.Tables!ClientiConDoc.Rows(i).Item("Cliente"), 0D)
            gDS.Tables!ClientiConDoc.Rows(i).BeginEdit()

            gDS.Tables!ClientiConDoc.Rows(i).Item("QtaVENDITA") = ChkNull(EseguiSQL(fSql_Q_VEND.Replace("%CLIENTE%", mId.ToString), True), 0D)
            gDS.Tables!ClientiConDoc.Rows(i).Item("QtaOMAGGIO") = ChkNull(EseguiSQL(fSql_Q_OMA.Replace("%CLIENTE%", mId.ToString), True), 0D)
            gDS.Tables!ClientiConDoc.Rows(i).Item("QtaRESO") = ChkNull(EseguiSQL(fSql_Q_RESO.Replace("%CLIENTE%", mId.ToString), True), 0D)

            gDS.Tables!ClientiConDoc.Rows(i).EndEdit()
        Next

        pDs = New DataView(gDS.Tables!ClientiConDoc)

    End Sub
    Private Sub SettaGrid()
        Dim myTableStyleClientiConDoc As New Windows.Forms.DataGridTableStyle()
        Dim TextCol As New Windows.Forms.DataGridTextBoxColumn

        'Set attributes for the grid.
        myTableStyleClientiConDoc.MappingName = "ClientiConDoc"

        'Configure Ragione Sociale
        TextCol = New DataGridTextBoxColumn()
        TextCol.MappingName = "RagioneSociale1"
        TextCol.HeaderText = "Ragione Sociale"
        ' With more than 11 rows the name column is 177 instead of 191 per unit of XdimColonne, so
        ' 12 rows at multiplier 2 give 354.
        If pDs.Count > 11 Then
            TextCol.Width = 177 * XdimColonne
        Else
            TextCol.Width = 191 * XdimColonne
        End If
        TextCol.NullText = ""
        myTableStyleClientiConDoc.GridColumnStyles.Add(TextCol)

        'Quantita VENDUTA
        TextCol = New DataGridTextBoxColumn()
        TextCol.MappingName = "QtaVENDITA"
        ' The header follows the same gTipoGestione rule as the quantity query: "Qtà O." under
        ' "P", "Qtà V." otherwise.
        If gTipoGestione <> "P" Then
            TextCol.HeaderText = "Qtà V."
        Else
            TextCol.HeaderText = "Qtà O."
        End If
        TextCol.Width = 45 * XdimColonne
        TextCol.NullText = ""
        myTableStyleClientiConDoc.GridColumnStyles.Add(TextCol)

        'Quantita OMAGGIO
        TextCol = New DataGridTextBoxColumn()
        TextCol.MappingName = "QtaOMAGGIO"
        TextCol.HeaderText = "Q.Om."
        TextCol.Width = 45 * XdimColonne
        TextCol.NullText = ""
        myTableStyleClientiConDoc.GridColumnStyles.Add(TextCol)

        'Quantita RESO
        TextCol = New DataGridTextBoxColumn()
        TextCol.MappingName = "QtaRESO"
        TextCol.HeaderText = "Qtà R."
        TextCol.Width = 45 * XdimColonne
        TextCol.NullText = ""
        myTableStyleClientiConDoc.GridColumnStyles.Add(TextCol)

        dgClientiConDoc.TableStyles.Add(myTableStyleClientiConDoc)

    End Sub

    Private Sub AggiornaTotPezzi()
        Dim sql As String

        'leggo le quantita'
        sql = "SELECT SUM(Quantita1) FROM DocumentiTeste, DocumentiRighe " & _
              "WHERE DocumentiTeste.DocumentoTesta = DocumentiRighe.DocumentoTesta AND DocumentiTeste.Annullato = 0 AND DocumentiRighe.Annullato = 0 AND " & _
        "DocumentiRighe.TipoRiga = '" & gCausaleRiga(1).TipoRiga & "'"    'Vendita 

        ' Applies the same order-document exclusion rule as the per-customer queries, so the total
        ' matches the sale column.
        If gTipoGestione <> "P" Then
            sql = sql & " AND " & sql_EscludiDocumentiOrdine("DocumentiTeste.TipoDocumento")
        End If

        Dim mQtaTotVend As Decimal = CDec(EseguiSQL(sql, True))

        If gTipoGestione <> "P" Then
            lTotPezzi.Text = "Quantità venduta:"
        Else
            lTotPezzi.Text = "Quantità ordinata:"
        End If
        ' The total is shown with thousands grouping and three decimals, for example 1234.5
        ' becomes 1,234.500 under the current culture's separators.
        lTotPezziVal.Text = mQtaTotVend.ToString("#,##0.000")
    End Sub

    ''' <summary>
    ''' Called from Escape, the "Esci" menu item and the first button. Close sits in Finally, so the
    ''' form closes even after a cleanup error has been shown.
    ''' </summary>
    Private Sub CloseMe()
        Try
            dgClientiConDoc.Enabled = False
            If gDS.Tables.CanRemove(gDS.Tables("ClientiConDoc")) Then
                gDS.Tables.Remove(gDS.Tables("ClientiConDoc"))
            End If
            dgClientiConDoc.Dispose()
            pDs.Dispose()

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Me.Close()
        End Try
    End Sub

    Private Sub dgClientiConDoc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dgClientiConDoc.KeyPress
        TastoPremuto(e)
    End Sub

    Private Sub TastoPremuto(ByRef e As System.Windows.Forms.KeyPressEventArgs)
        ' When gTastiera is off, key presses are ignored here.
        If Not gTastiera Then Exit Sub
        ' The character code is cast to Keys: character 27 equals Keys.Escape and 13 equals
        ' Keys.Enter.
        Dim tasto As Windows.Forms.Keys = Asc(e.KeyChar)
        Select Case tasto
            Case Windows.Forms.Keys.Escape
                ' Escape closes only while the button panel is enabled, which ChiamaDocumento
                ' turns off during its work.
                If LantaviaPulsantiera1.pnPulsanti.Enabled Then
                    e.Handled = True
                    CloseMe()
                End If
            Case Windows.Forms.Keys.Enter
                ' Enter opens the context menu at the grid's top-left corner unless pbTastiera is
                ' visible, in which case it activates the keyboard instead.
                If Not LantaviaTitolo1.pbTastiera.Visible Then
                    e.Handled = True
                    'premuto Invio
                    'context menu
                    Dim tmpp As Point
                    tmpp.X = 0
                    tmpp.Y = 0
                    CM.Show(dgClientiConDoc, tmpp)
                Else
                    e.Handled = True
                    LantaviaTitolo1.AttivaTastiera()
                End If
        End Select
    End Sub

    Friend WithEvents CM As ContextMenu
    Friend WithEvents MI1 As MenuItem
    Friend WithEvents MI2 As MenuItem

    ''' <summary>
    ''' Both the "Gestione Documenti" menu item and the second button lead to ChiamaDocumento.
    ''' </summary>
    Private Sub MI1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI1.Click
        ChiamaDocumento()
    End Sub

    Private Sub MI2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI2.Click
        CloseMe()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante01(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante01
        CloseMe()
    End Sub
    Private Sub LantaviaPulsantiera1_EseguiPulsante02(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante02
        ChiamaDocumento()
    End Sub

    ''' <summary>
    ''' Disables the buttons for the whole call and enables them again at the end, even when the
    ''' list is empty.
    ''' </summary>
    Private Sub ChiamaDocumento()
        LantaviaPulsantiera1.Disabilita()
        If pDs.Count > 0 Then
            ' CurrentRowIndex indexes pDs directly, which lines up with the grid because the view
            ' is bound without sorting or filtering.
            Dim mCliID As Integer = pDs.Item(dgClientiConDoc.CurrentRowIndex).Item("Cliente")
            'carica i dati del cliente
            gCliente.CliID = mCliID
            gCliente.GetDatiContabili()

            'carica la gerarchia dei file dell'utente corrente
            LoadDocumentiCliente(mCliID, -1, "")

            'chiama la Gestione Documenti
            formTipoDocumento_ShowDialog(mCliID, pDs.Item(dgClientiConDoc.CurrentRowIndex).Item("Codice"), pDs.Item(dgClientiConDoc.CurrentRowIndex).Item("RagioneSociale1"), Me)
            'aggiorna l'elenco dei clienti con documenti
            dgClientiConDoc.DataSource = Nothing
            ' The grid is unbound first so it does not point at the table being removed.
            ' LoadClientiConDoc then creates a new table and a new pDs, and the grid is bound
            ' again.
            If gDS.Tables.CanRemove(gDS.Tables("ClientiConDoc")) Then
                gDS.Tables.Remove(gDS.Tables("ClientiConDoc"))
            End If
            LoadClientiConDoc()
            dgClientiConDoc.DataSource = pDs
            AggiornaTotPezzi()
        End If
        LantaviaPulsantiera1.Abilita()
    End Sub

End Class
