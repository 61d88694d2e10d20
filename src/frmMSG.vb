''' <summary>
''' Shows a modal message in one of three modes (OK with an opt-out checkbox, Yes/No, or a printing
''' screen), and the result comes back through Risposta. The caller sets properties such as Titolo,
''' Messaggio, Critico, PulsantePredefinito and the document fields, then calls LoadMsgOK,
''' LoadMsgYesNo or LoadSTAMPA, and then shows the form. Those calls set pTipo and call ViewMe,
''' which builds the controls. In print mode, ViewMe sets StartSTAMPA; activation or showing the
''' form then starts TimerSTART, whose Tick runs the print and reprint loop and closes the form
''' through the Yes or No handlers.
''' </summary>
Friend Class frmMSG
    Dim pTitolo As String
    Dim pMessaggio As String
    Dim pCritico As Boolean
    Dim pRisposta As Boolean
    Dim pTipoDoc As String
    Dim pNumDoc As Integer
    Dim pCliente As Integer
    ''' <summary>
    ''' Set only by ViewMe in print mode and cleared by frmMSG_Activated, so each LoadSTAMPA starts
    ''' at most one print run.
    ''' </summary>
    Dim StartSTAMPA As Boolean

    Private pTipo As TipoMSG
    ''' <summary>
    ''' Read only in frmMSG_Load for Yes/No mode: 1 favours the Yes button and 3 favours No; any
    ''' other value leaves the designer's defaults.
    ''' </summary>
    Private pPulsantePredefinito As Short
    ''' <summary>
    ''' When true, a Yes to the reprint prompt is recorded in RistampaMulti instead of printing
    ''' again inside this form.
    ''' </summary>
    Private pMultibolla As Boolean
    Private pRistampaMulti As Boolean
    ''' <summary>
    ''' Compared with NumDoc so that the reprint prompt is offered only when the printed document is
    ''' this one.
    ''' </summary>
    Private pUltimoDoc As Integer
    Public Property PulsantePredefinito() As Short
        Get
            Return pPulsantePredefinito
        End Get
        Set(ByVal Value As Short)
            pPulsantePredefinito = Value
        End Set
    End Property
    Public Property Multibolla() As Boolean
        Get
            Return pMultibolla
        End Get
        Set(ByVal Value As Boolean)
            pMultibolla = Value
        End Set
    End Property
    Public Property RistampaMulti() As Boolean
        Get
            Return pRistampaMulti
        End Get
        Set(ByVal Value As Boolean)
            pRistampaMulti = Value
        End Set
    End Property
    Public Property UltimoDoc() As Integer
        Get
            Return pUltimoDoc
        End Get
        Set(ByVal Value As Integer)
            pUltimoDoc = Value
        End Set
    End Property

    Friend hWndMSG As IntPtr

    Friend Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.Capture = True
        hWndMSG = FullScreen.GetCapture
        Me.Capture = False
        FullScreen.InitializeFullScreen(hWndMSG)
    End Sub


    Friend Property Titolo() As String
        Get
            Return pTitolo
        End Get
        Set(ByVal Value As String)
            pTitolo = Value
        End Set
    End Property

    Friend Property Messaggio() As String
        Get
            Return pMessaggio
        End Get
        Set(ByVal Value As String)
            pMessaggio = Value
        End Set
    End Property


    Friend Property Critico() As Boolean
        Get
            Return pCritico
        End Get
        Set(ByVal Value As Boolean)
            pCritico = Value
        End Set
    End Property


    ''' <summary>
    ''' The caller reads the outcome here after the form closes: true for Yes, OK without the
    ''' checkbox, or a successful print.
    ''' </summary>
    Friend Property Risposta() As Boolean
        Get
            Return pRisposta
        End Get
        Set(ByVal Value As Boolean)
            pRisposta = Value
        End Set
    End Property

    Friend Property TipoDoc() As String
        Get
            Return pTipoDoc
        End Get
        Set(ByVal Value As String)
            pTipoDoc = Value
        End Set
    End Property

    Friend Property NumDoc() As Integer
        Get
            Return pNumDoc
        End Get
        Set(ByVal Value As Integer)
            pNumDoc = Value
        End Set
    End Property

    Friend Property Cliente() As Integer
        Get
            Return pCliente
        End Get
        Set(ByVal Value As Integer)
            pCliente = Value
        End Set
    End Property

    Private Enum TipoMSG
        MsgOK = 1
        MsgYesNo = 2
        Stampa = 3
    End Enum

    Private Sub frmMSG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub
    ''' <summary>
    ''' pTipo is read here, so LoadMsgYesNo must run before the form first loads, or the
    ''' default-button styling is skipped.
    ''' </summary>
    Private Sub frmMSG_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If pTipo = TipoMSG.MsgYesNo Then
            ' With 1, Yes takes the first tab stop, is painted red and gets focus, while No takes
            ' the OK button's colour; 3 mirrors this for No.
            If pPulsantePredefinito = 1 Then
                cmdSI.TabIndex = 0
                cmdNO.BackColor = CmdOk.BackColor
                cmdSI.BackColor = Color.Red
                cmdNO.TabIndex = 1
                cmdSI.Focus()
            ElseIf pPulsantePredefinito = 3 Then
                cmdSI.BackColor = CmdOk.BackColor
                cmdSI.TabIndex = 1
                cmdNO.BackColor = Color.Red
                cmdNO.TabIndex = 0
                cmdNO.Focus()
            End If
        End If
    End Sub
    Private Sub frmMSG_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated, MyBase.VisibleChanged
        cApp.InfoTastiera(LantaviaTitolo1)
        ' StartSTAMPA is cleared before the timer starts, so later activations (for example, after
        ' a MessageBox closes) do not start printing again. Showing the form starts it too, as
        ' without a window manager (Xvfb) no form is ever activated.
        If pTipo = TipoMSG.Stampa And StartSTAMPA Then
            StartSTAMPA = False
            TimerSTART.Interval = 300
            TimerSTART.Enabled = True
        End If
    End Sub

    Friend Sub LoadMsgOK()
        ' The form is disabled while ViewMe rebuilds it, and the timer is stopped so a print run
        ' left from earlier use cannot tick during the rebuild.
        Me.Enabled = False
        TimerSTART.Enabled = False
        pTipo = TipoMSG.MsgOK
        Call ViewMe()
        Me.Enabled = True

    End Sub

    Friend Sub LoadMsgYesNo()
        Me.Enabled = False
        TimerSTART.Enabled = False
        pTipo = TipoMSG.MsgYesNo
        Call ViewMe()
        Me.Enabled = True
    End Sub

    Friend Sub LoadSTAMPA()
        Me.Enabled = False
        TimerSTART.Enabled = False
        pTipo = TipoMSG.Stampa
        Call ViewMe()
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' Sets the title, the message and the visible buttons for pTipo, and clears the opt-out
    ''' checkbox on every call.
    ''' </summary>
    Private Sub ViewMe()
        Me.Text = gAppName

        Me.cmbNoReview.Checked = False

        Select Case pTipo

            Case TipoMSG.MsgOK
                lTitolo.Font = New Font("Tahoma", 12, FontStyle.Bold)
                lTitolo.Text = pTitolo
                lblMessaggio.BackColor = Color.FromArgb(255, 255, 192)

                ' In OK mode, a message of exactly three pipe-separated parts, such as
                ' "Text|d1|d2" where both dates parse, is shown as "Text", a new line, then "Dal
                ' d1 al d2" using short dates. Any other part count, or a date that fails to
                ' parse, shows the raw text with its pipes. Messaggio must be set beforehand
                ' because Split is called on it.
                Dim msgDati As String() = pMessaggio.Split("|"c)

                If msgDati.Length = 3 Then
                    Dim ok As Boolean = True
                    Dim dataDa As DateTime
                    Dim dataA As DateTime

                    If IsDate(msgDati(1)) Then
                        dataDa = DateTime.Parse(msgDati(1))
                    Else
                        ok = False
                    End If
                    If IsDate(msgDati(2)) Then
                        dataA = DateTime.Parse(msgDati(2))
                    Else
                        ok = False
                    End If

                    If ok Then
                        lblMessaggio.Text = msgDati(0) & vbNewLine & "Dal " & dataDa.ToShortDateString() & " al " & dataA.ToShortDateString()
                    Else
                        lblMessaggio.Text = pMessaggio
                    End If
                Else
                    lblMessaggio.Text = pMessaggio
                End If



                lblMessaggio.Visible = True
                ' DoEvents lets the label repaint before the buttons are swapped.
                Application.DoEvents()
                cmdSI.Visible = False
                cmdNO.Visible = False
                CmdOk.Visible = True
                ' In OK mode the checkbox gets focus, so Enter toggles it through TastoPremuto
                ' rather than pressing a button.
                Me.cmbNoReview.Visible = True
                Me.cmbNoReview.Focus()
            Case TipoMSG.MsgYesNo
                lTitolo.Font = New Font("Tahoma", 14, FontStyle.Bold)
                lTitolo.Text = pTitolo

                ' Critico only changes the background colour, from pale yellow to bright yellow.
                If pCritico Then
                    lblMessaggio.BackColor = Color.Yellow
                Else
                    lblMessaggio.BackColor = Color.FromArgb(255, 255, 192)
                End If

                lblMessaggio.Text = pMessaggio
                lblMessaggio.Visible = True
                Application.DoEvents()
                cmdSI.Visible = True
                cmdNO.Visible = True
                cmbNoReview.Visible = False
                CmdOk.Visible = False
                cmdSI.Focus()

            Case TipoMSG.Stampa
                lTitolo.Font = New Font("Tahoma", 14, FontStyle.Bold)
                lTitolo.Text = "Stampa in corso..." & vbCrLf & "Attendere, prego"

                lblMessaggio.Text = ""
                lblMessaggio.Visible = False
                Application.DoEvents()
                cmdSI.Visible = False
                cmdNO.Visible = False
                CmdOk.Visible = False
                cmbNoReview.Visible = False
                ' The result starts as false, so the form reports failure until the print loop
                ' succeeds.
                pRisposta = False
                StartSTAMPA = True

        End Select

    End Sub

    ''' <summary>
    ''' The timer is stopped first so the loop runs only once per tick. copie counts successful
    ''' prints, and the last argument to Stampe.Stampa is true only while copie is 0. Example:
    ''' NumeroCopieStampa gives 2 and gNumeroCopie is above 0. The first print succeeds, copie
    ''' becomes 1, and 1 &lt; 2, so after a one-second pause it reprints without asking. The second
    ''' success makes copie 2, so the user is asked only if pUltimoDoc equals NumDoc and
    ''' gNoRistampaDocumenti is 0; otherwise the loop stops.
    ''' </summary>
    Private Sub TimerSTART_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerSTART.Tick
        Dim esito As Boolean
        Dim mainMsg As String
        TimerSTART.Enabled = False
        Dim copie As Integer = 0

        Dim response As DialogResult

        Do
            Try
                If copie = 0 Then
                    esito = Stampe.Stampa(pTipoDoc, pNumDoc, pCliente, True)
                Else
                    esito = Stampe.Stampa(pTipoDoc, pNumDoc, pCliente, False)
                End If
            Catch ex As Exception
                esito = False
                MessageBox.Show("STAMPA. Errore: " & ex.Message)
            End Try

            If esito Then
                copie += 1
                mainMsg = ""
            Else
                ' After a failure, copie jumps to the required count, so no automatic reprint
                ' follows. The prompt then starts with the failure warning, and the next attempt
                ' passes false because copie is no longer 0.
                copie = modDocumenti.NumeroCopieStampa(pTipoDoc)
                mainMsg = "Il documento risulta non essere stato stampato correttamente!" & vbNewLine & vbNewLine
            End If

            mainMsg &= "RISTAMPARE il documento?"

            If gNumeroCopie > 0 AndAlso copie < modDocumenti.NumeroCopieStampa(pTipoDoc) Then
                System.Threading.Thread.Sleep(1000)
                response = DialogResult.Yes
            Else
                If pUltimoDoc = pNumDoc And gNoRistampaDocumenti = 0 Then
                    response = MessageBox.Show(mainMsg, "Attenzione", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)

                    ' With Multibolla set, a Yes does not loop; it ends the loop with
                    ' RistampaMulti true so the caller can handle the reprint.
                    If response = DialogResult.Yes And pMultibolla Then
                        pRistampaMulti = True
                        response = DialogResult.No
                    Else
                        pRistampaMulti = False
                    End If
                Else
                    pRistampaMulti = False
                    response = DialogResult.No
                End If

            End If
            Application.DoEvents()
        Loop While response <> DialogResult.No

        ' The last attempt's result decides the close path: the Yes handler sets Risposta to true
        ' and the No handler sets it to false.
        If esito Then
            cmdSI_Click(Nothing, EventArgs.Empty)
        Else
            cmdNO_Click(Nothing, EventArgs.Empty)
        End If
    End Sub

    Private Sub frmMSG_KeyPress1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress, cmdSI.KeyPress, cmdNO.KeyPress, CmdOk.KeyPress, cmbNoReview.KeyPress
        Call TastoPremuto(e)
    End Sub

    ''' <summary>
    ''' The key character is cast to Keys by its code: Escape (27), Enter (13), "1" (49, Keys.D1)
    ''' and "2" (50, Keys.D2). Nothing happens unless gTastiera is set.
    ''' </summary>
    Private Sub TastoPremuto(ByRef e As System.Windows.Forms.KeyPressEventArgs)
        Dim Key As Keys
        If gTastiera Then
            Dim iKey As Integer = Asc(e.KeyChar)
            Key = CType(iKey, Keys)
            Select Case Key

                Case Is = Keys.Escape
                    e.Handled = True
                    ' Escape acts as OK only in OK mode. In Yes/No and print modes it is marked
                    ' handled and does nothing else.
                    If pTipo = TipoMSG.MsgOK Then
                        Call CmdOk_Click(Nothing, EventArgs.Empty)
                    Else
                        Key = 0
                    End If

                Case Is = Keys.Enter
                    If pTipo = TipoMSG.MsgOK Then
                        e.Handled = True
                        Me.cmbNoReview.Checked = Not Me.cmbNoReview.Checked
                    End If

                ' Typing 1 or 2 answers Yes or No directly, but only in Yes/No mode.
                Case Keys.D1
                    If pTipo = TipoMSG.MsgYesNo Then
                        pRisposta = True
                        Close()
                    End If

                Case Keys.D2
                    If pTipo = TipoMSG.MsgYesNo Then
                        pRisposta = False
                        Close()
                    End If

            End Select

        End If

    End Sub

    Private Sub cmdSI_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSI.Click
        pRisposta = True
        Close()
    End Sub

    Private Sub cmdNO_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNO.Click
        pRisposta = False
        Close()
    End Sub

    Private Sub CmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        ' A ticked opt-out checkbox turns OK into a false answer, which the caller receives
        ' through Risposta.
        If Me.cmbNoReview.Checked Then
            pRisposta = False
        Else
            pRisposta = True
        End If
        Close()
    End Sub

    ''' <summary>
    ''' The menu items reuse the Yes and No handlers, so they set Risposta the same way as the
    ''' buttons.
    ''' </summary>
    Private Sub MI1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI1.Click
        Call cmdSI_Click(Nothing, EventArgs.Empty)
    End Sub

    Private Sub MI2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI2.Click
        Call cmdNO_Click(Nothing, EventArgs.Empty)
    End Sub


End Class
