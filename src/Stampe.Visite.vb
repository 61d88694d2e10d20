' Builds the text of two printed reports by filling placeholder tokens in the layout templates
' pLayoutTESTA, pLayoutCORPO and pLayoutPIEDE, leaving the results in the module-level strings
' pTesta, pCorpo and pPiede for the rest of Stampe to print. CompilaDati_RV makes a visit summary:
' per document type it shows the count, quantity and net total, then the count of cancelled
' documents, and in the footer the agent's current numerators. CompilaDati_CV lists the customers
' that have documents, split into existing and new customers, each drawn from its own sub-template
' cut out of the body layout. Both methods run their queries into a local DataSet through
' LoadDSTable and then replace tokens with fixed-width values from sWrite. On any exception they
' show a message box and return False, and pTesta, pCorpo and pPiede keep whatever they held when
' the error happened.
Imports System.Data.SqlServerCe
Imports System.Data.SqlTypes

Partial Module Stampe

    ''' <summary>
    ''' Returns True when the visit summary was composed. It loads five tables, fills the header,
    ''' builds body lines driven by RiepilogoNDOC, and builds the footer in two steps: a repeated
    ''' block per numerator row, then the per-type tokens.
    ''' </summary>
    Private Function CompilaDati_RV() As Boolean
        Dim Result As Boolean

        ' Local despite its prefix; it holds the formatted net total cell of the current body
        ' line.
        Dim gResult As String
        ' Each query lands in a table named by LoadDSTable's last argument. Every later read
        ' checks Contains and Rows.Count, so a missing table and an empty one both take the zero
        ' or blank fallback.
        Dim ds As New DataSet
        Try
            Result = True
            Dim Loop1 As Integer
            Dim i As Integer
            Dim tempstring As String
            Dim EndSubPosition As Integer

            Dim sql As String, stRecord As String
            Dim SQLDocTipoServizio As String
            Dim prompt As String
            Dim Trovato As Boolean
            Dim xSigla As String

            '----------------------------------------------------------------------------
            'RICAVO I DATI PER IL CORPO DEL REPORT

            'TOTALE E TIPO DEI DOCUMENTI EMESSI
            If gSFGEscludiBolleB = True Then
                'FILTRO SU TUTTE LE BOLLE
                sql = "SELECT DT.TipoDocumento, " & _
                            "  COUNT(DT.DocumentoTesta) AS NDOC, " & _
                            "TD.Descrizione AS TIPODOC " & _
                    "FROM DocumentiTeste as DT, TipiDocumento as TD WHERE DT.Annullato = 0 AND DT.TipoDocumento<>'B' AND " & _
                            sql_EscludiDocumentiMagazzino("DT.TipoDocumento") & _
                            " AND DT.TipoDocumento = TD.TipoDocumento " & _
                    "GROUP BY DT.TipoDocumento, TD.Descrizione " & _
                    "ORDER BY DT.TipoDocumento"
                ' When gSFGEscludiBolleB is True, type 'B' is left out. Both branches return the
                ' same columns: TipoDocumento, NDOC and TIPODOC, ordered by type. The WHERE join
                ' to TipiDocumento drops any document whose type has no TipiDocumento row.
                LoadDSTable(ds, sql, "RiepilogoNDOC")
            Else
                'SENZA FILTRO SULLE BOLLE
                sql = "SELECT DT.TipoDocumento, " & _
                            "  COUNT(DT.DocumentoTesta) AS NDOC, " & _
                            "TD.Descrizione AS TIPODOC " & _
                    "FROM DocumentiTeste as DT, TipiDocumento as TD WHERE DT.Annullato = 0 AND " & _
                            sql_EscludiDocumentiMagazzino("DT.TipoDocumento") & _
                            " AND DT.TipoDocumento = TD.TipoDocumento " & _
                    "GROUP BY DT.TipoDocumento, TD.Descrizione " & _
                    "ORDER BY DT.TipoDocumento"
                LoadDSTable(ds, sql, "RiepilogoNDOC")
            End If


            'TOTALE IMPONIBILE DOCUMENTI EMESSI

            If gSFGEscludiBolleB = True Then
                'FILTRO SU TUTTE LE BOLLE
                sql = "SELECT DT.TipoDocumento, " & _
                            " SUM(DT.TotaleNettoDocumento) as TotImp " & _
                        "FROM DocumentiTeste as DT, TipiDocumento as TD " & _
                        " WHERE DT.Annullato = 0 AND DT.TipoDocumento<>'B' AND " & _
                            sql_EscludiDocumentiMagazzino("DT.TipoDocumento") & _
                            " AND DT.TipoDocumento = TD.TipoDocumento " & _
                        "GROUP BY DT.TipoDocumento " & _
                        "ORDER BY DT.TipoDocumento"
                ' Net totals per type use the same filters as the counts, so the TipoDocumento
                ' lookup in the body loop can find a match for each counted type. The join to
                ' TipiDocumento only restricts which types are summed.
                LoadDSTable(ds, sql, "RiepilogoTOTIMP")
            Else
                'SENZA FILTRO SULLE BOLLE
                sql = "SELECT DT.TipoDocumento, " & _
                            " SUM(DT.TotaleNettoDocumento) as TotImp " & _
                        "FROM DocumentiTeste as DT, TipiDocumento as TD WHERE DT.Annullato = 0 AND " & _
                            sql_EscludiDocumentiMagazzino("DT.TipoDocumento") & _
                            " AND DT.TipoDocumento = TD.TipoDocumento " & _
                        "GROUP BY DT.TipoDocumento " & _
                        "ORDER BY DT.TipoDocumento"
                LoadDSTable(ds, sql, "RiepilogoTOTIMP")
            End If


            ' The count of cancelled documents (Annullato <> 0) ignores gSFGEscludiBolleB, so
            ' cancelled 'B' documents are counted even when the other tables leave type 'B' out.
            sql = "SELECT DT.TipoDocumento, " & _
                        "COUNT(DT.DocumentoTesta) AS NDOC, " & _
                        "TD.Descrizione AS TIPODOC " & _
                "FROM DocumentiTeste as DT, TipiDocumento as TD WHERE DT.Annullato <> 0 AND " & _
                        sql_EscludiDocumentiMagazzino("DT.TipoDocumento") & _
                        " AND DT.TipoDocumento = TD.TipoDocumento " & _
                "GROUP BY DT.TipoDocumento, TD.Descrizione " & _
                "ORDER BY DT.TipoDocumento"
            LoadDSTable(ds, sql, "RiepilogoNDOCAnnullati")

            'Totale Articoli del documento
            If gSFGEscludiBolleB = True Then
                'FILTRO SULLE BOLLE
                sql = "SELECT DT.TipoDocumento, " & _
                            "SUM(DR.Quantita1) AS TotQta " & _
                     "FROM DocumentiTeste as DT, DocumentiRighe as DR WHERE " & _
                        "DT.Annullato = 0 AND DR.Annullato = 0 AND DT.TipoDocumento<>'B' AND " & _
                        sql_EscludiDocumentiMagazzino("DT.TipoDocumento") & _
                         " AND DT.DocumentoTesta = DR.DocumentoTesta " & _
                     "GROUP BY DT.TipoDocumento " & _
                     "ORDER BY DT.TipoDocumento"
                ' Quantita1 is summed only over rows that are not cancelled and belong to headers
                ' that are not cancelled. A type with no such rows is absent from RiepilogoTOTQTA,
                ' and the body loop then shows 0 for it.
                LoadDSTable(ds, sql, "RiepilogoTOTQTA")
            Else
                'SENZA FILTRO SULLE BOLLE
                sql = "SELECT DT.TipoDocumento, " & _
                            "SUM(DR.Quantita1) AS TotQta " & _
                     "FROM DocumentiTeste as DT, DocumentiRighe as DR WHERE " & _
                        "DT.Annullato = 0 AND DR.Annullato = 0 AND " & _
                        sql_EscludiDocumentiMagazzino("DT.TipoDocumento") & _
                         " AND DT.DocumentoTesta = DR.DocumentoTesta " & _
                     "GROUP BY DT.TipoDocumento " & _
                     "ORDER BY DT.TipoDocumento"
                LoadDSTable(ds, sql, "RiepilogoTOTQTA")
            End If


            '----------------------------------------------------------------------------
            'RICAVO I DATI PER IL PIEDE DEL REPORT
            '----------------------------------------------------------------------------
            'numeratore attuale con relativo anno
            If gSFGEscludiBolleB = True Then
                ' Takes the current agent's numerators that are not cancelled, joined to
                ' TipiDocumento on TipoNumerazione. A numerator shared by several document types
                ' therefore yields one row per type.
                sql = "SELECT N.*, TN.TipoDocumento, TN.Descrizione " & _
                    "FROM Numeratori as N " & _
                     "INNER JOIN TipiDocumento as TN ON TN.TipoNumerazione = N.TipoNumerazione " & _
                      "WHERE N.Agente = " & gAgente & " AND N.Annullato = 0 AND N.TipiDocumento<>'B' " & _
                        "ORDER BY N.TipoNumerazione"
            Else
                sql = "SELECT N.*, TN.TipoDocumento, TN.Descrizione " & _
                    "FROM Numeratori as N " & _
                     "INNER JOIN TipiDocumento as TN ON TN.TipoNumerazione = N.TipoNumerazione " & _
                      "WHERE N.Agente = " & gAgente & " AND N.Annullato = 0 " & _
                        "ORDER BY N.TipoNumerazione"
            End If
            ' Numeratori feeds both the repeated footer block and the per-type tokens filled at
            ' the end of the method.
            LoadDSTable(ds, sql, "Numeratori")

            'TESTATA DOCUMENTO
            pTesta = pLayoutTESTA
            ' The header date and time are taken from Now when the report is composed, not from
            ' the documents.
            pTesta = pTesta.Replace("&DATA", Now.ToString("dd/MM/yyyy"))
            pTesta = pTesta.Replace("&ORA", Now.ToString("HH:mm"))
            ' An agent code of "000" means no substitute agent is set. Otherwise the substitute's
            ' code and name replace the agent's own in the header.
            If gCodAgenteSostitutivo <> "000" Then
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgenteSostitutivo.Trim(), ""))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gDesAgenteSostitutivo.Trim(), ""))
            Else
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgente.Trim(), ""))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gAgenteRagSociale.Trim(), ""))
            End If
            pTesta = pTesta.Replace("&TITLE", " R I E P I L O G O   V I S I T E ")

            'CORPO DOCUMENTO
            pCorpo = ""
            ' RiepilogoNDOC drives the body: one line per counted type. Quantity and net total are
            ' found by scanning the other two tables for the same TipoDocumento. For example, if
            ' RiepilogoNDOC holds types F and O but RiepilogoTOTQTA holds only F, the line for O
            ' shows a quantity of 0.
            If ds.Tables.Contains("RiepilogoNDOC") AndAlso ds.Tables("RiepilogoNDOC").Rows.Count > 0 Then
                For i = 0 To ds.Tables("RiepilogoNDOC").Rows.Count - 1
                    ' The template is re-read and trimmed for every row because Replace returns a
                    ' new string and leaves pLayoutCORPO untouched.
                    tempstring = Trim(pLayoutCORPO)

                    'ACQUISISCO IL TIPO
                    stRecord = sWrite(ChkNull(ds.Tables("RiepilogoNDOC").Rows(i)("TIPODOC"), ""), "A", 25)
                    tempstring = tempstring.Replace("&TIPO", stRecord)

                    'ACQUISISCO TOTALE DOCUMENTI PER TIPODOCUMENTO
                    stRecord = sWrite(ChkNull(ds.Tables("RiepilogoNDOC").Rows(i)("NDOC"), CDec(0)), "N", 4, "####")
                    tempstring = tempstring.Replace("&TOTD", stRecord)

                    Trovato = False
                    If ds.Tables.Contains("RiepilogoTOTQTA") AndAlso ds.Tables("RiepilogoTOTQTA").Rows.Count > 0 Then
                        For Loop1 = 0 To ds.Tables("RiepilogoTOTQTA").Rows.Count - 1
                            ' Convert.ToString turns DBNull into an empty string, so null types
                            ' compare as equal text instead of throwing.
                            If Convert.ToString(ds.Tables("RiepilogoNDOC").Rows(i)("TipoDocumento")) = Convert.ToString(ds.Tables("RiepilogoTOTQTA").Rows(Loop1)("TipoDocumento")) Then
                                'ACQUISISCO TOTALE QUANTITA' PER TIPODOCUMENTO
                                stRecord = sWrite(ChkNull(ds.Tables("RiepilogoTOTQTA").Rows(Loop1)("TotQta"), CDec(0)), "N", 8, "###0.000")
                                ' GROUP BY TipoDocumento gives at most one matching row, so
                                ' stopping at the first match loses nothing.
                                Trovato = True
                                Exit For
                            End If
                        Next
                    End If
                    ' With no quantity row for this type, a formatted zero of the same width keeps
                    ' the columns aligned.
                    If Trovato = False Then
                        stRecord = sWrite(0, "N", 8, "###0.000")
                    End If
                    tempstring = tempstring.Replace("&TOTQTA", stRecord)

                    Trovato = False
                    If ds.Tables.Contains("RiepilogoTOTIMP") AndAlso ds.Tables("RiepilogoTOTIMP").Rows.Count > 0 Then
                        For Loop1 = 0 To ds.Tables("RiepilogoTOTIMP").Rows.Count - 1
                            If Convert.ToString(ds.Tables("RiepilogoNDOC").Rows(i)("TipoDocumento")) = Convert.ToString(ds.Tables("RiepilogoTOTIMP").Rows(Loop1)("TipoDocumento")) Then
                                'ACQUISISCO TOTALE DEL NETTO DEL DOCUMENTO, arrotonfo al decimale altrimenti appaiono tanti decimali
                                gResult = sWrite(ChkNull(ds.Tables("RiepilogoTOTIMP").Rows(Loop1)("TotImp"), CDec(0)), "N", 8, "###0.000")
                                Trovato = True
                                Exit For
                            End If
                        Next
                    End If
                    ' This is the same fallback for a type without a net total row.
                    If Trovato = False Then
                        gResult = sWrite(0, "N", 8, "###0.00")
                    End If
                    tempstring = tempstring.Replace("&TOTIMP", gResult)

                    ' Every body line ends with a space and CRLF before it is appended to pCorpo.
                    tempstring = tempstring.Trim & " " & vbCrLf

                    pCorpo = pCorpo + tempstring
                Next
            Else
                ' With no active documents, the body still gets one line with a blank type and
                ' zero totals.
                tempstring = Trim(pLayoutCORPO)

                'ACQUISICO IL TIPO
                stRecord = ""
                ' &TIPOD is replaced before &TIPO because &TIPO is its prefix; done the other way
                ' round, &TIPO would match first and leave a stray "D".
                tempstring = tempstring.Replace("&TIPOD", stRecord)

                'ACQUISISCO IL TIPO
                tempstring = tempstring.Replace("&TIPO", stRecord)

                'ACQUISISCO TOTALE DOCUMENTI PER TIPODOCUMENTO
                stRecord = sWrite(0, "N", 4, "####")
                tempstring = tempstring.Replace("&TOTD", stRecord)

                'ACQUISISCO TOTALE QUANTITA' PER TIPODOCUMENTO
                stRecord = sWrite(0, "N", 8, "###0.000")
                tempstring = tempstring.Replace("&TOTQTA", stRecord)

                gResult = sWrite(0, "N", 8, "###0.00")
                tempstring = tempstring.Replace("&TOTIMP", gResult)

                tempstring = tempstring.Trim & " " & vbCrLf

                pCorpo = pCorpo + tempstring
            End If

            ' Cancelled documents get their own lines, appended after the active ones, with "
            ' ANNULLATO " added after the 25-wide description.
            If ds.Tables.Contains("RiepilogoNDOCAnnullati") AndAlso ds.Tables("RiepilogoNDOCAnnullati").Rows.Count > 0 Then
                For i = 0 To ds.Tables("RiepilogoNDOCAnnullati").Rows.Count - 1
                    tempstring = Trim(pLayoutCORPO)

                    'ACQUISICO IL TIPO
                    stRecord = sWrite(ChkNull(ds.Tables("RiepilogoNDOCAnnullati").Rows(i)("TIPODOC"), ""), "A", 25) & " ANNULLATO "
                    tempstring = tempstring.Replace("&TIPO", stRecord)

                    'ACQUISISCO TOTALE DOCUMENTI PER TIPODOCUMENTO
                    stRecord = sWrite(ChkNull(ds.Tables("RiepilogoNDOCAnnullati").Rows(i)("NDOC"), CDec(0)), "N", 4, "####")
                    tempstring = tempstring.Replace("&TOTD", stRecord)

                    ' There is no quantity or amount query for cancelled documents, so both
                    ' columns are blanked.
                    tempstring = tempstring.Replace("&TOTQTA", " ")
                    tempstring = tempstring.Replace("&TOTIMP", " ")

                    tempstring = tempstring.Trim & " " & vbCrLf

                    pCorpo = pCorpo + tempstring
                Next
            Else
                ' With no cancelled documents, one placeholder line is still added so this section
                ' always appears.
                tempstring = Trim(pLayoutCORPO)

                'ACQUISICO IL TIPO
                stRecord = ""
                tempstring = tempstring.Replace("&TIPOD", stRecord)

                'ACQUISISCO TOTALE DOCUMENTI PER TIPODOCUMENTO
                stRecord = sWrite(0, "N", 4, "####")
                ' After &TIPOD is emptied, stRecord still holds this formatted zero count when the
                ' &TIPO replacement that follows runs, so &TIPO receives the zero count text.
                tempstring = tempstring.Replace("&TOTD", stRecord)

                'ACQUISISCO IL TIPO
                tempstring = tempstring.Replace("&TIPO", stRecord)

                ' Quantity and net total stay blank for cancelled-document lines, whether or not
                ' any exist.
                tempstring = tempstring.Replace("&TOTQTA", " ")
                tempstring = tempstring.Replace("&TOTIMP", " ")

                tempstring = tempstring.Trim & " " & vbCrLf

                pCorpo = pCorpo + tempstring
            End If

            pPiede = pLayoutPIEDE
            ' EndSubPosition starts at -1 and is passed to GetSubText. The Insert below relies on
            ' it holding the position where the numerator block goes.
            EndSubPosition = -1
            prompt = GetSubText(pPiede, "&SUBPIEDESTART", "&SUBPIEDEEND", EndSubPosition)

            ' An empty prompt means the footer has no repeatable numerator block, so only the
            ' per-type tokens further down are filled.
            If prompt <> "" Then
                SQLDocTipoServizio = ""

                'dati originali come li ritorna il db
                If ds.Tables.Contains("Numeratori") AndAlso ds.Tables("Numeratori").Rows.Count > 0 Then
                    For i = 0 To ds.Tables("Numeratori").Rows.Count - 1
                        'assegno il template originale della sequenza da leggere
                        tempstring = prompt.Trim
                        ' IndexOf returns -1 for a missing token, so the slashes are kept whenever
                        ' &PRE comes before &NUM or &PRE is absent. Otherwise the template's
                        ' slashes are removed, because the number and prefix are then joined with
                        ' an explicit "/".
                        If Not (tempstring.IndexOf("&PRE") < tempstring.IndexOf("&NUM")) Then tempstring = tempstring.Replace("/", "")

                        '-----------------------------------------------------------------------sostituisco desdoc
                        stRecord = sWrite(ChkNull(ds.Tables("Numeratori").Rows(i)("Descrizione"), ""), _
                                      "A", 20)
                        ' Description is 20 wide and year 4 wide; a null value is written as an
                        ' empty padded field.
                        tempstring = tempstring.Replace("&DESDOC", stRecord)
                        '-----------------------------------------------------------------------sostituisco anno
                        stRecord = sWrite(ChkNull(ds.Tables("Numeratori").Rows(i)("Anno"), ""), _
                                      "A", 4)
                        tempstring = tempstring.Replace("&ANNO", stRecord)
                        '-----------------------------------------------------------------------sostituisco prefisso o numero
                        Dim wPosIniz1 As Integer
                        Dim wPosIniz2 As Integer
                        ' The positions are read again after the earlier replacements. Those
                        ' replacements shift both tokens by the same amount, so this check takes
                        ' the same branch as the slash test above.
                        wPosIniz1 = tempstring.IndexOf("&PRE")
                        wPosIniz2 = tempstring.IndexOf("&NUM")
                        If wPosIniz1 < wPosIniz2 Then
                            ' Prefix first: Numeratore fills &PRE in 2 columns and Numero fills
                            ' &NUM in 7, and the template's own separator stays between them.
                            stRecord = sWrite(ChkNull(ds.Tables("Numeratori").Rows(i)("Numeratore"), ""), _
                                              "A", 2)
                            tempstring = tempstring.Replace("&PRE", stRecord)
                            '----------------------------------------------------------------------- numero
                            stRecord = sWrite(ChkNull(ds.Tables("Numeratori").Rows(i)("Numero"), ""), _
                                              "A", 7)
                            tempstring = tempstring.Replace("&NUM", stRecord)
                        Else
                            tempstring = tempstring.Replace("&PRE", "")
                            ' The template's slashes were removed when the row was started,
                            ' before Descrizione and Anno were filled, so those keep theirs.
                            stRecord = Trim(ChkNull(ds.Tables("Numeratori").Rows(i)("Numero"), "")) + "/" + Trim(ChkNull(ds.Tables("Numeratori").Rows(i)("Numeratore"), ""))
                            ' Number first: Numero "123" and Numeratore "AB" become "123/AB",
                            ' padded to 18 columns, and &PRE disappears.
                            stRecord = sWrite(stRecord, _
                                              "A", 18)
                            tempstring = tempstring.Replace("&NUM", stRecord)
                        End If

                        tempstring = tempstring.Trim
                        ' A CRLF goes between entries but not after the last one, so the inserted
                        ' block adds no trailing empty line.
                        If i < ds.Tables("Numeratori").Rows.Count - 1 Then tempstring = tempstring + vbCrLf

                        ' SQLDocTipoServizio holds footer text here, not SQL: the numerator lines
                        ' joined in query order.
                        SQLDocTipoServizio = SQLDocTipoServizio & tempstring
                    Next

                End If

            End If


            ' The numerator block is inserted at EndSubPosition. If there are no numerator rows,
            ' an empty string is inserted and the footer is unchanged at that point.
            If prompt <> "" Then pPiede = pPiede.Insert(EndSubPosition, SQLDocTipoServizio)

            ' For each of the 14 gTipoDocumento entries, tokens named after the type code are
            ' filled. For example, code F fills &FANNO, &FPRE and &FNUM from the first Numeratori
            ' row whose TipoDocumento is F.
            For Loop1 = 0 To 13
                xSigla = gTipoDocumento(Loop1).Sigla
                Trovato = False
                If ds.Tables.Contains("Numeratori") AndAlso ds.Tables("Numeratori").Rows.Count > 0 Then
                    For i = 0 To ds.Tables("Numeratori").Rows.Count - 1
                        'selziono il numeratore di quel tipo documento
                        If ChkNull(ds.Tables("Numeratori").Rows(i)("TipoDocumento"), "") = xSigla Then
                            Trovato = True
                            Exit For
                        End If

                    Next
                End If

                ' After Exit For, i still points at the matching row. It is read only when Trovato
                ' is True, because a full loop leaves i past the last row.
                If Trovato = True Then
                    '-----------------------------------------------------------------------sostituisco anno
                    stRecord = sWrite(ChkNull(ds.Tables("Numeratori").Rows(i)("Anno"), ""), _
                                  "A", 4)
                    pPiede = pPiede.Replace("&" & xSigla & "ANNO", stRecord)
                    stRecord = sWrite(ChkNull(ds.Tables("Numeratori").Rows(i)("Numeratore"), ""), _
                                  "A", 2)
                    pPiede = pPiede.Replace("&" & xSigla & "PRE", stRecord)

                    stRecord = sWrite(ChkNull(ds.Tables("Numeratori").Rows(i)("Numero"), ""), _
                                  "A", 7)
                    pPiede = pPiede.Replace("&" & xSigla & "NUM", stRecord)

                Else
                    ' A type without a numerator gets blanks of the same widths (4, 2 and 7), so
                    ' the footer layout does not shift.
                    pPiede = pPiede.Replace("&" & xSigla & "ANNO", Space(4))
                    pPiede = pPiede.Replace("&" & xSigla & "PRE", Space(2))
                    pPiede = pPiede.Replace("&" & xSigla & "NUM", Space(7))
                End If
            Next

        Catch ex As Exception
            ' Any failure, including one in LoadDSTable or a missing column, ends here. The caller
            ' sees False, and pTesta, pCorpo and pPiede may be only partly filled.
            Result = False
            MessageBox.Show("CompilaDati_RV. Errore: " & ex.Message)
        End Try

        ' The result is returned by assigning to the function name.
        CompilaDati_RV = Result
    End Function


    ''' <summary>
    ''' Returns True when the visited-customers report was composed. Customers with at least one
    ''' document that is not cancelled and has InHost = 0 are listed, existing customers first and
    ''' then new ones. The footer template is copied without any token replacement.
    ''' </summary>
    Private Function CompilaDati_CV() As Boolean
        Dim Result As Boolean
        Dim ds As New DataSet
        Dim i As Integer, Loop2 As Integer
        Dim tempstring As String
        Dim SubTemplateVisitati As String, SubTemplateNuovi As String
        Try
            Dim sql As String, sqlbase As String, xFilterTipoCliente As String
            Dim stRecord As String

            Result = True

            'RICAVO IL BLOCCO DI RIGA CLIENTI VISITATI DEL CORPO DEL REPORT
            SubTemplateVisitati = Mid(pLayoutCORPO, InStr(pLayoutCORPO, "&SUBCORPO1START"))
            ' InStr is 1-based and "&SUBCORPO1END" is 13 characters long, so a length of
            ' position+12 ends on the marker's last character. For example, a marker starting at
            ' 50 occupies 50..62, and Mid keeps characters 1..62.
            SubTemplateVisitati = Mid(SubTemplateVisitati, 1, InStr(SubTemplateVisitati, "&SUBCORPO1END") + 12)
            SubTemplateVisitati = Replace(SubTemplateVisitati, "&SUBCORPO1START", "")
            SubTemplateVisitati = Replace(SubTemplateVisitati, "&SUBCORPO1END", "")
            ' After both markers are removed, the trailing characters in CRLF are trimmed so each
            ' row does not carry the template's line break.
            SubTemplateVisitati = SubTemplateVisitati.TrimEnd(CRLF)

            'RICAVO IL BLOCCO DI RIGA CLIENTI NUOVI DEL CORPO DEL REPORT
            SubTemplateNuovi = Mid(pLayoutCORPO, InStr(pLayoutCORPO, "&SUBCORPO2START"))
            ' This cut works the same way for the new-customers block, since "&SUBCORPO2END" is
            ' also 13 characters long.
            SubTemplateNuovi = Mid(SubTemplateNuovi, 1, InStr(SubTemplateNuovi, "&SUBCORPO2END") + 12)
            SubTemplateNuovi = Replace(SubTemplateNuovi, "&SUBCORPO2START", "")
            SubTemplateNuovi = Replace(SubTemplateNuovi, "&SUBCORPO2END", "")
            SubTemplateNuovi = SubTemplateNuovi.TrimEnd(CRLF)

            '----------------------------------------------------------------------------
            'RICAVO I DATI PER IL CORPO DEL REPORT

            '1. Clienti Visitati
            '2. Clienti Nuovi Visitati

            sqlbase = "SELECT Clienti.Cliente, Clienti.Codice, Clienti.RagioneSociale1, Clienti.RagioneSociale2, " & _
                      "Clienti.Indirizzo, Clienti.DESTIndirizzo, " & _
                       "COUNT(DocumentiTeste.DocumentoTesta) AS NDOC " & _
                        "FROM Clienti, DocumentiTeste " & _
                        "WHERE Clienti.Cliente = DocumentiTeste.Cliente AND " & _
                            "DocumentiTeste.Annullato = 0 and documentiteste.InHost = 0 AND " & sql_EscludiDocumentiMagazzino("DocumentiTeste.TipoDocumento") & _
                        " %CONDIZIONECLIENTE%" & _
                        "GROUP BY Clienti.Cliente, Clienti.Codice, Clienti.RagioneSociale1, Clienti.RagioneSociale2, " & _
                                    "Clienti.Indirizzo, Clienti.DESTIndirizzo"

            'CLIENTI GIA' ESISTENTI
            sql = sqlbase.Replace("%CONDIZIONECLIENTE%", "AND Clienti.Nuovo <> 1 ")
            ' The placeholder in sqlbase sits just before GROUP BY and the inserted condition ends
            ' with a space. Under SQL null rules, a customer whose Nuovo is NULL matches neither
            ' "<> 1" nor "= 1" and appears in neither list.
            LoadDSTable(ds, sql, "ClientiVisitati")

            'CLIENTI NUOVI
            sql = sqlbase.Replace("%CONDIZIONECLIENTE%", "AND Clienti.Nuovo = 1 ")
            LoadDSTable(ds, sql, "ClientiNuovi")

            '------------------------------------------------------------------------------------------------
            'TESTATA DOCUMENTO
            pTesta = pLayoutTESTA
            pTesta = pTesta.Replace("&DATA", Now.ToString("dd/MM/yyyy"))
            pTesta = pTesta.Replace("&ORA", Now.ToString("HH:mm"))
            If gCodAgenteSostitutivo <> "000" Then
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgenteSostitutivo.Trim(), ""))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gDesAgenteSostitutivo.Trim(), ""))
            Else
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgente.Trim(), ""))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gAgenteRagSociale.Trim(), ""))
            End If
            pTesta = pTesta.Replace("&TITLE", " C L I E N T I   V I S I T A T I ")

            'CORPO
            pCorpo = ""

            ' Pass 1 writes existing customers and pass 2 writes new ones, each with its own
            ' sub-template, appended to pCorpo in that order.
            For Loop2 = 1 To 2
                Select Case Loop2
                    Case 1
                        xFilterTipoCliente = "ClientiVisitati"
                    Case 2
                        xFilterTipoCliente = "ClientiNuovi"
                End Select
                If ds.Tables.Contains(xFilterTipoCliente) AndAlso ds.Tables(xFilterTipoCliente).Rows.Count > 0 Then
                    For i = 0 To ds.Tables(xFilterTipoCliente).Rows.Count - 1
                        'assegno il template originale della sequenza da leggere
                        Select Case Loop2
                            Case 1
                                tempstring = Trim(SubTemplateVisitati)
                            Case 2
                                tempstring = Trim(SubTemplateNuovi)
                        End Select

                        '/// [S] QUI LEGGERE I DATI DA INSERIRE NEL CORPO
                        '-----------------------------------------------------------------------sostituisco intestazioni
                        stRecord = sWrite("*** NUOVO ***", "A", 15)
                        ' "*** NUOVO ***" is written into &CNEO in both passes. It shows only
                        ' where the sub-template in use contains &CNEO.
                        tempstring = tempstring.Replace("&CNEO", stRecord)

                        'codice cliente
                        stRecord = sWrite(ChkNull(ds.Tables(xFilterTipoCliente).Rows(i)("Codice"), ""), "A", 15)
                        tempstring = tempstring.Replace("&CODI", stRecord)

                        'ragione sociale 1 cliente
                        stRecord = ChkNull(ds.Tables(xFilterTipoCliente).Rows(i)("RagioneSociale1"), "")
                        ' PadRight followed by Substring forces exactly 35 characters: a
                        ' 40-character name keeps its first 35, and a 10-character name gets 25
                        ' trailing spaces.
                        stRecord = stRecord.PadRight(35).Substring(0, 35)
                        stRecord = sWrite(stRecord, "A", 35)
                        tempstring = tempstring.Replace("&RS135", stRecord)

                        'ragione sociale 2 cliente
                        stRecord = ChkNull(ds.Tables(xFilterTipoCliente).Rows(i)("RagioneSociale2"), "")
                        stRecord = stRecord.PadRight(35).Substring(0, 35)
                        stRecord = sWrite(stRecord, "A", 35)
                        tempstring = tempstring.Replace("&RS235", stRecord)

                        'indirizzo cliente
                        stRecord = ChkNull(ds.Tables(xFilterTipoCliente).Rows(i)("DESTIndirizzo"), "")
                        ' The destination address is preferred. When it is empty or only spaces,
                        ' the main address is used instead.
                        If stRecord.Trim = "" Then stRecord = ChkNull(ds.Tables(xFilterTipoCliente).Rows(i)("Indirizzo"), "")
                        stRecord = stRecord.PadRight(35).Substring(0, 35)
                        stRecord = sWrite(stRecord, "A", 35)
                        tempstring = tempstring.Replace("&DIND35", stRecord)

                        'totale documenti dal cliente
                        stRecord = sWrite(ChkNull(ds.Tables(xFilterTipoCliente).Rows(i)("NDOC"), CDec(0)), "N", 4, "####")
                        ' NDOC is the number of qualifying documents for this customer, grouped by
                        ' customer and address columns.
                        tempstring = tempstring.Replace("&TOTD", stRecord)
                        '/// [E] QUI LEGGERE I DATI DA INSERIRE NEL CORPO

                        tempstring = tempstring.Trim & " " & vbCrLf

                        pCorpo = pCorpo + tempstring
                    Next
                Else
                    ' Only the existing-customers section gets a blank placeholder line when
                    ' empty. An empty new-customers section adds nothing to pCorpo.
                    If Loop2 = 1 Then
                        'assegno il template originale della sequenza da leggere
                        tempstring = Trim(SubTemplateVisitati)

                        '/// [S] QUI LEGGERE I DATI DA INSERIRE NEL CORPO
                        '-----------------------------------------------------------------------sostituisco intestazioni
                        stRecord = sWrite("", "A", 15)
                        tempstring = tempstring.Replace("&CNEO", stRecord)

                        'codice cliente
                        stRecord = sWrite("", "A", 15)
                        tempstring = tempstring.Replace("&CODI", stRecord)

                        'ragione sociale 1 cliente
                        stRecord = sWrite("", "A", 35)
                        ' The same 35 blanks fill &RS135, &RS235 and &DIND35 in the placeholder
                        ' line.
                        tempstring = tempstring.Replace("&RS135", stRecord)

                        'ragione sociale 2 cliente
                        tempstring = tempstring.Replace("&RS235", stRecord)

                        'indirizzo cliente
                        tempstring = tempstring.Replace("&DIND35", stRecord)

                        'totale documenti dal cliente
                        stRecord = sWrite(0, "N", 4, "####")
                        tempstring = tempstring.Replace("&TOTD", stRecord)
                        '/// [E] QUI LEGGERE I DATI DA INSERIRE NEL CORPO

                        tempstring = tempstring.Trim & " " & vbCrLf

                        pCorpo = pCorpo + tempstring
                    End If
                End If
            Next

            'PIEDE DEL DOCUMENTO
            pPiede = pLayoutPIEDE

        Catch ex As Exception
            ' As in CompilaDati_RV, any exception shows a message and returns False, and pCorpo
            ' may hold only part of the lines.
            Result = False
            MessageBox.Show("CompilaDati_CV. Errore: " & ex.Message)
        End Try

        ' The result is returned by assigning to the function name.
        CompilaDati_CV = Result
    End Function

End Module
