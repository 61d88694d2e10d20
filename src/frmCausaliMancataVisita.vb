''' <summary>
''' Lets the user pick a reason for a missed visit for the client in the pGiro row, and records it.
''' The caller sets pGiro and calls LoadMe. LoadMe queries the reason table into the shared gDS only
''' if gDS lacks it, binds the grid to the table's default view and selects the first row. Choosing
''' a reason, through the Selez. button or the first item of the menu that Enter opens, passes the
''' client and reason codes to Check_ClienteVisitato, marks the pGiro row as visited and closes the
''' form. Escape, the Esci button and the second menu item close it without changes.
''' </summary>
Public Class frmCausaliMancataVisita
    Dim hWndCMV As IntPtr
    ''' <summary>
    ''' Must be set before LoadMe, which reads Cliente and RagioneSociale1 from it; SelezionaCausale
    ''' writes Visitato, Fatto and Descrizione back into it.
    ''' </summary>
    Public pGiro As DataRow
    ''' <summary>
    ''' Multiplier of the screen width used for the column width: 2 when cApp.Item reports 2 for
    ''' this form, otherwise 1.
    ''' </summary>
    Dim XdimColonna As Int16
    Dim pInLoad As Boolean
    ''' <summary>
    ''' Set when the last key handled was Keys.ProcessKey, and cleared at the start of every key
    ''' handled while gTastiera is on.
    ''' </summary>
    Dim pProcessKey As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        dgCausaliMancataVisita.RowHeadersVisible = False
        cApp.PosizionaControlliCE(Me, "dgCausaliMancataVisita", False)
    End Sub

    Private Sub frmCausaliMancataVisita_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.Refresh()
        cApp.InfoTastiera(LantaviaTitolo1)

    End Sub

    Private Sub frmCausaliMancataVisita_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    Private Sub frmCausaliMancataVisita_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LantaviaPulsantiera1.CartellaApplicazione = gAppPath
        LantaviaPulsantiera1.CorrezioneDPI = cApp.Item(Me)
        ' Only two buttons are active: the first closes the form and the second selects the
        ' highlighted reason.
        LantaviaPulsantiera1.PulsantiAbilitati = 2
        LantaviaPulsantiera1.TestoPulsante01 = "Esci"
        LantaviaPulsantiera1.TestoPulsante02 = "Selez."

        Application.DoEvents()

        ' Publishes this instance through formCMV.
        formCMV = Me

    End Sub
    Friend Sub LoadMe()
        ' Mono's DataGrid takes a current row only once it has its window, inside the form's, and
        ' this runs before the form is shown.
        Dim hForm As IntPtr = Handle
        Dim hGriglia As IntPtr = dgCausaliMancataVisita.Handle

        If cApp.Item(Me) = 2 Then
            XdimColonna = 2
        Else
            XdimColonna = 1
        End If

        ' The form stays disabled while the table is loaded and bound, and is re-enabled only
        ' after the first row is selected.
        Me.Enabled = False

        pProcessKey = False
        pInLoad = True
        ' Later openings reuse the rows already cached in gDS, sorted by description.
        If IsNothing(gDS.Tables("CausaliMancataVisita")) Then
            LoadDSTable(gDS, "SELECT * FROM CausaliMancataVisita ORDER BY Descrizione", "CausaliMancataVisita")
        End If

        ' Binding to DefaultView makes the grid's row index an index into the view, which
        ' SelezionaCausale relies on.
        dgCausaliMancataVisita.DataSource = gDS.Tables("CausaliMancataVisita").DefaultView

        SettaGrid()

        pInLoad = False


        lCodiceVal.Text = Convert.ToString(pGiro("Cliente"))
        ' Client codes are shown zero-padded to five digits, e.g. 42 becomes 00042.
        lCodiceVal.Text = lCodiceVal.Text.PadLeft(5, "0"c)

        lRagioneSociale1Val.Text = Convert.ToString(pGiro("RagioneSociale1"))


        SelezionaRiga(0)


        Application.DoEvents()

        Me.Enabled = True
        dgCausaliMancataVisita.Focus()
    End Sub
    Private Sub SettaGrid()
        Dim Tsl As New DataGridTableStyle
        Dim ColCausaliMancataVisita As New DataGridTextBoxColumn

        ' The style is built only once per grid, so repeated LoadMe calls don't add duplicate
        ' styles.
        If dgCausaliMancataVisita.TableStyles.Count = 0 Then

            ' The grid applies this style only because MappingName matches the DataTable name.
            Tsl.MappingName = "CausaliMancataVisita"

            '-----------------------------------------

            ColCausaliMancataVisita = New DataGridTextBoxColumn
            ColCausaliMancataVisita.MappingName = "Descrizione"
            ColCausaliMancataVisita.HeaderText = "CAUSALI MANCATA VISITA"
            ' On a 240-pixel-wide screen with XdimColonna 1, the column is 225 pixels when the
            ' view has more than 12 rows and 235 otherwise; with XdimColonna 2 it is 465 or 475.
            If gDS.Tables("CausaliMancataVisita").DefaultView.Count > 12 Then
                ColCausaliMancataVisita.Width = XdimColonna * Screen.PrimaryScreen.Bounds.Width - 15
            Else
                ColCausaliMancataVisita.Width = XdimColonna * Screen.PrimaryScreen.Bounds.Width - 5
            End If
            ColCausaliMancataVisita.NullText = ""
            Tsl.GridColumnStyles.Add(ColCausaliMancataVisita)

            '-----------------------------------------

            dgCausaliMancataVisita.TableStyles.Add(Tsl)
        End If
    End Sub
    Private Sub CloseMe()

        Me.Close()

    End Sub

    Private Sub SelezionaRiga(ByVal Idx As Int32)

        ' On an empty view nothing is selected.
        If gDS.Tables("CausaliMancataVisita").DefaultView.Count > 0 Then
            If dgCausaliMancataVisita.CurrentRowIndex >= 0 Then
                ' Clears the highlight on the previous current row so only Idx stays highlighted.
                dgCausaliMancataVisita.UnSelect(dgCausaliMancataVisita.CurrentRowIndex)
            End If
            dgCausaliMancataVisita.Select(Idx)
            dgCausaliMancataVisita.CurrentRowIndex = Idx

        End If
    End Sub

    Private Sub dgCausaliMancataVisita_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgCausaliMancataVisita.KeyDown
        ' Keys arriving while the form is hidden are ignored.
        If Not Me.Visible Then
            Exit Sub
        End If
        GesTasto(e.KeyCode)

        dgCausaliMancataVisita.Focus()

    End Sub
    Private Sub GesTasto(ByVal Key As System.Windows.Forms.Keys)
        If gTastiera Then
            pProcessKey = False
            Select Case Key
                Case Keys.ProcessKey
                    pProcessKey = True
                Case Keys.Escape
                    ' Escape closes the form only while the button panel is enabled.
                    If Me.LantaviaPulsantiera1.pnPulsanti.Enabled Then
                        CloseMe()
                        Exit Sub
                    End If
                Case Keys.Enter
                    If gTastiera Then
                        ' Shows the context menu at the grid's top-left corner.
                        CM.Show(dgCausaliMancataVisita, New Point(0, 0))
                    End If

                Case Else
            End Select
        End If
        dgCausaliMancataVisita.Focus()


    End Sub

    Private Sub MI1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI1.Click
        SelezionaCausale()
    End Sub
    Private Sub MI2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI2.Click

        CloseMe()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante01(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante01
        CloseMe()
    End Sub
    Private Sub LantaviaPulsantiera1_EseguiPulsante02(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante02
        SelezionaCausale()
    End Sub
    Private Sub SelezionaCausale()
        Dim XCliente As Int32
        Dim XCausale As Int32
        Dim Descrizione As String

        ' The buttons stay disabled for the whole selection and are re-enabled at the end on both
        ' branches.
        LantaviaPulsantiera1.Disabilita()

        If gDS.Tables("CausaliMancataVisita").DefaultView.Count > 0 Then

            With pGiro
                XCliente = Convert.ToInt32(.Item("Cliente"))
                ' Reads the reason from the view row at the grid's current index, which is the row
                ' the user highlighted.
                XCausale = Convert.ToInt32(gDS.Tables("CausaliMancataVisita").DefaultView(dgCausaliMancataVisita.CurrentRowIndex).Item("CausaleMancataVisita"))
                Descrizione = Convert.ToString(gDS.Tables("CausaliMancataVisita").DefaultView(dgCausaliMancataVisita.CurrentRowIndex).Item("Descrizione"))
                Check_ClienteVisitato(XCliente, True, XCausale)

                ' BeginEdit and EndEdit apply the three field changes to the round row as one
                ' edit, after Check_ClienteVisitato has run.
                .BeginEdit()
                .Item("Visitato") = 1
                .Item("Fatto") = "Sì"
                .Item("Descrizione") = Descrizione
                .EndEdit()

            End With
            CloseMe()
        Else


            ' With no reasons available, nothing is recorded and the form stays open.
            MessageBox.Show("Nessuna causale selezionabile!", "MANCATA VISITA", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            dgCausaliMancataVisita.Focus()
        End If

        LantaviaPulsantiera1.Abilita()

    End Sub

End Class
