' Shows one customer's non-cancelled past purchases of one article in a grid, newest first, and
' closes on Escape or the grid's choose button. Load builds the query from IdCliente and
' IdArticolo, so the caller must set both before showing the form. CodArticolo and DesArticolo
' also fill the header text boxes as they are set.
Imports System
Imports System.Data.SqlServerCe

Public Class frmDettaglioArticolo

    Dim pIdCliente As Integer
    Dim pIdArticolo As Integer
    Dim pCodArticolo As String
    Dim pDesArticolo As String

#Region "Proprieta"
    Public Property IdCliente() As Integer
        Get
            Return pIdCliente
        End Get
        Set(ByVal value As Integer)
            pIdCliente = value
        End Set
    End Property

    Public Property IdArticolo() As Integer
        Get
            Return pIdArticolo
        End Get
        Set(ByVal value As Integer)
            pIdArticolo = value
        End Set
    End Property

    Public Property CodArticolo() As String
        Get
            Return pCodArticolo
        End Get
        Set(ByVal value As String)
            pCodArticolo = value
            cCodArticolo.Text = value
        End Set
    End Property

    Public Property DesArticolo() As String
        Get
            Return pDesArticolo
        End Get
        Set(ByVal value As String)
            pDesArticolo = value
            cDesArticolo.Text = value
        End Set
    End Property
#End Region

#Region "Procedure"
    Private Sub Chiudi()
        Me.Close()
    End Sub
#End Region


    Private Sub frmDettaglioArticolo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        cApp.InfoTastiera(LantaviaTitolo1)

        If e.KeyCode = Keys.Escape Then
            Chiudi()
        End If
    End Sub

    Private Sub frmDettaglioArticolo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LantaviaTitolo1.Titolo = "Dettaglio frequenti"

        LantaviaGriglia1.FattoreCorrezioneDPI = cApp(Me)

        LantaviaGriglia1.CartellaApplicazione = gAppPath

        ' The choose button is relabelled as exit because its handler below only closes the form.
        LantaviaGriglia1.btnScegli.Text = "Esci"

        ' The query also returns PercSconto4 to PercSconto6, which get no column entry here.
        Dim Cols As New List(Of ColonnaGriglia)
        Cols.Add(New ColonnaGriglia("DataAcquisto", "Data", 65))
        Cols.Add(New ColonnaGriglia("PrezzoAcquisto", "Prezzo", 60))
        Cols.Add(New ColonnaGriglia("QtaAcquisto", "Quant.", 60))
        Cols.Add(New ColonnaGriglia("PercSconto1", "Sc.1", 60))
        Cols.Add(New ColonnaGriglia("PercSconto2", "Sc.2", 60))
        Cols.Add(New ColonnaGriglia("PercSconto3", "Sc.3", 60))
        LantaviaGriglia1.Colonne = Cols

        ' The ids are joined in as integers, so IdCliente 12 and IdArticolo 345 give "IdCliente =
        ' 12 AND IdArticolo = 345". If either is left unset it is 0, and the filter then matches
        ' rows with id 0.
        LantaviaGriglia1.ComandoSQL = "SELECT DataAcquisto, PrezzoAcquisto, QtaAcquisto, PercSconto1, " &
                                 "PercSconto2, PercSconto3, PercSconto4, PercSconto5, PercSconto6 FROM DettaglioFrequenti " &
                                 "WHERE Annullato = 0 AND IdCliente = " & pIdCliente & " AND IdArticolo = " & pIdArticolo & " ORDER BY DataAcquisto DESC"
    End Sub

    ''' <summary>
    ''' Choosing a row has no effect beyond closing, so the grid is view-only.
    ''' </summary>
    Private Sub LantaviaGriglia1_EseguiPulsanteScegli(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaGriglia1.EseguiPulsanteScegli
        Chiudi()
    End Sub
End Class
