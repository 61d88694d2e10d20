' Builds three plain-text reports from the local database by filling placeholder tokens in layout
' templates: weight totals per article, collected sales documents and uncollected sales documents.
' Each function loads one query into a DataSet and copies pLayoutTESTA into pTesta, where it fills
' the date, time, agent and title. It then appends one pCorpo line per row from pLayoutCORPO and
' writes the totals into pPiede from pLayoutPIEDE. The three report strings are module-level and
' are overwritten on each call, so the caller must read them after a True result and before
' building another report. Any exception shows a message box and returns False, and the strings
' may be left half filled.
Partial Module Stampe

#Region "Stampa Articoli a PESO"

    ''' <summary>
    ''' Builds the weight report, with one line per article that sums quantity and weight over the
    ''' non-cancelled document rows of line types 1 to 6. The grand weight goes into the footer.
    ''' Returns True when pTesta, pCorpo and pPiede are ready.
    ''' </summary>
    Private Function CompilaDati_PE() As Boolean

        Dim ds As New DataSet

        Dim i As Integer
        Dim rigastampa, sTemp, sSelect As String
        ' Running grand total of the per-article weights. It starts at zero, so a report with no
        ' articles still prints zero in the footer.
        Dim wTPES As Decimal = 0

        Try
            ' Creazione della Select
            sSelect = "SELECT AR.Codice, AR.Descrizione, AR.UnitaMisura, " &
                      "SUM(DR.Quantita1) as TotQta, SUM(DR.Quantita1 * AR.Peso) AS TotPeso " &
                      "FROM ARTICOLI as AR, DocumentiRighe as DR " &
                      "WHERE DR.Annullato = 0 AND " &
                      "(DR.TipoRiga='1' or DR.TipoRiga='2' or DR.TipoRiga='3' or DR.TipoRiga='4' or DR.TipoRiga='5' or DR.TipoRiga='6') And " &
                      "AR.Articolo = DR.Articolo " &
                      "GROUP BY AR.Codice, AR.Descrizione, AR.UnitaMisura ORDER BY AR.Codice"
            ' Rows are matched to articles by Articolo, so a row whose article is missing from
            ' ARTICOLI drops out. TotPeso multiplies each row's quantity by the article's unit
            ' weight before summing. For example, rows of 3 and 2 for an article weighing 1.5 give
            ' TotQta 5 and TotPeso 7.5.
            LoadData.LoadDSTable(ds, sSelect, "RiepilogoTOTPE")
            ' ----------------------------------------------------------------------------
            ' Compilazione automatica
            ' --------------------------------------------------------
            pTesta = pLayoutTESTA
            ' pTesta is rebuilt from the template on every call, and each Replace returns a new
            ' string, so the template stays intact for the next report. Date and time are those of
            ' printing, not of any document.
            pTesta = pTesta.Replace("&DATA", Now.ToString("dd/MM/yyyy"))

            pTesta = pTesta.Replace("&ORA", Now.ToString("HH:mm"))

            'Se è stato impostato l'agente sostitutivo, venfono inseriti nel report i suoi dati
            'in sostituzione di quelle dell'agente principale.

            If gCodAgenteSostitutivo <> "000" Then
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgenteSostitutivo.Trim))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gDesAgenteSostitutivo.Trim))
            Else
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgente.Trim))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gAgenteRagSociale.Trim))
            End If

            pTesta = pTesta.Replace("&TITLE", "   A R T I C O L I  A  P E S O   ")
            ' The body is built by appending, so it must be cleared first; otherwise lines from
            ' the previously built report would remain in front of these.
            pCorpo = ""
            ' Contains guards against the load leaving no table. Both a missing table and zero
            ' rows go to the single placeholder line below.
            If ds.Tables.Contains("RiepilogoTOTPE") AndAlso ds.Tables("RiepilogoTOTPE").Rows.Count > 0 Then
                For i = 0 To ds.Tables("RiepilogoTOTPE").Rows.Count - 1
                    ' Each article starts from a fresh, trimmed copy of the body template, so
                    ' tokens replaced for one article never carry over to the next.
                    rigastampa = Trim(pLayoutCORPO)
                    'Codice
                    sTemp = ChkNull(ds.Tables("RiepilogoTOTPE").Rows(i).Item("Codice"))
                    ' PadRight followed by Substring forces exactly 7 characters: "AB" becomes
                    ' "AB" plus five spaces, and a 9-character code is cut to its first 7. This
                    ' keeps the later columns aligned.
                    sTemp = sTemp.PadRight(7).Substring(0, 7)
                    sTemp = sWrite(sTemp, "A", 7)
                    rigastampa = rigastampa.Replace("&CART", sTemp)
                    'Descrizione
                    sTemp = ChkNull(ds.Tables("RiepilogoTOTPE").Rows(i).Item("Descrizione"))
                    ' The same pad-and-cut rule at 22 characters, so a long description is
                    ' truncated rather than shifting the quantity and weight columns.
                    sTemp = sTemp.PadRight(22).Substring(0, 22)
                    sTemp = sWrite(sTemp, "A", 22)
                    rigastampa = rigastampa.Replace("&DART", sTemp)
                    'Unita di Misura
                    sTemp = ChkNull(ds.Tables("RiepilogoTOTPE").Rows(i).Item("UnitaMisura"))
                    sTemp = sTemp.PadRight(2).Substring(0, 2)
                    sTemp = sWrite(sTemp, "A", 2)
                    rigastampa = rigastampa.Replace("&UM", sTemp)
                    ' Totale quantità
                    sTemp = sWrite(ChkNull(ds.Tables("RiepilogoTOTPE").Rows(i).Item("TotQta"), 0D), "N", 8, "####0.000")
                    rigastampa = rigastampa.Replace("&TQTA", sTemp)
                    ' Totale Peso
                    sTemp = sWrite(ChkNull(ds.Tables("RiepilogoTOTPE").Rows(i).Item("TotPeso"), 0D), "N", 8, "####0.000")
                    rigastampa = rigastampa.Replace("&TPES", sTemp)
                    ' Accumula Totale Peso
                    wTPES = wTPES + CDec(ChkNull(ds.Tables("RiepilogoTOTPE").Rows(i).Item("TotPeso"), 0D))

                    ' Trim removes the template's leading and trailing spaces. Every body line
                    ' then ends with exactly one space and CRLF, making each article one line of
                    ' pCorpo.
                    rigastampa = rigastampa.Trim & " " & vbCrLf
                    pCorpo = pCorpo & rigastampa
                Next
            Else
                ' With no articles, one line carries the message in the description slot and every
                ' other token is blanked, so no raw &-token reaches the printout.
                rigastampa = Trim(pLayoutCORPO)
                sTemp = sWrite("*** NESSUN ARTICOLO  ***", "A", 30)
                rigastampa = rigastampa.Replace("&DART", sTemp)
                sTemp = sWrite("", "A", 10)
                rigastampa = rigastampa.Replace("&CART", sTemp)
                rigastampa = rigastampa.Replace("&UM", sTemp)
                sTemp = sWrite("", "A", 8)
                rigastampa = rigastampa.Replace("&TQTA", sTemp)
                sTemp = sWrite("", "A", 8)
                rigastampa = rigastampa.Replace("&TPES", sTemp)
                rigastampa = rigastampa.Trim & " " & vbCrLf
                pCorpo = pCorpo & rigastampa
            End If

            pPiede = pLayoutPIEDE
            ' Totale Peso
            If wTPES > 0 Then
                sTemp = sWrite(wTPES, "N", 8, "####0.000")
                pPiede = pPiede.Replace("&TOTPE", sTemp)
            Else
                sTemp = sWrite(0, "N", 8, "####0.000")
                pPiede = pPiede.Replace("&TOTPE", sTemp)
            End If

            Return True

        Catch ex As Exception

            ' The message names the function. The caller gets False, and pTesta or pCorpo may
            ' already hold text written earlier in this run.
            MessageBox.Show("CompilaDati_PE. Errore: " & ex.Message)
            Return False

        End Try

    End Function

#End Region

#Region "Stampa Documenti Incassati"

    ''' <summary>
    ''' Builds the collected-documents report: one line per document with Incassato not zero, InHost
    ''' = 0 and not cancelled. Each line shows customer, addresses, type, number, date, gross value
    ''' and collected amount, and the footer shows both sums.
    ''' </summary>
    Private Function CompilaDati_DI() As Boolean

        Dim ds As New DataSet

        Try

            Dim rigastampa, sTemp, sSelect As String
            Dim wValIncasso As Decimal
            Dim wImportoIncasso As Decimal
            Dim i, ii, iii As Integer

            ' Creazione della Select
            Dim WHERECOND As String = sql_SoloDocVendita("D.TipoDocumento")

            ' The LEFT JOIN keeps documents without an Incassi row, whose Importo is then null.
            ' The Annullato test keeps those and documents linked to a non-cancelled receipt, but
            ' drops a document whose linked receipt is cancelled. WHERECOND is appended as one
            ' more AND condition, so it must be a complete boolean SQL expression on
            ' D.TipoDocumento.
            sSelect = "SELECT D.*, C.Codice, C.RagioneSociale1, C.RagioneSociale2, C.Indirizzo, C.DESTRagSoc, C.DESTIndirizzo, T.Descrizione AS TIPODOC, I.Importo " &
                      "FROM DocumentiTeste AS D " &
                      "INNER JOIN Clienti as C ON C.Cliente = D.Cliente " &
                      "INNER JOIN TipiDocumento as T ON T.TipoDocumento = D.TipoDocumento " &
                      "LEFT JOIN Incassi as I ON I.Incasso = D.Incasso " &
                      "WHERE D.InHost = 0 and D.Annullato = 0 " &
                      "AND ((I.Annullato IS NULL) OR (I.Annullato = 0)) " &
                      "AND D.Incassato <> 0 AND " & WHERECOND &
                      " ORDER BY D.DocumentoTesta"

            LoadData.LoadDSTable(ds, sSelect, "IncassoDOCUMENTI")

            ' Footer totals are declared before the branch, so the empty case still prints 0 for
            ' both.
            Dim v_TotaleValIncasso As Decimal = 0
            Dim v_TotaleImportoIncasso As Decimal = 0

            ' ----------------------------------------------------------------------------
            ' Compilazione automatica
            ' --------------------------------------------------------
            pTesta = pLayoutTESTA
            pTesta = pTesta.Replace("&DATA", Now.ToString("dd/MM/yyyy"))

            pTesta = pTesta.Replace("&ORA", Now.ToString("HH:mm"))

            'Se è stato impostato l'agente sostitutivo, venfono inseriti nel report i suoi dati
            'in sostituzione di quelle dell'agente principale.

            If gCodAgenteSostitutivo <> "000" Then
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgenteSostitutivo.Trim))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gDesAgenteSostitutivo.Trim))
            Else
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgente.Trim))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gAgenteRagSociale.Trim))
            End If

            pTesta = pTesta.Replace("&TITLE", "       DOCUMENTI  INCASSATI      ")
            pCorpo = ""
            If ds.Tables.Contains("IncassoDOCUMENTI") AndAlso ds.Tables("IncassoDOCUMENTI").Rows.Count > 0 Then
                For i = 0 To ds.Tables("IncassoDOCUMENTI").Rows.Count - 1
                    rigastampa = Trim(pLayoutCORPO)
                    ' Slash handling is decided before any field is filled. When &DPRE does not
                    ' come before &NDOC, every "/" in the row template is removed. This includes a
                    ' template with neither token, since both IndexOf calls return -1. When the
                    ' series comes first, the template's slashes are kept.
                    If rigastampa.IndexOf("&DPRE") >= rigastampa.IndexOf("&NDOC") Then rigastampa = rigastampa.Replace("/", "")
                    'Codice
                    sTemp = ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(i).Item("Codice"))
                    ' The customer code is fixed at 15 characters, the names and destination name
                    ' at 35, and the main address at 50. Each is padded or cut the same way so the
                    ' columns line up.
                    sTemp = sTemp.PadRight(15).Substring(0, 15)
                    sTemp = sWrite(sTemp, "A", 15)
                    rigastampa = rigastampa.Replace("&CODI", sTemp)
                    'Ragione Sociale Intestazione 1
                    sTemp = ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(i).Item("RagioneSociale1"))
                    sTemp = sTemp.PadRight(35).Substring(0, 35)
                    sTemp = sWrite(sTemp, "A", 35)
                    rigastampa = rigastampa.Replace("&RS135", sTemp)
                    'Ragione Sociale Intestazione 2
                    sTemp = ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(i).Item("RagioneSociale2"))
                    sTemp = sTemp.PadRight(35).Substring(0, 35)
                    sTemp = sWrite(sTemp, "A", 35)
                    rigastampa = rigastampa.Replace("&RS235", sTemp)
                    'Ragione Sociale Destinazione
                    sTemp = ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(i).Item("DestRagSoc"))
                    sTemp = sTemp.PadRight(35).Substring(0, 35)
                    sTemp = sWrite(sTemp, "A", 35)
                    rigastampa = rigastampa.Replace("&RSD35", sTemp)
                    'Indirizzo Intestazione
                    sTemp = ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(i).Item("Indirizzo"))
                    sTemp = sTemp.PadRight(50).Substring(0, 50)
                    sTemp = sWrite(sTemp, "A", 50)
                    rigastampa = rigastampa.Replace("&INDI", sTemp)
                    'Indirizzo Destinazione
                    sTemp = ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(i).Item("DESTIndirizzo"))
                    ' A blank or all-space destination address falls back to the main address,
                    ' which here is cut to 35 rather than 50. The field is blank only when both
                    ' addresses are.
                    If sTemp.Trim = "" Then sTemp = ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(i).Item("Indirizzo"))
                    sTemp = sTemp.PadRight(35).Substring(0, 35)
                    sTemp = sWrite(sTemp, "A", 35)
                    rigastampa = rigastampa.Replace("&DIND35", sTemp)
                    ' Tipo di Documento
                    sTemp = ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(i).Item("TIPODOC"))
                    ' The type description is upper-cased and given 10 columns by sWrite, without
                    ' the pad-and-cut step used for the names.
                    sTemp = sWrite(sTemp.ToUpper, "A", 10)
                    rigastampa = rigastampa.Replace("&TIPO", sTemp)
                    ' Numero e Serie Documento
                    ii = rigastampa.IndexOf("&DPRE")   'Serie
                    iii = rigastampa.IndexOf("&NDOC")  'Numero
                    ' Series before number means each goes into its own field, the series 2 wide
                    ' and the number 15 wide. If &DPRE is absent but &NDOC is present, -1 is less
                    ' than the number's position, so only the 15-wide number prints.
                    If ii < iii Then
                        sTemp = sWrite(ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(i).Item("NumeratoreDocumento"), ""), "A", 2)
                        rigastampa = rigastampa.Replace("&DPRE", sTemp)
                        sTemp = sWrite(ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(i).Item("NumeroDocumento"), ""), "A", 15)
                        rigastampa = rigastampa.Replace("&NDOC", sTemp)
                    Else
                        rigastampa = rigastampa.Replace("&DPRE", "")
                        ' The template's "/" was removed when the row was started, before the
                        ' names and addresses were filled, so the slash added below survives.
                        ' &DDOC is filled later, so the date's slashes also survive.
                        ' Number first, then series, trimmed and joined by one slash. For example,
                        ' number "125" and series "A" give "125/A", written into an 18-wide field.
                        sTemp = Trim(ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(i).Item("NumeroDocumento"), "")) &
                                "/" & Trim(ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(i).Item("NumeratoreDocumento"), ""))
                        sTemp = sWrite(sTemp, "A", 18)
                        rigastampa = rigastampa.Replace("&NDOC", sTemp)
                    End If
                    ' Data Documento
                    sTemp = sWrite(ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(i).Item("DataDocumento"), ""), "A", 10)
                    rigastampa = rigastampa.Replace("&DDOC", sTemp)
                    ' Valore Documento
                    wValIncasso = Convert.ToDecimal(ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(i).Item("TotaleLordoDocumento"), 0D))
                    sTemp = sWrite(wValIncasso, "N", 8, "####0.00")
                    rigastampa = rigastampa.Replace("&DVAL", sTemp)
                    ' Importo Incasso
                    wImportoIncasso = Convert.ToDecimal(ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(i).Item("Importo"), 0D))
                    sTemp = sWrite(wImportoIncasso, "N", 8, "####0.00")
                    rigastampa = rigastampa.Replace("&INCA", sTemp)

                    rigastampa = rigastampa.Trim & " " & vbCrLf
                    pCorpo = pCorpo & rigastampa

                    ' Accumula Documenti Vendita
                    v_TotaleValIncasso = v_TotaleValIncasso + wValIncasso
                    v_TotaleImportoIncasso = v_TotaleImportoIncasso + wImportoIncasso

                Next
            Else
                ' Empty result: the message takes the customer-code slot at 35 wide, every other
                ' token becomes empty and all slashes are stripped, leaving only the message.
                rigastampa = Trim(pLayoutCORPO)
                sTemp = sWrite("*** NESSUN DOCUMENTO INCASSATO ***", "A", 35)
                rigastampa = rigastampa.Replace("&CODI", sTemp)
                rigastampa = rigastampa.Replace("&RS135", "")
                rigastampa = rigastampa.Replace("&RS235", "")
                rigastampa = rigastampa.Replace("&RSD35", "")
                rigastampa = rigastampa.Replace("&DIND35", "")
                rigastampa = rigastampa.Replace("&INDI", "")
                rigastampa = rigastampa.Replace("&TIPO", "")
                rigastampa = rigastampa.Replace("&DPRE", "")
                rigastampa = rigastampa.Replace("/", "")
                rigastampa = rigastampa.Replace("&NDOC", "")
                rigastampa = rigastampa.Replace("&DDOC", "")
                rigastampa = rigastampa.Replace("&DVAL", "")
                rigastampa = rigastampa.Replace("&INCA", "")

                rigastampa = rigastampa.Trim & " " & vbCrLf
                pCorpo = pCorpo & rigastampa
            End If

            ' Both footer totals are always written, so an empty report shows zeros rather than
            ' raw tokens.
            pPiede = pLayoutPIEDE
            ' Totale Vendite
            sTemp = sWrite(v_TotaleValIncasso, "N", 8, "####0.00")
            pPiede = pPiede.Replace("&TVAL", sTemp)
            ' Totale Incassi
            sTemp = sWrite(v_TotaleImportoIncasso, "N", 8, "####0.00")
            pPiede = pPiede.Replace("&TINCA", sTemp)


            Return True

        Catch ex As Exception

            ' The failure handling matches the weight report: the message names the function, the
            ' result is False, and the report strings may be partly filled.
            MessageBox.Show("CompilaDati_DI. Errore: " & ex.Message)
            Return False

        End Try


    End Function

#End Region

#Region "Stampa Documenti NON Incassati"

    ''' <summary>
    ''' Builds the uncollected-documents report. It uses the same fields, widths and totals as the
    ''' collected report, but keeps only documents whose Incassato is 0.
    ''' </summary>
    Private Function CompilaDati_NI() As Boolean

        Dim ds As New DataSet

        Try

            Dim rigastampa, sTemp, sSelect As String
            Dim wValIncasso, wImportoIncasso As Decimal
            Dim i, ii, iii As Integer

            Dim v_TotaleValIncasso As Decimal = 0
            Dim v_TotaleImportoIncasso As Decimal = 0

            ' Creazione della Select
            Dim WHERECOND As String = sql_SoloDocVendita("D.TipoDocumento")

            ' The query matches the collected one except for Incassato = 0; LEFT OUTER JOIN is the
            ' same join as LEFT JOIN. A linked non-cancelled receipt still supplies Importo, so
            ' the amount column can be non-zero for a document not flagged as collected.
            sSelect = "SELECT D.*, C.Codice, C.RagioneSociale1, C.RagioneSociale2, C.DESTRagSoc, C.Indirizzo, C.DESTIndirizzo, T.Descrizione AS TIPODOC, I.Importo " &
                      "FROM DocumentiTeste AS D " &
                      "INNER JOIN Clienti as C ON C.Cliente = D.Cliente " &
                      "INNER JOIN TipiDocumento as T ON T.TipoDocumento = D.TipoDocumento " &
                      "LEFT OUTER JOIN Incassi as I ON I.Incasso = D.Incasso " &
                      "WHERE D.InHost = 0 and D.Annullato = 0 " &
                      "AND ((I.Annullato IS NULL) OR (I.Annullato = 0)) " &
                      "AND D.Incassato = 0 AND " & WHERECOND &
                      " ORDER BY D.DocumentoTesta"

            LoadData.LoadDSTable(ds, sSelect, "DocNonINCASSATI")

            ' ----------------------------------------------------------------------------
            ' Compilazione automatica
            ' --------------------------------------------------------
            pTesta = pLayoutTESTA
            pTesta = pTesta.Replace("&DATA", Now.ToString("dd/MM/yyyy"))

            pTesta = pTesta.Replace("&ORA", Now.ToString("HH:mm"))

            'Se è stato impostato l'agente sostitutivo, venfono inseriti nel report i suoi dati
            'in sostituzione di quelle dell'agente principale.

            If gCodAgenteSostitutivo <> "000" Then
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgenteSostitutivo.Trim))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gDesAgenteSostitutivo.Trim))
            Else
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgente.Trim))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gAgenteRagSociale.Trim))
            End If

            pTesta = pTesta.Replace("&TITLE", "    DOCUMENTI  NON  INCASSATI    ")
            pCorpo = ""
            If ds.Tables.Contains("DocNonINCASSATI") AndAlso ds.Tables("DocNonINCASSATI").Rows.Count > 0 Then
                For i = 0 To ds.Tables("DocNonINCASSATI").Rows.Count - 1
                    rigastampa = Trim(pLayoutCORPO)
                    ' Slashes are removed from the template before any data is inserted, so
                    ' slashes inside names, addresses or codes are printed unchanged.
                    If rigastampa.IndexOf("&DPRE") >= rigastampa.IndexOf("&NDOC") Then rigastampa = rigastampa.Replace("/", "")
                    'Codice
                    sTemp = ChkNull(ds.Tables("DocNonINCASSATI").Rows(i).Item("Codice"))
                    sTemp = sTemp.PadRight(15).Substring(0, 15)
                    sTemp = sWrite(sTemp, "A", 15)
                    rigastampa = rigastampa.Replace("&CODI", sTemp)
                    'Ragione Sociale Intestazione 1
                    sTemp = ChkNull(ds.Tables("DocNonINCASSATI").Rows(i).Item("RagioneSociale1"))
                    sTemp = sTemp.PadRight(35).Substring(0, 35)
                    sTemp = sWrite(sTemp, "A", 35)
                    rigastampa = rigastampa.Replace("&RS135", sTemp)
                    'Ragione Sociale Intestazione 2
                    sTemp = ChkNull(ds.Tables("DocNonINCASSATI").Rows(i).Item("RagioneSociale2"))
                    sTemp = sTemp.PadRight(35).Substring(0, 35)
                    sTemp = sWrite(sTemp, "A", 35)
                    rigastampa = rigastampa.Replace("&RS235", sTemp)
                    'Ragione Sociale Destinazione
                    sTemp = ChkNull(ds.Tables("DocNonINCASSATI").Rows(i).Item("DestRagSoc"))
                    sTemp = sTemp.PadRight(35).Substring(0, 35)
                    sTemp = sWrite(sTemp, "A", 35)
                    rigastampa = rigastampa.Replace("&RSD35", sTemp)
                    'Indirizzo Intestazione
                    sTemp = ChkNull(ds.Tables("DocNonINCASSATI").Rows(i).Item("Indirizzo"))
                    sTemp = sTemp.PadRight(50).Substring(0, 50)
                    sTemp = sWrite(sTemp, "A", 50)
                    rigastampa = rigastampa.Replace("&INDI", sTemp)
                    'Indirizzo Destinazione
                    sTemp = ChkNull(ds.Tables("DocNonINCASSATI").Rows(i).Item("DESTIndirizzo"))
                    If sTemp.Trim = "" Then sTemp = ChkNull(ds.Tables("DocNonINCASSATI").Rows(i).Item("Indirizzo"))
                    sTemp = sTemp.PadRight(35).Substring(0, 35)
                    sTemp = sWrite(sTemp, "A", 35)
                    rigastampa = rigastampa.Replace("&DIND35", sTemp)
                    ' Tipo di Documento
                    sTemp = ChkNull(ds.Tables("DocNonINCASSATI").Rows(i).Item("TIPODOC"))
                    sTemp = sWrite(sTemp.ToUpper, "A", 10)
                    rigastampa = rigastampa.Replace("&TIPO", sTemp)
                    ' Numero e Serie Documento
                    ii = rigastampa.IndexOf("&DPRE")   'Serie
                    iii = rigastampa.IndexOf("&NDOC")  'Numero
                    If ii < iii Then
                        sTemp = sWrite(ChkNull(ds.Tables("DocNonINCASSATI").Rows(i).Item("NumeratoreDocumento"), ""), "A", 2)
                        rigastampa = rigastampa.Replace("&DPRE", sTemp)
                        sTemp = sWrite(ChkNull(ds.Tables("DocNonINCASSATI").Rows(i).Item("NumeroDocumento"), ""), "A", 15)
                        rigastampa = rigastampa.Replace("&NDOC", sTemp)
                    Else
                        rigastampa = rigastampa.Replace("&DPRE", "")
                        ' Number and series are trimmed and joined with one slash. An empty series
                        ' still leaves the slash, so number "125" with no series prints "125/".
                        sTemp = Trim(ChkNull(ds.Tables("DocNonINCASSATI").Rows(i).Item("NumeroDocumento"), "")) &
                                "/" & Trim(ChkNull(ds.Tables("DocNonINCASSATI").Rows(i).Item("NumeratoreDocumento"), ""))
                        sTemp = sWrite(sTemp, "A", 18)
                        rigastampa = rigastampa.Replace("&NDOC", sTemp)
                    End If
                    ' Data Documento
                    sTemp = sWrite(ChkNull(ds.Tables("DocNonINCASSATI").Rows(i).Item("DataDocumento"), ""), "A", 10)
                    rigastampa = rigastampa.Replace("&DDOC", sTemp)
                    ' Valore Documento
                    wValIncasso = Convert.ToDecimal(ChkNull(ds.Tables("DocNonINCASSATI").Rows(i).Item("TotaleLordoDocumento"), 0D))
                    sTemp = sWrite(wValIncasso, "N", 8, "####0.00")
                    rigastampa = rigastampa.Replace("&DVAL", sTemp)
                    ' Importo Incasso
                    wImportoIncasso = Convert.ToDecimal(ChkNull(ds.Tables("DocNonINCASSATI").Rows(i).Item("Importo"), 0D))
                    sTemp = sWrite(wImportoIncasso, "N", 8, "####0.00")
                    rigastampa = rigastampa.Replace("&INCA", sTemp)

                    rigastampa = rigastampa.Trim & " " & vbCrLf
                    pCorpo = pCorpo & rigastampa

                    ' Accumula Documenti Vendita
                    v_TotaleValIncasso = v_TotaleValIncasso + wValIncasso
                    v_TotaleImportoIncasso = v_TotaleImportoIncasso + wImportoIncasso

                Next
            Else
                ' Unlike the collected report, the empty case also turns every "-" of the template
                ' into a space. The message is 40 wide in the customer-code slot.
                rigastampa = Trim(pLayoutCORPO)
                rigastampa = rigastampa.Replace("-", " ")
                sTemp = sWrite("*** NESSUN DOCUMENTO NON INCASSATO ***", "A", 40)
                rigastampa = rigastampa.Replace("&CODI", sTemp)
                rigastampa = rigastampa.Replace("&RS135", "")
                rigastampa = rigastampa.Replace("&RS235", "")
                rigastampa = rigastampa.Replace("&RSD35", "")
                rigastampa = rigastampa.Replace("&INDI", "")
                rigastampa = rigastampa.Replace("&DIND35", "")
                rigastampa = rigastampa.Replace("&TIPO", "")
                rigastampa = rigastampa.Replace("&DPRE", "")
                rigastampa = rigastampa.Replace("/", "")
                rigastampa = rigastampa.Replace("&NDOC", "")
                rigastampa = rigastampa.Replace("&DDOC", "")
                rigastampa = rigastampa.Replace("&DVAL", "")
                rigastampa = rigastampa.Replace("&INCA", "")

                rigastampa = rigastampa.Trim & " " & vbCrLf
                pCorpo = pCorpo & rigastampa
            End If

            ' Both totals are written even when no document was found, so the footer always shows
            ' two numbers.
            pPiede = pLayoutPIEDE
            ' Totale Vendite
            sTemp = sWrite(v_TotaleValIncasso, "N", 8, "####0.00")
            pPiede = pPiede.Replace("&TVAL", sTemp)
            ' Totale Incassi
            sTemp = sWrite(v_TotaleImportoIncasso, "N", 8, "####0.00")
            pPiede = pPiede.Replace("&TINCA", sTemp)

            Return True

        Catch ex As Exception

            ' On failure the caller gets False, and the header or body may already hold text from
            ' this run.
            MessageBox.Show("CompilaDati_NI. Errore: " & ex.Message)
            Return False

        End Try

    End Function

#End Region


End Module
