' Shows the second-level article categories that belong to one first-level category and, when one
' is picked, opens the article search dialog filtered by both categories. The public constructor
' stores the document, customer and category context, and Load builds a filtered, sorted view of
' the shared CategorieArticolo2 table in a single-column grid. A tap, Enter or the configured
' quick-select key all end in dgCatArt2_Click. Escape or the first toolbar button close the form.
' pInLoad blocks selection while the grid is being bound.
Imports System.ComponentModel
Imports Microsoft.WindowsCE.Forms

Public Class frmCatArt2
    Dim pTipoDocumento As String
    Dim pNumDoc As Integer
    Dim pCliente As Integer
    Dim pCatArt1 As Short
    Dim pCodCat1 As String
    Dim pCatArt1Desc As String

    Dim XdimColonna As Short

    ''' <summary>
    ''' This constructor is private, so each instance is created through the public one, which lays
    ''' out the controls before it stores the context fields.
    ''' </summary>
    Private Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        dgCatArt2.RowHeadersVisible = False
        Main.cApp.PosizionaControlliCE(Me, "dgCatArt2", True)
    End Sub

    Public Sub New(ByVal aTipoDocumento As String, ByVal aNumDoc As Integer, ByVal aCliente As Integer, ByVal aCatArt1 As Short, ByVal aCodCat1 As String, ByVal aCatArt1Desc As String)
        Me.New()
        pTipoDocumento = aTipoDocumento
        pNumDoc = aNumDoc
        pCliente = aCliente
        pCatArt1 = aCatArt1
        pCodCat1 = aCodCat1
        pCatArt1Desc = aCatArt1Desc
    End Sub

    Dim pDs As DataView
    Dim pInLoad As Boolean
    Dim ponRows As Boolean = True

    Private Sub frmCatArt2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'ImageList TB grande o piccola
        If Main.cApp(Me) = 2 Then
            XdimColonna = 2
            TB.ImageList = IM32
        Else
            XdimColonna = 1
            If gUsaIcone22 Then TB.ImageList = IM22 Else TB.ImageList = IM

        End If
        Application.DoEvents()

        Dim tablestyle As DataGridTableStyle
        Dim textcolStyle As DataGridTextBoxColumn

        pInLoad = True

        If Not gTastiera Then IP.Enabled = False
        ' The table is queried only once into gDS and then reused; on reuse its default view
        ' filter is cleared, while this form filters a separate DataView.
        If IsNothing(gDS.Tables("CategorieArticolo2")) Then
            LoadDSTable(gDS, "SELECT CategoriaArticolo1, CategoriaArticolo2, Codice, Descrizione FROM CategorieArticolo2 ORDER BY CategoriaArticolo1, Descrizione", "CategorieArticolo2")
        Else
            gDS.Tables("CategorieArticolo2").DefaultView.RowFilter = ""
        End If
        pDs = New DataView(gDS.Tables("CategorieArticolo2"))

        ' The grid is unbound while the filter, sort and style are set, and is bound again only
        ' once they are all ready.
        dgCatArt2.DataSource = Nothing
        ' CInt writes the id as a numeric literal, for example "CategoriaArticolo1 = 7".
        pDs.RowFilter = "CategoriaArticolo1 = " & CInt(pCatArt1)
        pDs.Sort = "Descrizione"
        tablestyle = New DataGridTableStyle()
        ' The style applies only when MappingName matches the bound table name.
        tablestyle.MappingName = "CategorieArticolo2"

        textcolStyle = New DataGridTextBoxColumn()
        With textcolStyle
            .MappingName = "Descrizione"
            .HeaderText = "Descrizione"

            ' With more than 12 rows, 16 pixels are kept free instead of 3; for example, width 240
            ' and factor 1 give 224 rather than 237.
            If pDs.Count > 12 Then
                .Width = XdimColonna * dgCatArt2.ClientSize.Width - 16
            Else
                .Width = XdimColonna * dgCatArt2.ClientSize.Width - 3
            End If

            .NullText = ""
        End With
        tablestyle.GridColumnStyles.Add(textcolStyle)
        dgCatArt2.TableStyles.Add(tablestyle)
        dgCatArt2.DataSource = pDs
        lTitle.Text = pCatArt1Desc

        pInLoad = False
        Application.DoEvents()
        Me.Enabled = True
        dgCatArt2.Focus()
    End Sub

    Private Sub frmCatArt2_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        IP.Enabled = False
    End Sub

    Private Sub dgCatArt2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgCatArt2.Click
        ' CurrentRowIndex is -1 when no row is current. The index points into pDs, the same
        ' filtered and sorted view the grid shows, so it picks the category id of the row that is
        ' displayed.
        If Not pInLoad AndAlso dgCatArt2.CurrentRowIndex > -1 Then
            dgCatArt2.Select(dgCatArt2.CurrentRowIndex)
            formRicArticoli_ShowDialog(pTipoDocumento, pNumDoc, pCliente, "ARTICOLI", pCatArt1, CInt(pDs(dgCatArt2.CurrentRowIndex)("CategoriaArticolo2")), pCodCat1, "", "", "+"c)
        End If
        ponRows = True
        dgCatArt2.Focus()
    End Sub

    Private Sub TB_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles TB.ButtonClick
        Dim indice As Integer
        ' Only button 0 has an action; all other buttons are ignored.
        indice = TB.Buttons.IndexOf(e.Button)
        Select Case indice
            Case 0
                Close()
            Case Else
        End Select
    End Sub

    Private Sub dgCatArt2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgCatArt2.MouseDown
    End Sub

    ''' <summary>
    ''' Key events from both the form and the grid go through GesTasto, and focus then returns to
    ''' the grid.
    ''' </summary>
    Private Sub frmCatArt2_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown, dgCatArt2.KeyDown
        GesTasto(e.KeyCode)
        dgCatArt2.Focus()
        Return
    End Sub

    Private Sub GesTasto(ByVal Key As Keys)
        ' The quick-select key is checked before gTastiera, so it works even when keyboard
        ' handling is off.
        If gTastoSceltaRapida > 0 AndAlso Key = gTastoSceltaRapida Then
            ponRows = True
            dgCatArt2_Click(Me, System.EventArgs.Empty)
            Exit Sub
        End If

        If gTastiera Then
            Select Case Key
                Case Keys.Escape
                    Close()
                    Exit Sub
                Case Keys.Enter
                    ponRows = True
                    dgCatArt2_Click(Me, System.EventArgs.Empty)
            End Select
        End If
        dgCatArt2.Focus()
    End Sub

End Class
