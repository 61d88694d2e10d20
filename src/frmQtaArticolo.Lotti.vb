' Sets up lot selection and quantity entry for one article row of a document. GestioneLotti and
' GestioneLottiModifica use the global lot flag and the per-article value from GestitoALotti to
' record a mode in pGestioneLotto: 1 shows a combo filled from Progressivi, 2 shows the free-text
' cLotto, and 0 hides both. ChgArticolo reads that mode to decide which lot control to show. It
' then loads the existing row from Main.gDS when pDocumentoRiga > 0, or refuses a duplicate new
' row, and calls CalcolaDisponibilita to fill pMaxQuantita before showing it in lDisp. CloseMe
' clears the entry fields, drops the document object and the message-window sender, and optionally
' closes the form.
Partial Public Class frmQtaArticolo
    Inherits System.Windows.Forms.Form

#Region " Codice generato da Progettazione Windows Form "

#End Region

#Region " Area dichiarazioni variabili "

#End Region

#Region " Gestione Lotti "


    ' GESTIONE LOTTI
    ' gestione Lotti
    '
    Private Sub GestioneLotti()
        '
        'Dichiarazioni delle variabili private
        Dim strSQL As String

        ' Mode 0 when the global lot feature is off; otherwise GestitoALotti decides per article
        ' between the combo (mode 1) and free text (mode 2).
        If Main.gGestioneLotti = 1 Then
            If GestitoALotti() = 1 Then
                ' A new list is built on every call and rebound below; the first entry is a
                ' placeholder with article 0 and no lot, so real lots start at index 1.
                Lotti = New List(Of ArticoliLotti)

                Dim lottiDs As New DataSet

                Lotti.Add(New ArticoliLotti(0, "Selezionare lotto", 0, False))
                ' For document types "X" and "P" every lot row is listed, even with zero or
                ' negative availability; other types list only lots with Qtadisponibile > 0.
                If pTipoDocumento = "X" Or pTipoDocumento = "P" Then
                    ' The article is matched by code, with single quotes doubled so a code
                    ' containing an apostrophe stays inside the SQL literal.
                    strSQL = "SELECT P.Articolo, P.lotto, P.Qtadisponibile from Articoli A inner join Progressivi P on A.articolo=P.Articolo WHERE A.Codice = '" + Replace(CodArticolo, "'", "''") + "'"
                Else
                    strSQL = "SELECT P.Articolo, P.lotto, P.Qtadisponibile from Articoli A inner join Progressivi P on A.articolo=P.Articolo WHERE p.Qtadisponibile>0 and A.Codice = '" + Replace(CodArticolo, "'", "''") + "'"
                End If

                LoadData.LoadDSTable(lottiDs, strSQL, "lottiArticolo")
                ' The table is loaded as "lottiArticolo" and read back as "LottiArticolo"; DataSet
                ' table lookup ignores case when only one table matches. With no rows the combo
                ' holds only the placeholder.
                If lottiDs.Tables.Contains("LottiArticolo") AndAlso lottiDs.Tables("LottiArticolo").Rows.Count > 0 Then
                    Dim rowLott As Integer
                    For rowLott = 0 To lottiDs.Tables("LottiArticolo").Rows.Count - 1
                        If pTipoDocumento = "X" Then
                            ' For type "X", a row of the current article with a blank lot code is
                            ' listed under the form's current Lotto value with the last argument
                            ' True, so the unlotted stock appears as the lot already on the row.
                            If CType(lottiDs.Tables("LottiArticolo").Rows(rowLott).Item("Articolo"), Integer) = Articolo AndAlso (lottiDs.Tables("LottiArticolo").Rows(rowLott).Item("Lotto").ToString.Trim = "") Then
                                Lotti.Add(New ArticoliLotti(CType(lottiDs.Tables("LottiArticolo").Rows(rowLott).Item("Articolo"), Integer), Lotto, CType(lottiDs.Tables("LottiArticolo").Rows(rowLott).Item("Qtadisponibile"), Decimal), True))
                            Else
                                Lotti.Add(New ArticoliLotti(CType(lottiDs.Tables("LottiArticolo").Rows(rowLott).Item("Articolo"), Integer), lottiDs.Tables("LottiArticolo").Rows(rowLott).Item("Lotto").ToString, CType(lottiDs.Tables("LottiArticolo").Rows(rowLott).Item("Qtadisponibile"), Decimal), False))
                            End If
                        Else
                            Lotti.Add(New ArticoliLotti(CType(lottiDs.Tables("LottiArticolo").Rows(rowLott).Item("Articolo"), Integer), lottiDs.Tables("LottiArticolo").Rows(rowLott).Item("Lotto").ToString, CType(lottiDs.Tables("LottiArticolo").Rows(rowLott).Item("Qtadisponibile"), Decimal), False))
                        End If
                    Next
                End If

                ' Combo mode; the list is bound by Descrizione for display and lArticolo as value.
                pGestioneLotto = 1
                cbLotti.Visible = True
                cLotto.Visible = False
                cbLotti.DataSource = Lotti
                cbLotti.DisplayMember = "Descrizione"
                cbLotti.ValueMember = "lArticolo"
                ' VB treats Nothing as "", so this is true only for a non-empty lot. Every entry
                ' of the article has its id as value, so the current lot is picked by its code.
                If Lotto > "" Then
                    ' Both sides are trimmed, so "A12 " finds "A12"; when nothing matches
                    ' FindIndex returns -1, which leaves the combo with no selection.
                    cbLotti.SelectedIndex = Lotti.FindIndex(Function(l) l.lLotto.Trim = Lotto.Trim)
                End If

                ' Confirm starts disabled whenever the combo is shown.
                cmdConferma.Enabled = False
            Else
                ' Text mode: the article is not lot-managed, so the lot is typed into cLotto.
                pGestioneLotto = 2
                cbLotti.Visible = False
                cLotto.Visible = True
                cLotto.BringToFront()
            End If
        Else
            ' Mode 0 hides both lot controls.
            pGestioneLotto = 0
            cbLotti.Visible = False
            cLotto.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Same decision as GestioneLotti for a row being modified, but it filters by article id
    ''' instead of code, adds no placeholder entry and has no special case for type "X", so list
    ''' indexes map directly to query rows.
    ''' </summary>
    Private Sub GestioneLottiModifica()
        '
        'Dichiarazioni delle variabili private
        Dim lottiDs As DataSet
        Dim strSQL As String

        If Main.gGestioneLotti = 1 Then
            If GestitoALotti() = 1 Then
                '
                Lotti = New List(Of ArticoliLotti)
                lottiDs = New DataSet

                If pTipoDocumento = "X" Or pTipoDocumento = "P" Then
                    ' Articolo is numeric and is appended without quotes.
                    strSQL = "SELECT P.Articolo, P.lotto, P.Qtadisponibile from Articoli A inner join Progressivi P on A.articolo=P.Articolo WHERE A.Articolo = " & Articolo
                Else
                    strSQL = "SELECT P.Articolo, P.lotto, P.Qtadisponibile from Articoli A inner join Progressivi P on A.articolo=P.Articolo WHERE p.Qtadisponibile>0 and A.Articolo = " & Articolo
                End If

                LoadData.LoadDSTable(lottiDs, strSQL, "lottiArticolo")
                If lottiDs.Tables.Contains("LottiArticolo") AndAlso lottiDs.Tables("LottiArticolo").Rows.Count > 0 Then
                    Dim rowLott As Integer
                    For rowLott = 0 To lottiDs.Tables("LottiArticolo").Rows.Count - 1
                        Lotti.Add(New ArticoliLotti(CType(lottiDs.Tables("LottiArticolo").Rows(rowLott).Item("Articolo"), Integer), lottiDs.Tables("LottiArticolo").Rows(rowLott).Item("Lotto").ToString, CType(lottiDs.Tables("LottiArticolo").Rows(rowLott).Item("Qtadisponibile"), Decimal), False))
                    Next
                End If

                ' Mode 1 binding matches GestioneLotti so ChgArticolo and CloseMe treat both paths
                ' alike.
                pGestioneLotto = 1
                cbLotti.Visible = True
                cLotto.Visible = False
                cbLotti.DataSource = Lotti
                cbLotti.DisplayMember = "Descrizione"
                cbLotti.ValueMember = "lArticolo"
                If Lotto > "" Then
                    cbLotti.SelectedIndex = Lotti.FindIndex(Function(l) l.lLotto.Trim = Lotto.Trim)
                End If

                cmdConferma.Enabled = False
            Else
                pGestioneLotto = 2
                cbLotti.Visible = False
                cLotto.Visible = True
            End If
        Else
            pGestioneLotto = 0
            cbLotti.Visible = False
            cLotto.Visible = False
        End If
    End Sub


#End Region

    'Chiudo la form ripristinando i puntatori ed i controlli modificati
    '
    Private Sub CloseMe(Optional ByVal EseguiClose As Boolean = True)
        'Ripristino tastiera
        If LantaviaTitolo1.TastieraAttiva Then
            LantaviaTitolo1.AttivaTastiera()
        End If

        'Azzero le variabili
        cQuantita.Text = ""
        ' Clearing the entry fields lets the form be reused when EseguiClose is False.
        cbLotti.Text = ""
        cPrezzoCLI.Text = ""
        cPrezzoUnitario.Text = ""
        cPercSconto1.Text = ""
        cPercSconto2.Text = ""
        cPercSconto3.Text = ""

        'Distruggo l'oggetto del Documento
        If pClDocumento IsNot Nothing Then
            ' Once pClDocumento is Nothing, CalcolaDisponibilita skips the subtraction of other
            ' rows on the document.
            pClDocumento = Nothing
        End If

        ' The scanner is stopped before the sender is cleared and the form is closed.
        DisattivaScanner()

        'Rimuovo la funzione richiamante il nome del Form attivo
        Main.msgWindow.Sender = Nothing

        'Se Flag = True chiudo la Form
        If EseguiClose Then
            ' Callers pass False to reset the form without closing it.
            Me.Close()
        End If
    End Sub

    'Calcola l'effettiva disponibilita' di un articolo (esclusa la quantita' gia' commissionata sul documento corrente)
    Private Sub CalcolaDisponibilita()
        'Dichiarazione variabili
        Dim I As Integer
        ' Running total of the quantities already committed on the other rows of this document for
        ' the same article.
        Dim pQtaTotale As Decimal

        Try

            'Calcolo la disponibilita'
            If Main.gCliente.Attivita = 1 Or Main.gTipoGestione = "P" Then
                ' For client activity 1 or management type "P" stock is computed over all lots
                ' (empty lot); otherwise only for the lot in cLotto, even when the combo is the
                ' visible control.
                pMaxQuantita = CalcolaGiacenza(pArticolo, "")
            Else
                pMaxQuantita = CalcolaGiacenza(pArticolo, cLotto.Text.Trim)
            End If

            'Scorro eventuali righe inserite in precedenza ed in caso contrario sottraggo la qta dalla giacenza
            If pClDocumento IsNot Nothing AndAlso pClDocumento.pGestioneGiacenze AndAlso Not pClDocumento.pDocMagazzino Then
                Dim DViewRigheP As New DataView(Main.gDS.Tables("DocumentiRighe"))
                DViewRigheP.RowFilter = "DocumentoTesta = " & pNumDoc & " AND Articolo = " & pArticolo & " AND tiporiga<>'A'" & " AND DocumentoRiga <> " & pDocumentoRiga
                pQtaTotale = 0

                For I = 0 To DViewRigheP.Count - 1
                    ' Example: stock 10, other rows 3 and 2, pSegnoScarico 1 gives a total of 5
                    ' and a maximum of 5; with a sign of -1 the same rows raise the maximum to 15.
                    pQtaTotale += Convert.ToDecimal(DViewRigheP.Item(I)("Quantita1")) * pClDocumento.pSegnoScarico
                Next
                pMaxQuantita -= pQtaTotale
            End If
        Catch ex As Exception
            ' Any failure leaves the availability at 0 after showing the message.
            pMaxQuantita = 0
            MessageBox.Show("CalcolaDisponibilita. Errore: " & ex.Message)
        End Try
    End Sub

    'Cambia l'articolo corrente
    '
    Private Function ChgArticolo() As Boolean
        'Cerco se ho gia' inserito in precedenza un articolo e decremento le quantita'
        Dim pDViewR As DataView


        'Leggo i dati dell'articolo
        cCodArticolo.Text = pCodArticolo.Trim
        cDesArticolo.Text = pDesArticolo.Trim

        ' For an existing row its TipoRiga is read, falling back to the type of causale 1 when
        ' null; the filter must find the row, because Item(0) is read directly.
        If pDocumentoRiga > 0 Then
            If pDViewR Is Nothing Then
                pDViewR = New DataView(Main.gDS.Tables("DocumentiRighe"))
                pDViewR.RowFilter = "DocumentoTesta = " & pNumDoc & " AND DocumentoRiga = " & pDocumentoRiga
            End If

            pCausaleRiga = Main.ChkNull(pDViewR.Item(0).Item("TipoRiga"), Main.gCausaleRiga(1).TipoRiga)
        End If

        GetDatiArticoli()

        'Cerco il Lotto
        If Main.gCliente.Attivita = 1 Or Main.gTipoGestione = "P" Then pLotto = ""
        cLotto.Text = pLotto


        Dim sMsg As String
        Dim qta1 As Decimal
        Dim qta2 As Decimal
        ' An article in a take-X-pay-Y promotion cannot become a gift row (causale 2); False is
        ' returned before any control is changed.
        If pXperY And pCausaleRiga = Main.gCausaleRiga(2).TipoRiga Then
            sMsg = "Impossibile omaggiare Articolo in Promozione '" & CType(modDocumenti.PS.CampagnaSconto.PrendiX, Int32) _
                 & " per " & CType(modDocumenti.PS.CampagnaSconto.PaghiY, Int32) & "'"
            MessageBox.Show(sMsg, "Controllo Articolo", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Return False
        End If

        'invisible quantita2
        lQuantita2.Visible = pGestioneUM2
        cQuantita2.Visible = pGestioneUM2
        cUnitaMisura2.Visible = pGestioneUM2
        lDisp2.Visible = pGestioneUM2

        'Abilito i campi per l'inserimento del lotto  
        If (pGestioneLotto > 0 Or Main.gCliente.Attivita = 1) And pTipoDocumento <> "" Then  ' inserisco anche gestione Lotto compaginatore
            lLotto.Visible = True
            If pGestioneLotto = 2 Then
                cLotto.Visible = True
            Else
                cbLotti.Visible = True
            End If
        Else
            lLotto.Visible = False
            cLotto.Visible = False
            cbLotti.Visible = False
            pLotto = ""
            cLotto.Text = ""
        End If

        ' Pending UI messages are processed so the visibility changes take effect before the
        ' availability query.
        Application.DoEvents()

        'Scrivo le disponiblita'
        CalcolaDisponibilita()

        'Default
        pPrezzoModificato = False
        pScontoModificato = False

        'Se sulla riga ho salvato precedentente la quantita' oppure ne arrivo uno modificato arriva la quantita' precedente
        'In questo caso anche il lotto e' sicuramente settato
        If pDocumentoRiga > 0 Then

            If pDViewR Is Nothing Then
                pDViewR = New DataView(Main.gDS.Tables("DocumentiRighe"))
                pDViewR.RowFilter = "DocumentoTesta = " & pNumDoc & " AND DocumentoRiga = " & pDocumentoRiga
            End If

            ' The loaded row must match document, article, lot and type; any mismatch shows an
            ' error and returns False without filling the fields.
            If Not (Convert.ToInt32(Main.ChkNull(pDViewR(0).Item("DocumentoTesta"), 0)) = pNumDoc And Convert.ToInt32(Main.ChkNull(pDViewR(0).Item("Articolo"), 0)) = pArticolo _
            And Trim(Main.ChkNull(pDViewR(0).Item("Lotto"), "")) = pLotto And CType(Main.ChkNull(pDViewR(0).Item("TipoRiga"), ""), Char) = pCausaleRiga) Then
                MessageBox.Show("ERRORE sulla selezione riga!", "Controllo Articolo", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                If Not pDViewR Is Nothing Then
                    pDViewR.Dispose()
                End If
                Return False
            End If

            'Setto la quantita'
            If Main.ChkNull(pDViewR(0).Item("PrendiXperY"), False) Then
                ' For X-per-Y rows the quantity is the sold part plus the free part, e.g. 2 sold
                ' plus 1 free gives 3.
                qta1 = Convert.ToDecimal(Main.ChkNull(pDViewR(0).Item("QtaVenditaXperY"), 0)) + _
                                        Convert.ToDecimal(Main.ChkNull(pDViewR(0).Item("QtaOmaggioXperY"), 0))
            Else
                qta1 = Main.ChkNull(pDViewR(0).Item("Quantita1"), 0)
            End If


            'setto quantita1 e quantita2
            qta2 = Main.ChkNull(pDViewR(0).Item("Quantita2"), 0)

                cLotto.Text = Main.ChkNull(pDViewR(0).Item("Lotto"), "")
                pPrezzoCLI = (Main.ChkNull(pDViewR(0).Item("PrezzoCliente"), 0))
                pPrezzoUnitario = (Main.ChkNull(pDViewR(0).Item("PrezzoUnitario"), 0))
            pCausaleSconto1 = (Main.ChkNull(pDViewR(0).Item("CausaleSconto1"), ""))
            pCausaleSconto2 = (Main.ChkNull(pDViewR(0).Item("CausaleSconto2"), ""))
            pCausaleSconto3 = (Main.ChkNull(pDViewR(0).Item("CausaleSconto3"), ""))

            pPercSconto1 = (Main.ChkNull(pDViewR(0).Item("PercSconto1"), 0))
            pPercSconto2 = (Main.ChkNull(pDViewR(0).Item("PercSconto2"), 0))
            pPercSconto3 = (Main.ChkNull(pDViewR(0).Item("PercSconto3"), 0))
            pTipoSconto1 = (Main.ChkNull(pDViewR(0).Item("TipoSconto1"), ""))
            pTipoSconto2 = (Main.ChkNull(pDViewR(0).Item("TipoSconto2"), ""))
            pTipoSconto3 = (Main.ChkNull(pDViewR(0).Item("TipoSconto3"), ""))
            pCampagnaSconto = (Main.ChkNull(pDViewR(0).Item("CampagnaSconto"), ""))
            pXperY = (Main.ChkNull(pDViewR(0).Item("PrendiXperY"), False))

            ' controllo se il prezzo è stato modificato
            If pPrezzoUnitario <> pPrezzoCLI Then
                ' A unit price that differs from the client price is treated as a manual change,
                ' so the promotion label is hidden.
                pPrezzoModificato = True
                lPromo.Text = ""
                lPromo.Visible = False
            End If

            ' se ho inserito in precedenza una Riga Promo del tipo X per Y .. prelevo la Quantita' Minima
            ' per aumentare la quantita' poter eliminare la riga Sconto automatica
            pCampagnaOmaggio = Trim$(Convert.ToString(pDViewR(0).Item("CampagnaOmaggio")))
            ' On a gift-campaign row the three discounts are shown as zero and the quantity
            ' becomes the campaign minimum, overriding the value read above.
            If pCampagnaOmaggio <> "" Then
                pQtaMinCampagnaOmaggio = Main.ChkNull(pDViewR(0).Item("QtaMinCampagna"), 0)
                cPercSconto1.Text = "0.0"
                cPercSconto2.Text = "0.0"
                cPercSconto3.Text = "0.0"
                qta1 = pQtaMinCampagnaOmaggio
            End If
            ' ----------

        Else    ' se sulla nuova riga ho già impostato la quantità come in in caso di riga aggiununta da compaginatore
            Dim sRowFilter As String
            ' A new row is refused if the document already has a row with the same article, lot
            ' and type, so each combination appears only once.
            sRowFilter = "DocumentoTesta = " & pNumDoc & " AND Articolo = " & pArticolo & " AND Lotto = '" & Replace(pLotto, "'", "''") & "' AND TipoRiga = '" & pCausaleRiga & "'"
            ' gestione lotto
            If pDViewR Is Nothing Then
                pDViewR = New DataView(Main.gDS.Tables("DocumentiRighe"))
                pDViewR.RowFilter = sRowFilter
                If pDViewR.Count > 0 Then
                    MessageBox.Show("ERRORE sulla selezione riga!", "Controllo Articolo", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    If Not pDViewR Is Nothing Then
                        pDViewR.Dispose()
                    End If
                    Return False
                End If
            End If
            If pQta = 0 Then
                ' Without a requested quantity the global default is proposed.
                qta1 = Main.gQtaDefault
            Else
                qta1 = pQta
            End If
            qta2 = 0
        End If

        ' Rows of causale 5 or 6 keep a negative quantity; for any other type it is made positive,
        ' e.g. -4 becomes 4.
        If pCausaleRiga = Main.gCausaleRiga(6).TipoRiga Or pCausaleRiga = Main.gCausaleRiga(5).TipoRiga Then

        Else
            If qta1 < 0 Then qta1 = -qta1
        End If

        ' And binds tighter than Or, so this reads (UPDATE with pQta > 0) or ADD, on an existing
        ' row that is not being modified: the stored quantity is shown as previous and the entry
        ' field gets pQta.
        If pDocumentoRiga > 0 And Not pModificaRiga _
            And (Main.gQtaInsMode = Main.gQtaInsModeType.UPDATE And pQta > 0 Or Main.gQtaInsMode = Main.gQtaInsModeType.ADD) Then
            cQtaPrec.Text = FormatQta(qta1)
            cUMPrec.Text = cUnitaMisura.Text
            lQtaPrec.Visible = True
            cQtaPrec.Visible = True
            cUMPrec.Visible = True
            cQuantita.Text = FormatQta(pQta)
        Else
            cQtaPrec.Text = ""
            cUMPrec.Text = ""
            lQtaPrec.Visible = False
            cQtaPrec.Visible = False
            cUMPrec.Visible = False
            ' Otherwise the entry field shows the stored or default quantity and the
            ' previous-quantity controls are hidden.
            cQuantita.Text = FormatQta(qta1)
        End If
        cQuantita2.Text = FormatQta(qta2)

        ' Shows the availability computed by CalcolaDisponibilita, formatted with pFmtQta.
        lDisp.Text = pMaxQuantita.ToString(pFmtQta)


        If pDViewR IsNot Nothing Then
            pDViewR.Dispose()
        End If
        Return True

    End Function


    ''' <summary>
    ''' Returns the GestioneLotto value of pArticolo from Articoli; callers compare it with 1. It
    ''' returns 0 when the article has no row or the query fails, because gestioneLotto starts at 0.
    ''' </summary>
    Private Function GestitoALotti() As Int16
        '
        'Dichiarazioni delle variabili private
        Dim strSQL As String
        Dim Cmd As SqlServerCe.SqlCeCommand
        Dim gestioneLotto As Int16
        Dim rs As SqlServerCe.SqlCeDataReader

        Try
            'Dimensiono e valorizzo le stringhe
            strSQL = "SELECT GestioneLotto FROM Articoli" & _
                    " WHERE Articolo = " & pArticolo

            'Istanzio il recordset e valorizzo i parametri
            Cmd = New SqlServerCe.SqlCeCommand(strSQL, Main.gConn)
            Cmd.CommandType = CommandType.Text
            ' Only the first record is read; the reader is closed in Finally.
            rs = Cmd.ExecuteReader()

            'Leggo il record
            If rs.Read Then
                gestioneLotto = Convert.ToInt16(rs("GestioneLotto"))
            End If
        Catch ex As Exception
            MessageBox.Show("GetDatiArticoli. Errore: " & ex.Message)
        Finally
            'Rilascio
            If rs IsNot Nothing Then rs.Close()
            Cmd.Dispose()
        End Try

        Return gestioneLotto
    End Function


End Class
