' Lists the gift campaigns a customer may apply to the sales document being entered, and opens the
' detail form for the one chosen. Load fills the shared dataset table CampagneOmaggiTeste with the
' available campaigns for the customer plus the generic ones, and shows only their description in
' the grid. Grid click, menu item MI1 and button 02 all lead to SceltaPromozione. That method
' checks the document rows already held in gDS "DocumentiRighe" and the customer's other documents
' in the database. If the campaign is allowed, it opens one of two detail forms modally, depending
' on CategoriaArticolo1.
Imports System.Data.SqlServerCe

Public Class frmCampagneOmaggiTeste
    Private pTipoDocumento As String
    ''' <summary>
    ''' Document key, used both to filter DocumentiRighe.DocumentoTesta in memory and to exclude
    ''' this same document from the database count of earlier uses.
    ''' </summary>
    Private pNumDoc As Integer
    Private pCliente As Integer ' Ente al quale è intestata l'apertura
    Private pRagCliente As String
    Private pInLoad As Boolean

    Private pProcessKey As Boolean

#Region " Codice generato da Progettazione Windows Form "

    Public Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Aggiungere del codice di inizializzazione dopo la chiamata a InitializeComponent
        Me.dgCampagneOmaggiTeste.RowHeadersVisible = False
    End Sub

    ''' <summary>
    ''' Me.New runs InitializeComponent first, and the fields are set before Load fires on showing,
    ''' so the campaign query and the checks use this customer and document.
    ''' </summary>
    Public Sub New(ByVal aTipoDocumento As String, ByVal aNumDoc As Integer, _
                   ByVal aCliente As Integer, ByVal aRagCliente As String)

        Me.New()

        pTipoDocumento = aTipoDocumento
        pNumDoc = aNumDoc
        pCliente = aCliente
        pRagCliente = aRagCliente

    End Sub

#End Region

#Region "Form LOAD/ACTIVATED e Tastiera"
    Private Sub frmCampagneOmaggiTeste_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        cApp.InfoTastiera(LantaviaTitolo1)

    End Sub

    Private Sub frmCampagneOmaggiTeste_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        cApp.PosizionaControlliCE(Me, "dgCampagneOmaggiTeste", False)

        LantaviaPulsantiera1.CartellaApplicazione = gAppPath
        LantaviaPulsantiera1.CorrezioneDPI = cApp.Item(Me)

        ' Button 01 is mapped to Esci and button 02 to SceltaPromozione by the handlers at the end
        ' of the class.
        LantaviaPulsantiera1.PulsantiAbilitati = Comandi.Esci + Comandi.Avanti

        LantaviaPulsantiera1.TestoPulsante01 = "Esci"
        LantaviaPulsantiera1.TestoPulsante02 = "Selez."

        Application.DoEvents()

        Dim cDataTableStyle As New DataGridTableStyle
        Dim TextCol1 As New DataGridTextBoxColumn

        pInLoad = True

        MI1.Text = " Seleziona campagna"
        MI2.Text = " Esci"

        cRagCliente.Text = pRagCliente

        ' Drops any copy left by an earlier opening, so the table read later by SceltaPromozione
        ' holds only this customer's rows.
        If Not IsNothing(gDS.Tables("CampagneOmaggiTeste")) Then gDS.Tables.Remove("CampagneOmaggiTeste")

        ' Cliente DESC puts the customer's own campaigns before the generic ones saved with
        ' Cliente 0; for customer 57, rows of 57 come first, then those of 0.
        LoadDSTable(gDS, "SELECT TipoCampagna, CampagnaOmaggiTesta, CampagnaOmaggio, Descrizione, DataInizio, DataFine, CategoriaArticolo1, QtaVendita, QtaOmaggio FROM CampagneOmaggiTeste WHERE (Cliente = " & pCliente & " OR Cliente = 0) AND Disponibile <> 0 " & _
                                    "ORDER BY Cliente DESC, DataInizio, CampagnaOmaggio", "CampagneOmaggiTeste")

        'Con il datasource gestico il riempimento della Grid:
        dgCampagneOmaggiTeste.DataSource = gDS.Tables("CampagneOmaggiTeste").DefaultView

        'TABELLA DEGLI STILI DELLE COLONNE
        cDataTableStyle.MappingName = "CampagneOmaggiTeste"

        'Ogni TextBoxColumn rappresenta una colonna. specifico che colonna della tabella
        'dovra' visualizzare e il testo in intestazione di quella colonna
        TextCol1 = New DataGridTextBoxColumn
        'Descrizione
        TextCol1.MappingName = "Descrizione"
        TextCol1.HeaderText = "Descrizione"
        ' The single column fills the grid's client width less a margin, and the margin is 13
        ' pixels larger when there are more than 12 rows.
        If gDS.Tables("CampagneOmaggiTeste").Rows.Count > 12 Then
            TextCol1.Width = dgCampagneOmaggiTeste.ClientSize.Width - 37
        Else
            TextCol1.Width = dgCampagneOmaggiTeste.ClientSize.Width - 24
        End If
        TextCol1.NullText = ""
        cDataTableStyle.GridColumnStyles.Add(TextCol1)

        dgCampagneOmaggiTeste.TableStyles.Add(cDataTableStyle)
        pInLoad = False
        ' The first row is selected only when there are rows; otherwise CurrentRowIndex stays
        ' negative, and SceltaPromozione refuses with a message.
        If gDS.Tables("CampagneOmaggiTeste").DefaultView.Count > 0 Then
            dgCampagneOmaggiTeste.Select(0)
            dgCampagneOmaggiTeste.CurrentRowIndex = 0
        End If

        Application.DoEvents()
        Me.Enabled = True

        dgCampagneOmaggiTeste.Focus()

    End Sub

    ''' <summary>
    ''' Handles the form's own KeyDown to refresh the keyboard information in the title control, as
    ''' Activated does.
    ''' </summary>
    Private Sub frmEnti_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        cApp.InfoTastiera(LantaviaTitolo1)

    End Sub

    ''' <summary>
    ''' Focus is returned to the grid after each key so later keys keep reaching this handler.
    ''' </summary>
    Private Sub dgCampagneOmaggiTeste_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgCampagneOmaggiTeste.KeyDown

        GesTasto(e.KeyCode)
        dgCampagneOmaggiTeste.Focus()

    End Sub

    ''' <summary>
    ''' Acts only when gTastiera is set. Escape closes the form only while the button panel is
    ''' enabled, and Enter opens the context menu CM at the grid's top-left corner.
    ''' </summary>
    Private Sub GesTasto(ByVal Key As Keys)

        If gTastiera Then
            pProcessKey = False
            Select Case Key
                Case Keys.ProcessKey
                    pProcessKey = True

                Case Keys.Escape '(ESCI)
                    If LantaviaPulsantiera1.pnPulsanti.Enabled Then
                        Me.Close()
                        Exit Sub
                    End If

                Case Keys.Enter   '(PROGRAMMA)

                    If gTastiera Then
                        Dim myP As New Point
                        myP.X = 0
                        myP.Y = 0
                        CM.Show(dgCampagneOmaggiTeste, myP)
                    End If

            End Select

        End If

        dgCampagneOmaggiTeste.Focus()

    End Sub

#End Region

    ' seleziono la campagna omaggio
    'se non è gia stata utilizzata
    'ed apro il dettaglio relativo
    Private Sub MI1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI1.Click
        SceltaPromozione()
    End Sub
    Private Sub MI2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI2.Click
        Esci()
    End Sub


    Private Sub dgCampagneOmaggiTeste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgCampagneOmaggiTeste.Click
        SceltaPromozione()
    End Sub

    ''' <summary>
    ''' Validates the highlighted campaign and opens its detail form. Buttons are disabled after the
    ''' first guard, and every exit from there on calls Abilita again. Rows(CurrentRowIndex) reads
    ''' the table row at the grid position, which matches the view only while DefaultView keeps
    ''' table order with no sort or filter.
    ''' </summary>
    Private Sub SceltaPromozione()
        Dim i As Integer
        Dim nCampagne As Integer

        If dgCampagneOmaggiTeste.CurrentRowIndex < 0 Then
            MsgBox("Nessuna campagna selezionabile!", MsgBoxStyle.Exclamation, "Attenzione")
            Exit Sub
        End If

        LantaviaPulsantiera1.Disabilita()
        Dim sSQL As String
        Dim dvRighe As New DataView(gDS.Tables("DocumentiRighe"))
        ' For a category 0 campaign, the document may hold no row belonging to any campaign other
        ' than the chosen one.
        If Trim(Convert.ToString(gDS.Tables("CampagneOmaggiTeste").Rows(dgCampagneOmaggiTeste.CurrentRowIndex)("CategoriaArticolo1"))) = "0" Then
            dvRighe.RowFilter = "DocumentoTesta = " & pNumDoc & " AND CampagnaOmaggio <> " & DApice(gDS.Tables("CampagneOmaggiTeste").Rows(dgCampagneOmaggiTeste.CurrentRowIndex)("CampagnaOmaggio"))
            If dvRighe.Count > 0 Then
                MsgBox("Per poter scegliere la campagna omaggio scelta occorre che il documento non abbia righe già inserite!", MsgBoxStyle.Exclamation, "Attenzione")
                dvRighe.Dispose()
                LantaviaPulsantiera1.Abilita()
                Exit Sub
            End If
            dvRighe.Dispose()
            ' A fresh view is built so the row count below starts from an unfiltered view.
            dvRighe = New DataView(gDS.Tables("DocumentiRighe"))
        End If
        dvRighe.RowFilter = "DocumentoTesta = " & pNumDoc
        ' For a category other than 0, rows of the chosen campaign itself are left out, so only
        ' other campaigns count against it; for category 0 every row of the document is scanned.
        If Trim(Convert.ToString(gDS.Tables("CampagneOmaggiTeste").Rows(dgCampagneOmaggiTeste.CurrentRowIndex)("CategoriaArticolo1"))) <> "0" Then
            dvRighe.RowFilter = "DocumentoTesta = " & pNumDoc & " AND CampagnaOmaggio <> " & DApice(gDS.Tables("CampagneOmaggiTeste").Rows(dgCampagneOmaggiTeste.CurrentRowIndex)("CampagnaOmaggio"))
        Else
            dvRighe.RowFilter = "DocumentoTesta = " & pNumDoc
        End If

        nCampagne = 0
        Dim nArtNonVendibili, nVendibilita As Integer
        Dim sSQLArt As String
        Dim dsArticoli As DataSet
        Dim frmRighe As frmCampagneOmaggiRighe
        Dim frmRighe2 As frmCampagneOmaggiRighe2
        ' Counts document rows carrying a non-blank campaign, stopping at the first row of the
        ' chosen campaign. Example: category 0, one row of campaign X, X chosen, gives 1 and a
        ' refusal. Category 5, two rows of campaign Y, X chosen, gives 2.
        For i = 0 To dvRighe.Count - 1
            If Convert.ToString(dvRighe(i)("CampagnaOmaggio")) = Convert.ToString(gDS.Tables("CampagneOmaggiTeste").Rows(dgCampagneOmaggiTeste.CurrentRowIndex)("CampagnaOmaggio")) Then
                nCampagne += 1
                Exit For
            End If
            If Trim(Convert.ToString(dvRighe(i)("CampagnaOmaggio"))) <> "" Then nCampagne += 1
        Next
        dvRighe.Dispose()
        dvRighe = Nothing

        ' Counts rows of this campaign on the customer's other non-cancelled documents; ChkNull
        ' turns a null result into 0. Any non-zero total blocks the choice at the message further
        ' down.
        sSQL = "SELECT COUNT(*) AS Num FROM DocumentiTeste LEFT OUTER JOIN DocumentiRighe ON DocumentiTeste.DocumentoTesta = DocumentiRighe.DocumentoTesta WHERE DocumentiTeste.Annullato = 0 AND DocumentiTeste.DocumentoTesta <> " & pNumDoc & _
               " AND DocumentiTeste.Cliente = " & pCliente & _
               " AND DocumentiRighe.CampagnaOmaggio = " & DApice(gDS.Tables("CampagneOmaggiTeste").Rows(dgCampagneOmaggiTeste.CurrentRowIndex)("CampagnaOmaggio"))
        nCampagne = Convert.ToInt32(nCampagne + ChkNull(EseguiSQL(sSQL, True), 0D))

        If nCampagne = 0 Then
            If gDS.Tables("CampagneOmaggiTeste").DefaultView.Count <> 0 Then
                ' Type 3 campaigns are checked for saleability only if the customer has any
                ' Vendibilita rows at all; a customer with none skips the check, and
                ' nArtNonVendibili stays 0.
                If Convert.ToString(gDS.Tables("CampagneOmaggiTeste").Rows(dgCampagneOmaggiTeste.CurrentRowIndex)("TipoCampagna")) = "3" Then
                    nArtNonVendibili = 0
                    nVendibilita = Convert.ToInt32(ChkNull(EseguiSQL("SELECT COUNT(*) AS Num FROM Vendibilita WHERE Cliente = " & pCliente, True), 0D))
                    If nVendibilita > 0 Then
                        dsArticoli = New DataSet
                        FillDataSet(dsArticoli, "SELECT Articolo FROM CampagneOmaggiRighe WHERE CampagnaOmaggiTesta = " & Convert.ToInt32(gDS.Tables("CampagneOmaggiTeste").Rows(dgCampagneOmaggiTeste.CurrentRowIndex)("CampagnaOmaggiTesta")).ToString, "Articoli")
                        ' Each campaign article needs its own Vendibilita row for this customer.
                        ' With 3 articles and 1 missing, nArtNonVendibili becomes 1 and the
                        ' campaign is refused.
                        For i = 0 To dsArticoli.Tables("Articoli").Rows.Count - 1
                            sSQLArt = "SELECT COUNT(*) AS Num FROM Vendibilita WHERE Cliente = " & pCliente & " AND Articolo = " & Convert.ToInt32(dsArticoli.Tables("Articoli").Rows(i)("Articolo")).ToString
                            If ChkNull(EseguiSQL(sSQLArt, True), 0D) = 0 Then nArtNonVendibili += 1
                        Next
                        dsArticoli.Clear()
                        dsArticoli = Nothing
                    End If
                    If nArtNonVendibili <> 0 Then
                        MsgBox("Non è possibile selezionare questa campagna perchè contiene degli articoli omaggio che non sono vendibili al cliente in esame!", MsgBoxStyle.Exclamation, "Attenzione")
                        LantaviaPulsantiera1.Abilita()
                        Exit Sub
                    End If
                End If

                ' Category 0 opens the detail form that takes only the campaign keys and
                ' description. Any other category opens the second form, which also receives the
                ' category, the sale and gift quantities and the campaign type.
                If Convert.ToInt32(gDS.Tables("CampagneOmaggiTeste").Rows(dgCampagneOmaggiTeste.CurrentRowIndex)("CategoriaArticolo1")) = 0 Then
                    frmRighe = New frmCampagneOmaggiRighe(pTipoDocumento, pCliente, _
                        Convert.ToString(gDS.Tables("CampagneOmaggiTeste").Rows(dgCampagneOmaggiTeste.CurrentRowIndex)("Descrizione")), _
                        pNumDoc, _
                        Convert.ToString(gDS.Tables("CampagneOmaggiTeste").Rows(dgCampagneOmaggiTeste.CurrentRowIndex)("CampagnaOmaggiTesta")), _
                        Convert.ToString(gDS.Tables("CampagneOmaggiTeste").Rows(dgCampagneOmaggiTeste.CurrentRowIndex)("CampagnaOmaggio")))
                    ' ShowDialog blocks until the detail form closes; the grid and the form are
                    ' disposed only after that.
                    frmRighe.ShowDialog()
                    frmRighe.dgCampagneOmaggiRighe.Dispose()
                    frmRighe.Dispose()
                Else
                    frmRighe2 = New frmCampagneOmaggiRighe2(pCliente, pTipoDocumento, cRagCliente.Text, _
                        Convert.ToString(gDS.Tables("CampagneOmaggiTeste").Rows(dgCampagneOmaggiTeste.CurrentRowIndex)("CampagnaOmaggiTesta")), _
                        Convert.ToString(gDS.Tables("CampagneOmaggiTeste").Rows(dgCampagneOmaggiTeste.CurrentRowIndex)("Descrizione")), _
                        pNumDoc, _
                        Convert.ToInt32(gDS.Tables("CampagneOmaggiTeste").Rows(dgCampagneOmaggiTeste.CurrentRowIndex)("CategoriaArticolo1")), _
                        Convert.ToDecimal(gDS.Tables("CampagneOmaggiTeste").Rows(dgCampagneOmaggiTeste.CurrentRowIndex)("QtaVendita")), _
                        Convert.ToDecimal(gDS.Tables("CampagneOmaggiTeste").Rows(dgCampagneOmaggiTeste.CurrentRowIndex)("QtaOmaggio")), _
                        Convert.ToString(gDS.Tables("CampagneOmaggiTeste").Rows(dgCampagneOmaggiTeste.CurrentRowIndex)("CampagnaOmaggio")), _
                        Convert.ToString(gDS.Tables("CampagneOmaggiTeste").Rows(dgCampagneOmaggiTeste.CurrentRowIndex)("TipoCampagna")))
                    frmRighe2.ShowDialog()
                    frmRighe2.dgCampagneOmaggiRighe.Dispose()
                    frmRighe2.Dispose()
                End If
            Else
                MsgBox("Nessuna campagna selezionabile!", MsgBoxStyle.Exclamation, "Attenzione")
            End If
        Else
            ' The same message covers both causes: campaigns already on this document, or this
            ' campaign used on another document of the customer.
            MsgBox("Per il documento che si sta inserendo sono già state scelte delle promozioni oppure questa stessa promozione è stata utilizzata su un altro documento dello stesso cliente!", MsgBoxStyle.Exclamation, "Attenzione")
        End If

        LantaviaPulsantiera1.Abilita()
        dgCampagneOmaggiTeste.Focus()

    End Sub

#Region "Eventi Pulsanti LantaviaPulsantiera"

    ''' <summary>
    ''' Button 01 and menu item MI2 share Esci.
    ''' </summary>
    Private Sub LantaviaPulsantiera1_EseguiPulsante01(ByVal sender As Object, ByVal e As EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante01
        Esci()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante02(ByVal sender As Object, ByVal e As EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante02
        SceltaPromozione()
    End Sub

#End Region

    ''' <summary>
    ''' Closing goes through this one method, whether it comes from the menu or from button 01.
    ''' </summary>
    Private Sub Esci()

        Me.Close()

    End Sub


End Class
