' Builds a scrollable grid control whose rows come from a SQL Server Compact query and whose
' column layout comes from a list of ColonnaGriglia descriptors. Setting ComandoSQL reads every
' result row into a DataTable named Tabella and binds it to the grid. Setting Colonne builds a
' table style mapped to that same name, so the data and the layout meet through it.
' FattoreCorrezioneDPI is read by the Colonne and CartellaApplicazione setters, so it must be
' assigned before them. Arrow images, or fallback buttons, move the selection one row at a time,
' and the choose button is passed out through EseguiPulsanteScegli.
Imports System.Data.SqlServerCe
Imports System.IO

Public Class LANTAVIAGriglia
    ''' <summary>
    ''' Unscaled width reserved for the vertical scroll bar when the fill column is sized; it is
    ''' multiplied by the DPI factor before use.
    ''' </summary>
    Private Const LARGHEZZA_BARRA_SCORRIMENTO As Integer = 20
    ''' <summary>
    ''' Holds the rows loaded by PreparaGriglia; the navigation handlers read its row count, so a
    ''' query must have been loaded before they run.
    ''' </summary>
    Private dt As DataTable
    ''' <summary>
    ''' Scales column widths and the scroll bar reserve, and picks the image set; as a Decimal it
    ''' stays zero until assigned.
    ''' </summary>
    Private mFattoreCorrezioneDPI As Decimal
    Private mComandoSQL As String
    Private mColonne As List(Of ColonnaGriglia)
    Private mCartellaApplicazione As String

    ''' <summary>
    ''' Raised when the choose button is clicked, forwarding that button's sender and arguments
    ''' unchanged.
    ''' </summary>
    Public Event EseguiPulsanteScegli(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Imposta il fattore di scala in funzione della risoluzione dello schermo
    ''' </summary>
    Public Property FattoreCorrezioneDPI() As Decimal
        Get
            Return mFattoreCorrezioneDPI
        End Get
        Set(ByVal value As Decimal)
            mFattoreCorrezioneDPI = value
        End Set
    End Property

    ''' <summary>
    ''' Comando SQL da eseguire per la costruzione della griglia
    ''' </summary>
    Public Property ComandoSQL() As String
        Get
            Return mComandoSQL
        End Get
        Set(ByVal value As String)
            mComandoSQL = value
            ' Assigning the query reloads the grid at once, so the query must be runnable at the
            ' moment it is set.
            PreparaGriglia()
        End Set
    End Property

    ''' <summary>
    ''' Definisce la natura delle colonne
    ''' </summary>
    Public Property Colonne() As List(Of ColonnaGriglia)
        Get
            Return mColonne
        End Get
        Set(ByVal value As List(Of ColonnaGriglia))
            mColonne = value
            ' Rebuilds the table style immediately, using the current DPI factor and the current
            ' grid width.
            PreparaLayout()
        End Set
    End Property

    ''' <summary>
    ''' Imposta il percorso della cartella in cui è l'eseguibile allo scopo di reperire le immagini d'ausilio
    ''' </summary>
    Public Property CartellaApplicazione() As String
        Get
            Return mCartellaApplicazione
        End Get
        Set(ByVal value As String)
            mCartellaApplicazione = value

            ' -------------------------------------------
            ' Preparazione immagini
            ' -------------------------------------------
            Dim mImagePath As String = String.Empty
            Dim mImagePathSu As String = String.Empty
            Dim mImageNamePathSu As String
            Dim mImageNamePathGiu As String

            ' Only factors of exactly 1, 2 or 1.333 select an image pair; any other value leaves
            ' both paths empty, so the file checks below fail and the text buttons are shown.
            If mFattoreCorrezioneDPI = 1 Then
                mImagePathSu = "immagini\FrecciaSuVerde.png"
                mImagePath = "immagini\FrecciaGiuVerde.png"
            ElseIf mFattoreCorrezioneDPI = 2 Then
                mImagePathSu = "immagini\FrecciaSuVerde192.png"
                mImagePath = "immagini\FrecciaGiuVerde192.png"
            ElseIf mFattoreCorrezioneDPI = 1.333D Then
                mImagePathSu = "immagini\FrecciaSuVerde128.png"
                mImagePath = "immagini\FrecciaGiuVerde128.png"
            End If
            mImageNamePathSu = Path.Combine(mCartellaApplicazione, mImagePathSu)
            mImageNamePathGiu = Path.Combine(mCartellaApplicazione, mImagePath)

            ' Each arrow is handled on its own: if its image file exists, the picture box replaces
            ' the matching button, and otherwise the button stays visible. Both share one click
            ' handler.
            If File.Exists(mImageNamePathSu) = True Then
                pbSu.Image = New Bitmap(mImageNamePathSu)
                pbSu.Visible = True
                btnIndietro.Visible = False
            Else
                pbSu.Visible = False
                btnIndietro.Visible = True
            End If
            If File.Exists(mImageNamePathGiu) = True Then
                pbGiu.Image = New Bitmap(mImageNamePathGiu)
                pbGiu.Visible = True
                btnAvanti.Visible = False
            Else
                pbGiu.Visible = False
                btnAvanti.Visible = True
            End If

        End Set
    End Property

    ''' <summary>
    ''' Builds a DataGridTableStyle from mColonne. A column with a width gets that width times the
    ''' DPI factor, which is also added to a running total. A column with a negative width becomes
    ''' the fill column and takes what the grid width leaves after the fixed columns and the scaled
    ''' scroll bar. Example: grid width 240, factor 1, widths 60, 80 and -1 give a total of 140, so
    ''' the fill column is 240 - 140 - 20 = 80.
    ''' </summary>
    Private Sub PreparaLayout()
        If mColonne.Count > 0 Then
            Dim mWidth As Integer = 0, mColLarghezzaRest As DataGridTextBoxColumn
            Dim oColoneGriglia As DataGridTableStyle = New DataGridTableStyle
            ' Clears earlier styles so that a repeated assignment of Colonne replaces the layout
            ' rather than stacking a second one.
            dgTabella.TableStyles.Clear()

            ' Must match the DataTable name used in PreparaGriglia, otherwise the grid does not
            ' apply this style.
            oColoneGriglia.MappingName = "Tabella"

            For Each vCol In mColonne
                Dim oColoneDG As New DataGridTextBoxColumn
                oColoneDG.MappingName = vCol.NomeCampo
                oColoneDG.HeaderText = vCol.Intestazione
                ' Database nulls are shown as blank cells.
                oColoneDG.NullText = ""

                If vCol.Larghezza > -1 Then
                    mWidth += vCol.Larghezza * mFattoreCorrezioneDPI
                    oColoneDG.Width = vCol.Larghezza * mFattoreCorrezioneDPI
                    oColoneGriglia.GridColumnStyles.Add(oColoneDG)
                ElseIf vCol.Larghezza = 0 Then
                    oColoneDG.Width = 0
                Else
                    mColLarghezzaRest = oColoneDG
                    oColoneGriglia.GridColumnStyles.Add(mColLarghezzaRest)
                End If
            Next

            ' If several columns have a negative width, only the last one assigned here receives
            ' the remaining width.
            If mColLarghezzaRest IsNot Nothing Then
                mColLarghezzaRest.Width = dgTabella.Width - mWidth - (LARGHEZZA_BARRA_SCORRIMENTO * mFattoreCorrezioneDPI)
            End If
            dgTabella.TableStyles.Add(oColoneGriglia)

        End If
    End Sub

    ''' <summary>
    ''' Runs the query and creates one DataTable column per result field, using that field's name
    ''' and type. It then copies every row value by position, binds the table and selects the first
    ''' row when any rows exist.
    ''' </summary>
    Private Sub PreparaGriglia()
        ' Caricamento della griglia
        Using rs As SqlCeResultSet = Main.EseguiResultset(mComandoSQL)
            ' A fresh table is created on each load, so earlier rows are dropped rather than
            ' appended to.
            dt = New DataTable("Tabella")

            For i = 0 To rs.FieldCount - 1
                dt.Columns.Add(rs.GetName(i), rs.GetFieldType(i))
            Next
            While rs.Read
                Dim dr As DataRow = dt.NewRow
                For i = 0 To rs.FieldCount - 1
                    dr(i) = rs.GetValue(i)
                Next
                dt.Rows.Add(dr)
            End While
            dgTabella.DataSource = dt
            If dt.Rows.Count > 0 Then
                dgTabella.CurrentRowIndex = 0
                dgTabella.Select(0)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Moves the selection down one row, unselecting the old row first; on the last row it only
    ''' gives focus back to the grid.
    ''' </summary>
    Private Sub btnAvanti_Click(sender As Object, e As System.EventArgs) Handles pbGiu.Click, btnAvanti.Click
        If dgTabella.CurrentRowIndex < dt.Rows.Count - 1 Then
            dgTabella.UnSelect(dgTabella.CurrentRowIndex)
            dgTabella.CurrentRowIndex += 1
            dgTabella.Select(dgTabella.CurrentRowIndex)
        End If
        dgTabella.Focus()
    End Sub

    ''' <summary>
    ''' Moves the selection up one row, unselecting the old row first; on the first row it only
    ''' gives focus back to the grid.
    ''' </summary>
    Private Sub btnIndietro_Click(sender As Object, e As System.EventArgs) Handles pbSu.Click, btnIndietro.Click
        If dgTabella.CurrentRowIndex > 0 Then
            dgTabella.UnSelect(dgTabella.CurrentRowIndex)
            dgTabella.CurrentRowIndex -= 1
            dgTabella.Select(dgTabella.CurrentRowIndex)
        End If
        dgTabella.Focus()
    End Sub

    Private Sub btnScegli_Click(sender As Object, e As System.EventArgs) Handles btnScegli.Click
        RaiseEvent EseguiPulsanteScegli(sender, e)
    End Sub

    ''' <summary>
    ''' Highlights the whole current row whenever the user moves to another cell.
    ''' </summary>
    Private Sub dgTabella_CurrentCellChanged(sender As Object, e As System.EventArgs) Handles dgTabella.CurrentCellChanged
        dgTabella.Select(dgTabella.CurrentRowIndex)
    End Sub


End Class

''' <summary>
''' Crea la sola struttura dati della colonna del datagrid
''' </summary>
Public Class ColonnaGriglia
    ''' <summary>
    ''' Width in unscaled units; a negative value marks the column that fills the remaining grid
    ''' width.
    ''' </summary>
    Private mNomeCampo As String
    Private mIntestazione As String
    Private mLarghezza As Integer

    Public Property NomeCampo() As String
        Get
            Return mNomeCampo
        End Get
        Set(ByVal value As String)
            mNomeCampo = value
        End Set
    End Property

    Public Property Intestazione() As String
        Get
            Return mIntestazione
        End Get
        Set(ByVal value As String)
            mIntestazione = value
        End Set
    End Property

    Public Property Larghezza() As Integer
        Get
            Return mLarghezza
        End Get
        Set(ByVal value As Integer)
            mLarghezza = value
        End Set
    End Property

    ''' <summary>
    ''' Sets all three fields at once, without checking the name, header or width.
    ''' </summary>
    Public Sub New(pNomeCampo As String, pIntestazione As String, pLarghezza As Integer)
        mNomeCampo = pNomeCampo
        mIntestazione = pIntestazione
        mLarghezza = pLarghezza
    End Sub
End Class
