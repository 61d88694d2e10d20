' Lets the user edit an existing customer or enter a new one, reading and writing the Clienti and
' ClientiAltro tables through the shared SQL Server Compact connection gConn. The constructor
' fixes the customer ID (the given one, or the next free ID for a new record). Load fills the
' category and price-list combos, calls Popola to copy the joined row into the controls and the
' p-prefixed fields, and calls View_CatArt1 to turn the stored category code back into a combo
' index. A µ-joined snapshot of the editable controls is taken at the end of Load, and Ctrl_Uscita
' and Salva rebuild it to detect edits. Salva runs checkData, then runs UPDATEs or INSERTs and
' mirrors the result into the cached Clienti table in gDS, so other screens see it without
' reloading.
Imports System.Data.SqlServerCe

''' <summary>
''' Built only through the public constructor that takes a customer ID; the parameterless one is
''' private and only runs InitializeComponent.
''' </summary>
Public Class frmClienteMod

#Region " parametri locali "
    '**************************************
    Private pCliID As Integer
    ''' <summary>
    ''' ID the record will get if it is inserted; stays 0 when an existing customer is edited.
    ''' </summary>
    Private pCliIDNew As Integer
    ''' <summary>
    ''' Copy of pCliIDNew taken in the constructor, compared with it again by Ctrl_Uscita.
    ''' </summary>
    Private pCliIDFirstFree As Integer
    ''' <summary>
    ''' Element k of pCA1 and pCA1des matches item k of cmbCatArt1; slot 0 is the blank entry with
    ''' code 0.
    ''' </summary>
    Private pCA1() As Int16         'array contenente le CategorieArticolo1 (codice)
    Private pCA1des() As String     'array contenente le CategorieArticolo1 (descrizione)
    ''' <summary>
    ''' True when pCliID is 0, or when the loaded row has its Nuovo flag set. Only then does
    ''' checkData validate, and only then do Load and Salva treat the name and address data as
    ''' editable.
    ''' </summary>
    Private pClienteNuovo As Boolean
    ''' <summary>
    ''' Written to Codice on insert: empty for record type 1, the new ID as text for record type 2.
    ''' </summary>
    Private pCodice As String
    Private pListino As String
    ''' <summary>
    ''' Same value as the cmbLISTINO index. 0 means no price list, and 1 to 5 pick a LISTINO
    ''' UFFICIALE entry. checkData uses it to build a column name, e.g. 3 gives PrezzoUFF3.
    ''' </summary>
    Private pIdxListinoUFF As Integer
    ''' <summary>
    ''' Holds a category code from pCA1, not a combo index; cmbCatArt1_SelectedIndexChanged does the
    ''' translation.
    ''' </summary>
    Private pCatArt1 As Integer
    ''' <summary>
    ''' Read by Popola and written back unchanged, since no control edits it.
    ''' </summary>
    Private pCodicePagamento As String
    Private pNoPrzDoc As Boolean
    '**************************************
#End Region

#Region " inizializzazione form "
    '*************************************************
    Private Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub New(ByVal aCliente As Integer)
        Me.New()

        ' Cleared here and set again by Salva, so the caller can tell after the form closes
        ' whether a save was attempted.
        gResult = False

        '------------- STEP1
        pCliID = aCliente

        '------------- STEP2
        If pCliID <> 0 Then
            ' An existing customer keeps its own ID, so no new one is reserved.
            pCliIDNew = 0
        Else
            If gTipoRecord = "1" Then   'finalizzato
                ' Record type 1 takes the next ID after the highest in the whole table.
                pCliIDNew = Convert.ToInt32(EseguiSQL("SELECT MAX(Cliente) FROM Clienti", True)) + 1
            ElseIf gTipoRecord = "2" Then   'elementare
                ' Record type 2 numbers only this agent's new customers. If gTipoRecord is neither
                ' value, pCliIDNew stays 0.
                Dim MaxCliID As Integer = ChkNull(EseguiSQL("SELECT MAX(Cliente) FROM Clienti WHERE Nuovo = 1 AND Agente = " & gAgente, True), 0)
                ' With no earlier new customer the series starts at 99901; otherwise a maximum of
                ' 99907 gives 99908.
                If MaxCliID = 0 Then
                    pCliIDNew = 99901
                Else
                    pCliIDNew = MaxCliID + 1
                End If
            End If
            ' Set only together with pCliIDNew.
            pCliIDFirstFree = pCliIDNew
        End If

        Dim k As Integer
        ' Every tab page of TC gets the same background colour.
        For k = 0 To TC.TabPages.Count - 1
            TC.TabPages(k).BackColor = Color.AliceBlue
        Next

    End Sub
    '*************************************************
#End Region

#Region " inizializzazione pulsantiera e riempimento tabella "


    ''' <summary>
    ''' Filled at the end of Load only for an existing customer, so it stays empty for a new one.
    ''' </summary>
    Private valoriIniziali As String = ""
    Private Sub frmClienteMod_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        cApp.InfoTastiera(LantaviaTitolo1)

    End Sub

    ''' <summary>
    ''' The form stays disabled while combos and data load, so no input can arrive before the change
    ''' snapshot is taken.
    ''' </summary>
    Private Sub frmClienteMod_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        cApp.PosizionaControlliCE(Me, "", False)

        Me.Enabled = False

        ' Lets pending paint and input messages run before the database work starts.
        Application.DoEvents()

        'controllo lo stato immagine della tastiera
        If gTastiera = False Then
            ' With gTastiera off, a keyboard that is still active is switched through
            ' AttivaTastiera, as Closing also does.
            If LantaviaTitolo1.TastieraAttiva Then
                LantaviaTitolo1.AttivaTastiera()
            End If
        End If

        LantaviaPulsantiera1.CartellaApplicazione = gAppPath
        LantaviaPulsantiera1.CorrezioneDPI = cApp(Me)                   'posizione relativa al DPI dell'utente
        LantaviaPulsantiera1.PulsantiAbilitati = LANTAVIAPulsantiera.enumBTNa.btn_1_ESCI_2_SALVA_3_RIPR
        LantaviaPulsantiera1.TestoPulsante01 = "Esci"
        LantaviaPulsantiera1.TestoPulsante02 = "Salva"
        LantaviaPulsantiera1.TestoPulsante03 = "Ripr."

        'carico le CATEGORIE ARTICOLO 1
        Dim CountCA1 As Integer = Convert.ToInt32(EseguiSQL("SELECT COUNT (*) FROM CategorieArticolo1", True))
        Dim cmd As SqlCeCommand = gConn.CreateCommand
        ' Category codes -99 to -95 are left out of the combo.
        cmd.CommandText = "SELECT CategoriaArticolo1, Codice, Descrizione FROM CategorieArticolo1 WHERE CategoriaArticolo1 <> " & -99 & " AND CategoriaArticolo1 <> " & -98 & " AND CategoriaArticolo1 <> " & -97 & " AND CategoriaArticolo1 <> " & -96 & " AND CategoriaArticolo1 <> " & -95
        cmd.CommandType = CommandType.Text
        Dim dr As SqlCeDataReader = cmd.ExecuteReader
        ' ReDim takes the upper bound, so each array gets CountCA1 + 1 slots. Slot 0 is the blank
        ' entry, and that keeps array index and combo index equal.
        ReDim pCA1(CountCA1)
        ReDim pCA1des(CountCA1)
        pCA1(0) = 0
        pCA1des(0) = ""
        cmbCatArt1.Items.Add(pCA1des(0))
        Dim i As Integer = 1
        ' Rows fill slots 1 upward in reader order. Unused trailing slots keep code 0 and an empty
        ' description.
        Do While dr.Read()
            pCA1(i) = Convert.ToInt16(dr("CategoriaArticolo1"))
            pCA1des(i) = Convert.ToString(dr("Descrizione"))
            cmbCatArt1.Items.Add(pCA1des(i))
            i += 1
        Loop
        ' The reader is closed before Popola opens another one on the same connection.
        dr.Close()
        cmd.Dispose()

        'carico Listini
        If gTipoRecord = "1" Then   'clienti finalizzato
            lListino.Visible = False
            cmbLISTINO.Visible = False
            cmbLISTINO.Enabled = False
        ElseIf gTipoRecord = "2" Then   'clienti elementare
            ' The blank item at index 0 makes each later index equal to its official list number,
            ' e.g. index 2 is LISTINO UFFICIALE 2.
            cmbLISTINO.Items.Add("")
            cmbLISTINO.Items.Add("LISTINO UFFICIALE 1")
            cmbLISTINO.Items.Add("LISTINO UFFICIALE 2")
            cmbLISTINO.Items.Add("LISTINO UFFICIALE 3")
            cmbLISTINO.Items.Add("LISTINO UFFICIALE 4")
            cmbLISTINO.Items.Add("LISTINO UFFICIALE 5")
            lListino.Visible = True
            cmbLISTINO.Visible = True
        End If

        'disabilito campi non modificabili
        cNumeroFrigoriferi.Enabled = False
        cSaldoContabile.Enabled = False
        cFattAnnoCorrente.Enabled = False
        cFattAnnoPrecedente.Enabled = False
        cQtaAnnoCorrente.Enabled = False
        cQtaAnnoPrecedente.Enabled = False

        Application.DoEvents()

        'riempimento tabella
        Call Popola()

        ' A new customer picks the category from the combo; otherwise the read-only text box
        ' cCatArt1 shows it.
        If pClienteNuovo Then
            If gTipoRecord <> "1" Then   'clienti elementare
                cmbLISTINO.Enabled = True
            End If
            cmbCatArt1.Visible = True
            cCatArt1.Visible = False
            cmbCatArt1.BringToFront()
        End If
        ' Selecting the combo item here also fires cmbCatArt1_SelectedIndexChanged, which writes
        ' the same code back into pCatArt1.
        View_CatArt1()

        ' For an existing customer, the snapshot assigned at the end of this branch joins the same
        ' fields, in the same order, that Ctrl_Uscita and Salva rebuild. Changing one list without
        ' the others makes every exit look like an unsaved change.
        If pCliID <> 0 Then
            LantaviaPulsantiera1.btnTre.Enabled = True
            MI2.Text = "Ripristina dati"
            MI2.Enabled = True
            ' A customer that was not created as new keeps its name, address, person type and tax
            ' code locked. Its price list and category become read-only too.
            If Not pClienteNuovo Then
                cRagioneSociale1.ReadOnly = True
                cRagioneSociale2.ReadOnly = True
                cComune.ReadOnly = True
                cCAP.ReadOnly = True
                cProvincia.ReadOnly = True
                cLocalita.ReadOnly = True
                cInidirizzo.ReadOnly = True
                rbPFisica.Enabled = False
                rbPGiuridica.Enabled = False
                cCFPartitaIva.ReadOnly = True
                'istruzioni di disattivazione
                cmbLISTINO.Enabled = False
                cmbCatArt1.Visible = False
                cCatArt1.Visible = True
                cCatArt1.BringToFront()
            End If
            'impostazione controlli per il controllo in uscita
            valoriIniziali = cRagioneSociale1.Text & "µ" & cRagioneSociale2.Text & "µ" & cInidirizzo.Text & "µ" & cLocalita.Text & "µ" & cCAP.Text & "µ" & cComune.Text & "µ" & cProvincia.Text & "µ" & cCFPartitaIva.Text & "µ" & rbPGiuridica.Checked & "µ" & cTelefono1.Text & "µ" & cTelefono2.Text & "µ" & cCellulare.Text & "µ" & cFax.Text & "µ" & cEmail.Text & "µ" & cLunChiuso.Checked & "µ" & cMarChiuso.Checked & "µ" & cMerChiuso.Checked & "µ" & cGioChiuso.Checked & "µ" & cVenChiuso.Checked & "µ" & cSabChiuso.Checked & "µ" & cDomChiuso.Checked & "µ" & cmbCatArt1.SelectedIndex.ToString & "µ" & cmbLISTINO.SelectedIndex.ToString & "µ" & cNote.Text
        Else
            ' A new customer gets no restore action, starts as a legal person (company) and has no
            ' closing days ticked.
            LantaviaPulsantiera1.btnTre.Enabled = False
            MI2.Text = "_______________"
            MI2.Enabled = False
            rbPGiuridica.Checked = True
            cLunChiuso.Checked = False
            cMarChiuso.Checked = False
            cMerChiuso.Checked = False
            cGioChiuso.Checked = False
            cVenChiuso.Checked = False
            cSabChiuso.Checked = False
            cDomChiuso.Checked = False
        End If

        ' Re-enabled only after the snapshot exists.
        Me.Enabled = True

        Application.DoEvents()

        cRagioneSociale1.Focus()

    End Sub

    ''' <summary>
    ''' Copies the stored customer into the controls and fields, or resets the fields for a new
    ''' customer. The restore actions call it again, and it overwrites only what it reads, so text
    ''' boxes of a new customer are left as typed.
    ''' </summary>
    Private Sub Popola()

        ' The button bar is disabled while loading; the Escape key handler also ignores keys while
        ' its panel is disabled.
        LantaviaPulsantiera1.Disabilita()

        ' pCliID of 0 always means a new customer, whatever the Nuovo flag of any row.
        If pCliID = 0 Then  'nuovo cliente
            pClienteNuovo = True
            If gTipoRecord = "1" Then   'clienti finalizzato
                pCodice = ""
            ElseIf gTipoRecord = "2" Then   'clienti elementare
                pCodice = pCliIDNew.ToString
            End If
            pListino = ""
            pIdxListinoUFF = 0
            pCatArt1 = 0
            pCodicePagamento = ""
            pNoPrzDoc = False
        Else

            'se è un cliente associato, leggo i dati da ClientiAltro e li assegno alla variabili locali
            Dim cmd As SqlCeCommand = gConn.CreateCommand
            ' The outer join still loads a customer that has no ClientiAltro row; those columns
            ' then come back null and fall to the ChkNull defaults.
            cmd.CommandText = "SELECT Codice, TipoCliente, RagioneSociale1, RagioneSociale2, Indirizzo, " & _
                                            "CAP, Localita, Comune, Provincia, TipoPersona, CFParIVA, " & _
                                            "Telefono1, Telefono2, Fax, Cellulare, Email, IdxListinoUFF, " & _
                                            "Listino, CategoriaArticolo1, SaldoContabile, Pagamento, " & _
                                            "FatturatoAnnoPrec, FatturatoAnnoCorr, QtaAnnoPrec, QtaAnnoCorr, NumFrigoriferi, " & _
                                            "LunediChiuso, MartediChiuso, MercolediChiuso, GiovediChiuso, VenerdiChiuso, SabatoChiuso, DomenicaChiuso, " & _
                                            "Note, Nuovo, Modificato, InHost, NoPrzDoc " & _
                                            "FROM Clienti " & _
                                            "LEFT OUTER JOIN ClientiAltro ON Clienti.Cliente = ClientiAltro.Cliente " & _
                                            "WHERE Clienti.Cliente = " & pCliID
            cmd.CommandType = CommandType.Text
            Dim dr As SqlCeDataReader = cmd.ExecuteReader
            ' If no row matches, the controls keep whatever they held and the fields keep their
            ' previous values.
            If dr.Read Then
                'prendo i riferimenti del cliente e lo segno come attivo
                cRagioneSociale1.Text = Trim(ChkNull(dr("RagioneSociale1"), ""))
                cRagioneSociale2.Text = Trim(ChkNull(dr("RagioneSociale2"), ""))
                cInidirizzo.Text = Trim(ChkNull(dr("Indirizzo"), ""))
                Dim pCap As String = ChkNull(dr("CAP"), "").ToString
                ' Only the first five characters are kept, e.g. a stored "001234567" shows as
                ' "00123".
                If pCap.Length > 5 Then
                    cCAP.Text = pCap.Substring(0, 5)
                Else
                    cCAP.Text = pCap
                End If
                cLocalita.Text = Trim(ChkNull(dr("Localita"), ""))
                cComune.Text = Trim(ChkNull(dr("Comune"), ""))
                cProvincia.Text = Trim(ChkNull(dr("Provincia"), ""))
                ' A null TipoPersona counts as "G", so the company button and the "P. IVA" label
                ' are chosen.
                If ChkNull(dr("TipoPersona"), "G") = "G" Then
                    rbPGiuridica.Checked = True
                    lCFPartitaIva.Text = "P. IVA"
                Else
                    rbPFisica.Checked = True
                    lCFPartitaIva.Text = "C.Fisc."
                End If
                cCFPartitaIva.Text = Trim(ChkNull(dr("CFParIVA"), ""))
                cTelefono1.Text = Trim(ChkNull(dr("Telefono1"), ""))
                cTelefono2.Text = Trim(ChkNull(dr("Telefono2"), ""))
                cCellulare.Text = Trim(ChkNull(dr("Cellulare"), ""))
                cFax.Text = Trim(ChkNull(dr("Fax"), ""))
                cEmail.Text = Trim(ChkNull(dr("Email"), ""))
                'dati contabili
                cNumeroFrigoriferi.Text = ChkNull(dr("NumFrigoriferi"), "0")
                ' Totals are shown with two decimals and group separators, e.g. 1234.5 shows as
                ' 1,234.50 under a culture that uses commas for grouping.
                cSaldoContabile.Text = Format(ChkNull(dr("SaldoContabile"), 0), "#,##0.00")
                cFattAnnoPrecedente.Text = Format(ChkNull(dr("FatturatoAnnoPrec"), 0), "#,##0.00")
                cFattAnnoCorrente.Text = Format(ChkNull(dr("FatturatoAnnoCorr"), 0), "#,##0.00")
                cQtaAnnoPrecedente.Text = Format(ChkNull(dr("QtaAnnoPrec"), 0), "#,##0.00")
                cQtaAnnoCorrente.Text = Format(ChkNull(dr("QtaAnnoCorr"), 0), "#,##0.00")
                'chiusure
                cLunChiuso.Checked = ChkNull(dr("LunediChiuso"), False)
                cMarChiuso.Checked = ChkNull(dr("MartediChiuso"), False)
                cMerChiuso.Checked = ChkNull(dr("MercolediChiuso"), False)
                cGioChiuso.Checked = ChkNull(dr("GiovediChiuso"), False)
                cVenChiuso.Checked = ChkNull(dr("VenerdiChiuso"), False)
                cSabChiuso.Checked = ChkNull(dr("SabatoChiuso"), False)
                cDomChiuso.Checked = ChkNull(dr("DomenicaChiuso"), False)
                'varie
                cNote.Text = Trim(ChkNull(dr("Note"), ""))
                ' A customer created on this device and already saved keeps Nuovo set, so it stays
                ' fully editable and is validated by checkData.
                pClienteNuovo = ChkNull(dr("Nuovo"), False)
                ' Convert.ToString turns a DBNull code into an empty string.
                pCodice = Convert.ToString(dr("Codice"))
                pListino = ChkNull(dr("Listino"), "0")
                pIdxListinoUFF = ChkNull(dr("IdxListinoUFF"), 0)
                pCatArt1 = ChkNull(dr("CategoriaArticolo1"), 0)
                pCodicePagamento = ChkNull(dr("Pagamento"), "0")
                pNoPrzDoc = ChkNull(dr("NoPrzDoc"), False)
            End If

            ' Closed here because the shared connection is used again by later commands.
            dr.Close()
            cmd.Dispose()

        End If

        'valorizzo il combo del Listino
        If cmbLISTINO.Visible Then cmbLISTINO.SelectedIndex = pIdxListinoUFF

        ' Re-enabled only after the price-list combo has been set from pIdxListinoUFF.
        LantaviaPulsantiera1.Abilita()

    End Sub

    ''' <summary>
    ''' Searches pCA1 for pCatArt1 and selects the first match, e.g. pCA1 = {0, 5, 7} with pCatArt1
    ''' = 7 selects index 2. With no match the selection is left as it was.
    ''' </summary>
    Private Sub View_CatArt1()
        Dim k As Integer
        For k = 0 To pCA1.GetUpperBound(0)
            If pCA1(k) = pCatArt1 Then
                cmbCatArt1.SelectedIndex = k
                ' The text box is filled only when it is the visible one, i.e. for a customer not
                ' created as new.
                If cCatArt1.Visible Then cCatArt1.Text = pCA1des(k)
                Exit For
            End If
        Next
    End Sub


    Private Sub frmClienteMod_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' The on-screen keyboard is switched through AttivaTastiera if it is still active when the
        ' form closes.
        If LantaviaTitolo1.TastieraAttiva Then LantaviaTitolo1.AttivaTastiera()

    End Sub

    ''' <summary>
    ''' With gTastiera off, focusing one of these text boxes switches the keyboard on through
    ''' AttivaTastiera if it is not active.
    ''' </summary>
    Private Sub obj_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cRagioneSociale1.GotFocus, cRagioneSociale2.GotFocus, cCAP.GotFocus, cTelefono1.GotFocus, cTelefono2.GotFocus, cFax.GotFocus, cCellulare.GotFocus, cEmail.GotFocus
        'controllo lo stato immagine della tastiera
        If gTastiera = False Then
            If LantaviaTitolo1.TastieraAttiva = False Then
                LantaviaTitolo1.AttivaTastiera()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The label under the tax field follows the person type: "P. IVA" for a company, "C.Fisc." for
    ''' a person.
    ''' </summary>
    Private Sub rbPGiuridica_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPGiuridica.CheckedChanged
        If rbPGiuridica.Checked Then
            lCFPartitaIva.Text = "P. IVA"
        Else
            lCFPartitaIva.Text = "C.Fisc."
        End If
    End Sub
    Private Sub cmbCatArt1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCatArt1.SelectedIndexChanged
        ' Index -1 (no selection) is ignored; other indexes are turned into codes through pCA1,
        ' e.g. index 2 of {0, 5, 7} stores 7.
        If cmbCatArt1.SelectedIndex >= 0 Then pCatArt1 = pCA1(cmbCatArt1.SelectedIndex)
    End Sub
    Private Sub cmbLISTINO_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLISTINO.SelectedIndexChanged
        ' The index is stored directly, because the combo items are built so that index equals
        ' list number.
        If cmbLISTINO.SelectedIndex >= 0 Then pIdxListinoUFF = cmbLISTINO.SelectedIndex
    End Sub

    ''' <summary>
    ''' One handler for the keys of every input control, so Escape and Enter behave the same
    ''' wherever focus is.
    ''' </summary>
    Private Sub object_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles _
        cmbCatArt1.KeyDown, cmbLISTINO.KeyDown, _
        cRagioneSociale1.KeyDown, cRagioneSociale2.KeyDown, cInidirizzo.KeyDown, cLocalita.KeyDown, cCAP.KeyDown, cComune.KeyDown, cProvincia.KeyDown, _
        cCFPartitaIva.KeyDown, _
        cTelefono1.KeyDown, cTelefono2.KeyDown, cFax.KeyDown, cCellulare.KeyDown, cEmail.KeyDown, cNumeroFrigoriferi.KeyDown, _
        cLunChiuso.KeyDown, cMarChiuso.KeyDown, cMerChiuso.KeyDown, cGioChiuso.KeyDown, cVenChiuso.KeyDown, cSabChiuso.KeyDown, cDomChiuso.KeyDown, _
        cNote.KeyDown, cCatArt1.KeyDown, _
        TC.KeyDown, _
        rbPFisica.KeyDown, rbPGiuridica.KeyDown

        Select Case e.KeyCode
            Case Keys.Escape
                ' Escape goes through MI3_Click, which asks Ctrl_Uscita before closing.
                If LantaviaPulsantiera1.pnPulsanti.Enabled Then MI3_Click(Me, EventArgs.Empty)
            Case Keys.Enter
                ' With gTastiera set, Enter shows CM at offset (0, 180) of TC; otherwise Enter
                ' switches the keyboard through AttivaTastiera if it is active.
                If gTastiera Then
                    CM.Show(TC, New Point(0, 180))
                End If
                'controllo lo stato immagine della tastiera
                If gTastiera = False Then
                    If LantaviaTitolo1.TastieraAttiva Then
                        LantaviaTitolo1.AttivaTastiera()
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Closes only when Salva returns True; after a validation or database failure the form stays
    ''' open.
    ''' </summary>
    Private Sub MI1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI1.Click

        If Salva() Then
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Reloads the stored values, then reselects the category, which Popola does not do.
    ''' </summary>
    Private Sub MI2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI2.Click

        Call Popola()

        Call View_CatArt1()

    End Sub

    Private Sub MI3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI3.Click
        If Ctrl_Uscita() Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the form may close. An existing customer is checked against
    ''' valoriIniziali, and a new one always gets a confirmation prompt.
    ''' </summary>
    Private Function Ctrl_Uscita() As Boolean
        If pCliID <> 0 Then
            ' Rebuilds the snapshot from the current controls; any difference, even one CR/LF that
            ' checkData would trim, counts as a change.
            If cRagioneSociale1.Text & "µ" & cRagioneSociale2.Text & "µ" & cInidirizzo.Text & "µ" & cLocalita.Text & "µ" & cCAP.Text & "µ" & cComune.Text & "µ" & cProvincia.Text & "µ" & cCFPartitaIva.Text & "µ" & rbPGiuridica.Checked & "µ" & cTelefono1.Text & "µ" & cTelefono2.Text & "µ" & cCellulare.Text & "µ" & cFax.Text & "µ" & cEmail.Text & "µ" & cLunChiuso.Checked & "µ" & cMarChiuso.Checked & "µ" & cMerChiuso.Checked & "µ" & cGioChiuso.Checked & "µ" & cVenChiuso.Checked & "µ" & cSabChiuso.Checked & "µ" & cDomChiuso.Checked & "µ" & cmbCatArt1.SelectedIndex.ToString & "µ" & cmbLISTINO.SelectedIndex.ToString & "µ" & cNote.Text = valoriIniziali Then
                Return True
            Else
                Dim Risposta As System.Windows.Forms.DialogResult
                ' The default button is No, so pressing Enter in the dialog keeps the form open.
                Risposta = MessageBox.Show("Si sta uscendo senza aver salvato i cambiamenti." & vbCrLf & "Proseguire?", "MODIFICA CLIENTE", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If Risposta = System.Windows.Forms.DialogResult.Yes Then
                    Return True
                Else
                    Return False
                End If
            End If
        Else
            ' Both IDs are set together in the constructor and not changed afterwards, so this
            ' test is true whenever pCliID is 0.
            If pCliIDNew = pCliIDFirstFree Then
                Dim Risposta As System.Windows.Forms.DialogResult
                Risposta = MessageBox.Show("Si sta uscendo dall'inserimento NUOVO CLIENTE senza aver salvato i dati." & vbCrLf & "Proseguire?", "NUOVO CLIENTE", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If Risposta = System.Windows.Forms.DialogResult.Yes Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Validates and normalises input for new customers only. It can change control text (trimming,
    ''' truncating, default name), so the snapshot comparison in Salva sees the changed text.
    ''' </summary>
    Private Function checkData() As Boolean

        ' Only carriage return and line feed are trimmed, not spaces, e.g. "ABC\r\n" becomes "ABC"
        ' while " ABC " is kept.
        Dim CRLF As Char() = New Char(1) {ChrW(13), ChrW(10)}

        ' Existing customers skip every check, since their name and address fields are read-only.
        If Not pClienteNuovo Then Return True

        cRagioneSociale1.Text = cRagioneSociale1.Text.Trim(CRLF)
        cRagioneSociale2.Text = cRagioneSociale2.Text.Trim(CRLF)
        cInidirizzo.Text = cInidirizzo.Text.Trim(CRLF)
        cLocalita.Text = cLocalita.Text.Trim(CRLF)
        cCAP.Text = cCAP.Text.Trim(CRLF)
        cComune.Text = cComune.Text.Trim(CRLF)
        cProvincia.Text = cProvincia.Text.Trim(CRLF)
        cCFPartitaIva.Text = cCFPartitaIva.Text.Trim(CRLF)
        cTelefono1.Text = cTelefono1.Text.Trim(CRLF)
        cTelefono2.Text = cTelefono2.Text.Trim(CRLF)
        cCellulare.Text = cCellulare.Text.Trim(CRLF)
        cFax.Text = cFax.Text.Trim(CRLF)
        cEmail.Text = cEmail.Text.Trim(CRLF)
        cNote.Text = cNote.Text.Trim(CRLF)

        'controllo ragione sociale
        If (gDatiClienteNUOVO = GestClientiIniziale.DatiAnasid_Disponibili Or gDatiClienteNUOVO = GestClientiIniziale.DatiAnasid_Non_Disponibili) And cRagioneSociale1.Text.Trim = "" Then
            MsgBox("Il primo campo della Ragione Sociale è obbligatorio")
            Return False
        End If

        'controllo codice fiscale o partita IVA
        If (gDatiClienteNUOVO = GestClientiIniziale.DatiAnasid_Disponibili Or gDatiClienteNUOVO = GestClientiIniziale.DatiAnasid_Non_Disponibili) And cCFPartitaIva.Text.Trim = "" Then
            MsgBox("Il campo Codice Fiscale/Partita Iva è obbligatorio")
            Return False
        End If

        'Il controllo su indirizzo, comune e provincia è obbligatorio solo per nuovo cliente per nuova anagrafica completa
        If gDatiClienteNUOVO = GestClientiIniziale.DatiAnasid_Disponibili Then
            If cInidirizzo.Text.Trim = "" Then
                MsgBox("Il campo Indirizzo è obbligatorio")
                Return False
            End If
            If cComune.Text.Trim = "" Then
                MsgBox("Il campo Comune è obbligatorio")
                Return False
            End If
            If cProvincia.Text.Trim = "" Then
                MsgBox("Il campo Provincia è obbligatorio")
                Return False
            End If
        End If

        'controllo CAP
        If cCAP.Text.Trim <> "" Then
            If cCAP.Text.Trim.Length <> 5 Then
                MsgBox("Il campo CAP deve essere lungo 5 caratteri")
                Return False
            End If
            If IsInteger(cCAP.Text.Trim) = False Then
                MsgBox("Il campo CAP deve essere composto solo da cifre")
                Return False
            End If
        End If

        'controllo Provincia
        If cProvincia.Text.Trim <> "" Then
            ' Length is taken on the untrimmed text, so surrounding spaces count towards the two
            ' characters.
            If cProvincia.Text.Length <> 2 Then
                MsgBox("Il campo Provincia deve essere lungo 2 caratteri")
                Return False
            End If
        End If

        'se è stata inserita una persona fisica e un codice fiscale, ne controllo la correttezza.
        If rbPFisica.Checked Then
            If cCFPartitaIva.Text.Trim <> "" Then
                If cCFPartitaIva.Text.Length = 16 Then
                    If cCFPartitaIva.Text.Substring(15, 1).ToUpper <> Main.Car_CFis(cCFPartitaIva.Text.ToUpper) Then
                        MsgBox("E' stato inserito un Codice Fiscale errato")
                        Return False
                    End If
                Else
                    MsgBox("Il codice fiscale deve essere lungo 16 caratteri")
                    Return False
                End If
            End If
        Else
            'controllo partita iva
            If cCFPartitaIva.Text.Trim <> "" Then
                If cCFPartitaIva.Text.Length = 11 Then
                    If Ctr_PIva(cCFPartitaIva.Text, "") = False Then
                        MsgBox("E' stata inserita una Partita IVA errata")
                        Return False
                    End If
                Else
                    MsgBox("La Partita IVA deve essere lunga 11 caratteri")
                    Return False
                End If
            End If
        End If

        'blocco lunghezza stringhe dove è impossibile anticipare numero dei caratteri
        If cRagioneSociale1.Text.Length > 50 Then cRagioneSociale1.Text = cRagioneSociale1.Text.Substring(0, 50)
        If cRagioneSociale2.Text.Length > 50 Then cRagioneSociale2.Text = cRagioneSociale2.Text.Substring(0, 50)
        If cInidirizzo.Text.Length > 50 Then cInidirizzo.Text = cInidirizzo.Text.Substring(0, 50)
        If cLocalita.Text.Length > 50 Then cLocalita.Text = cLocalita.Text.Substring(0, 50)
        If cComune.Text.Length > 50 Then cComune.Text = cComune.Text.Substring(0, 50)

        'controllo telefono
        If gDatiClienteNUOVO = GestClientiIniziale.DatiAnasid_Disponibili Then
            If cTelefono1.Text.Trim = "" Then
                If MsgBox("Non è stato specificato il numero di telefono. Vuoi proseguire comunque?", MsgBoxStyle.YesNo, "Attenzione") = MsgBoxResult.No Then
                    Return False
                End If
            End If
        End If

        ' In Manuale mode an empty name becomes "CLIENTE NUOVO " plus the new ID, e.g. "CLIENTE
        ' NUOVO 99901".
        If gDatiClienteNUOVO = GestClientiIniziale.Manuale Then
            If cRagioneSociale1.Text.Trim = "" Then
                cRagioneSociale1.Text = "CLIENTE NUOVO " & pCliIDNew
            End If
        End If

        'controllo su listino elementare nuovo cliente manuale
        If gTipoRecord = "2" And pClienteNuovo And pIdxListinoUFF = 0 Then
            MessageBox.Show("Specificare il listino!", "**** SCELTA LISTINO ****", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Return False
        ElseIf gTipoRecord = "2" And pClienteNuovo And pIdxListinoUFF > 0 Then
            ' Counts items with a non-zero price in PrezzoUFFn whose progressive row has a
            ' positive value in the column named by gNomeCampo_FiltroArtCaricati, e.g. list 4
            ' checks PrezzoUFF4.
            Dim Sql As String = "SELECT COUNT(*) FROM Articoli A INNER JOIN Progressivi P ON P.Articolo = A.Articolo WHERE A.PrezzoUFF" & pIdxListinoUFF.ToString & " <> 0 AND P." & gNomeCampo_FiltroArtCaricati & " > 0"
            Dim cArticoli As Integer = Convert.ToInt32(EseguiSQL(Sql, True))
            If cArticoli = 0 Then
                MessageBox.Show("Il listino " & pIdxListinoUFF.ToString & " è vuoto!", "**** SCELTA LISTINO ****", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Returns True when the caller may close the form: nothing changed, the user declined to save,
    ''' or every write succeeded. It returns False when validation fails or a write raised an error.
    ''' </summary>
    Private Function Salva() As Boolean

        LantaviaPulsantiera1.Disabilita()

        ' On a validation failure the buttons come back and the form stays open.
        If Not checkData() Then
            LantaviaPulsantiera1.Abilita()
            Return False
        End If

        '*
        '* TIPO PERSONA FISICA O GIURIDICA
        '* VIENE RECUPERATO IN QUESTO MODO IN MODO
        '* DA ESSERE COMPATIBILE CON LA VERSIONE WINDOWS
        Dim pPerFisient As Char
        ' F for a person and G for a company, matching what Popola reads from TipoPersona.
        If rbPFisica.Checked Then pPerFisient = "F"c Else _
            If rbPGiuridica.Checked Then pPerFisient = "G"c


        'controllo se il cliente è appena stato caricato o se è stato modificato
        Dim mSqlLog As String
        ' An unchanged existing customer returns at once without writing or asking anything.
        If pCliID <> 0 Then
            mSqlLog = cRagioneSociale1.Text & "µ" & cRagioneSociale2.Text & "µ" & cInidirizzo.Text & "µ" & cLocalita.Text & "µ" & cCAP.Text & "µ" & cComune.Text & "µ" & cProvincia.Text & "µ" & cCFPartitaIva.Text & "µ" & rbPGiuridica.Checked & "µ" & cTelefono1.Text & "µ" & cTelefono2.Text & "µ" & cCellulare.Text & "µ" & cFax.Text & "µ" & cEmail.Text & "µ" & cLunChiuso.Checked & "µ" & cMarChiuso.Checked & "µ" & cMerChiuso.Checked & "µ" & cGioChiuso.Checked & "µ" & cVenChiuso.Checked & "µ" & cSabChiuso.Checked & "µ" & cDomChiuso.Checked & "µ" & cmbCatArt1.SelectedIndex.ToString & "µ" & cmbLISTINO.SelectedIndex.ToString & "µ" & cNote.Text
            If mSqlLog = valoriIniziali Then Return True
            ' mSqlLog is reused from here on as the text of the confirmation prompt.
            mSqlLog = "Vuoi modificare il cliente con questi dati?"
        Else
            mSqlLog = "Vuoi inserire questo nuovo cliente?"
        End If

        'se confermo che non voglio salvare, esco senza nulla
        Dim Risposta As System.Windows.Forms.DialogResult
        Risposta = MessageBox.Show(mSqlLog, "CLIENTE", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        ' Answering No still returns True, so the caller closes the form without saving.
        If Risposta = System.Windows.Forms.DialogResult.No Then Return True

        Dim pRes As Boolean = True
        Dim sSql As String

        If pCliID <> 0 Then     '----------------------- MODIFICA CLIENTE

            '--- CLIENTI ALTRO
            Try
                ' Contacts, price list, category, balance, payment code and closing days of an
                ' existing customer all live in ClientiAltro and are rewritten together.
                sSql = "UPDATE ClientiAltro SET " & _
                        "Agente = " & gAgente & ", " & _
                        "Cliente = " & pCliID & ", " & _
                        "Telefono1 = " & DApice(cTelefono1.Text) & ", " & _
                        "Telefono2 = " & DApice(cTelefono2.Text) & ", " & _
                        "Fax = " & DApice(cFax.Text) & ", " & _
                        "Cellulare = " & DApice(cCellulare.Text) & ", " & _
                        "Email = " & DApice(cEmail.Text) & ", " & _
                        "IdxListinoUFF = " & pIdxListinoUFF & ", " & _
                        "CategoriaArticolo1 = " & pCatArt1 & ", " & _
                        "SaldoContabile = " & SQLDoubleP(cSaldoContabile.Text, 2) & ", " & _
                        "Pagamento = " & DApice(pCodicePagamento) & ", " & _
                        "NumFrigoriferi = " & cNumeroFrigoriferi.Text & ", " & _
                        "LunediChiuso = " & SQLBoolean(cLunChiuso.Checked) & ", " & _
                        "MartediChiuso = " & SQLBoolean(cMarChiuso.Checked) & ", " & _
                        "MercolediChiuso = " & SQLBoolean(cMerChiuso.Checked) & ", " & _
                        "GiovediChiuso = " & SQLBoolean(cGioChiuso.Checked) & ", " & _
                        "VenerdiChiuso = " & SQLBoolean(cVenChiuso.Checked) & ", " & _
                        "SabatoChiuso = " & SQLBoolean(cSabChiuso.Checked) & ", " & _
                        "DomenicaChiuso = " & SQLBoolean(cDomChiuso.Checked) & _
                        " WHERE Cliente = " & pCliID
                ' A client loaded without a ClientiAltro row (the load joins it outer) gets an
                ' empty one, and the update is run again to fill it.
                If Object.Equals(Main.EseguiSQL(sSql, True), 0) Then
                    Dim cmdAltro As SqlCeCommand = gConn.CreateCommand
                    cmdAltro.CommandText = "INSERT INTO ClientiAltro (Agente, Cliente) VALUES (@Agente, @Cliente)"
                    cmdAltro.Parameters.AddWithValue("@Agente", gAgente)
                    cmdAltro.Parameters.AddWithValue("@Cliente", pCliID)
                    cmdAltro.ExecuteNonQuery()
                    cmdAltro.Dispose()
                    Main.EseguiSQL(sSql, True)
                End If
            Catch ex As Exception
                pRes = False
                MsgBox("Problemi con l'update di ClientiAltro: " & ex.Message)
            End Try

            '--- CLIENTI
            Try
                ' A customer flagged new gets its name, address and tax data rewritten and is
                ' marked Nuovo = 1, Modificato = 1, InHost = 0. Any other customer only gets
                ' Modificato = 1 and InHost = 0, because its Clienti data cannot be edited here.
                If pClienteNuovo Then
                    sSql = "UPDATE Clienti SET " & _
                            "Agente = " & gAgente & ", " & _
                            "Cliente = " & pCliID & ", " & _
                            "TipoCliente = 'P', " & _
                            "Annullato = 0, " & _
                            "Selezionabile = 1, " & _
                            "RagioneSociale1 = " & DApice(cRagioneSociale1.Text) & ", " & _
                            "RagioneSociale2 = " & DApice(cRagioneSociale2.Text) & ", " & _
                            "Indirizzo = " & DApice(cInidirizzo.Text) & ", " & _
                            "Cap = " & DApice(cCAP.Text) & ", " & _
                            "Localita = " & DApice(cLocalita.Text) & ", " & _
                            "Comune = " & DApice(cComune.Text) & ", " & _
                            "Provincia = " & DApice(cProvincia.Text) & ", " & _
                            "TipoPersona = " & DApice(pPerFisient) & ", " & _
                            "CFParIVA = " & DApice(cCFPartitaIva.Text) & ", " & _
                            "CliFatt = 0, " & _
                            "DESTRagSoc = '', " & _
                            "DESTIndirizzo = '', " & _
                            "DESTCap = '', " & _
                            "DESTLocalita = '', " & _
                            "DESTComune = '', " & _
                            "DESTProvincia = '', " & _
                            "Nuovo = 1, Modificato = 1, InHost = 0 " & _
                            "WHERE Cliente = " & pCliID
                    Main.EseguiSQL(sSql, True)
                Else
                    sSql = "UPDATE Clienti SET Modificato = 1, InHost = 0 WHERE Cliente = " & pCliID
                    Main.EseguiSQL(sSql, True)
                End If
            Catch ex As Exception
                pRes = False
                MsgBox("Problemi con l'update di Clienti: " & ex.Message)
            End Try

            'imposto il dataset in maniera che tutto ciò che sarà fatto con le istruzioni dopo questo commento sarà visibile senza il refresh da Reader
            Dim dv As New DataView(Main.gDS.Tables("Clienti"))
            ' The filtered view edits the cached Clienti row in gDS in place, so lists built from
            ' it show the new name and address without rereading the database.
            dv.RowFilter = "Cliente = " & pCliID
            dv(0).Item("RagioneSociale1") = cRagioneSociale1.Text.Trim
            dv(0).Item("RagioneSociale2") = cRagioneSociale2.Text.Trim
            dv(0).Item("Indirizzo") = cInidirizzo.Text.Trim

        Else                    '------------------------------------------------ INSERIMENTO NUOVO CLIENTE

            'campi obbligatori sulle tabelle
            'Clienti
            '   Agente
            '   Cliente
            '   TipoCliente     'P
            '   Annullato       '0
            '   Selezionabile   'True
            '   Codice
            '   CliFatt         '0
            Try
                ' Inserts with pCliIDNew and fixed defaults: type 'P', empty delivery address,
                ' zero discounts, Nuovo = 1, Modificato = 0, InHost = 0.
                sSql = "INSERT INTO Clienti (Agente, Cliente, TipoCliente, Annullato, Selezionabile, Codice, RagioneSociale1, RagioneSociale2, Indirizzo, Cap, Localita, Comune, Provincia, TipoPersona, CFParIVA, CliFatt, DESTRagSoc, DESTIndirizzo, DESTCap, DESTLocalita, DESTComune, DESTProvincia, ScontoTesta, ScontoMerce, TipoScontoMerce, Nuovo, Modificato, InHost) VALUES (" & gAgente & ", " & pCliIDNew & ", 'P', 0, 1, " & DApice(pCodice) & ", " & DApice(cRagioneSociale1.Text) & ", " & _
                                                                                                            DApice(cRagioneSociale2.Text) & ", " & _
                                                                                                            DApice(cInidirizzo.Text) & ", " & _
                                                                                                            DApice(cCAP.Text) & ", " & _
                                                                                                            DApice(cLocalita.Text) & ", " & _
                                                                                                            DApice(cComune.Text) & ", " & _
                                                                                                            DApice(cProvincia.Text) & ", " & _
                                                                                                            DApice(pPerFisient) & ", " & _
                                                                                                            DApice(cCFPartitaIva.Text) & _
                                                                                                            ", 0, '', '', '', '', '', '', 0, 0, 0, 1, 0, 0)"
                ' Each insert has its own Try, so a failure in Clienti still lets ClientiAltro be
                ' attempted; either failure sets pRes to False.
                Main.EseguiSQL(sSql, True)
            Catch ex As Exception
                pRes = False
                MsgBox("Problemi con l'insert in Clienti: " & ex.Message)
            End Try

            'ClientiAltro
            '   Agente
            '   Cliente
            '   Note
            Try
                ' The statistics columns start at zero. Pagamento, Listino and NoPrzDoc take the
                ' values Popola reset for a new customer.
                sSql = "INSERT INTO ClientiAltro (Agente, Cliente, Telefono1, Telefono2, Fax, Cellulare, EMail, TipoDocumento, EsenteIVA, Classe, IdxListinoUFF, Accentrato, AgenteAbituale, Attivita, Listino, CategoriaArticolo1, SaldoContabile, Pagamento, FatturatoAnnoPrec, FatturatoAnnoCorr, QtaAnnoPrec, QtaAnnoCorr, NumFrigoriferi, LunediChiuso, MartediChiuso, MercolediChiuso, GiovediChiuso, VenerdiChiuso, SabatoChiuso, DomenicaChiuso, Note, NoPrzDoc) VALUES (" & gAgente & ", " & pCliIDNew & ", " & DApice(cTelefono1.Text) & ", " & _
                                                                                                                                 DApice(cTelefono2.Text) & ", " & _
                                                                                                                                 DApice(cFax.Text) & ", " & _
                                                                                                                                 DApice(cCellulare.Text) & ", " & _
                                                                                                                                 DApice(cEmail.Text) & ", " & _
                                                                                                                                 "'', 0, '', " & pIdxListinoUFF & ", 0, 0, 0, " & DApice(pListino) & ", " & pCatArt1 & ", 0, " & _
                                                                                                                                 DApice(pCodicePagamento) & ", 0, 0, 0, 0, 0, " & _
                                                                                                                                 SQLBoolean(cLunChiuso.Checked) & ", " & _
                                                                                                                                 SQLBoolean(cMarChiuso.Checked) & ", " & _
                                                                                                                                 SQLBoolean(cMerChiuso.Checked) & ", " & _
                                                                                                                                 SQLBoolean(cGioChiuso.Checked) & ", " & _
                                                                                                                                 SQLBoolean(cVenChiuso.Checked) & ", " & _
                                                                                                                                 SQLBoolean(cSabChiuso.Checked) & ", " & _
                                                                                                                                 SQLBoolean(cDomChiuso.Checked) & ", " & _
                                                                                                                                 DApice(cNote.Text) & ", " & SQLBoolean(pNoPrzDoc) & ")"
                Main.EseguiSQL(sSql, True)
            Catch ex As Exception
                pRes = False
                MsgBox("Problemi con l'insert in ClientiAltro: " & ex.Message)
            End Try

            'inserisco il nuovo record nel dataset senza fare il refresh da Reader
            Dim drNew As DataRow = gDS.Tables("Clienti").NewRow
            drNew("Cliente") = pCliIDNew
            drNew("Codice") = pCodice
            drNew("RagioneSociale1") = cRagioneSociale1.Text.Trim
            drNew("RagioneSociale2") = cRagioneSociale2.Text.Trim
            drNew("Indirizzo") = cInidirizzo.Text.Trim
            gDS.Tables("Clienti").Rows.Add(drNew)

        End If

        ' Set whenever the write path is reached, whatever pRes ends up as.
        gResult = True

        LantaviaPulsantiera1.Abilita()

        ' After a database error this is False, so the form stays open with the message already
        ' shown.
        Return pRes

    End Function

    Private Sub LantaviaPulsantiera1_EseguiPulsante01(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante01
        'USCITA SENZA SALVARE
        If Ctrl_Uscita() Then
            Me.Close()
        End If
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante02(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante02
        'SALVA E ESCI
        If Salva() Then
            Me.Close()
        End If
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante03(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante03
        'RIPRISTINA VALORI
        Call Popola()
        Call View_CatArt1()
        TC.Focus()
    End Sub

    Private Sub frmClienteMod_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Runs the same InfoTastiera call as Activated on every key the form receives.
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub
#End Region

End Class
