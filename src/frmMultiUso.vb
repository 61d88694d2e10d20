''' <summary>
''' Turns one list form into one of three screens, chosen by which loader is called: a checkbox list
''' of summary prints, a checkbox list of stock prints per article category, or a start-of-day
''' screen that lists document numbering beside a date picker. Each loader rebuilds the list
''' columns, the context menu CM and the button bar, and records the mode in pFunzione and
''' StampaScelta. The shared menu, key and button handlers route by those fields: button 2 confirms
''' the day when pFunzione is 3 and otherwise calls ChiamaStampa, which picks the print path from
''' StampaScelta. Printing matches each checked row back to its global array entry by its text.
''' Within this form pResult becomes True only after a passed date check in ConfermaInizioGiorno;
''' Esci sets it False.
''' </summary>
Public Class frmMultiUso
    Inherits System.Windows.Forms.Form
    Friend hWndStampe As IntPtr     'Finestra di destinazione delle stampe
    ''' <summary>
    ''' Set to 1 by the summary loader, 2 by the category loader and 3 by the start-of-day loader;
    ''' only the value 3 changes behaviour, in the button-2 handler.
    ''' </summary>
    Private pFunzione As Integer = 0
    Private pResult As Boolean
    ''' <summary>
    ''' Tells AbilitaDisabilitaTutte whether the next toggle unchecks (True) or checks (False) every
    ''' row, and decides the captions of MI1 and button 3.
    ''' </summary>
    Private pTUTTEAbilitate As Boolean
    Private clsTimeTool As New TimeTool

    ''' <summary>
    ''' Set by the picker's ValueChanged and cleared after the loader assigns the initial date, so
    ''' only a later edit by the user makes SalvaDataSistema write the date.
    ''' </summary>
    Private pDateChanged As Boolean
    Private pDataServer As Date
    Private pAnnoNumeratori As Integer
    Private XdimColonna As Short
    ''' <summary>
    ''' ChiamaStampa runs the summary prints when this is 0 and the category prints otherwise.
    ''' </summary>
    Private StampaScelta As Short = 0

    ''' <summary>
    ''' The caller reads this after the form closes.
    ''' </summary>
    Friend Property Result() As Boolean
        Get
            Return pResult
        End Get
        Set(ByVal Value As Boolean)
            pResult = Value
        End Set
    End Property

    Public Sub New()
        Call InitializeComponent()

        ' The form takes mouse capture for a moment so that FullScreen.GetCapture returns a
        ' handle, which is kept in hWndStampe before capture is released.
        Me.Capture = True
        hWndStampe = FullScreen.GetCapture
        Me.Capture = False

        lblFixDS.BackColor = Color.FromArgb(255, 255, 192)
        lblFixDUD.BackColor = Color.FromArgb(255, 255, 192)
        lblFixDD.BackColor = Color.FromArgb(255, 255, 192)
    End Sub
    Private Sub frmMultiUso_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.Refresh()

        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    Private Sub frmMultiUso_KeyDown1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub
    Private Sub frmMultiUso_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cApp.PosizionaControlliCE(Me, "lvMultiUso", False)
        formMULTIUSO = Me

        ' cApp(Me) also serves as the DPI factor passed to the button bar, so a value of 2 doubles
        ' column widths and margins.
        If cApp(Me) = 2 Then
            XdimColonna = 2
        Else
            XdimColonna = 1
        End If
    End Sub
    ''' <summary>
    ''' Lists "Tutte le categorie" first, with Categoria "0", then one entry per CategorieArticolo1
    ''' row with a positive key, in key order; every entry is enabled and unchecked.
    ''' </summary>
    Friend Sub LoadStampeARTICOLICATEGORIE()
        StampaScelta = 1
        pFunzione = 2
        Try
            Dim R As DataRow
            Dim k As Integer
            Dim itm As ListViewItem
            Dim hdr As ColumnHeader

            ' The form stays disabled while it is rebuilt; the Finally block enables it again even
            ' when an exception is shown.
            Me.Enabled = False
            LantaviaTitolo1.Titolo = "Stampe articoli per categoria"

            lMsg.Visible = False
            lblFixDS.Visible = False
            lDataSede.Visible = False
            lblFixDUD.Visible = False
            lDataUD.Visible = False
            lblFixDD.Visible = False
            DTPicker.Visible = False
            pnDate.Visible = False
            ' Fills the screen below the list minus a scaled margin: with a 320-pixel screen, the
            ' list at 60 and factor 1, the height is 320 - 60 - 5 = 255.
            lvMultiUso.Height = (Screen.PrimaryScreen.Bounds.Height - lvMultiUso.Top) - 5 * cApp(Me)

            ' Shrinking to one element drops the entries of an earlier call, so repeated loads do
            ' not pile up.
            ReDim gStampeArticoliCategoria(0)
            gStampeArticoliCategoria(0).Nome = "Tutte le categorie"
            gStampeArticoliCategoria(0).Abilitata = "1"
            gStampeArticoliCategoria(0).Obbligatoria = "0"
            gStampeArticoliCategoria(0).Selezionata = "0"
            gStampeArticoliCategoria(0).Categoria = "0"

            ' The cached table is dropped so that the query below always runs and reads the
            ' current categories.
            If Not IsNothing(gDS.Tables("CategorieArticolo1")) Then
                gDS.Tables.Remove("CategorieArticolo1")
            End If

            If IsNothing(gDS.Tables("CategorieArticolo1")) Then
                LoadDSTable(gDS, "SELECT CategoriaArticolo1, Codice, Descrizione FROM CategorieArticolo1 WHERE CategoriaArticolo1>0 ORDER BY CategoriaArticolo1", "CategorieArticolo1")
            End If

            ' k starts at 1 because slot 0 holds the "all" entry, so entry k takes row k - 1; with
            ' 5 rows the array ends at index 5, six entries.
            For k = 1 To gDS.Tables("CategorieArticolo1").Rows.Count
                R = gDS.Tables("CategorieArticolo1").Rows(k - 1)
                ReDim Preserve gStampeArticoliCategoria(k)
                ' Rows are matched back by this text when printing, so two categories whose first
                ' 20 characters are equal both print when either is checked.
                gStampeArticoliCategoria(k).Nome = Strings.Left(R("Descrizione"), 20)
                gStampeArticoliCategoria(k).Abilitata = "1"
                gStampeArticoliCategoria(k).Obbligatoria = "0"
                gStampeArticoliCategoria(k).Selezionata = "0"
                gStampeArticoliCategoria(k).Categoria = R("CategoriaArticolo1")
            Next k

            pTUTTEAbilitate = False
            lvMultiUso.CheckBoxes = True
            lvMultiUso.FullRowSelect = True
            lvMultiUso.Columns.Clear()
            hdr = New ColumnHeader
            hdr.Text = "Stampe Giac. Articoli categ."
            hdr.Width = 228 * cApp(Me)
            lvMultiUso.Columns.Add(hdr)

            lvMultiUso.Items.Clear()
            For k = 0 To gStampeArticoliCategoria.GetUpperBound(0)
                ' Only named, enabled entries become rows; the "1" and "0" strings evaluate as
                ' True and False here.
                If gStampeArticoliCategoria(k).Nome <> "" And gStampeArticoliCategoria(k).Abilitata = True Then
                    itm = New ListViewItem
                    itm.Text = gStampeArticoliCategoria(k).Nome
                    itm.Checked = gStampeArticoliCategoria(k).Selezionata
                    lvMultiUso.Items.Add(itm)
                End If
            Next

            ' False makes the first toggle check every row, and the captions below follow the
            ' flag.
            pTUTTEAbilitate = False
            CM.MenuItems.Clear()
            ' MI1 to MI4 are wired with Handles, so assigning new instances rebinds the click
            ' handlers to the new items.
            MI1 = New MenuItem
            MI2 = New MenuItem
            MI3 = New MenuItem
            MI4 = New MenuItem
            If pTUTTEAbilitate Then
                MI1.Text = "Disabilita tutte"
            Else
                MI1.Text = "Abilita tutte"
            End If
            MI2.Text = "Abilita/Disabilita"
            MI3.Text = "Stampa"
            MI4.Text = "Esci"
            CM.MenuItems.Add(MI1)
            CM.MenuItems.Add(MI2)
            CM.MenuItems.Add(MI3)
            CM.MenuItems.Add(MI4)

            LantaviaPulsantiera1.CartellaApplicazione = gAppPath
            LantaviaPulsantiera1.CorrezioneDPI = cApp(Me)
            ' Three buttons: Esci, Stampa and the select-all toggle, raised as EseguiPulsante01 to
            ' 03.
            LantaviaPulsantiera1.PulsantiAbilitati = 3
            LantaviaPulsantiera1.TestoPulsante01 = "Esci"
            LantaviaPulsantiera1.TestoPulsante02 = "Stampa"
            LantaviaPulsantiera1.btnUno.Enabled = True
            If pTUTTEAbilitate Then
                LantaviaPulsantiera1.TestoPulsante03 = "Desel."
            Else
                LantaviaPulsantiera1.TestoPulsante03 = "Selez."
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Me.Enabled = True
            ' Selecting and focusing the first row lets keyboard navigation start at the top; this
            ' is skipped when the list is empty.
            If lvMultiUso.Items.Count > 0 Then
                lvMultiUso.EnsureVisible(0)
                lvMultiUso.Items(0).Selected = True
                lvMultiUso.Items(0).Focused = True
            End If
            lvMultiUso.Focus()
        End Try
    End Sub
    ''' <summary>
    ''' Lists the enabled, named entries of gStampeRiepilogo, with no database read, and uses each
    ''' entry's Selezionata as its starting check mark.
    ''' </summary>
    Friend Sub LoadStampeRIEPILOGO()
        StampaScelta = 0
        pFunzione = 1
        Try
            Dim k As Integer
            Dim itm As ListViewItem
            Dim hdr As ColumnHeader

            Me.Enabled = False
            LantaviaTitolo1.Titolo = "Stampe di riepilogo"

            lMsg.Visible = False
            lblFixDS.Visible = False
            lDataSede.Visible = False
            lblFixDUD.Visible = False
            lDataUD.Visible = False
            lblFixDD.Visible = False
            DTPicker.Visible = False
            pnDate.Visible = False
            lvMultiUso.Height = (Screen.PrimaryScreen.Bounds.Height - lvMultiUso.Top) - 5 * cApp(Me)

            pTUTTEAbilitate = False
            lvMultiUso.CheckBoxes = True
            lvMultiUso.FullRowSelect = True
            lvMultiUso.Columns.Clear()
            hdr = New ColumnHeader
            hdr.Text = "Stampe Riepilogo"
            hdr.Width = 228 * cApp(Me)
            lvMultiUso.Columns.Add(hdr)

            lvMultiUso.Items.Clear()
            For k = 0 To gStampeRiepilogo.GetUpperBound(0)
                If gStampeRiepilogo(k).Nome <> "" And gStampeRiepilogo(k).Abilitata = True Then
                    itm = New ListViewItem
                    itm.Text = gStampeRiepilogo(k).Nome
                    itm.Checked = gStampeRiepilogo(k).Selezionata
                    lvMultiUso.Items.Add(itm)
                End If
            Next

            ' True here, so the first toggle unchecks every row whatever was preselected.
            pTUTTEAbilitate = True
            CM.MenuItems.Clear()
            MI1 = New MenuItem
            MI2 = New MenuItem
            MI3 = New MenuItem
            MI4 = New MenuItem
            If pTUTTEAbilitate Then
                MI1.Text = "Disabilita tutte"
            Else
                MI1.Text = "Abilita tutte"
            End If
            MI2.Text = "Abilita/Disabilita"
            MI3.Text = "Stampa"
            MI4.Text = "Esci"
            CM.MenuItems.Add(MI1)
            CM.MenuItems.Add(MI2)
            CM.MenuItems.Add(MI3)
            CM.MenuItems.Add(MI4)

            LantaviaPulsantiera1.CartellaApplicazione = gAppPath
            LantaviaPulsantiera1.CorrezioneDPI = cApp(Me)
            LantaviaPulsantiera1.PulsantiAbilitati = 3
            LantaviaPulsantiera1.TestoPulsante01 = "Esci"
            LantaviaPulsantiera1.TestoPulsante02 = "Stampa"
            LantaviaPulsantiera1.btnUno.Enabled = True
            If pTUTTEAbilitate Then
                LantaviaPulsantiera1.TestoPulsante03 = "Desel."
            Else
                LantaviaPulsantiera1.TestoPulsante03 = "Selez."
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Me.Enabled = True
            If lvMultiUso.Items.Count > 0 Then
                lvMultiUso.EnsureVisible(0)
                lvMultiUso.Items(0).Selected = True
                lvMultiUso.Items(0).Focused = True
            End If
            lvMultiUso.Focus()
        End Try
    End Sub
    ''' <summary>
    ''' Shows the date panel and lists each enabled document type with its year, number and
    ''' numerator from Numeratori for gAgente; a non-empty Titolo replaces the default title.
    ''' </summary>
    Friend Sub LoadInizioGIORNO(Optional ByVal Titolo As String = "")
        pFunzione = 3
        Try
            Dim k As Integer
            Dim itm As ListViewItem
            Dim hdr As ColumnHeader, hdrA As ColumnHeader, hdrN As ColumnHeader, hdrNum As ColumnHeader
            Dim Query As String, Anno As String, Numero As String, Numeratore As String
            Dim cmd As SqlServerCe.SqlCeCommand, DReader As SqlServerCe.SqlCeDataReader
            Me.Enabled = False

            If Titolo = "" Then
                LantaviaTitolo1.Titolo = "Inizio Giorno"
            Else
                LantaviaTitolo1.Titolo = Titolo
            End If

            lMsg.Visible = False
            lblFixDS.Visible = True
            lDataSede.Visible = True
            lblFixDUD.Visible = True
            lDataUD.Visible = True
            lblFixDD.Visible = True
            DTPicker.Visible = True
            pnDate.Visible = True
            ' The list is also shortened by the height of the date panel shown under it.
            lvMultiUso.Height = (Screen.PrimaryScreen.Bounds.Height - lvMultiUso.Top - pnDate.Height) - 5 * cApp(Me)

            ' This mode has no check boxes, and its four columns use fixed widths that cApp(Me)
            ' does not scale.
            lvMultiUso.CheckBoxes = False
            lvMultiUso.FullRowSelect = True
            lvMultiUso.Columns.Clear()
            hdrA = New ColumnHeader
            hdrA.Text = "Documento"
            hdrA.Width = 115
            hdr = New ColumnHeader
            hdr.Text = "Anno"
            hdr.Width = 40
            hdrNum = New ColumnHeader
            hdrNum.Text = "Numero"
            hdrNum.Width = 45
            hdrN = New ColumnHeader
            hdrN.Text = "Numeratore"
            hdrN.Width = 28
            lvMultiUso.Columns.Add(hdrA)
            lvMultiUso.Columns.Add(hdr)
            lvMultiUso.Columns.Add(hdrNum)
            lvMultiUso.Columns.Add(hdrN)

            lvMultiUso.Items.Clear()

            ' Walks the fixed indexes 0 to 13 of gTipoDocumento, so that array must hold at least
            ' 14 entries.
            For k = 0 To 13
                If gTipoDocumento(k).Abilitato Then
                    itm = New ListViewItem
                    itm.Text = gTipoDocumento(k).Descrizione

                    ' One parameterised query per enabled type; the inner Finally closes the
                    ' reader and disposes the command even when reading throws.
                    Query = "SELECT Anno, Numero, Numeratore FROM Numeratori " & _
                            "WHERE Agente = @Agente AND TipoNumerazione = @TipoNumerazione"
                    cmd = New SqlServerCe.SqlCeCommand(Query, gConn)
                    DReader = Nothing
                    Try
                        cmd.CommandType = CommandType.Text
                        cmd.Parameters.AddWithValue("@Agente", gAgente)
                        cmd.Parameters.AddWithValue("@TipoNumerazione", CStr(gTipoDocumento(k).TipoNumerazione))
                        DReader = cmd.ExecuteReader

                        ' Only the first matching row is used; with no row the item shows just the
                        ' description and empty columns.
                        If DReader.Read Then
                            Anno = ChkNull(DReader("Anno"), "")
                            Numero = ChkNull(DReader("Numero"), "")
                            Numeratore = ChkNull(DReader("Numeratore"), "")
                            itm.SubItems.Add(Anno)
                            itm.SubItems.Add(Numero)
                            itm.SubItems.Add(Numeratore)
                        End If
                    Finally
                        If Not DReader Is Nothing Then DReader.Close()
                        cmd.Dispose()
                    End Try
                    lvMultiUso.Items.Add(itm)
                End If
            Next k
            If Not cmd Is Nothing Then cmd.Dispose()

            ' Only Conferma and Esci are offered here, with two buttons and button 1 disabled.
            CM.MenuItems.Clear()
            MI5 = New MenuItem
            MI5.Text = "Conferma"
            MI4 = New MenuItem
            MI4.Text = "Esci"
            CM.MenuItems.Add(MI5)
            CM.MenuItems.Add(MI4)

            LantaviaPulsantiera1.CartellaApplicazione = gAppPath
            LantaviaPulsantiera1.CorrezioneDPI = cApp(Me)
            LantaviaPulsantiera1.PulsantiAbilitati = 2
            LantaviaPulsantiera1.TestoPulsante01 = "Esci"
            LantaviaPulsantiera1.TestoPulsante02 = "Conf."
            LantaviaPulsantiera1.btnUno.Enabled = False

            Dim bDD As Boolean = Not Check_DataDocumenti(pDataServer)
            Dim bAA As Boolean = Not Check_AnnoNumeratori(pAnnoNumeratori)

            ' Assigning the value can raise ValueChanged, so pDateChanged is cleared after it, not
            ' before.
            DTPicker.Value = gDataDocumenti.Date
            pDateChanged = False
            ' When pDataServer equals 1 January 2000 the server-date label and value are hidden;
            ' otherwise it is shown as day, month and two-digit year.
            If pDataServer.Equals(DateSerial(2000, 1, 1)) Then
                lblFixDS.Visible = False
                lDataSede.Visible = False
            Else
                lDataSede.Text = pDataServer.ToString("dd/MM/yy")
            End If
            ' A blank gDataUltimoDoc leaves the label empty; otherwise Convert.ToDateTime parses
            ' it, and text that is not a date throws into the Catch, which shows the message.
            If gDataUltimoDoc.Trim = "" Then
                lDataUD.Text = ""
            Else
                lDataUD.Text = Convert.ToDateTime(gDataUltimoDoc).ToString("dd/MM/yy")
            End If
            DTPicker.Enabled = True

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Me.Enabled = True
            If lvMultiUso.Items.Count > 0 Then
                lvMultiUso.EnsureVisible(0)
                lvMultiUso.Items(0).Selected = True
                lvMultiUso.Items(0).Focused = True
            End If
            lvMultiUso.Focus()
        End Try
    End Sub

    Private Sub MI1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI1.Click
        AbilitaDisabilitaTutte()
    End Sub
    ''' <summary>
    ''' Flips the check mark of the first selected row only; nothing happens when no row is
    ''' selected.
    ''' </summary>
    Private Sub MI2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI2.Click
        Dim xInd As Integer
        If lvMultiUso.Items.Count > 0 Then
            If lvMultiUso.SelectedIndices.Count > 0 Then
                xInd = lvMultiUso.SelectedIndices(0)
                If lvMultiUso.Items(xInd).Checked Then
                    lvMultiUso.Items(xInd).Checked = False
                Else
                    lvMultiUso.Items(xInd).Checked = True
                End If
            End If
        End If
    End Sub
    Private Sub MI3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI3.Click
        ChiamaStampa()
    End Sub
    Private Sub MI4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI4.Click
        Esci()
    End Sub
    Private Sub MI5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI5.Click
        ConfermaInizioGiorno()
    End Sub

    ''' <summary>
    ''' Acts only while the form is visible and gTastiera is set.
    ''' </summary>
    Private Sub frmMultiUso_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvMultiUso.KeyDown
        If Not Me.Visible Then Exit Sub

        If gTastiera Then
            Select Case e.KeyCode
                Case Keys.Escape
                    ' Escape exits only while the button panel is enabled.
                    If LantaviaPulsantiera1.pnPulsanti.Enabled Then
                        MI4_Click(Me, New System.EventArgs)
                    End If
                Case Keys.Enter
                    ' Enter opens the context menu at offset (80, 21) on the title bar, and focus
                    ' returns to the list.
                    Dim pos As New System.Drawing.Point(80, 21)
                    CM.Show(LantaviaTitolo1, pos)
                    lvMultiUso.Focus()
                Case Else
                    lvMultiUso.Focus()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Counts the mandatory entries, prints every entry whose name equals a checked row's text
    ''' through Stampe.StampaRiepilogo(k, 0, ""), and counts the mandatory prints that return True.
    ''' The end-of-day flag is set only when both counts match: with 3 mandatory entries and 2 of
    ''' them checked and printed, 2 differs from 3 and no flag is set; with no mandatory entries, 0
    ''' equals 0 and the flag is set even when nothing printed.
    ''' </summary>
    Private Sub StampeRiepilogo()
        Dim k As Integer, cnt As Integer
        Dim SS As String
        Dim ObbTotali As Integer = 0, ObbStampate As Integer = 0
        Dim bStampa As Boolean
        For k = 0 To gStampeRiepilogo.GetUpperBound(0)
            If gStampeRiepilogo(k).Obbligatoria = True Then ObbTotali += 1
        Next k
        ObbStampate = 0
        If lvMultiUso.Items.Count > 0 Then
            For cnt = 0 To lvMultiUso.Items.Count - 1
                If lvMultiUso.Items(cnt).Checked Then
                    SS = lvMultiUso.Items(cnt).Text
                    For k = 0 To gStampeRiepilogo.GetUpperBound(0)
                        If SS = gStampeRiepilogo(k).Nome Then
                            Try
                                ' DoEvents lets lMsg paint before the print runs; the Finally
                                ' block hides it again, and an exception on one print is shown
                                ' while the loop goes on with the next.
                                lMsg.Visible = True
                                Application.DoEvents()
                                bStampa = Stampe.StampaRiepilogo(k, 0, "")
                                If bStampa And gStampeRiepilogo(k).Obbligatoria Then
                                    ObbStampate += 1
                                End If
                            Catch ex As Exception
                                MsgBox(ex.Message)
                            Finally
                                lMsg.Visible = False
                                Application.DoEvents()
                            End Try
                        End If
                    Next k
                End If
            Next cnt
        End If
        If ObbTotali = ObbStampate Then
            Aggiorna_Flags(AggiornaFlags.Fine_Giorno, True, "", 0, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Prints each checked category with code 99, its Categoria key and its name; the "all" entry
    ''' passes key "0". No flags are updated here.
    ''' </summary>
    Private Sub StampeArticoliCategorie()
        If lvMultiUso.Items.Count > 0 Then
            Dim cnt As Integer, k As Integer
            Dim SS As String
            Dim bStampa As Boolean
            For cnt = 0 To lvMultiUso.Items.Count - 1
                If lvMultiUso.Items(cnt).Checked Then
                    SS = lvMultiUso.Items(cnt).Text
                    For k = 0 To gStampeArticoliCategoria.GetUpperBound(0)
                        If SS = gStampeArticoliCategoria(k).Nome Then
                            Try
                                lMsg.Visible = True
                                Application.DoEvents()
                                bStampa = Stampe.StampaRiepilogo(99, gStampeArticoliCategoria(k).Categoria, gStampeArticoliCategoria(k).Nome)
                            Catch ex As Exception
                                MsgBox(ex.Message)
                            Finally
                                lMsg.Visible = False
                                Application.DoEvents()
                            End Try
                        End If
                    Next k
                End If
            Next cnt
        End If
    End Sub


    Private Sub DTPicker_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DTPicker.ValueChanged
        pDateChanged = True
    End Sub

    ''' <summary>
    ''' Writes year, month and day as strings to the shared TimeTool properties only when the user
    ''' changed the picker; an error is shown and swallowed, so the caller goes on.
    ''' </summary>
    Private Sub SalvaDataSistema()
        Try
            If pDateChanged Then
                TimeTool.SystemDate_Year = DTPicker.Value.Year.ToString
                TimeTool.SystemDate_Month = DTPicker.Value.Month.ToString
                TimeTool.SystemDate_Day = DTPicker.Value.Day.ToString
            End If
        Catch ex As Exception
            MessageBox.Show("SalvaDataSistema. Errore:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The buttons are disabled, the date is saved and then checked; only a passed check sets
    ''' Result to True and closes the form, while Abilita runs in both cases.
    ''' </summary>
    Private Sub ConfermaInizioGiorno()
        Dim bRes As Boolean
        LantaviaPulsantiera1.Disabilita()
        SalvaDataSistema()
        bRes = Check_CambioData(DTPicker.Value)
        If bRes Then
            Me.pResult = True
            Me.Close()
        End If
        LantaviaPulsantiera1.Abilita()
    End Sub

    Private Sub LantaviaPulsantiera1_EseguiPulsante01(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante01
        Esci()
    End Sub
    ''' <summary>
    ''' In start-of-day mode button 2 confirms the date; in either print mode it starts printing.
    ''' </summary>
    Private Sub LantaviaPulsantiera1_EseguiPulsante02(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante02
        If pFunzione = 3 Then
            ConfermaInizioGiorno()
        Else
            ChiamaStampa()
        End If
    End Sub
    Private Sub LantaviaPulsantiera1_EseguiPulsante03(ByVal sender As Object, ByVal e As System.EventArgs) Handles LantaviaPulsantiera1.EseguiPulsante03
        AbilitaDisabilitaTutte()
    End Sub

    Private Sub Esci()
        Me.pResult = False
        Me.Close()
    End Sub
    ''' <summary>
    ''' DoEvents lets pending painting finish before the buttons are disabled; the Yes/No prompt
    ''' defaults to No, and StampaScelta picks between summary and category prints.
    ''' </summary>
    Private Sub ChiamaStampa()
        Application.DoEvents()
        LantaviaPulsantiera1.Disabilita()

        If StampaScelta = 0 Then
            If MessageBox.Show("Avviare le stampe di RIEPILOGO selezionate?", "Stampe RIEPILOGO", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                StampeRiepilogo()
            End If
        Else
            If MessageBox.Show("Avviare le stampe Giacenze Articoli per le Categorie selezionate?", "Stampe Articoli per Categoria", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                StampeArticoliCategorie()
            End If
        End If
        LantaviaPulsantiera1.Abilita()
    End Sub

    ''' <summary>
    ''' Sets every row to the opposite of pTUTTEAbilitate, then flips the flag and both captions;
    ''' with an empty list the flag and captions stay as they were.
    ''' </summary>
    Private Sub AbilitaDisabilitaTutte()
        LantaviaPulsantiera1.Disabilita()
        If lvMultiUso.Items.Count > 0 Then
            Dim cnt As Integer
            For cnt = 0 To lvMultiUso.Items.Count - 1
                If pTUTTEAbilitate Then
                    lvMultiUso.Items(cnt).Checked = False
                Else
                    lvMultiUso.Items(cnt).Checked = True
                End If
            Next
            pTUTTEAbilitate = Not pTUTTEAbilitate
            If pTUTTEAbilitate Then
                MI1.Text = "Disabilita tutte"
                LantaviaPulsantiera1.TestoPulsante03 = "Desel."
            Else
                MI1.Text = "Abilita tutte"
                LantaviaPulsantiera1.TestoPulsante03 = "Selez."
            End If
        End If
        LantaviaPulsantiera1.Abilita()
    End Sub

End Class
