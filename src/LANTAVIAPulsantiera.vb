''' <summary>
''' Shows ten command buttons through a sliding window, three in a row when docked to the top of the
''' parent or four in a column when docked to its right, with arrow images to scroll the window.
''' Setting PulsantiAbilitati drives it: it records the parent's layout, has PreparaPulsanti dock
''' and size the bar, place the buttons and shift the parent's undocked controls, then has
''' MuoviPulsanti(0) show the first window. Arrow clicks call MuoviPulsanti with plus or minus one,
''' and button clicks are passed on as EseguiPulsanteNN events. A resize of the button panel checks
''' the primary screen's shape and, when it has turned, rebuilds the layout for the other
''' orientation, restoring each control's saved geometry by name. CorrezioneDPI and
''' CartellaApplicazione must be set before PulsantiAbilitati, because the layout and the image
''' loading read them.
''' </summary>
Public Class LANTAVIAPulsantiera
#Region " Eventi "

    ''' <summary>
    ''' Each event is raised from the Click of the button with the same number, with that button as
    ''' sender; the arrow images raise none of them.
    ''' </summary>
    Public Event EseguiPulsante01(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event EseguiPulsante02(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event EseguiPulsante03(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event EseguiPulsante04(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event EseguiPulsante05(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event EseguiPulsante06(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event EseguiPulsante07(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event EseguiPulsante08(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event EseguiPulsante09(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event EseguiPulsante10(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region

    ''' <summary>
    ''' True when the primary screen is wider than tall: the bar is docked right with a column of up
    ''' to four buttons. False: docked top with a row of up to three.
    ''' </summary>
    Private mOrizzontale As Boolean

    ''' <summary>
    ''' Set once PreparaPulsanti has moved the parent's controls; the panel's Resize handler clears
    ''' it on a change of orientation, so the parent is rearranged once per orientation.
    ''' </summary>
    Private mPosizionato As Boolean
    ''' <summary>
    ''' Window sizes: four buttons in the right-docked column, three in the top-docked row.
    ''' </summary>
    Private Const PULSANTI_VISIBILI_ORIZZONTALE As Integer = 4
    Private Const PULSANTI_VISIBILI_VERTICALE As Integer = 3
    Private Const POSIZIONE_VERTICALE As Integer = 4
    Private Const POSIZIONE_ORIZZONTALE As Integer = 2
    ''' <summary>
    ''' Unscaled pixel steps between button lefts in the row (63) and between button tops in the
    ''' column (42); every such value is multiplied by CorrezioneDPI.
    ''' </summary>
    Private Const DISTANZA_ORIZZONTALE As Integer = 63
    Private Const DISTANZA_VERTICALE As Integer = 42
    ''' <summary>
    ''' Unscaled height of the top-docked bar and width of the right-docked bar; 48 is also the
    ''' height of the band that parent controls are moved into or out of.
    ''' </summary>
    Private Const ALTEZZA_CONTROLLO As Integer = 48
    Private Const LARGHEZZA_CONTROLLO As Integer = 60


    ''' <summary>
    ''' Buttons in order: index 0 is btnUno and index 9 is btnDieci. It stays empty until
    ''' PreparaPulsanti first runs, and the Resize handler tests its Count for that.
    ''' </summary>
    Private ElencoPulsanti As New List(Of Button)
    ''' <summary>
    ''' One-based number of the first button in the window.
    ''' </summary>
    Private mPrimoPulsanteVisibile As Integer

    ''' <summary>
    ''' Saved geometry of the parent's undocked controls per layout: V for the top-docked bar, O for
    ''' the right-docked bar. Entries are matched by Name only.
    ''' </summary>
    Private mControlliV As New List(Of ValoriControllo)
    Private mControlliO As New List(Of ValoriControllo)

#Region " Proprieta' "

    Property CartellaApplicazione() As String
        Get
            Return mCartellaApplicazione
        End Get
        Set(ByVal value As String)
            mCartellaApplicazione = value
        End Set
    End Property

    ''' <summary>
    ''' Scale factor applied to every size and position. It also picks the arrow images, which exist
    ''' only for exactly 1, 1.333 and 2.
    ''' </summary>
    Property CorrezioneDPI() As Decimal
        Get
            Return mCorrezioneDPI
        End Get
        Set(ByVal value As Decimal)
            mCorrezioneDPI = value
        End Set
    End Property

    ''' <summary>
    ''' Number of buttons shown, counted from the first. Example: 6 with a right-docked bar shows
    ''' buttons 1 to 4 and the up and down arrows, and buttons 7 to 10 stay hidden.
    ''' </summary>
    Property PulsantiAbilitati() As Integer
        Get
            Return mPulsantiAbilitati
        End Get
        Set(ByVal value As Integer)
            mPulsantiAbilitati = value

            ' The portrait geometry must be recorded before PreparaPulsanti moves anything, so it
            ' can later be restored exactly.
            Me.SalvaPosizioneControlli()
            Me.PreparaPulsanti()

            ' Reset the window to the start; MuoviPulsanti(0) then hides and places the buttons.
            Me.mPrimoPulsanteVisibile = 1
            Me.MuoviPulsanti(0)
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the stored value, not the button's current Text. The other nine text
    ''' properties work the same way.
    ''' </summary>
    Public Property TestoPulsante01() As String
        Get
            Return mTestoPulsante01
        End Get
        Set(ByVal value As String)
            mTestoPulsante01 = value
            Me.btnUno.Text = value
        End Set
    End Property

    Public Property TestoPulsante02() As String
        Get
            Return mTestoPulsante02
        End Get
        Set(ByVal value As String)
            mTestoPulsante02 = value
            Me.btnDue.Text = value
        End Set
    End Property

    Public Property TestoPulsante03() As String
        Get
            Return mTestoPulsante03
        End Get
        Set(ByVal value As String)
            mTestoPulsante03 = value
            Me.btnTre.Text = value
        End Set
    End Property

    Public Property TestoPulsante04() As String
        Get
            Return mTestoPulsante04
        End Get
        Set(ByVal value As String)
            mTestoPulsante04 = value
            Me.btnQuattro.Text = value
        End Set
    End Property


    Public Property TestoPulsante05() As String
        Get
            Return mTestoPulsante05
        End Get
        Set(ByVal value As String)
            mTestoPulsante05 = value
            Me.btnCinque.Text = value
        End Set
    End Property

    Public Property TestoPulsante06() As String
        Get
            Return mTestoPulsante06
        End Get
        Set(ByVal value As String)
            mTestoPulsante06 = value
            Me.btnSei.Text = value
        End Set
    End Property

    Public Property TestoPulsante07() As String
        Get
            Return mTestoPulsante07
        End Get
        Set(ByVal value As String)
            mTestoPulsante07 = value
            Me.btnSette.Text = value
        End Set
    End Property

    Public Property TestoPulsante08() As String
        Get
            Return mTestoPulsante08
        End Get
        Set(ByVal value As String)
            mTestoPulsante08 = value
            Me.btnOtto.Text = value
        End Set
    End Property

    Public Property TestoPulsante09() As String
        Get
            Return mTestoPulsante09
        End Get
        Set(ByVal value As String)
            mTestoPulsante09 = value
            Me.btnNove.Text = value
        End Set
    End Property

    Public Property TestoPulsante10() As String
        Get
            Return mTestoPulsante10
        End Get
        Set(ByVal value As String)
            mTestoPulsante10 = value
            Me.btnDieci.Text = value
        End Set
    End Property

#End Region

    Private mTestoPulsante01 As String
    Private mTestoPulsante02 As String
    Private mTestoPulsante03 As String
    Private mTestoPulsante04 As String
    Private mTestoPulsante05 As String
    Private mTestoPulsante06 As String
    Private mTestoPulsante07 As String
    Private mTestoPulsante08 As String
    Private mTestoPulsante09 As String
    Private mTestoPulsante10 As String

    Private mPulsantiAbilitati As Integer
    Private mCartellaApplicazione As String
    Private mCorrezioneDPI As Decimal


    ''' <summary>
    ''' Docks and sizes the bar and moves the parent's other controls, only while mPosizionato is
    ''' False. Then it rebuilds ElencoPulsanti, loads the arrow images, sets arrow visibility and
    ''' gives the buttons a first placement, which MuoviPulsanti refines.
    ''' </summary>
    Private Sub PreparaPulsanti()
        Dim suOggetto As Control
        Dim chiave As ValoriControllo
        Dim Contatore As Integer

        'FORMATTA PER 3 O 4 PULSANTI VERTICALE O ORIZZONTALE
        If Not mPosizionato Then
            If mOrizzontale Then
                ' Docking is set before the loop over the parent's controls, so the bar itself
                ' fails the Dock = None test and is never moved.
                Me.Dock = DockStyle.Right
                Me.Width = LARGHEZZA_CONTROLLO * (mCorrezioneDPI)

                'Cambia il layout in verticale
                pnPulsanti.Width = LARGHEZZA_CONTROLLO * (mCorrezioneDPI)
                ' The panel sits under the up arrow. At scale 1 it is 42 * 4 = 168 pixels tall,
                ' room for four buttons.
                pnPulsanti.Top = (pbAlto.Height) + (2 * (mCorrezioneDPI * 4))
                pnPulsanti.Left = 0
                pnPulsanti.Height = (DISTANZA_VERTICALE * PULSANTI_VISIBILI_ORIZZONTALE) * (mCorrezioneDPI)

                'VISUALIZZA LE FRECCE IN ORIZZONTALE
                pbAlto.Top = 0
                pbAlto.Width = ((mCorrezioneDPI * 4) * 10)
                ' Centred in the bar: at scale 1 the arrow is 40 wide, so its Left is 30 - 20 =
                ' 10.
                pbAlto.Left = ((LARGHEZZA_CONTROLLO * (mCorrezioneDPI)) / 2) - (pbAlto.Width / 2)
                pbAlto.Height = ((mCorrezioneDPI * 4) * 5)
                pbBasso.Top = pnPulsanti.Bottom + CInt(2 * (mCorrezioneDPI * 1))
                pbBasso.Width = ((mCorrezioneDPI * 4) * 10)
                pbBasso.Left = ((LARGHEZZA_CONTROLLO * (mCorrezioneDPI)) / 2) - (pbBasso.Width / 2)
                pbBasso.Height = ((mCorrezioneDPI * 4) * 5)
                'SPOSTA TUTTO IL RESTO AL CONTRARIO
                suOggetto = Me.Parent
                suOggetto.Refresh()
                ' Only undocked controls are moved; docked ones follow the docking layout
                ' themselves.
                For Each suControllo As Control In suOggetto.Controls
                    If suControllo.Dock = DockStyle.None Then

                        chiave = New ValoriControllo(suControllo.Name)

                        ' A control seen in an earlier landscape layout gets back the geometry
                        ' computed then, so the shift below happens once per control name.
                        If mControlliO.IndexOf(chiave) > -1 Then
                            chiave = mControlliO(mControlliO.IndexOf(chiave))

                            suControllo.Top = chiave.Top
                            suControllo.Left = chiave.Left
                            suControllo.Width = chiave.Width
                            suControllo.Height = chiave.Height

                        Else


                            'SPOSTA TUTTI QUELLI PIU' IN BASSO
                            If Not ((suControllo.Anchor And LANTAVIAPosizioneControllo.Top) = LANTAVIAPosizioneControllo.Top) And suControllo.Top > CInt(ALTEZZA_CONTROLLO * (mCorrezioneDPI)) Then
                                ' The top bar of the portrait layout is gone, so controls below
                                ' its band move up by its height, 48 * scale (scale * 4 * 12).
                                suControllo.Top -= CInt((mCorrezioneDPI * 4) * 12)
                            End If

                            If ((suControllo.Anchor And LANTAVIAPosizioneControllo.Top) = LANTAVIAPosizioneControllo.Top) And (suControllo.Anchor And LANTAVIAPosizioneControllo.Bottom) = LANTAVIAPosizioneControllo.Bottom And suControllo.Top > CInt(ALTEZZA_CONTROLLO * (mCorrezioneDPI)) Then

                                ' A control anchored both top and bottom is moved up and made
                                ' taller by the same amount, so its bottom edge stays put.
                                suControllo.Top -= CInt((mCorrezioneDPI * 4) * 12)
                                suControllo.Height += CInt((mCorrezioneDPI * 4) * 12)
                            End If


                            'SISTEMA L'ELEVAZIONE ORIZZONTALE
                            If (suControllo.Anchor And LANTAVIAPosizioneControllo.Left) = LANTAVIAPosizioneControllo.Left And (suControllo.Anchor And LANTAVIAPosizioneControllo.Right) = LANTAVIAPosizioneControllo.Right Then
                                ' 62 * scale is the 60-wide bar plus a gap of 2. At scale 1.333
                                ' this is 79.98 + 2.666, which CInt turns into 83.
                                suControllo.Width -= CInt(((mCorrezioneDPI * 4) * 15) + ((mCorrezioneDPI * 1) * 2))
                            End If

                            If ((suControllo.Anchor And LANTAVIAPosizioneControllo.Left) <> LANTAVIAPosizioneControllo.Left) Then
                                ' Controls not anchored left are moved left by the same 62 * scale
                                ' to clear the right-docked bar.
                                suControllo.Left -= CInt(((mCorrezioneDPI * 4) * 15) + ((mCorrezioneDPI * 1) * 2))
                            End If

                            ' The position after the shift is recorded, so the next switch to
                            ' landscape restores it.
                            mControlliO.Add(New ValoriControllo(suControllo.Name, suControllo.Left, suControllo.Top, suControllo.Width, suControllo.Height))

                        End If
                    End If
                Next

            Else
                ' Portrait layout: a bar 48 * scale tall across the top, with left and right
                ' arrows around the panel.
                Me.Dock = DockStyle.Top
                Me.Height = 48 * (mCorrezioneDPI)

                'Cambia il layout in orizzonatle
                pbSinistra.Top = 4 * (mCorrezioneDPI)
                pbSinistra.Width = 20 * (mCorrezioneDPI)
                pbSinistra.Left = 3 * (mCorrezioneDPI)
                pbSinistra.Height = 40 * (mCorrezioneDPI)

                ' At scale 1 the panel is 63 * 3 = 189 wide, its Left is 3 + 20 + 2 = 25, and the
                ' right arrow starts at 25 + 189 + 2 = 216.
                pnPulsanti.Width = DISTANZA_ORIZZONTALE * (mCorrezioneDPI) * PULSANTI_VISIBILI_VERTICALE
                pnPulsanti.Top = 0
                pnPulsanti.Left = pbSinistra.Left + pbSinistra.Width + (2 * (mCorrezioneDPI))
                pnPulsanti.Height = (ALTEZZA_CONTROLLO) * (mCorrezioneDPI)

                pbDestra.Top = 4 * (mCorrezioneDPI)
                pbDestra.Width = 20 * (mCorrezioneDPI)
                pbDestra.Left = pnPulsanti.Left + pnPulsanti.Width + CInt(2 * (mCorrezioneDPI))
                pbDestra.Height = 40 * (mCorrezioneDPI)

                'SPOSTA TUTTO IL RESTO AL CONTRARIO
                suOggetto = Me.Parent
                suOggetto.Refresh()
                For Each suControllo As Control In suOggetto.Controls
                    If suControllo.Dock = DockStyle.None Then

                        chiave = New ValoriControllo(suControllo.Name)

                        ' Entries written by SalvaPosizioneControlli restore the designer layout.
                        ' Because IndexOf returns the first match, the earliest record for a name
                        ' is the one used.
                        If mControlliV.IndexOf(chiave) > -1 Then
                            chiave = mControlliV(mControlliV.IndexOf(chiave))

                            suControllo.Top = chiave.Top
                            suControllo.Left = chiave.Left
                            suControllo.Width = chiave.Width
                            suControllo.Height = chiave.Height

                        Else


                            'SPOSTA TUTTI QUELLI PIU' IN BASSO
                            If Not ((suControllo.Anchor And LANTAVIAPosizioneControllo.Top) = LANTAVIAPosizioneControllo.Top) And suControllo.Top > CInt(ALTEZZA_CONTROLLO * (mCorrezioneDPI)) Then
                                ' These steps apply the landscape shifts in the opposite
                                ' direction, for controls that have no portrait record.
                                suControllo.Top += CInt((mCorrezioneDPI * 4) * 12)
                            End If

                            If (suControllo.Anchor And LANTAVIAPosizioneControllo.Top) = LANTAVIAPosizioneControllo.Top And (suControllo.Anchor And LANTAVIAPosizioneControllo.Bottom) = LANTAVIAPosizioneControllo.Bottom And suControllo.Top < CInt(ALTEZZA_CONTROLLO * (mCorrezioneDPI)) Then

                                suControllo.Top += CInt((mCorrezioneDPI * 4) * 12)
                                suControllo.Height -= CInt((mCorrezioneDPI * 4) * 12)
                            End If


                            'SISTEMA L'ELEVAZIONE ORIZZONTALE
                            If (suControllo.Anchor And LANTAVIAPosizioneControllo.Left) = LANTAVIAPosizioneControllo.Left And (suControllo.Anchor And LANTAVIAPosizioneControllo.Right) = LANTAVIAPosizioneControllo.Right Then
                                suControllo.Width += CInt(((mCorrezioneDPI * 4) * 15) + ((mCorrezioneDPI * 1) * 2))
                            End If

                            If ((suControllo.Anchor And LANTAVIAPosizioneControllo.Left) <> LANTAVIAPosizioneControllo.Left) Then
                                suControllo.Left += CInt(((mCorrezioneDPI * 4) * 15) + ((mCorrezioneDPI * 1) * 2))
                            End If

                            ' Recorded so the next switch back to portrait restores this geometry.
                            mControlliV.Add(New ValoriControllo(suControllo.Name, suControllo.Left, suControllo.Top, suControllo.Width, suControllo.Height))
                        End If
                    End If
                Next
            End If
            ' Cleared only by the panel's Resize handler, so later calls through PulsantiAbilitati
            ' leave the parent's controls alone.
            mPosizionato = True
        End If

        Me.TabStop = False

        'prepara array
        ElencoPulsanti.Clear()
        ' The order here sets the index used by MuoviPulsanti: button number n is ElencoPulsanti(n
        ' - 1).
        ElencoPulsanti.Add(Me.btnUno)
        ElencoPulsanti.Add(Me.btnDue)
        ElencoPulsanti.Add(Me.btnTre)
        ElencoPulsanti.Add(Me.btnQuattro)
        ElencoPulsanti.Add(Me.btnCinque)
        ElencoPulsanti.Add(Me.btnSei)
        ElencoPulsanti.Add(Me.btnSette)
        ElencoPulsanti.Add(Me.btnOtto)
        ElencoPulsanti.Add(Me.btnNove)
        ElencoPulsanti.Add(Me.btnDieci)

        'SCALA STANDARD
        If mCorrezioneDPI = 1 Then
            ' The scale is compared with exact values. For example, 1.25 matches none of them and
            ' goes to the message below.
            pbSinistra.Image = New Bitmap(IO.Path.Combine(mCartellaApplicazione, "Immagini", "FrecciaSx.png"))
            pbDestra.Image = New Bitmap(IO.Path.Combine(mCartellaApplicazione, "Immagini", "FrecciaDx.png"))
            pbAlto.Image = New Bitmap(IO.Path.Combine(mCartellaApplicazione, "Immagini", "FrecciaSu.png"))
            pbBasso.Image = New Bitmap(IO.Path.Combine(mCartellaApplicazione, "Immagini", "FrecciaGiu.png"))
        ElseIf mCorrezioneDPI = 2 Then
            pbSinistra.Image = New Bitmap(IO.Path.Combine(mCartellaApplicazione, "Immagini", "FrecciaSx192.png"))
            pbDestra.Image = New Bitmap(IO.Path.Combine(mCartellaApplicazione, "Immagini", "FrecciaDx192.png"))
            pbAlto.Image = New Bitmap(IO.Path.Combine(mCartellaApplicazione, "Immagini", "FrecciaSu192.png"))
            pbBasso.Image = New Bitmap(IO.Path.Combine(mCartellaApplicazione, "Immagini", "FrecciaGiu192.png"))
        ElseIf mCorrezioneDPI = 1.333 Then
            pbSinistra.Image = New Bitmap(IO.Path.Combine(mCartellaApplicazione, "Immagini", "FrecciaSx128.png"))
            pbDestra.Image = New Bitmap(IO.Path.Combine(mCartellaApplicazione, "Immagini", "FrecciaDx128.png"))
            pbAlto.Image = New Bitmap(IO.Path.Combine(mCartellaApplicazione, "Immagini", "FrecciaSu128.png"))
            pbBasso.Image = New Bitmap(IO.Path.Combine(mCartellaApplicazione, "Immagini", "FrecciaGiu128.png"))
        Else
            ' The message is shown at each call, and the arrows keep whatever image they had.
            MsgBox("Mancano le immagini per questa risoluzione: " & mCorrezioneDPI.ToString, 48, "Pulsantiera")
        End If

        If mOrizzontale Then
            ' Arrows appear only when more buttons are enabled than fit in the window. For
            ' example, 4 shows none in the column and left and right arrows in the row.
            If mPulsantiAbilitati > PULSANTI_VISIBILI_ORIZZONTALE Then
                pbSinistra.Visible = False
                pbDestra.Visible = False
                pbAlto.Visible = True
                pbBasso.Visible = True
            Else
                pbSinistra.Visible = False
                pbDestra.Visible = False
                pbAlto.Visible = False
                pbBasso.Visible = False
            End If
        Else
            If mPulsantiAbilitati > PULSANTI_VISIBILI_VERTICALE Then
                pbSinistra.Visible = True
                pbDestra.Visible = True
                pbAlto.Visible = False
                pbBasso.Visible = False

            Else
                pbSinistra.Visible = False
                pbDestra.Visible = False
                pbAlto.Visible = False
                pbBasso.Visible = False
            End If
        End If

        ' Every one of the ten buttons is hidden or shown here and given a position, including
        ' those that MuoviPulsanti will hide again.
        For Contatore = 0 To 9
            If Contatore < mPulsantiAbilitati Then
                ElencoPulsanti(Contatore).Visible = True
            Else
                ElencoPulsanti(Contatore).Visible = False
            End If

            If mOrizzontale Then
                ElencoPulsanti(Contatore).Top = Contatore * (DISTANZA_VERTICALE * (mCorrezioneDPI))
                ' Centring 58 * scale in 60 * scale leaves Left at 30 - 29 = 1 * scale.
                ElencoPulsanti(Contatore).Width = 58 * (mCorrezioneDPI)
                ElencoPulsanti(Contatore).Left = ((LARGHEZZA_CONTROLLO * (mCorrezioneDPI)) / 2) - (ElencoPulsanti(Contatore).Width / 2)

            Else
                ElencoPulsanti(Contatore).Top = 4 * (mCorrezioneDPI)
                ' At scale 1 the third button (index 2) gets Left = 2 + 2 * 63 = 128.
                ElencoPulsanti(Contatore).Left = (2 * (mCorrezioneDPI)) + (Contatore * (DISTANZA_ORIZZONTALE * (mCorrezioneDPI)))

            End If
        Next
    End Sub

    ''' <summary>
    ''' Moves the window by Movimento, a step of 1, -1 or 0 from the callers shown, then hides the
    ''' buttons outside it and places the rest from the window's first slot.
    ''' </summary>
    Private Sub MuoviPulsanti(ByVal Movimento As Integer)
        Dim PulsantiSuSchermo, ultimoPulsante As Integer

        PulsantiSuSchermo = PULSANTI_VISIBILI_VERTICALE
        If mOrizzontale Then PulsantiSuSchermo = PULSANTI_VISIBILI_ORIZZONTALE
        ' With fewer enabled buttons than slots, the window shrinks to the enabled count. With
        ' zero, every button ends up hidden.
        If mPulsantiAbilitati < PulsantiSuSchermo Then PulsantiSuSchermo = mPulsantiAbilitati

        ' Only the step below the start is corrected, from 0 back to 1, so pressing up or left on
        ' the first window changes nothing.
        mPrimoPulsanteVisibile += Movimento

        'limiti
        If mPrimoPulsanteVisibile = 0 Then mPrimoPulsanteVisibile = 1

        'limiti visibilita
        ultimoPulsante = 0
        If mOrizzontale Then
            ' The last button is first + 3 in the column (four slots) or first + 2 in the row
            ' (three slots).
            ultimoPulsante = mPrimoPulsanteVisibile + 3
        Else
            ultimoPulsante = mPrimoPulsanteVisibile + 2
        End If

        ' Capped at the enabled count, so buttons past it never show.
        If ultimoPulsante > mPulsantiAbilitati Then ultimoPulsante = mPulsantiAbilitati


        'CASO SPECIALE FINE ELENCO
        If mPrimoPulsanteVisibile > ultimoPulsante - (PulsantiSuSchermo - 1) Then
            ' Keeps the window full at the end of the list. Example in the column with 6 enabled
            ' and first = 3: down makes first 4, last becomes 7 and is capped to 6, and 4 > 6 - 3,
            ' so first goes back to 3 and buttons 3 to 6 stay shown.
            mPrimoPulsanteVisibile -= 1
        End If

        ' Button numbers here are one-based, hence the Contatore - 1 index.
        For Contatore = 1 To 10
            If Contatore < mPrimoPulsanteVisibile Then
                ElencoPulsanti(Contatore - 1).Visible = False
                Continue For
            End If

            If Contatore > ultimoPulsante Then
                ElencoPulsanti(Contatore - 1).Visible = False
                Continue For
            End If

            'SE ARRIVA QUI VUOLI DIRE CHE IL PULSANTE DOVRà ESSERE VISIBILE
            ElencoPulsanti(Contatore - 1).Visible = True
            If mOrizzontale Then
                ' Positions are counted from the window's first slot. In the row at scale 1, with
                ' first = 2, button 3 gets Left = 2 + 63 = 65.
                ElencoPulsanti(Contatore - 1).Top = (Contatore - mPrimoPulsanteVisibile) * (DISTANZA_VERTICALE * (mCorrezioneDPI))
                ElencoPulsanti(Contatore - 1).Left = ((LARGHEZZA_CONTROLLO * (mCorrezioneDPI)) / 2) - (ElencoPulsanti(Contatore - 1).Width / 2)
            Else
                ElencoPulsanti(Contatore - 1).Top = 4 * (mCorrezioneDPI)
                ElencoPulsanti(Contatore - 1).Left = (2 * (mCorrezioneDPI)) + ((Contatore - mPrimoPulsanteVisibile) * (DISTANZA_ORIZZONTALE * (mCorrezioneDPI)))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Right and down both move the window one button forward; only one pair of arrows is visible
    ''' in each layout.
    ''' </summary>
    Private Sub pbDestra_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbDestra.Click, pbBasso.Click
        MuoviPulsanti(1)
    End Sub

    ''' <summary>
    ''' Left and up move the window one button back.
    ''' </summary>
    Private Sub pbSinistra_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbSinistra.Click, pbAlto.Click
        MuoviPulsanti(-1)
    End Sub

    ''' <summary>
    ''' The button itself is passed on as sender, so handlers can read its Text. The nine handlers
    ''' below follow the same pattern.
    ''' </summary>
    Private Sub btnUno_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUno.Click
        RaiseEvent EseguiPulsante01(sender, e)
    End Sub

    Private Sub btnDue_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDue.Click
        RaiseEvent EseguiPulsante02(sender, e)
    End Sub

    Private Sub btnTre_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTre.Click
        RaiseEvent EseguiPulsante03(sender, e)
    End Sub

    Private Sub btnQuattro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnQuattro.Click
        RaiseEvent EseguiPulsante04(sender, e)
    End Sub

    Private Sub btnCinque_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCinque.Click
        RaiseEvent EseguiPulsante05(sender, e)
    End Sub

    Private Sub btnSei_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSei.Click
        RaiseEvent EseguiPulsante06(sender, e)
    End Sub

    Private Sub btnSette_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSette.Click
        RaiseEvent EseguiPulsante07(sender, e)
    End Sub

    Private Sub btnOtto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOtto.Click
        RaiseEvent EseguiPulsante08(sender, e)
    End Sub

    Private Sub btnNove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNove.Click
        RaiseEvent EseguiPulsante09(sender, e)
    End Sub

    Private Sub btnDieci_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDieci.Click
        RaiseEvent EseguiPulsante10(sender, e)
    End Sub


    ''' <summary>
    ''' Compares the primary screen's width and height, not the form's. The layout is rebuilt only
    ''' when the orientation differs from mOrizzontale.
    ''' </summary>
    Private Sub pnPulsanti_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnPulsanti.Resize
        If Not mOrizzontale Then
            If Screen.PrimaryScreen.Bounds.Width > Screen.PrimaryScreen.Bounds.Height Then
                ' The flag is changed before the rebuild, so Resize events raised by
                ' PreparaPulsanti resizing this panel find nothing to change.
                mOrizzontale = True
                ' Before PulsantiAbilitati has been set, only the flag changes, and the first
                ' layout uses it.
                If ElencoPulsanti.Count > 0 Then
                    mPosizionato = False
                    PreparaPulsanti()
                    ' The current window is kept and then checked against the new window size.
                    MuoviPulsanti(0)
                End If
                ' The state is already landscape, so the portrait check below has nothing to do.
                Exit Sub
            End If
        End If


        If mOrizzontale Then
            If Screen.PrimaryScreen.Bounds.Width <= Screen.PrimaryScreen.Bounds.Height Then
                mOrizzontale = False
                If ElencoPulsanti.Count > 0 Then
                    mPosizionato = False
                    PreparaPulsanti()
                    MuoviPulsanti(0)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The buttons are inside pnPulsanti and follow its Enabled state, so this and Disabilita turn
    ''' them on and off together.
    ''' </summary>
    Public Sub Abilita()
        pnPulsanti.Enabled = True
    End Sub

    Public Sub Disabilita()
        pnPulsanti.Enabled = False
    End Sub

    ''' <summary>
    ''' Button sets by name: the value is the number of buttons enabled.
    ''' </summary>
    Public Enum enumBTNa
        ''' <summary>
        ''' Used as a count for PulsantiAbilitati. 3 fits both windows, so no arrows are shown in
        ''' either layout.
        ''' </summary>
        btn_1_ESCI_2_SALVA_3_RIPR = 3
    End Enum

    ''' <summary>
    ''' Records the parent's undocked controls only in portrait. Each call appends, so one name can
    ''' have several entries, and the earliest wins in lookups.
    ''' </summary>
    Private Sub SalvaPosizioneControlli()
        If mOrizzontale Then Exit Sub

        For Each suControllo As Control In Parent.Controls
            If suControllo.Dock = DockStyle.None Then
                mControlliV.Add(New ValoriControllo(suControllo.Name, suControllo.Left, suControllo.Top, suControllo.Width, suControllo.Height))
            End If
        Next
    End Sub

End Class

''' <summary>
''' Sides of a control that follow the parent, with the values of AnchorStyles so that the two
''' combine.
''' </summary>
<Flags()> _
Public Enum LANTAVIAPosizioneControllo
    None = 0
    Top = 1
    Bottom = 2
    Left = 4
    Right = 8
End Enum

''' <summary>
''' Geometry of a control of the parent form, recorded by name. Two entries with the same Name are
''' equal, so a list of them is searched with a key made of the name alone.
''' </summary>
Public Class ValoriControllo
    ''' <summary>
    ''' Name is the only field that Equals and GetHashCode compare; the four sizes are carried data.
    ''' </summary>
    Public Name As String
    Public Left As Integer
    Public Top As Integer
    Public Width As Integer
    Public Height As Integer

    Public Sub New(ByVal Name As String)
        Me.Name = Name
    End Sub

    Public Sub New(ByVal Name As String, ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer)
        Me.New(Name)
        Me.Left = Left
        Me.Top = Top
        Me.Width = Width
        Me.Height = Height
    End Sub

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' List.IndexOf calls this method, which is why a key built from the name alone finds a
        ' full record. VB string = treats Nothing as "", so unnamed controls all match the same
        ' entry.
        Return TypeOf obj Is ValoriControllo AndAlso CType(obj, ValoriControllo).Name = Name
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Nothing is hashed as "", matching Equals, which treats Nothing and "" as equal.
        Return If(Name, "").GetHashCode()
    End Function
End Class
