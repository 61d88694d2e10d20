' Saves the article line being entered on this quantity form into the in-memory DocumentiRighe
' table of gDS, and handles deleting that line, barcode input and lot selection. SalvaRiga
' validates the input and then takes one of three paths. If an existing row is set to quantity
' zero, it hands off to DelRiga. If the row is new, it adds a sale row and, when there is a free
' quantity, a linked free-goods row. If the row already exists, it rewrites it and then creates,
' updates or deletes its linked free-goods row. Rows are found through DataView filters on
' DocumentoTesta (pNumDoc), DocumentoRiga, Articolo, Lotto and TipoRiga. Every stored value comes
' from form-level fields such as pDocumentoRiga, pTotaliRiga and the discount and campaign fields.
' The lot combo and the barcode handler both fill cLotto, and the combo also rejects a lot that is
' already in the document.
Option Explicit On 

Imports System.Data.SqlServerCe
Imports InTheHand.Net.Sockets

Imports Dorvalin.Database.DBUtility
Imports Dorvalin.Database.DBProvider
Imports Dorvalin.Utility
Imports Dorvalin.ModDB
Imports Dorvalin.Main
Imports Dorvalin.modDocumenti
Imports Dorvalin.Database.Provider.ServerCe
Imports DorvaLin.clDocumento
Imports System.Drawing

Partial Public Class frmQtaArticolo
    Inherits System.Windows.Forms.Form

    ' Inserimento della singola riga dato articolo
    ' Se quantità a zero e riga da modificare --> Cancellazione Riga
    Private Function SalvaRiga() As Boolean
        ' Returns True when the row was written or the zero-quantity delete path was taken.
        ' Returns False when a check fails or an exception is caught.
        Try
            ' DocumentoRiga is computed below. It is the id given to a new row, and the next
            ' unused id when an edited row needs a new free-goods row.
            Dim DocumentoRiga As Integer 'Numero stabilito da Database
            Dim DocumentoRigaTrovata As Integer
            Dim RigheRow As System.Data.DataRow
            Dim NumeroRiga As Int16 'Numero riga logico
            Dim PrezzoCliente As Decimal, PrezzoUnitario As Decimal, PercSconto1 As Decimal, PercSconto2 As Decimal, PercSconto3 As Decimal, AliquotaIva As Decimal, CodiceLotto As String, QtaMinCampagna As Decimal
            Dim Quantita2 As Decimal
            Dim dvRighe As System.Data.DataView
            ' appo is a Single that holds amounts after they are cut to two decimals through
            ' string formatting.
            Dim appo As Single
            Dim a As Int16
            Dim Tipo As String
            Dim DesTipoRiga As String

            SalvaRiga = False

            ' A non-negative pDocumentoRiga is the id of the row being edited. A negative value,
            ' -1 as set by the lot combo, means a new row.
            If pDocumentoRiga >= 0 Then
                'Riga già Presente
                If IsNumeric(cQuantita.Text) AndAlso Convert.ToDecimal(cQuantita.Text) = 0 Then
                    'Se riga già presente e quantità a zero se ne chiede conferma , in caso positivo il metodo DelRiga provvede alla cancellaione senza chiedere ulteriore conferma , in caso negativo si esce dal metodo.
                    DelRiga()
                    ' True is returned whatever DelRiga did. The user may have declined, or
                    ' DelRiga may have shown only a campaign notice, so the caller cannot tell
                    ' whether the row is gone.
                    SalvaRiga = True
                    Exit Function
                End If
            End If

            pSottoGiacSegnalato = False
            ' If ChkQta rejects the quantity, the caret is moved to the end of the quantity text
            ' and focus returns there. Nothing is written to the table.
            If Not ChkQta() Then
                cQuantita.SelectionStart = cQuantita.TextLength
                cQuantita.Focus()
                SalvaRiga = False
                Exit Function
            End If

            If pTipoDocumento <> "" Then
                ' A lot is mandatory only when a document type is set and lot management
                ' (pGestioneLotto = 1) is on. A blank or whitespace-only lot then stops the save.
                If pGestioneLotto = 1 And cLotto.Text.Trim = "" Then
                    MessageBox.Show("Inserimento LOTTO obbligatorio!", "ATTENZIONE", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    cLotto.Focus()
                    SalvaRiga = False
                    Exit Function
                End If
            End If

            ' CalcTot is called before any pTotaliRiga quantity or amount is read below.
            CalcTot()

            'Percentuali
            PrezzoCliente = strToDecimal(cPrezzoCLI.Text)
            PrezzoUnitario = strToDecimal(cPrezzoUnitario.Text)
            PercSconto1 = strToDecimal(cPercSconto1.Text)
            PercSconto2 = strToDecimal(cPercSconto2.Text)
            PercSconto3 = strToDecimal(cPercSconto3.Text)
            AliquotaIva = strToDecimal(cAliquotaIVA.Text)
            CodiceLotto = cLotto.Text.Trim

            Quantita2 = strToDecimal(cQuantita2.Text)
            ' Without a second unit of measure, Quantita2 is stored as zero whatever the field
            ' shows.
            If Not pGestioneUM2 Then Quantita2 = 0

            ' Here the sale quantity is negated before it is stored. This happens when the
            ' document object has pRabboccoCamion set and the row type equals entry 8 of
            ' gCausaleRiga. For example, a V_Qta of 5 is saved as -5.
            If pClDocumento IsNot Nothing AndAlso pClDocumento.pRabboccoCamion And pCausaleRiga = gCausaleRiga(8).TipoRiga Then
                pTotaliRiga.V_Qta = -pTotaliRiga.V_Qta
            End If

            'Forzatura FULL
            Tipo = pCausaleRiga
            DesTipoRiga = ""
            ' Only entries 1 to 10 of gCausaleRiga are searched. If no TipoRiga matches,
            ' DesTipoRiga stays empty.
            For a = 1 To 10 'Anomalia n 8
                If Tipo = gCausaleRiga(a).TipoRiga Then
                    DesTipoRiga = gCausaleRiga(a).DesTipoRiga
                    Exit For
                End If
            Next

            pTipoOmaggio = ""

            ' Entry 2 of gCausaleRiga is the free-goods row type throughout this file. For that
            ' type, TipoOmaggio is "2" when pTipoArticolo is "O" and "1" otherwise; for every
            ' other type it is empty.
            If Tipo = gCausaleRiga(2).TipoRiga Then
                If pTipoArticolo = "O" Then pTipoOmaggio = "2" Else pTipoOmaggio = "1"
            End If
            QtaMinCampagna = 0
            ' When both an omaggio campaign and a discount campaign are set, the discount
            ' campaign's QtaMinima wins, because it is assigned last.
            If pCampagnaOmaggio.Trim <> "" Then
                QtaMinCampagna = pQtaMinCampagnaOmaggio
            End If
            If pCampagnaSconto.Trim <> "" Then
                QtaMinCampagna = modDocumenti.PS.CampagnaSconto.QtaMinima
            End If

            dvRighe = New DataView(gDS.Tables("DocumentiRighe"))

            With dvRighe
                ' Apostrophes in the lot are doubled for the filter expression. For example, a lot
                ' O'1 becomes 'O''1'. The match also requires the same document, article and row
                ' type.
                .RowFilter = "DocumentoTesta = " & pNumDoc & " AND Articolo = " & pArticolo & " AND Lotto = '" & CodiceLotto.Replace("'", "''") & "' AND TipoRiga = '" & Tipo & "'"
                ' Only the first matching row is considered. -1 means no row with this article,
                ' lot and type exists.
                If dvRighe.Count > 0 Then
                    DocumentoRigaTrovata = Convert.ToInt32(dvRighe.Item(0)("DocumentoRiga"))
                Else
                    DocumentoRigaTrovata = -1
                End If
            End With

            ' This check must pass before anything is written. A new row (pDocumentoRiga = -1)
            ' passes only if no row has the same article, lot and type. An edit passes only if the
            ' matching row is the one being edited. For example, editing row 42 after changing the
            ' lot to one already saved as row 45 gives 45 <> 42 and aborts the save.
            If DocumentoRigaTrovata <> pDocumentoRiga Then
                MessageBox.Show("ERRORE sulla selezione riga!" & vbCrLf & "Click su ANNULLA e reinserire l'articolo!", "Salvataggio Riga", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                SalvaRiga = False
                Exit Function
            End If

            If dvRighe Is Nothing Then
                dvRighe = New DataView(gDS.Tables("DocumentiRighe"))
            Else
                ' The view is reused, so its sort and filter are cleared before the new filter is
                ' applied.
                dvRighe.Sort = ""
                dvRighe.RowFilter = ""
            End If

            dvRighe.RowFilter = "DocumentoTesta = " & pNumDoc

            ' The new ids follow the row with the highest NumeroRiga in this document. For
            ' example, if that row has NumeroRiga 3 and DocumentoRiga 42, the new row gets
            ' DocumentoRiga 43 and NumeroRiga 4.
            If dvRighe.Count <> 0 Then
                dvRighe.Sort = "NumeroRiga DESC"
                DocumentoRiga = Convert.ToInt32(dvRighe.Item(0)("DocumentoRiga")) + 1
                NumeroRiga = Convert.ToInt16(dvRighe.Item(0)("NumeroRiga")) + 1
            Else
                ' When the document has no rows yet, the id continues from the highest
                ' DocumentoRiga saved for other documents. ChkNull turns a null MAX into 0. For
                ' example, a MAX of 57 gives 58, and no rows at all gives 1.
                DocumentoRiga = 1 + Main.ChkNull(Main.EseguiSQL("SELECT MAX(DocumentoRiga) FROM DocumentiRighe WHERE DocumentoTesta <> " & pNumDoc, True), 0)
                NumeroRiga = 1
            End If

            ' This branch handles a new row. The sale row is built with every column, including
            ' the descriptive article fields.
            If pDocumentoRiga < 0 Then
                RigheRow = gDS.Tables("DocumentiRighe").NewRow
                RigheRow.Item("DocumentoTesta") = pNumDoc
                RigheRow.Item("DocumentoRiga") = DocumentoRiga
                RigheRow.Item("NumeroRiga") = NumeroRiga
                RigheRow.Item("TipoRiga") = Tipo
                RigheRow.Item("TipoOmaggio") = pTipoOmaggio
                RigheRow.Item("Articolo") = pArticolo

                RigheRow.Item("Lotto") = CodiceLotto
                RigheRow.Item("AliquotaIva") = AliquotaIva
                RigheRow.Item("Quantita1") = pTotaliRiga.V_Qta
                RigheRow.Item("Quantita2") = Quantita2
                RigheRow.Item("PrezzoCliente") = PrezzoBase
                RigheRow.Item("PrezzoUnitario") = PrezzoUnitario
                RigheRow.Item("CausaleSconto1") = pCausaleSconto1
                RigheRow.Item("CausaleSconto2") = pCausaleSconto2
                RigheRow.Item("CausaleSconto3") = pCausaleSconto3


                RigheRow.Item("PercSconto1") = PercSconto1
                RigheRow.Item("PercSconto2") = PercSconto2
                RigheRow.Item("PercSconto3") = PercSconto3
                RigheRow.Item("TipoSconto1") = pTipoSconto1
                RigheRow.Item("TipoSconto2") = pTipoSconto2
                RigheRow.Item("TipoSconto3") = pTipoSconto3
                RigheRow.Item("CampagnaOmaggio") = pCampagnaOmaggio.Trim
                RigheRow.Item("CampagnaSconto") = pCampagnaSconto.Trim
                RigheRow.Item("QtaMinCampagna") = QtaMinCampagna

                RigheRow.Item("PrendiXperY") = pXperY
                ' Both the sale row and its free-goods row store the sale quantity and the free
                ' quantity of the X-for-Y offer.
                RigheRow.Item("QtaVenditaXperY") = pTotaliRiga.V_Qta
                RigheRow.Item("QtaOmaggioXperY") = pTotaliRiga.O_Qta
                ' With a free quantity, the sale row points forward to the free row that is added
                ' right after it. For example, sale row 43 links to 44, and free row 44 links back
                ' to 43.
                If pTotaliRiga.O_Qta = 0 Then
                    RigheRow.Item("DocRigaLegameXperY") = 0 'Riga non correlata
                Else
                    RigheRow.Item("DocRigaLegameXperY") = DocumentoRiga + 1
                End If

                ' The amount is formatted to two decimals and parsed back as Single. For example,
                ' 12.345 becomes "12.35" and then 12.35, and 0.5 formats as ".50" and parses back
                ' as 0.5.
                appo = CSng(pTotaliRiga.V_ImportoNonIvato.ToString("######.00"))   'Calcolato su aliquota antecedente modifiche (su prezzo senza sconti)
                RigheRow.Item("Importo") = appo 'appo è single
                appo = CSng(pTotaliRiga.V_ImportoIvato.ToString("######.00"))      'Calcolato su aliquota antecedente modifiche (su prezzo senza sconti)
                RigheRow.Item("ImportoIvato") = appo

                RigheRow.Item("CodArticolo") = pCodArticolo
                RigheRow.Item("DesArticolo") = pDesArticolo
                RigheRow.Item("Barcode") = pBarcode
                RigheRow.Item("PrezzoBase") = pPrezzoBase
                RigheRow.Item("TipoArticolo") = pTipoArticolo
                RigheRow.Item("DesTipoRiga") = DesTipoRiga
                RigheRow.Item("CodiceFornitore") = pCodiceFornitore
                gDS.Tables("DocumentiRighe").Rows.Add(RigheRow)

                ' The free-goods row takes the next NumeroRiga and DocumentoRiga after the sale
                ' row, so the forward link written above matches it.
                If pTotaliRiga.O_Qta > 0 Then
                    NumeroRiga += 1
                    DocumentoRiga += 1
                    RigheRow = gDS.Tables("DocumentiRighe").NewRow
                    RigheRow.Item("DocumentoTesta") = pNumDoc
                    RigheRow.Item("DocumentoRiga") = DocumentoRiga
                    RigheRow.Item("NumeroRiga") = NumeroRiga
                    ' The type is forced to the free-goods entry 2 and the quantity to O_Qta. The
                    ' amounts come from the O_ fields of pTotaliRiga.
                    RigheRow.Item("TipoRiga") = gCausaleRiga(2).TipoRiga
                    If pTipoArticolo = "O" Then
                        RigheRow.Item("TipoOmaggio") = "2"
                    Else
                        RigheRow.Item("TipoOmaggio") = "1"
                    End If

                    RigheRow.Item("Articolo") = pArticolo
                    RigheRow.Item("Lotto") = CodiceLotto
                    RigheRow.Item("AliquotaIva") = AliquotaIva
                    RigheRow.Item("Quantita1") = pTotaliRiga.O_Qta
                    RigheRow.Item("Quantita2") = 0
                    RigheRow.Item("PrezzoCliente") = PrezzoCliente
                    RigheRow.Item("PrezzoUnitario") = PrezzoUnitario
                    RigheRow.Item("CausaleSconto1") = pCausaleSconto1
                    RigheRow.Item("CausaleSconto2") = pCausaleSconto2
                    RigheRow.Item("CausaleSconto3") = pCausaleSconto3
                    RigheRow.Item("PercSconto1") = PercSconto1
                    RigheRow.Item("PercSconto2") = PercSconto2
                    RigheRow.Item("PercSconto3") = PercSconto3
                    RigheRow.Item("TipoSconto1") = pTipoSconto1
                    RigheRow.Item("TipoSconto2") = pTipoSconto2
                    RigheRow.Item("TipoSconto3") = pTipoSconto3
                    RigheRow.Item("CampagnaOmaggio") = pCampagnaOmaggio.Trim
                    RigheRow.Item("CampagnaSconto") = pCampagnaSconto.Trim
                    RigheRow.Item("QtaMinCampagna") = QtaMinCampagna

                    RigheRow.Item("PrendiXperY") = pXperY
                    RigheRow.Item("QtaVenditaXperY") = pTotaliRiga.V_Qta
                    RigheRow.Item("QtaOmaggioXperY") = pTotaliRiga.O_Qta
                    ' The free row links back to the sale row, whose id is one less.
                    RigheRow.Item("DocRigaLegameXperY") = DocumentoRiga - 1 'Riga collegata riferimento 1^ Riga

                    appo = CSng(pTotaliRiga.O_ImportoNonIvato.ToString("######.00"))
                    RigheRow.Item("Importo") = appo
                    appo = CSng(pTotaliRiga.O_ImportoIvato.ToString("######.00"))
                    RigheRow.Item("ImportoIvato") = appo

                    RigheRow.Item("CodArticolo") = pCodArticolo
                    RigheRow.Item("DesArticolo") = pDesArticolo
                    RigheRow.Item("Barcode") = pBarcode
                    RigheRow.Item("PrezzoBase") = pPrezzoBase
                    RigheRow.Item("TipoArticolo") = pTipoArticolo
                    RigheRow.Item("DesTipoRiga") = gCausaleRiga(2).DesTipoRiga '_Omaggio = 2
                    RigheRow.Item("CodiceFornitore") = pCodiceFornitore
                    gDS.Tables("DocumentiRighe").Rows.Add(RigheRow)
                End If

            Else
                ' This branch handles an existing row. The view is cleared again before it is
                ' filtered on that row alone. The check at the top guarantees that the row exists.
                If dvRighe Is Nothing Then
                    dvRighe = New DataView(gDS.Tables("DocumentiRighe"))
                Else
                    dvRighe.Sort = ""
                    dvRighe.RowFilter = ""
                End If

                dvRighe.RowFilter = "DocumentoTesta = " & pNumDoc & " AND DocumentoRiga = " & pDocumentoRiga
                Dim XperY As Boolean
                Dim iRigaLegame As Integer

                ' The stored PrendiXperY and link are read before the row is overwritten. Below,
                ' the stored flag or a new free quantity decides whether the linked free-goods row
                ' is touched.
                XperY = Main.ChkNull(dvRighe(0).Item("PrendiXperY"), False)
                ' The old link is read before the row is overwritten. A null link counts as 0,
                ' meaning no linked row.
                iRigaLegame = Convert.ToInt32(Main.ChkNull(dvRighe(0).Item("DocRigaLegameXperY"), 0D))
                ' Only pricing, quantity, type and campaign fields are rewritten. CodArticolo,
                ' DesArticolo and TipoArticolo keep their stored values.
                dvRighe.Item(0)("TipoRiga") = Tipo
                dvRighe.Item(0)("TipoOmaggio") = pTipoOmaggio

                dvRighe.Item(0)("Articolo") = pArticolo

                dvRighe.Item(0)("Lotto") = CodiceLotto
                dvRighe.Item(0)("AliquotaIva") = AliquotaIva
                dvRighe.Item(0)("Quantita1") = pTotaliRiga.V_Qta
                dvRighe.Item(0)("Quantita2") = Quantita2
                dvRighe.Item(0)("PrezzoCliente") = PrezzoCliente
                dvRighe.Item(0)("PrezzoUnitario") = PrezzoUnitario
                dvRighe.Item(0)("CausaleSconto1") = pCausaleSconto1
                dvRighe.Item(0)("CausaleSconto2") = pCausaleSconto2
                dvRighe.Item(0)("CausaleSconto3") = pCausaleSconto3
                dvRighe.Item(0)("PercSconto1") = PercSconto1
                dvRighe.Item(0)("PercSconto2") = PercSconto2
                dvRighe.Item(0)("PercSconto3") = PercSconto3
                dvRighe.Item(0)("TipoSconto1") = pTipoSconto1
                dvRighe.Item(0)("TipoSconto2") = pTipoSconto2
                dvRighe.Item(0)("TipoSconto3") = pTipoSconto3
                dvRighe.Item(0)("CampagnaOmaggio") = pCampagnaOmaggio.Trim
                dvRighe.Item(0)("CampagnaSconto") = pCampagnaSconto.Trim
                dvRighe.Item(0)("QtaMinCampagna") = QtaMinCampagna

                dvRighe.Item(0)("PrendiXperY") = pXperY
                dvRighe.Item(0)("QtaVenditaXperY") = pTotaliRiga.V_Qta
                dvRighe.Item(0)("QtaOmaggioXperY") = pTotaliRiga.O_Qta
                ' A zero free quantity clears the link. Otherwise an existing link is kept, and a
                ' row with no link gets DocumentoRiga, the next unused id computed above. The free
                ' row created further down uses that same id.
                If pTotaliRiga.O_Qta = 0 Then
                    dvRighe.Item(0)("DocRigaLegameXperY") = 0 'Riga non correlata
                Else
                    If iRigaLegame = 0 Then dvRighe.Item(0)("DocRigaLegameXperY") = DocumentoRiga
                End If

                appo = CSng(pTotaliRiga.V_ImportoNonIvato.ToString("######.00"))   'Calcolato su aliquota antecedente modifiche (su prezzo senza sconti)
                dvRighe.Item(0)("Importo") = appo 'appo è single
                appo = CSng(pTotaliRiga.V_ImportoIvato.ToString("######.00"))      'Calcolato su aliquota antecedente modifiche (su prezzo senza sconti)
                dvRighe.Item(0)("ImportoIvato") = appo

                dvRighe.Item(0)("Barcode") = pBarcode
                dvRighe.Item(0)("PrezzoBase") = pPrezzoBase
                dvRighe.Item(0)("DesTipoRiga") = DesTipoRiga
                dvRighe.Item(0)("CodiceFornitore") = pCodiceFornitore

                ' Rows already saved with PrendiXperY, or now yielding a free quantity, manage a
                ' linked free-goods row. For any other row, the edit ends with the fields set above.
                If XperY OrElse pTotaliRiga.O_Qta > 0 Then

                    ' The view is reset once more and then pointed at the linked row through the
                    ' old link value. With no old link, the filter is DocumentoRiga = 0.
                    If dvRighe Is Nothing Then
                        dvRighe = New DataView(gDS.Tables("DocumentiRighe"))
                    Else
                        dvRighe.Sort = ""
                        dvRighe.RowFilter = ""
                    End If

                    dvRighe.RowFilter = "DocumentoTesta = " & pNumDoc & " AND DocumentoRiga = " & iRigaLegame
                    ' When the free quantity has dropped to zero, the linked free-goods row, if
                    ' found, is deleted from the table.
                    If pTotaliRiga.O_Qta = 0 Then
                        If dvRighe.Count = 1 Then
                            dvRighe.Delete(0)
                        End If
                    Else
                        ' With no linked row found, a new free row is created. Its id is the
                        ' stored link if there was one, otherwise DocumentoRiga, the same value
                        ' written on the sale row above. It is appended after the last NumeroRiga.
                        If dvRighe.Count = 0 Then
                            RigheRow = gDS.Tables("DocumentiRighe").NewRow
                            RigheRow.Item("DocumentoTesta") = pNumDoc
                            If iRigaLegame = 0 Then
                                RigheRow.Item("DocumentoRiga") = DocumentoRiga
                            Else
                                RigheRow.Item("DocumentoRiga") = iRigaLegame
                            End If
                            RigheRow.Item("NumeroRiga") = NumeroRiga
                            RigheRow.Item("TipoRiga") = gCausaleRiga(2).TipoRiga
                            If pTipoArticolo = "O" Then
                                RigheRow.Item("TipoOmaggio") = "2"
                            Else
                                RigheRow.Item("TipoOmaggio") = "1"
                            End If

                            RigheRow.Item("Articolo") = pArticolo

                            RigheRow.Item("Lotto") = CodiceLotto
                            RigheRow.Item("AliquotaIva") = AliquotaIva
                            RigheRow.Item("Quantita1") = pTotaliRiga.O_Qta
                            RigheRow.Item("Quantita2") = 0
                            RigheRow.Item("PrezzoCliente") = PrezzoCliente
                            RigheRow.Item("PrezzoUnitario") = PrezzoUnitario
                            RigheRow.Item("CausaleSconto1") = pCausaleSconto1
                            RigheRow.Item("CausaleSconto2") = pCausaleSconto2
                            RigheRow.Item("CausaleSconto3") = pCausaleSconto3
                            RigheRow.Item("PercSconto1") = PercSconto1
                            RigheRow.Item("PercSconto2") = PercSconto2
                            RigheRow.Item("PercSconto3") = PercSconto3
                            RigheRow.Item("TipoSconto1") = pTipoSconto1
                            RigheRow.Item("TipoSconto2") = pTipoSconto2
                            RigheRow.Item("TipoSconto3") = pTipoSconto3
                            RigheRow.Item("CampagnaOmaggio") = pCampagnaOmaggio.Trim
                            RigheRow.Item("CampagnaSconto") = pCampagnaSconto.Trim
                            RigheRow.Item("QtaMinCampagna") = QtaMinCampagna

                            RigheRow.Item("PrendiXperY") = pXperY
                            RigheRow.Item("QtaVenditaXperY") = pTotaliRiga.V_Qta
                            RigheRow.Item("QtaOmaggioXperY") = pTotaliRiga.O_Qta
                            ' The new free row points back to the sale row being edited.
                            RigheRow.Item("DocRigaLegameXperY") = pDocumentoRiga

                            appo = CSng(pTotaliRiga.O_ImportoNonIvato.ToString("######.00"))
                            RigheRow.Item("Importo") = appo
                            appo = CSng(pTotaliRiga.O_ImportoIvato.ToString("######.00"))
                            RigheRow.Item("ImportoIvato") = appo

                            RigheRow.Item("CodArticolo") = pCodArticolo
                            RigheRow.Item("DesArticolo") = pDesArticolo
                            RigheRow.Item("Barcode") = pBarcode
                            RigheRow.Item("PrezzoBase") = pPrezzoBase
                            RigheRow.Item("TipoArticolo") = pTipoArticolo
                            RigheRow.Item("DesTipoRiga") = gCausaleRiga(2).DesTipoRiga '_Omaggio = 2
                            RigheRow.Item("CodiceFornitore") = pCodiceFornitore
                            gDS.Tables("DocumentiRighe").Rows.Add(RigheRow)
                        Else
                            ' An existing free row keeps its type, article, lot and NumeroRiga.
                            ' Only its quantity, prices, discounts, campaigns and free amounts are
                            ' refreshed.
                            dvRighe.Item(0)("Quantita1") = pTotaliRiga.O_Qta
                            dvRighe.Item(0)("Quantita2") = 0
                            dvRighe.Item(0)("PrezzoCliente") = PrezzoCliente
                            dvRighe.Item(0)("PrezzoUnitario") = PrezzoUnitario
                            dvRighe.Item(0)("CausaleSconto1") = pCausaleSconto1
                            dvRighe.Item(0)("CausaleSconto2") = pCausaleSconto2
                            dvRighe.Item(0)("CausaleSconto3") = pCausaleSconto3
                            dvRighe.Item(0)("PercSconto1") = PercSconto1
                            dvRighe.Item(0)("PercSconto2") = PercSconto2
                            dvRighe.Item(0)("PercSconto3") = PercSconto3
                            dvRighe.Item(0)("TipoSconto1") = pTipoSconto1
                            dvRighe.Item(0)("TipoSconto2") = pTipoSconto2
                            dvRighe.Item(0)("TipoSconto3") = pTipoSconto3
                            dvRighe.Item(0)("CampagnaOmaggio") = pCampagnaOmaggio.Trim
                            dvRighe.Item(0)("CampagnaSconto") = pCampagnaSconto.Trim
                            dvRighe.Item(0)("QtaMinCampagna") = QtaMinCampagna


                            dvRighe.Item(0)("QtaVenditaXperY") = pTotaliRiga.V_Qta
                            dvRighe.Item(0)("QtaOmaggioXperY") = pTotaliRiga.O_Qta

                            appo = CSng(pTotaliRiga.O_ImportoNonIvato.ToString("######.00"))
                            dvRighe.Item(0)("Importo") = appo
                            appo = CSng(pTotaliRiga.O_ImportoIvato.ToString("######.00"))
                            dvRighe.Item(0)("ImportoIvato") = appo
                            dvRighe.Item(0)("CodiceFornitore") = pCodiceFornitore
                        End If
                    End If
                End If

            End If

            SalvaRiga = True

        Catch ex As Exception
            ' Any exception is shown and reported as False. Rows already added, changed or deleted
            ' in gDS before the exception stay as they are.
            MessageBox.Show("SalvaRiga. Errore: " & ex.Message)
            SalvaRiga = False
        End Try
    End Function 'SalvaRiga

    ''' <summary>
    ''' Handles a row that was saved with quantity zero. Rows tied to an omaggio campaign, or to a
    ''' discount campaign with PrendiXperY, only get an OK notice and are left in place. Any other
    ''' row is deleted only if the user answers Yes.
    ''' </summary>
    Private Sub DelRiga()

        Dim sStringaCampagneOmaggio As String
        Dim sStringaCampagneSconto As String
        Dim bPrendiXperY As Boolean
        Dim dvRighe As New DataView(gDS.Tables("DocumentiRighe"))

        dvRighe.RowFilter = "DocumentoTesta = " & pNumDoc & " AND DocumentoRiga = " & pDocumentoRiga
        ' If the row is not in the view, the method returns without a message.
        If dvRighe.Count = 0 Then 'Verifica se esiste la riga (quando non esiste creo un oggetto dataview vuoto (count=0))
            'errore
        Else
            Dim Resp As System.Windows.Forms.DialogResult
            Dim i As Integer

            i = 0

            sStringaCampagneOmaggio = Trim(Convert.ToString(dvRighe(i)("CampagnaOmaggio")))
            sStringaCampagneSconto = Trim(Convert.ToString(dvRighe(i)("CampagnaSconto")))
            ' A null PrendiXperY counts as False.
            bPrendiXperY = Main.ChkNull(dvRighe(i)("PrendiXperY"), False)

            If sStringaCampagneOmaggio <> "" Then
                Resp = MessageBox.Show("Riga con CAMPAGNA OMAGGI." & vbCrLf & "Eliminare da riepilogo documento", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            ElseIf sStringaCampagneSconto <> "" And bPrendiXperY Then
                Resp = MessageBox.Show("Riga con CAMPAGNA SCONTI 'Prendi X, paghi Y'." & vbCrLf & "Eliminare da riepilogo documento", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Else
                ' The default button is No, so pressing Enter keeps the row.
                Resp = MessageBox.Show("Confermando quantità zero la riga verrà eliminata?", "Attenzione", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
                If Resp = Windows.Forms.DialogResult.Yes Then
                    ' The deleted row's NumeroRiga is saved so the rows after it can close the
                    ' gap. For example, deleting NumeroRiga 3 turns 4 into 3 and 5 into 4.
                    Dim NumeroRigaCanc As Integer = Convert.ToInt32(dvRighe(i)("NumeroRiga"))
                    dvRighe(i).Delete()
                    ' The filter is cleared so that the loop walks every current row in the table,
                    ' sorted by NumeroRiga. The deleted row is no longer in the view.
                    dvRighe.RowFilter = ""
                    dvRighe.Sort = "NumeroRiga ASC"
                    For i = 0 To dvRighe.Count - 1
                        If Convert.ToInt32(dvRighe(i)("NumeroRiga")) > NumeroRigaCanc Then
                            dvRighe(i)("NumeroRiga") = Convert.ToInt32(dvRighe(i)("NumeroRiga")) - 1
                        End If
                    Next
                End If
            End If

        End If
    End Sub

    Private Sub AttivaScanner()

    End Sub

    Private Sub DisattivaScanner()

    End Sub

    ''' <summary>
    ''' Handles a scanned barcode. It decodes the barcode into pBC and checks the decoded code
    ''' against the selected article. It then copies any lot into cLotto and passes any quantity on
    ''' to CheckLotto. pFromScanner is True only while this runs.
    ''' </summary>
    Friend Sub formQtaArticolo_Barcode(ByVal strBarcode As String, ByVal TipoBC As String, ByVal CodeID As String, ByVal SymModifier As String, Optional ByVal Lotto As Boolean = True)
        Try
            pFromScanner = True

            ' Decode_Barcode fills pBC with the code, lot and quantity that later steps read.
            pBC = Decode_Barcode(strBarcode, TipoBC, CodeID, SymModifier, Lotto)

            ' A code that does not match the article is rejected when the barcode has no lot. When
            ' it has a lot, the user may keep the lot; the default answer is No. A rejection
            ' clears pBC and stops here.
            If pBC.Codice <> "" Then
                If Not Ctrl_Articolo(pBC.Codice) Then
                    If pBC.Lotto <> "" Then
                        If MessageBox.Show("Il codice a barre letto non corrisponde all'articolo selezionato!" & vbCrLf _
                            & "Accettare comunque il lotto?", "CONTROLLO BARCODE", MessageBoxButtons.YesNo, _
                            MessageBoxIcon.Hand, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                            Azzera_structureBC(pBC)
                            Exit Sub
                        End If
                    Else
                        MessageBox.Show("Il codice a barre letto non corrisponde all'articolo selezionato!", "CONTROLLO BARCODE", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
                        Azzera_structureBC(pBC)
                        Exit Sub
                    End If
                End If
            End If

            Dim Qta As Decimal
            If pBC.Lotto <> "" Then
                ' The lot is cut to its first 20 characters before it reaches cLotto. For example,
                ' a 25-character lot keeps characters 1 to 20.
                If pBC.Lotto.Length > 20 Then
                    pBC.Lotto = pBC.Lotto.Substring(0, 20)
                End If
                cLotto.Text = pBC.Lotto
            End If

            ' A barcode with no quantity passes 0 to CheckLotto.
            If pBC.Quantita <> "" Then
                Qta = strToDecimal(pBC.Quantita)
            Else
                Qta = 0
            End If

            ' pBC is cleared before CheckLotto runs, so that the next scan starts from an empty
            ' structure.
            Azzera_structureBC(pBC)
            CheckLotto(Qta)

            ' Exit Sub inside Try still runs the Finally block, so pFromScanner is reset on every
            ' path.
            Exit Sub

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            pFromScanner = False
        End Try
    End Sub

    Private Sub cLotto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cLotto.LostFocus
        ' When the title control reports its keyboard as active, AttivaTastiera is called again as
        ' the lot field loses focus.
        If LantaviaTitolo1.TastieraAttiva = True Then
            LantaviaTitolo1.AttivaTastiera() ' Attiva la tastiera
        End If
    End Sub

    Private Sub cmdDettaglio_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDettaglio.Click
        ' The detail form is shown modally for the current article and customer, then disposed.
        ' Focus then returns to the quantity field.
        Dim frmTemp As New frmDettaglioArticolo
        frmTemp.IdArticolo = pArticolo
        frmTemp.IdCliente = pCliente
        frmTemp.CodArticolo = pCodArticolo
        frmTemp.DesArticolo = pDesArticolo

        frmTemp.ShowDialog()
        frmTemp.Dispose()
        cQuantita.Focus()
    End Sub


    ''' <summary>
    ''' Handles a lot chosen in cbLotti. The selected item's lot and article become the form's
    ''' current lot and article.
    ''' </summary>
    Private Sub cbLotti_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLotti.SelectedIndexChanged
        Dim Temp As ArticoliLotti

        ' The list is locked to selection while the choice is handled. It reopens to typed text
        ' only when the chosen lot is blank.
        cbLotti.DropDownStyle = ComboBoxStyle.DropDownList
        ' Index 0 and non-numeric values are ignored. This also covers the reset to index 0 made
        ' by CercaArticoloDocumento.
        If IsNumeric(cbLotti.SelectedValue) Then
            If cbLotti.SelectedIndex > 0 Then
                Temp = CType(cbLotti.SelectedItem, ArticoliLotti)
                cLotto.Text = Temp.lLotto.Trim
                Lotto = cLotto.Text.Trim

                Articolo = CInt(cbLotti.SelectedValue)

                pArticolo = Articolo
                pLotto = Lotto
                ' The duplicate check runs only for a new row. If the check fails, the confirm
                ' button is disabled instead of the form being activated.
                If pDocumentoRiga = -1 Then
                    If CercaArticoloDocumento() Then
                        AttivaForm(True)
                    Else
                        cmdConferma.Enabled = False
                    End If

                End If
                If Temp.lLotto.Trim = "" Then
                    cbLotti.DropDownStyle = ComboBoxStyle.DropDown
                End If
            End If
        End If

    End Sub

#Region "Controllo cambiamento lotto"
    ''' <summary>
    ''' Returns True when the document has no row with this article and lot. Otherwise it shows an
    ''' error, resets the combo and returns False.
    ''' </summary>
    Private Function CercaArticoloDocumento() As Boolean
        CercaArticoloDocumento = True
        Dim dvRighe As New DataView(gDS.Tables("DocumentiRighe"))

        With dvRighe
            ' The row type is not part of this filter. A row of any type with the same article and
            ' lot counts as a duplicate here, unlike in SalvaRiga's check.
            .RowFilter = "DocumentoTesta = " & pNumDoc & " AND Articolo = " & pArticolo & " AND Lotto='" & Replace(pLotto, "'", "''") & "'"
            If dvRighe.Count > 0 Then
                MessageBox.Show("ERRORE selezione lotto già in documento!", "Controllo Articolo", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                If dvRighe IsNot Nothing Then dvRighe.Dispose()
                CercaArticoloDocumento = False
                ' Setting index 0 raises SelectedIndexChanged again, and the handler ignores index
                ' 0.
                cbLotti.SelectedIndex = 0
            End If
        End With
    End Function
#End Region

    Partial Private Class ArticoliLotti
        ''' <summary>
        ''' Instances are the items of cbLotti. The selection handler casts SelectedItem to this
        ''' class and reads lLotto from it.
        ''' </summary>
        Private mArticolo As Integer
        Private mLotto As String
        Private mDisponibilita As Decimal
        Private mNuovoLotto As Boolean
    End Class

End Class
