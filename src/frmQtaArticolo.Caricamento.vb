' Drives a quantity-entry form for one article row of a document, where the caller first sets the
' row context through the properties and then calls LoadMe. LoadMe either hands off to the lot
' helpers followed by AttivaForm, or runs the same setup inline. That setup builds a clDocumento
' from the document type and decides which price, VAT and discount controls show. It then calls
' ChgArticolo, may show and clear the article message, checks stock through CheckGiacenza, calls
' CalcTot and applies the agent's edit permissions. The p-prefixed fields are the state these
' steps share, and pInLoad stays True while the form is disabled during setup.
Imports System.Data.SqlClient
Imports System.Math
Imports System.Data.SqlServerCe


''' <summary>
''' help del 18/02/2009
''' </summary>
''' <remarks></remarks>
Partial Public Class frmQtaArticolo
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region " DichForm"
    ''' <summary>
    ''' Each property is a plain pass-through to its p-field, which LoadMe, AttivaForm and the other
    ''' form methods read; callers set them before LoadMe, and DocumentoRiga = -1 marks a new row.
    ''' </summary>
    Friend Overloads Property FormCalled() As Boolean
        Set(ByVal Value As Boolean)
            pFormCalled = Value
        End Set
        Get
            Return pFormCalled
        End Get
    End Property
    Friend Overloads Property TipoDocumento() As String
        Set(ByVal Value As String)
            pTipoDocumento = Value
        End Set
        Get
            Return pTipoDocumento
        End Get
    End Property
    Friend Overloads Property NumDoc() As Integer
        Set(ByVal Value As Integer)
            pNumDoc = Value
        End Set
        Get
            Return pNumDoc
        End Get
    End Property
    Friend Overloads Property Cliente() As Integer
        Set(ByVal Value As Integer)
            pCliente = Value
        End Set
        Get
            Return pCliente
        End Get
    End Property
    Friend Overloads Property DocumentoRiga() As Integer
        Set(ByVal Value As Integer)
            pDocumentoRiga = Value
        End Set
        Get
            Return pDocumentoRiga
        End Get
    End Property
    Friend Overloads Property CausaleRiga() As Char
        Set(ByVal Value As Char)
            pCausaleRiga = Value
        End Set
        Get
            Return pCausaleRiga
        End Get
    End Property
    Friend Overloads Property Articolo() As Integer
        Set(ByVal Value As Integer)
            pArticolo = Value
        End Set
        Get
            Return pArticolo
        End Get
    End Property
    Friend Overloads Property CodArticolo() As String
        Set(ByVal Value As String)
            pCodArticolo = Value
        End Set
        Get
            Return pCodArticolo
        End Get
    End Property
    Friend Overloads Property DesArticolo() As String
        Set(ByVal Value As String)
            pDesArticolo = Value
        End Set
        Get
            Return pDesArticolo
        End Get
    End Property
    Friend Overloads Property Lotto() As String
        Set(ByVal Value As String)
            pLotto = Value
        End Set
        Get
            Return pLotto
        End Get
    End Property
    Friend Overloads Property Qta() As Decimal
        Set(ByVal Value As Decimal)
            pQta = Value
        End Set
        Get
            Return pQta
        End Get
    End Property
    Friend Overloads Property ModificaRiga() As Boolean
        Set(ByVal Value As Boolean)
            pModificaRiga = Value
        End Set
        Get
            Return pModificaRiga
        End Get
    End Property
    Friend Overloads Property CampagnaOmaggio() As String
        Set(ByVal Value As String)
            pCampagnaOmaggio = Value
        End Set
        Get
            Return pCampagnaOmaggio
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Each key press passes the title control to cApp.InfoTastiera, the same call the Activated
    ''' handler makes.
    ''' </summary>
    Private Sub frmQtaArticolo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Call cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    ''' <summary>
    ''' formQtaArticolo is set here on Load, and the Activated handler hands it to msgWindow.Sender,
    ''' so activation relies on Load having run first.
    ''' </summary>
    Private Sub frmQtaArticolo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' DESCRIZIONE:   Assegna a formQtaArticolo il riferimento al form specifico
        formQtaArticolo = Me
    End Sub

    ''' <summary>
    ''' Every activation hides the keypad control and repaints before refreshing the keyboard info
    ''' in the title.
    ''' </summary>
    Private Sub frmQtaArticolo_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        msgWindow.Sender = formQtaArticolo
        LantaviaTastierino1.Visible = False
        Me.Refresh()
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    ''' <summary>
    ''' Returns True when the form is ready for input, and False when the document type check fails,
    ''' ChgArticolo fails, or the stock check fails for a row causal that is not exempt.
    ''' </summary>
    Friend Function LoadMe() As Boolean
        Dim vQtaDisp As Decimal
        Dim i As Integer
        Dim sSQL, Msg As String
        Dim bVisPrezzi As Boolean
        Dim bVisArr() As Boolean


        ' Only gGestioneLotti = 1 takes the lot path; any other value runs the inline setup below,
        ' which matches AttivaForm except that it always shows the article message.
        If gGestioneLotti = 1 Then
            ' A row number of -1 means the caller is adding a row; any other value is treated as
            ' an existing row to edit.
            If pDocumentoRiga = -1 Then
                ' Aggiunta di una nuova riga
                Call GestioneLotti()
                LoadMe = AttivaForm()
                ' The lot combo is enabled only after AttivaForm returns, so a new row can still
                ' choose its lot.
                cbLotti.Enabled = True
            Else
                ' Modifica di una riga
                Call GestioneLottiModifica()
                ' For an edited row the lot combo is fixed to the row's lot and locked.
                ' AttivaForm(True) is used so the stored item message is not shown again.
                If pGestioneLotto = 1 Then cbLotti.SelectedIndex = Lotti.FindIndex(Function(l) l.lLotto.Trim = Trim(Me.Lotto))
                cbLotti.Enabled = False
                LoadMe = AttivaForm(True)
            End If
        Else

            ' ReDim with upper bound 2 gives three flags, indices 0 to 2, one for each discount
            ' field.
            ReDim bVisArr(2)
            ' Tab order comes from globals, so the field sequence is configured outside the form.
            cQuantita.TabIndex = gTabIndexQuantita
            cPrezzoUnitario.TabIndex = gTabIndexPrezzo
            cPercSconto1.TabIndex = gTabIndexSconto1
            cPercSconto2.TabIndex = gTabIndexSconto2
            cPercSconto3.TabIndex = gTabIndexSconto3
            cmdConferma.TabIndex = gTabIndexConferma
            cmdCancel.TabIndex = gTabIndexAnnulla

            ' The form stays disabled and pInLoad stays True until the end of the successful path,
            ' where both are restored.
            Me.Enabled = False
            pInLoad = True

            ' pGestioneLotto is reset before ChgArticolo runs, and the focus choice at the end
            ' reads whatever value it holds by then.
            pGestioneLotto = 0

            ' Price list and header discount are copied from the current customer each time the
            ' form loads.
            pListino = gCliente.ListinoCliente
            pScontoTesta = gCliente.ScontoTesta
            pFromScanner = False

            ' pBC is cleared and pFromScanner is set to False so the row starts without data left
            ' over from a previous use.
            Utility.Azzera_structureBC(pBC)

            cmdConferma.Enabled = True

            lblSegnoPiu.Visible = False
            lblInfo.Text = ""

            bVisPrezzi = True

            ' With no document type, confirmation is disabled, the lot fields are hidden and
            ' cleared, and valorisation and VAT are switched off; pClDocumento is not rebuilt in
            ' this branch.
            If pTipoDocumento = "" Then
                cmdConferma.Enabled = False
                lLotto.Visible = False
                cLotto.Visible = False
                pLotto = ""
                pTipoValorizzazione = ""
                pGestioneIVA = False
            Else
                pClDocumento = New clDocumento(pTipoDocumento)

                If pClDocumento Is Nothing Then
                    MessageBox.Show("Tipo documento '" + pTipoDocumento + "' non definito!", "ATTENZIONE", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    CloseMe(False)
                    Return False
                End If


                ' Valorisation mode and VAT handling come from the document definition and drive
                ' the labels and the gross-value visibility below.
                pTipoValorizzazione = pClDocumento.pTipoValorizzazione
                pGestioneIVA = pClDocumento.pGestioneIVA

                ' For warehouse documents, lblInfo gets the document description on a second line;
                ' later, a non-empty lblInfo is what makes panelInfo visible when prices are
                ' hidden.
                If pClDocumento.pDocMagazzino Then
                    lblInfo.Text = vbCrLf + pClDocumento.pDescrizione.TrimEnd
                    ' The plus-sign label shows only when the row causal equals
                    ' gCausaleRiga(7).TipoRiga and the document type matches the sigla of entry 11
                    ' or 12.
                    If pCausaleRiga = gCausaleRiga(7).TipoRiga And (pTipoDocumento = gTipoDocumento(11).Sigla Or _
                        pTipoDocumento = gTipoDocumento(12).Sigla) Then
                        lblSegnoPiu.Visible = True
                    End If
                End If

                bVisPrezzi = pClDocumento.pVisualizzaPrezzi

            End If

            ' A row with causal gCausaleRiga(3) never shows prices, whatever the document says.
            If pCausaleRiga = gCausaleRiga(3).TipoRiga Then bVisPrezzi = False

            ' per gli impegni/ordini non si visualizzano i due campi Prezzo, Netto, IVA e LOrdo
            If pTipoDocumento = "E" Or pTipoDocumento = "O" Then
                bVisPrezzi = False
                ' For E and O documents, the promo label is repurposed as "Nome/Conto".
                lPromo.Text = "Nome/Conto"
            End If


            ' Discount campaigns apply only for a customer code above zero; a code of 0 or below
            ' turns them off.
            pApplicaCampagneSconti = (pCliente > 0)

            ' Vellavia: Valore netto e lordo in fase di inserimento della qta
            If pTipoValorizzazione = "M" Then       'se valorizzo in manuale
                lValoreNetto.Text = "Netto"       'etichetto con Valore Netto
                lValoreLordo.Text = "Lordo"       'etichetto con Valore Lordo
            Else
                If True Then     'gModificaIVA da agente Vellavia
                    lValoreNetto.Text = "Netto"       'etichetto con Valore Netto
                    lValoreLordo.Text = "Lordo"       'etichetto con Valore Lordo 
                End If
            End If


            lPrezzoUnitario.Visible = bVisPrezzi
            cPrezzoUnitario.Visible = bVisPrezzi
            ' For the two personalization values named here, the VAT rate controls are left as
            ' they were instead of following bVisPrezzi.
            If gPersonalizzazione <> "VELLAVIA" And gPersonalizzazione <> "BELVOLIA" Then
                lAliquotaIVA.Visible = bVisPrezzi
                lPercIVA.Visible = bVisPrezzi
                cAliquotaIVA.Visible = bVisPrezzi
            End If
            lPrezzoCLI.Visible = bVisPrezzi
            cPrezzoCLI.Visible = bVisPrezzi
            panelValori.Visible = bVisPrezzi
            ' Vellavia: Visibilita' Lordo/netto
            lValoreLordo.Visible = bVisPrezzi And pGestioneIVA
            ' Gross-value controls need both visible prices and VAT handling; for example, prices
            ' shown with pGestioneIVA False hides all three.
            lEuroLordo.Visible = bVisPrezzi And pGestioneIVA
            cValoreLordo.Visible = bVisPrezzi And pGestioneIVA

            ' All three discount flags start from bVisPrezzi, then the loop hides every discount
            ' from index gGestioneSconti up to 2. With gGestioneSconti = 1, indices 1 and 2 are
            ' hidden and only discount 1 can show. With 3 the loop does not run, and with 0 all
            ' three are hidden.
            bVisArr(0) = bVisPrezzi
            bVisArr(1) = bVisPrezzi
            bVisArr(2) = bVisPrezzi

            For i = gGestioneSconti To bVisArr.GetUpperBound(0)
                bVisArr(i) = False
            Next

            lPercSconto1.Visible = bVisArr(0)
            lPercSc1.Visible = bVisArr(0)
            cPercSconto1.Visible = bVisArr(0)
            lPercSconto2.Visible = bVisArr(1)
            lPercSc2.Visible = bVisArr(1)
            cPercSconto2.Visible = bVisArr(1)
            lPercSconto3.Visible = bVisArr(2)
            lPercSc3.Visible = bVisArr(2)
            cPercSconto3.Visible = bVisArr(2)

            ' Availability labels are shown by default and may be hidden again further down for
            ' article type "O".
            lDisponibili.Visible = True
            lDisp.Visible = True
            lDisp2.Visible = True

            ' ChgArticolo must succeed before anything that follows, which reads pPrezzoUnitario,
            ' pTipoArticolo and the quantity fields; on failure the form is closed and False
            ' returned.
            If Not ChgArticolo() Then
                CloseMe(False)
                Return False
            End If

            ' And and AndAlso share precedence and group left to right, so when pClDocumento is
            ' Nothing the left side is False and pStampaPrezzi is never read.
            If pPrezzoUnitario = 0 And Not pClDocumento Is Nothing AndAlso pClDocumento.pStampaPrezzi Then
                ' The zero-price warning is only informative; it is skipped for causal 3 and for E
                ' and O documents, where prices are hidden anyway.
                If Not (pCausaleRiga = gCausaleRiga(3).TipoRiga) And Not (pTipoDocumento = "E") And Not (pTipoDocumento = "O") Then
                    MessageBox.Show("ATTENZIONE" + vbCrLf + vbCrLf + pDesArticolo.Trim + vbCrLf + _
                           "con Prezzo = 0", "Controllo Articolo", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                End If
            End If

            ' ChkNull turns a null message into an empty string, so the length test below treats a
            ' missing and a blank message alike.
            sSQL = "SELECT Messaggio FROM Articoli WHERE Articolo =" & pArticolo
            Msg = ChkNull(EseguiSQL(sSQL, True), "")
            Msg = Msg.Trim
            If Msg.Length > 0 Then

                ' The message dialog shows only when the global article-notes flag is 0; if the
                ' dialog returns False, the message is blanked in Articoli so it will not appear
                ' again for this article.
                If gNoteArticoliTelnevex = 0 Then
                    If Not formMsg_ShowDialog("Messaggio articolo: " + vbCrLf + pDesArticolo, Msg) Then
                        sSQL = "UPDATE Articoli SET Messaggio = '' WHERE Articolo = " & pArticolo
                        EseguiSQL(sSQL, True)
                    End If
                End If
            End If

            ' For article type "O", stock availability is hidden unless gGiacenzeGadget is set.
            If pTipoArticolo = "O" And Not gGiacenzeGadget Then
                lDisponibili.Visible = False
                lDisp.Visible = False
                lDisp2.Visible = False
            End If

            ' Exactly one panel is brought forward. When prices are visible, the values panel is
            ' on top and the info panel is hidden. Otherwise, the info panel appears only when
            ' lblInfo has text, as it does for warehouse documents.
            If panelValori.Visible Then
                panelValori.BringToFront()
                With panelInfo
                    .Visible = False
                    .SendToBack()
                End With
            Else
                panelValori.SendToBack()
                If lblInfo.Text = "" Then
                    With panelInfo
                        .Visible = False
                        .SendToBack()
                    End With
                Else
                    With panelInfo
                        .Visible = True
                        .BringToFront()
                    End With
                End If
            End If

            ' The under-stock flag is reset so CheckGiacenza can report the shortage afresh for
            ' this row.
            pSottoGiacSegnalato = False
            ' The stock check uses the current quantity plus cQtaPrec; for example, "2" and "3"
            ' pass 5 to CheckGiacenza.
            vQtaDisp = Utility.strToDecimal(cQuantita.Text) + Utility.strToDecimal(cQtaPrec.Text)

            ' forzare rientro per un magazzino senza giacenze
            If Not CheckGiacenza(vQtaDisp) Then
                ' Row causals 4, 5 and 6 may go on with confirmation enabled despite failing the
                ' stock check; any other causal makes LoadMe return False here.
                If pCausaleRiga = gCausaleRiga(5).TipoRiga Or pCausaleRiga = gCausaleRiga(4).TipoRiga Or pCausaleRiga = gCausaleRiga(6).TipoRiga Then
                    cmdConferma.Enabled = True
                Else
                    Return False
                End If
            End If
            ' CalcTot runs only after the stock check has passed or been waived, with the quantity
            ' fields already in place.
            CalcTot()

            ' Price editing follows the agent permission alone; visibility was already decided by
            ' bVisPrezzi.
            If gAgenteModPrezzi Then
                cPrezzoUnitario.Enabled = True
            Else
                cPrezzoUnitario.Enabled = False
            End If
            If gAgenteModSconti Then
                ' gNumScontiAbilitati from 1 to 3 enables the first N discount boxes; any other
                ' value leaves their Enabled state unchanged.
                Select Case gNumScontiAbilitati
                    Case 1
                        cPercSconto1.Enabled = True
                        cPercSconto2.Enabled = False
                        cPercSconto3.Enabled = False
                    Case 2
                        cPercSconto1.Enabled = True
                        cPercSconto2.Enabled = True
                        cPercSconto3.Enabled = False
                    Case 3
                        cPercSconto1.Enabled = True
                        cPercSconto2.Enabled = True
                        cPercSconto3.Enabled = True
                End Select
            Else
                cPercSconto1.Enabled = False
                cPercSconto2.Enabled = False
                cPercSconto3.Enabled = False
            End If

            ' The causal label is refreshed once all row fields are set, just before loading ends.
            Refresh_labelCausale()

            ' Clearing pInLoad and re-enabling the form together mark the end of setup.
            pInLoad = False


            Me.Enabled = True

            ' With a managed lot the lot combo gets focus first; otherwise the quantity text is
            ' selected so typing replaces it.
            If pGestioneLotto = 1 Then
                cbLotti.Focus()
            Else
                cQuantita.SelectAll()
                cQuantita.Focus()
            End If
            Return True
        End If
    End Function

#Region "AttivaForm"
    ''' <summary>
    ''' The parameterless overload shows the article message, like the inline path in LoadMe.
    ''' </summary>
    Private Function AttivaForm() As Boolean
        Return AttivaForm(False)
    End Function
    ''' <summary>
    ''' help del 18/02/2009
    ''' </summary>
    ''' <remarks></remarks>
    Private Function AttivaForm(ByVal bNoMessaggio As Boolean) As Boolean
        ' AttivaForm repeats LoadMe's non-lot setup, with two differences. bNoMessaggio can skip
        ' the article message, which LoadMe does for edited rows. With lot management, focus goes
        ' to the quantity field once a lot is already selected. It returns True unless the
        ' document, ChgArticolo or the stock check fails.
        Dim vQtaDisp As Decimal
        Dim i As Integer
        Dim sSQL, Msg As String
        Dim bVisPrezzi As Boolean
        ' Declared with upper bound 2, giving three flags indexed 0 to 2, one for each discount
        ' field.
        Dim bVisArr(2) As Boolean

        cmdConferma.Enabled = True

        ' The result is set to True up front, so the function returns True on every path that does
        ' not return False explicitly.
        AttivaForm = True

        cQuantita.TabIndex = gTabIndexQuantita
        cPrezzoUnitario.TabIndex = gTabIndexPrezzo
        cPercSconto1.TabIndex = gTabIndexSconto1
        cPercSconto2.TabIndex = gTabIndexSconto2
        cPercSconto3.TabIndex = gTabIndexSconto3
        cmdConferma.TabIndex = gTabIndexConferma
        cmdCancel.TabIndex = gTabIndexAnnulla

        Me.Enabled = False
        pInLoad = True

        ' pGestioneLotto is reset here, and the focus logic at the end depends on the value it has
        ' after ChgArticolo.
        pGestioneLotto = 0

        pListino = gCliente.ListinoCliente
        pScontoTesta = gCliente.ScontoTesta
        pFromScanner = False

        Utility.Azzera_structureBC(pBC)

        cmdConferma.Enabled = True

        lblSegnoPiu.Visible = False
        lblInfo.Text = ""

        bVisPrezzi = True

        If pTipoDocumento = "" Then
            cmdConferma.Enabled = False
            lLotto.Visible = False
            cLotto.Visible = False
            pLotto = ""
            pTipoValorizzazione = ""
            pGestioneIVA = False
        Else
            ' The document definition is rebuilt on each activation, so its valorisation, VAT and
            ' price-visibility settings are re-read every time.
            pClDocumento = New clDocumento(pTipoDocumento)

            If pClDocumento Is Nothing Then
                MessageBox.Show("Tipo documento '" + pTipoDocumento + "' non definito!", "ATTENZIONE", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                CloseMe(False)
                Return False
            End If


            pTipoValorizzazione = pClDocumento.pTipoValorizzazione
            pGestioneIVA = pClDocumento.pGestioneIVA

            If pClDocumento.pDocMagazzino Then
                lblInfo.Text = vbCrLf + pClDocumento.pDescrizione.TrimEnd
                If pCausaleRiga = gCausaleRiga(7).TipoRiga And (pTipoDocumento = gTipoDocumento(11).Sigla Or _
                    pTipoDocumento = gTipoDocumento(12).Sigla) Then
                    lblSegnoPiu.Visible = True
                End If
            End If

            bVisPrezzi = pClDocumento.pVisualizzaPrezzi

        End If

        If pCausaleRiga = gCausaleRiga(3).TipoRiga Then bVisPrezzi = False

        ' per gli impegni/ordini non si visualizzano i due campi Prezzo, Netto, IVA e LOrdo
        If pTipoDocumento = "E" Or pTipoDocumento = "O" Then
            bVisPrezzi = False
            lPromo.Text = "Nome/Conto"
        End If


        pApplicaCampagneSconti = (pCliente > 0)

        ' Vellavia: Valore netto e lordo in fase di inserimento della qta
        If pTipoValorizzazione = "M" Then       'se valorizzo in manuale
            lValoreNetto.Text = "Netto"       'etichetto con Valore Netto
            lValoreLordo.Text = "Lordo"       'etichetto con Valore Lordo
        Else
            If True Then     'gModificaIVA da agente Vellavia
                lValoreNetto.Text = "Netto"       'etichetto con Valore Netto
                lValoreLordo.Text = "Lordo"       'etichetto con Valore Lordo 
            End If
        End If


        lPrezzoUnitario.Visible = bVisPrezzi
        cPrezzoUnitario.Visible = bVisPrezzi
        If gPersonalizzazione <> "VELLAVIA" And gPersonalizzazione <> "BELVOLIA" Then
            lAliquotaIVA.Visible = bVisPrezzi
            lPercIVA.Visible = bVisPrezzi
            cAliquotaIVA.Visible = bVisPrezzi
        End If
        lPrezzoCLI.Visible = bVisPrezzi
        cPrezzoCLI.Visible = bVisPrezzi
        panelValori.Visible = bVisPrezzi
        ' Vellavia: Visibilita' Lordo/netto
        lValoreLordo.Visible = bVisPrezzi And pGestioneIVA
        lEuroLordo.Visible = bVisPrezzi And pGestioneIVA
        cValoreLordo.Visible = bVisPrezzi And pGestioneIVA

        bVisArr(0) = bVisPrezzi
        bVisArr(1) = bVisPrezzi
        bVisArr(2) = bVisPrezzi

        ' As in LoadMe, gGestioneSconti sets the first hidden discount index; for example, a value
        ' of 2 hides only the third discount.
        For i = gGestioneSconti To bVisArr.GetUpperBound(0)
            bVisArr(i) = False
        Next

        lPercSconto1.Visible = bVisArr(0)
        lPercSc1.Visible = bVisArr(0)
        cPercSconto1.Visible = bVisArr(0)
        lPercSconto2.Visible = bVisArr(1)
        lPercSc2.Visible = bVisArr(1)
        cPercSconto2.Visible = bVisArr(1)
        lPercSconto3.Visible = bVisArr(2)
        lPercSc3.Visible = bVisArr(2)
        cPercSconto3.Visible = bVisArr(2)

        lDisponibili.Visible = True
        lDisp.Visible = True
        lDisp2.Visible = True

        ' On failure the form is closed and False returned, before any message or stock check
        ' runs.
        If Not ChgArticolo() Then
            CloseMe(False)
            Return False
        End If

        If pPrezzoUnitario = 0 And Not pClDocumento Is Nothing AndAlso pClDocumento.pStampaPrezzi Then
            If Not (pCausaleRiga = gCausaleRiga(3).TipoRiga) And Not (pTipoDocumento = "E") And Not (pTipoDocumento = "O") Then
                MessageBox.Show("ATTENZIONE" + vbCrLf + vbCrLf + pDesArticolo.Trim + vbCrLf + _
                       "con Prezzo = 0", "Controllo Articolo", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End If
        End If

        ' LoadMe passes True when editing an existing row, so the article message is not shown
        ' again and is not cleared from Articoli.
        If Not bNoMessaggio Then


            sSQL = "SELECT Messaggio FROM Articoli WHERE Articolo =" & pArticolo
            Msg = ChkNull(EseguiSQL(sSQL, True), "")
            Msg = Msg.Trim
            If Msg.Length > 0 Then

                If gNoteArticoliTelnevex = 0 Then
                    If Not formMsg_ShowDialog("Messaggio articolo: " + vbCrLf + pDesArticolo, Msg) Then
                        sSQL = "UPDATE Articoli SET Messaggio = '' WHERE Articolo = " & pArticolo
                        EseguiSQL(sSQL, True)
                    End If
                End If
            End If
        End If

        If pTipoArticolo = "O" And Not gGiacenzeGadget Then
            lDisponibili.Visible = False
            lDisp.Visible = False
            lDisp2.Visible = False
        End If

        If panelValori.Visible Then
            panelValori.BringToFront()
            With panelInfo
                .Visible = False
                .SendToBack()
            End With
        Else
            panelValori.SendToBack()
            If lblInfo.Text = "" Then
                With panelInfo
                    .Visible = False
                    .SendToBack()
                End With
            Else
                With panelInfo
                    .Visible = True
                    .BringToFront()
                End With
            End If
        End If

        pSottoGiacSegnalato = False
        vQtaDisp = Utility.strToDecimal(cQuantita.Text) + Utility.strToDecimal(cQtaPrec.Text)

        ' forzare rientro per un magazzino senza giacenze
        If Not CheckGiacenza(vQtaDisp) Then
            ' Causals 4, 5 and 6 keep a True result and confirmation enabled despite low stock;
            ' for other causals activation stops and returns False.
            If pCausaleRiga = gCausaleRiga(5).TipoRiga Or pCausaleRiga = gCausaleRiga(4).TipoRiga Or pCausaleRiga = gCausaleRiga(6).TipoRiga Then
                AttivaForm = True
                cmdConferma.Enabled = True
            Else
                Return False
            End If
        End If
        CalcTot()

        If gAgenteModPrezzi Then
            cPrezzoUnitario.Enabled = True
        Else
            cPrezzoUnitario.Enabled = False
        End If
        If gAgenteModSconti Then
            Select Case gNumScontiAbilitati
                Case 1
                    cPercSconto1.Enabled = True
                    cPercSconto2.Enabled = False
                    cPercSconto3.Enabled = False
                Case 2
                    cPercSconto1.Enabled = True
                    cPercSconto2.Enabled = True
                    cPercSconto3.Enabled = False
                Case 3
                    cPercSconto1.Enabled = True
                    cPercSconto2.Enabled = True
                    cPercSconto3.Enabled = True
            End Select
        Else
            cPercSconto1.Enabled = False
            cPercSconto2.Enabled = False
            cPercSconto3.Enabled = False
        End If

        Refresh_labelCausale()

        pInLoad = False


        Me.Enabled = True

        If pGestioneLotto = 1 Then
            ' A SelectedValue of 0 is taken as no lot chosen, so focus goes to the combo; when the
            ' combo already holds a lot, the user goes straight to the quantity.
            If cbLotti.SelectedValue = 0 Then
                cbLotti.Focus()
            Else
                cQuantita.SelectAll()
                cQuantita.Focus()
            End If
        Else
            cQuantita.SelectAll()
            cQuantita.Focus()
        End If
    End Function
#End Region


End Class
