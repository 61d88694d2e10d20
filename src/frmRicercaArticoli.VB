Public Class frmRicercaArticoli

    Private pTipoDocumento As String
    Friend Property TipoDocumento() As String
        Get
            Return pTipoDocumento
        End Get
        Set(ByVal value As String)
            pTipoDocumento = value
        End Set
    End Property
    Private pNumDoc As Integer
    Friend Property NumDoc() As Integer
        Get
            Return pNumDoc
        End Get
        Set(ByVal value As Integer)
            pNumDoc = value
        End Set
    End Property

    Private pCliente As Integer
    Friend Property Cliente() As Integer
        Get
            Return pCliente
        End Get
        Set(ByVal value As Integer)
            pCliente = value
        End Set
    End Property
    Private pTabella As String
    Friend Property Tabella() As String
        Get
            Return pTabella
        End Get
        Set(ByVal value As String)
            pTabella = value
        End Set
    End Property
    Private pCatArt1 As Integer
    Friend Property CatArt1() As Integer
        Get
            Return pCatArt1
        End Get
        Set(ByVal value As Integer)
            pCatArt1 = value
        End Set
    End Property
    Private pCatArt2 As Integer
    Friend Property CatArt2() As Integer
        Get
            Return pCatArt2
        End Get
        Set(ByVal value As Integer)
            pCatArt2 = value
        End Set
    End Property
    Private pCodCat1 As String
    Friend Property CodCat1() As String
        Get
            Return pCodCat1
        End Get
        Set(ByVal Value As String)
            pCodCat1 = Value
        End Set
    End Property
    Private pCodCampagnaOmaggio As String
    Friend Property CodCampagnaOmaggio() As String
        Get
            Return pCodCampagnaOmaggio
        End Get
        Set(ByVal Value As String)
            pCodCampagnaOmaggio = Value
        End Set
    End Property
    Private pTipoCampagna As String
    Friend Property TipoCampagna() As String
        Get
            Return pTipoCampagna
        End Get
        Set(ByVal Value As String)
            pTipoCampagna = Value
        End Set
    End Property
    'Variabili legate ad input/output
    '- Tipo Documento - I
    '- NumDoc - I

    Private pSegno As Char
    Friend Property Segno() As Char
        Get
            Return pSegno
        End Get
        Set(ByVal value As Char)
            pSegno = value
        End Set
    End Property

    '******************************************************************
    'LoadMe
    '******************************************************************
    Friend Sub LoadMe()
        Me.Enabled = False
        Me.LantaviaPulsantiera1.CartellaApplicazione = gAppPath
        Me.LantaviaPulsantiera1.CorrezioneDPI = cApp.DecimalScaleDPI(Me)
        Me.LantaviaPulsantiera1.PulsantiAbilitati = 9
        Me.LantaviaPulsantiera1.TestoPulsante01 = "Esci"
        Me.LantaviaPulsantiera1.TestoPulsante02 = "R.Cod."
        Me.LantaviaPulsantiera1.TestoPulsante03 = "Barcode"
        Me.LantaviaPulsantiera1.TestoPulsante04 = "Vendita"
        Me.LantaviaPulsantiera1.TestoPulsante05 = "Omaggio"
        Me.LantaviaPulsantiera1.TestoPulsante06 = "S.Merce"
        Me.LantaviaPulsantiera1.TestoPulsante07 = "R.Vend."
        Me.LantaviaPulsantiera1.TestoPulsante08 = "R.Non.V"
        Me.LantaviaPulsantiera1.TestoPulsante09 = "Reso"

        Me.cRicerca.Text = ""

        Me.loadDGTable()

        Me.Enabled = True
        Me.cRicerca.Focus()

    End Sub

    '******************************************************************
    'LoadDGTABLE
    '******************************************************************

    Private Sub loadDGTable()
        Dim SQLstr As String
        Dim vColonne As List(Of ColonnaGriglia)
        Dim cOrderBy As String
        Dim SQLWhere As String
        Dim loc_articoli_caricati As Boolean

        loc_articoli_caricati = SoloArticoliCaricati(pTipoDocumento)

        Select Case gRicercaArticoliDefault
            Case "CT"
                cOrderBy = "Codice"
            Case "DT"
                cOrderBy = "Descrizione"
            Case "CS"
                cOrderBy = "Codice"
            Case "BS"
                cOrderBy = "Descrizione"
        End Select

        Select Case pTabella

            Case "PRIORITARI"
                Me.Text = "Frequenti Cliente"
                SQLstr = "SELECT AC.Articolo, AC.Codice, AC.Descrizione, AC.Barcode, SUM(P." & gNomeCampo_FiltroArtCaricati & ") as TotQtaIniziale FROM Frequenti AC INNER JOIN Progressivi P ON P.Articolo = AC.Articolo WHERE AC.Cliente = " & pCliente & "GROUP BY AC.Articolo, AC.Codice, AC.Descrizione, AC.Barcode ORDER BY AC." & cOrderBy
                gClienteFrequenti = pCliente
            Case "ASSORTIMENTI"

                Me.Text = "Assortimento Cliente"
                If pCliente <> gClienteAssortimento Then
                    If loc_articoli_caricati Then
                        SQLstr = "SELECT AC.Articolo, AC.Codice, AC.Descrizione, AC.Barcode, SUM(P." & gNomeCampo_FiltroArtCaricati & ") as TotQtaIniziale FROM Assortimenti AC INNER JOIN Progressivi P ON P.Articolo = AC.Articolo WHERE AC.Cliente = " & pCliente & "GROUP BY AC.Articolo, AC.Codice, AC.Descrizione, AC.Barcode HAVING SUM(P." & gNomeCampo_FiltroArtCaricati & ") > 0 ORDER BY AC." & cOrderBy
                    Else
                        SQLstr = "SELECT AC.Articolo, AC.Codice, AC.Descrizione, AC.Barcode, SUM(P." & gNomeCampo_FiltroArtCaricati & ") as TotQtaIniziale FROM Assortimenti AC INNER JOIN Progressivi P ON P.Articolo = AC.Articolo WHERE AC.Cliente = " & pCliente & "GROUP BY AC.Articolo, AC.Codice, AC.Descrizione, AC.Barcode ORDER BY AC." & cOrderBy
                    End If


                    gClienteAssortimento = pCliente
                End If

            Case "CAMPAGNA"

                Me.Text = "Campagne Omaggi"
                If IsNothing(gDS.Tables(pTabella)) Then
                    SQLstr = "SELECT A.Articolo, A.Codice, A.Descrizione, A.Barcode, A.CategoriaArticolo1, A.CategoriaArticolo2, SUM(P." & gNomeCampo_FiltroArtCaricati & ") as TotQtaIniziale FROM Articoli A INNER JOIN Progressivi P ON P.Articolo = A.Articolo GROUP BY A.Articolo, A.Codice, A.Descrizione, A.Barcode, A.CategoriaArticolo1, A.CategoriaArticolo2 ORDER BY A." & cOrderBy
                End If

            Case "ListinoCliente"
                Me.Text = "Listino Cliente"

            Case "PromoScontiCliente"
                Me.Text = "Campagne Sconti"

            Case "ARTICOLI"

                Me.Text = "Articoli"
                SQLWhere = ""
                If pCatArt1 > 0 Then
                    SQLWhere = "A.CategoriaArticolo1 = " & pCatArt1
                End If
                If pCatArt2 > 0 Then
                    If SQLWhere <> "" Then SQLWhere = SQLWhere & " AND "
                    SQLWhere = SQLWhere & "A.CategoriaArticolo2 = " & pCatArt2
                End If
                If loc_articoli_caricati Then
                    If SQLWhere <> "" Then SQLWhere = SQLWhere & " AND "
                    SQLWhere = SQLWhere & "SUM(P." & gNomeCampo_FiltroArtCaricati & ") > 0 "
                End If

                If SQLWhere > "" Then

                    SQLstr = "SELECT A.Articolo, A.Codice, A.Descrizione, A.Barcode, A.CategoriaArticolo1, A.CategoriaArticolo2, SUM(P." & gNomeCampo_FiltroArtCaricati & ") as TotQtaIniziale FROM Articoli A INNER JOIN Progressivi P ON P.Articolo = A.Articolo GROUP BY A.Articolo, A.Codice, A.Descrizione, A.Barcode, A.CategoriaArticolo1, A.CategoriaArticolo2 HAVING " & SQLWhere & " ORDER BY A." & cOrderBy

                Else

                    SQLstr = "SELECT A.Articolo, A.Codice, A.Descrizione, A.Barcode, A.CategoriaArticolo1, A.CategoriaArticolo2, SUM(P." & gNomeCampo_FiltroArtCaricati & ") as TotQtaIniziale FROM Articoli A INNER JOIN Progressivi P ON P.Articolo = A.Articolo GROUP BY A.Articolo, A.Codice, A.Descrizione, A.Barcode, A.CategoriaArticolo1, A.CategoriaArticolo2 ORDER BY A." & cOrderBy

                End If

        End Select

        vColonne = New List(Of ColonnaGriglia)
        vColonne.Add(New ColonnaGriglia("Codice", "Codice", 60))
        vColonne.Add(New ColonnaGriglia("Descrizione", "Descrizione", -1))

        Me.LantaviaGriglia1.FattoreCorrezioneDPI = cApp.DecimalScaleDPI(Me)
        Me.LantaviaGriglia1.Colonne = vColonne
        Me.LantaviaGriglia1.ComandoSQL = SQLstr

    End Sub

    Private Sub Esci()
        CloseMe()
    End Sub

    Private Sub CloseMe()
        If Me.LantaviaTitolo1.TastieraAttiva Then
            Me.LantaviaTitolo1.AttivaTastiera()
        End If
        Me.Close()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante01(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante01
        Esci()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante02(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante02
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante03(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante03
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante04(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante04
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante05(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante05
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante06(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante06
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante07(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante07
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante08(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante08
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante09(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante09
    End Sub

    Private Sub cRicerca_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub TastoPremuto(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

    End Sub

    Private Sub cRicerca_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

    End Sub

    Private Sub Controls_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

    End Sub

    Private Sub cRicerca_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub cRicerca_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub frmRicercaArticoli_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    Private Sub frmRicercaArticoli_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If cApp.DecimalScaleDPI(Me) = 2D Then
            pbTasto.Image = New Bitmap(gAppPath & "\Immagini\Tasto64.png")
        ElseIf cApp.DecimalScaleDPI(Me) = 1D Then
            pbTasto.Image = New Bitmap(gAppPath & "\Immagini\Tasto32.png")
        Else
            pbTasto.Image = New Bitmap(gAppPath & "\Immagini\Tasto48.png")
        End If
    End Sub

    Private Sub Pulsanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub pbTasto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbTasto.Click
        Me.LantaviaTitolo1.AttivaTastiera()
    End Sub
End Class
