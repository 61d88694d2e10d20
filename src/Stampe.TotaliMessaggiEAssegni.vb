' Builds the text of three printed reports by filling the module-level strings pTesta, pCorpo and
' pPiede from the layout templates pLayoutTESTA, pLayoutCORPO and pLayoutPIEDE. Each function
' loads query results through LoadData.LoadDSTable into one DataSet and replaces the template's
' &-codes with values from those results, with formatting done by sWrite and NULL handling by
' ChkNull. CompilaDati_TO produces sales, return, discount, gift, order and collection totals plus
' a list of cheques. CompilaDati_MS lists customer messages, and CompilaDati_TA lists cheques with
' their details and a total. Every header is filled the same way, and each function returns False
' and shows a message box if any step throws.
Imports System.Data.SqlServerCe
Imports System.IO.Ports
Imports InTheHand.Net
Imports InTheHand.Net.Sockets
Imports InTheHand.Net.Bluetooth


Partial Module Stampe

    ''' <summary>
    ''' Loads eight query results, then fills the header, the body (one line per cheque, or a single
    ''' notice line) and the footer totals, in that order. It returns True unless an exception is
    ''' raised. On an exception, whatever was already assigned to pTesta, pCorpo or pPiede stays as
    ''' it was when the error occurred.
    ''' </summary>
    Private Function CompilaDati_TO() As Boolean

        ' One DataSet holds every query result, each under its own table name. Later lookups must
        ' use those same names to find the data.
        Dim ds As DataSet = New DataSet
        Dim i As Integer
        Dim Totale As Decimal

        ' These accumulators take values from the collection tables and feed the combined totals
        ' at the end of the footer. Each one is assigned in both branches of its If, so the
        ' arithmetic never sees an unset value. TotIncassiOrdini holds the Incassi rows with
        ' RifSospeso = 0, not the order totals.
        Dim TotIncassiOrdini As Decimal
        Dim TotIncassiBolle As Decimal
        Dim TotIncassiFatture As Decimal
        Dim TotIncassiSospesi As Decimal
        Dim TotIncassoCommissioni As Decimal
        Dim TotIncassiTicket As Decimal

        Dim T1 As String
        Dim sSQL As String

        Try
            ' The result is set to True first, so any run that reaches End Try without an
            ' exception reports success.
            CompilaDati_TO = True

            ' ***************************************************************
            ' LEGGO DATI NECESSARI
            ' ***************************************************************
            'Totale Vendite
            sSQL = "SELECT SUM(TotaleNettoDocumento) AS TotNetto, SUM(TotaleLordoDocumento) AS TotLordo FROM DocumentiTeste WHERE InHost = 0 and Annullato = 0 AND " & sql_SoloDocVendita("TipoDocumento")
            ' Sales documents are chosen by the fragment sql_SoloDocVendita builds on
            ' TipoDocumento. Only rows with InHost = 0 and Annullato = 0 count. A SUM without
            ' GROUP BY returns one row even when nothing matches, with NULL sums, which is why the
            ' footer reads values through ChkNull.
            LoadData.LoadDSTable(ds, sSQL, "TotaleVENDITE")

            'Totale Resi
            sSQL = "SELECT sum(Importo) as TotNetto, sum(ImportoIvato) as TotLordo FROM DocumentiRighe WHERE Annullato = 0 and (TipoRiga=5 or TipoRiga=6)"
            ' Returns are the non-cancelled rows with TipoRiga 5 or 6. The net total comes from
            ' Importo and the gross total from ImportoIvato.
            LoadData.LoadDSTable(ds, sSQL, "TotaleRESI")

            ' Gift lines (TipoRiga 2) are valued at unit price times Quantita1, because their
            ' Importo is not used here.
            sSQL = "SELECT sum(PrezzoUnitario*Quantita1) as TotOmaggi FROM DocumentiRighe WHERE Annullato = 0 and (TipoRiga=2)"
            LoadData.LoadDSTable(ds, sSQL, "TotaleOMAGGI")

            ' Only lines with at least one non-zero discount percentage are summed. TotLordo is
            ' the undiscounted value (price times quantity) and TotNetto is Importo, and the
            ' footer prints the difference between them.
            sSQL = "SELECT sum(PrezzoUnitario*Quantita1) as TotLordo, sum(Importo) as TotNetto FROM DocumentiRighe WHERE (percSconto1<>0 or percSconto2<>0 or percSconto3<>0) and Annullato = 0"
            LoadData.LoadDSTable(ds, sSQL, "TotaleSCONTI")

            ' Totale Ordini
            sSQL = "SELECT SUM(TotaleNettoDocumento) AS TotNetto, SUM(TotaleLordoDocumento) AS TotLordo FROM DocumentiTeste WHERE InHost = 0 and Annullato = 0 AND (" & sql_SoloOrdini("TipoDocumento") & ")"
            ' The order fragment is wrapped in parentheses so that any OR inside it stays grouped
            ' under the preceding AND conditions.
            LoadData.LoadDSTable(ds, sSQL, "TotaleORDINI")

            'Totale Incasso Vendite
            sSQL = "SELECT SUM(Importo) AS Incasso, SUM(ImportoTicket) as IncassoTicket, SUM(ImportoCommissione) as IncassoCommissione FROM Incassi WHERE InHost = 0 and Annullato = 0 AND RifSospeso = 0"
            ' Incassi is split by RifSospeso into two disjoint sets: rows with 0 are read here,
            ' and rows with any other value are read by the IncassoSOSPESI query below.
            LoadData.LoadDSTable(ds, sSQL, "IncassoVENDITE")


            ' Delivery notes (TipoDocumento 'B') marked as collected (Incassato <> 0) are summed
            ' at their gross document total.
            sSQL = "SELECT SUM(TotaleLordoDocumento) AS Incasso FROM DocumentiTeste WHERE TipoDocumento='B' and InHost = 0 and Annullato = 0 AND Incassato <> 0"
            LoadData.LoadDSTable(ds, sSQL, "IncassoBOLLE")

            sSQL = "SELECT SUM(TotaleLordoDocumento) AS Incasso FROM DocumentiTeste WHERE TipoDocumento='F' and InHost = 0 and Annullato = 0 AND Incassato <> 0"
            ' Same query as the one above, but for TipoDocumento 'F'. The table name IncassoFATURE
            ' is spelled this way, and the footer lookup uses the same spelling.
            LoadData.LoadDSTable(ds, sSQL, "IncassoFATURE")

            'Totale Incasso Sospesi (di quelli inseriti in giornata)
            sSQL = "SELECT SUM(Importo) AS Incasso, SUM(ImportoTicket) as IncassoTicket, SUM(ImportoCommissione) as IncassoCommissione FROM Incassi WHERE InHost = 0 and Annullato = 0 AND RifSospeso <> 0"
            ' Collections tied to a suspended item (RifSospeso <> 0). Their ticket and commission
            ' sums are added to the main collection figures later in the footer.
            LoadData.LoadDSTable(ds, sSQL, "IncassoSOSPESI")

            ' Assegni
            sSQL = "SELECT A.Cliente, A.DataIncasso, A.DataAssegno, A.Importo, C.RagioneSociale1, C.RagioneSociale2 FROM Assegni as A LEFT JOIN Clienti as C ON C.Cliente = A.Cliente WHERE A.InHost = 0 ORDER BY A.Assegno"
            ' The LEFT JOIN keeps a cheque even when no customer matches it; RagioneSociale1 is
            ' then NULL and ChkNull turns it into an empty name. Rows come out in Assegno order.
            LoadData.LoadDSTable(ds, sSQL, "Assegni")
            ' ***************************************************************

            ' ***************************************************************
            ' TESTA
            ' ***************************************************************
            pTesta = pLayoutTESTA
            ' The date and time come from Now when the report text is built, not from any stored
            ' document. Replace substitutes every occurrence of each code in the template.
            pTesta = pTesta.Replace("&DATA", Now.ToString("dd/MM/yyyy"))
            pTesta = pTesta.Replace("&ORA", Now.ToString("HH:mm"))
            ' When the substitute agent code is anything other than "000", the substitute's code
            ' and name go into the header in place of the logged-in agent's.
            If gCodAgenteSostitutivo <> "000" Then
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgenteSostitutivo.Trim, ""))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gDesAgenteSostitutivo.Trim, ""))
            Else
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgente.Trim, ""))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gAgenteRagSociale.Trim, ""))
            End If
            pTesta = pTesta.Replace("&TITLE", "   T O T A L I Z Z A Z I O N I   ")
            ' ***************************************************************

            ' ***************************************************************
            ' CORPO
            ' ***************************************************************
            pCorpo = ""

            ' The body holds one line per cheque. If the table is missing or empty, the Else
            ' branch prints a single notice line instead.
            If ds.Tables.Contains("Assegni") AndAlso ds.Tables("Assegni").Rows.Count > 0 Then

                Dim Riga As String
                Dim Campo As String

                For i = 0 To ds.Tables("Assegni").Rows.Count - 1

                    ' The template is trimmed before the codes are replaced. After replacement it
                    ' is trimmed again, so stray template whitespace never reaches the printout.
                    Riga = Trim(pLayoutCORPO)

                    Campo = ChkNull(ds.Tables("Assegni").Rows(i)("RagioneSociale1"), "")
                    ' Padding before Substring forces exactly 35 characters without risking an
                    ' out-of-range error. A 40-character name keeps its first 35 characters, while
                    ' "ROSSI" is padded with 30 spaces.
                    Campo = Campo.PadRight(35).Substring(0, 35)
                    Campo = sWrite(Campo, "A", 35)
                    Riga = Riga.Replace("&RS135", Campo)

                    Campo = sWrite(ChkNull(ds.Tables("Assegni").Rows(i)("DataIncasso"), ""), "A", 10)
                    Riga = Riga.Replace("&DASS", Campo)

                    ' The amount uses the pattern ####0.00, which gives at least one integer digit
                    ' and two decimals. For example, 1234.5 becomes 1234.50, with the current
                    ' culture's decimal separator.
                    Campo = sWrite(ChkNull(ds.Tables("Assegni").Rows(i)("Importo"), 0), "N", 8, "####0.00")
                    Riga = Riga.Replace("&IASS", Campo)

                    ' Every body line ends with a space and a line break, so the concatenated
                    ' pCorpo is one line per record.
                    Riga = Riga.Trim & " " & ControlChars.NewLine

                    pCorpo = pCorpo & Riga

                Next

            Else

                ' When there are no cheques, the notice goes where the name goes and the date and
                ' amount codes get blank fields, so no &-code is left in the text.
                Dim Riga As String
                Dim Campo As String

                Riga = Trim(pLayoutCORPO)

                Campo = sWrite("*** NESSUN ASSEGNO INCASSATO ***", "A", 35)
                Riga = Riga.Replace("&RS135", Campo)

                Campo = sWrite("", "A", 10)
                Riga = Riga.Replace("&DASS", Campo)

                Campo = sWrite("", "A", 8)
                Riga = Riga.Replace("&IASS", Campo)

                Riga = Riga.Trim & " " & ControlChars.NewLine

                pCorpo = pCorpo & Riga

            End If

            ' ***************************************************************

            ' ***************************************************************
            ' PIEDE
            ' ***************************************************************
            pPiede = pLayoutPIEDE

            ' Sales net and gross totals. If the table is missing or has no row, both codes
            ' receive the same formatted zero.
            If ds.Tables.Contains("TotaleVENDITE") AndAlso ds.Tables("TotaleVENDITE").Rows.Count > 0 Then
                Dim T As String

                T = sWrite(ChkNull(ds.Tables("TotaleVENDITE").Rows(0)("TotNetto"), 0), "N", 8, "####0.00")
                pPiede = pPiede.Replace("&TVNET", T)

                T = sWrite(ChkNull(ds.Tables("TotaleVENDITE").Rows(0)("TotLordo"), 0), "N", 8, "####0.00")
                pPiede = pPiede.Replace("&TVLOR", T)

            Else

                ' Totale VENDITE NETTO e LORDO
                Dim T As String

                T = sWrite(0, "N", 8, "####0.00")
                pPiede = pPiede.Replace("&TVNET", T)

                pPiede = pPiede.Replace("&TVLOR", T)
            End If

            ' The delivery-note collection total is stored in TotIncassiBolle as well as printed,
            ' because it feeds the &TTIBS total below. The Else branch sets it to 0.
            If ds.Tables.Contains("incassoBOLLE") AndAlso ds.Tables("incassoBOLLE").Rows.Count > 0 Then
                Dim I1 As String

                TotIncassiBolle = ChkNull(ds.Tables("IncassoBOLLE").Rows(0)("Incasso"), 0)

                I1 = sWrite(ChkNull(ds.Tables("incassoBOLLE").Rows(0)("Incasso"), 0), "N", 8, "####0.00")
                pPiede = pPiede.Replace("&TINCBOLLE", I1)
            Else
                ' Totale IncassoBOLLE

                TotIncassiBolle = 0

                Dim I1 As String

                I1 = sWrite(0, "N", 8, "####0.00")
                pPiede = pPiede.Replace("&TINCBOLLE", I1)
            End If

            ' The invoice collection total is printed at &TINCFATT and stored in
            ' TotIncassiFatture, or set to zero when there is no row.
            If ds.Tables.Contains("IncassoFATURE") AndAlso ds.Tables("IncassoFATURE").Rows.Count > 0 Then
                Dim I1 As String

                TotIncassiFatture = ChkNull(ds.Tables("IncassoFATURE").Rows(0)("Incasso"), 0)

                I1 = sWrite(ChkNull(ds.Tables("IncassoFATURE").Rows(0)("Incasso"), 0), "N", 8, "####0.00")
                pPiede = pPiede.Replace("&TINCFATT", I1)

            Else
                ' Totale IncassoFATTURE
                Dim I1 As String

                I1 = sWrite(0, "N", 8, "####0.00")
                pPiede = pPiede.Replace("&TINCFATT", I1)

                TotIncassiFatture = 0

            End If

            ' Returns are printed as separate net and gross values, or a zero for each when there
            ' is no row.
            If ds.Tables.Contains("TotaleRESI") AndAlso ds.Tables("TotaleRESI").Rows.Count > 0 Then
                Dim R As String

                R = sWrite(ChkNull(ds.Tables("TotaleRESI").Rows(0)("TotNetto"), 0), "N", 8, "####0.00")
                pPiede = pPiede.Replace("&TRNET", R)

                R = sWrite(ChkNull(ds.Tables("TotaleRESI").Rows(0)("TotLordo"), 0), "N", 8, "####0.00")
                pPiede = pPiede.Replace("&TRLOR", R)

            Else
                ' Totale RESI NETTO e LORDO
                Dim R As String

                R = sWrite(0, "N", 8, "####0.00")
                pPiede = pPiede.Replace("&TRNET", R)

                pPiede = pPiede.Replace("&TRLOR", R)
            End If

            ' -----------------------------------------------------------------------
            ' Totale Sconti 
            ' -----------------------------------------------------------------------
            Dim TL0 As Decimal = 0
            Dim TN0 As Decimal = 0
            Dim T0 As Decimal = 0
            Dim T0str As String

            If ds.Tables.Contains("TotaleSCONTI") AndAlso ds.Tables("TotaleSCONTI").Rows.Count > 0 Then
                TL0 = ChkNull(ds.Tables("TotaleSCONTI").Rows(0)("TotLordo"), 0)
                ' Looking up a column by name ignores case, so "Totnetto" finds the TotNetto alias
                ' from the query.
                TN0 = ChkNull(ds.Tables("TotaleSCONTI").Rows(0)("Totnetto"), 0)
                ' The discount is gross minus net. For example, price 10 times quantity 3 gives 30
                ' gross; with an Importo of 27, the printed discount is 3.00.
                T0 = TL0 - TN0

                T0str = sWrite(T0, "N", 8, "####0.00")
                pPiede = pPiede.Replace("&TOSCO", T0str)
            Else
                T0str = sWrite(0, "N", 8, "####0.00")
                pPiede = pPiede.Replace("&TOSCO", T0str)
            End If

            ' -----------------------------------------------------------------------
            ' Totale Omaggi
            ' -----------------------------------------------------------------------
            If ds.Tables.Contains("TotaleOMAGGI") AndAlso ds.Tables("TotaleOMAGGI").Rows.Count > 0 Then
                Dim T0output As String

                ' The gift total is the price-times-quantity sum from the TotaleOMAGGI query. A
                ' NULL sum prints as zero.
                T0output = sWrite(ChkNull(ds.Tables("TotaleOMAGGI").Rows(0)("TotOmaggi"), 0), "N", 8, "####0.00")
                pPiede = pPiede.Replace("&TOOMA", T0output)

            Else

                Dim T0output As String

                T0output = sWrite(0, "N", 8, "####0.00")
                pPiede = pPiede.Replace("&TOOMA", T0output)


            End If


            ' -----------------------------------------------------------------------
            ' Totale Ordini
            ' -----------------------------------------------------------------------
            If ds.Tables.Contains("TotaleORDINI") AndAlso ds.Tables("TotaleORDINI").Rows.Count > 0 Then
                Dim T As String

                T = sWrite(ChkNull(ds.Tables("TotaleORDINI").Rows(0)("TotNetto"), 0), "N", 8, "####0.00")
                pPiede = pPiede.Replace("&TONET", T)

                T = sWrite(ChkNull(ds.Tables("TotaleORDINI").Rows(0)("TotLordo"), 0), "N", 8, "####0.00")
                pPiede = pPiede.Replace("&TOLOR", T)

            Else

                ' Totale ORDINI NETTO e LORDO
                Dim T As String

                T = sWrite(0, "N", 8, "####0.00")
                pPiede = pPiede.Replace("&TONET", T)

                pPiede = pPiede.Replace("&TOLOR", T)
            End If

            ' -----------------------------------------------------------------------
            ' Totale Incasso VENDITE
            ' -----------------------------------------------------------------------
            If ds.Tables.Contains("IncassoVENDITE") AndAlso ds.Tables("IncassoVENDITE").Rows.Count > 0 Then
                TotIncassiOrdini = ChkNull(ds.Tables("IncassoVENDITE").Rows(0)("Incasso"), 0)
                TotIncassoCommissioni = ChkNull(ds.Tables("IncassoVENDITE").Rows(0)("IncassoCommissione"), 0)

                TotIncassiTicket = ChkNull(ds.Tables("IncassoVENDITE").Rows(0)("IncassoTicket"), 0)
            Else
                TotIncassiOrdini = 0
                TotIncassoCommissioni = 0
                TotIncassiTicket = 0
            End If

            ' &TVINC shows only the plain Importo sum, before any ticket or commission adjustment.
            T1 = sWrite(TotIncassiOrdini, "N", 8, "####0.00")
            pPiede = pPiede.Replace("&TVINC", T1)
            '---------------------------------------

            If ds.Tables.Contains("IncassoSOSPESI") AndAlso ds.Tables("IncassoSOSPESI").Rows.Count > 0 Then
                ' The suspended-item amount is kept on its own, but its tickets and commissions
                ' are added to the running sums. As a result, &TTTICKET and &TTCOMM cover both
                ' sets of collections.
                TotIncassiSospesi = ChkNull(ds.Tables("IncassoSOSPESI").Rows(0)("Incasso"), 0)

                TotIncassiTicket = TotIncassiTicket + ChkNull(ds.Tables("IncassoSOSPESI").Rows(0)("IncassoTicket"), 0)
                TotIncassoCommissioni = TotIncassoCommissioni + ChkNull(ds.Tables("IncassoSOSPESI").Rows(0)("IncassoCommissione"), 0)
            Else
                TotIncassiSospesi = 0
            End If

            '---------------------------------------

            ' Imposto TotIncassiSospesi
            T1 = sWrite(TotIncassiSospesi, "N", 8, "####0.00")
            pPiede = pPiede.Replace("&TSINC", T1)

            '---------------------------------------
            Totale = TotIncassiBolle + TotIncassiSospesi - TotIncassiTicket + TotIncassoCommissioni
            T1 = sWrite(Totale, "N", 8, "####0.00")
            pPiede = pPiede.Replace("&TTIBS", T1)

            ' The same formula with the non-suspended collection sum in place of delivery notes.
            ' With 200 in that sum and the figures above, 200 + 50 − 20 + 5 = 235.00 at &TTINC.
            ' Totale is reused for this second result.
            Totale = TotIncassiOrdini + TotIncassiSospesi - TotIncassiTicket + TotIncassoCommissioni
            T1 = sWrite(Totale, "N", 8, "####0.00")
            pPiede = pPiede.Replace("&TTINC", T1)

            ' Tickets and commissions are printed as the combined sums from both collection
            ' queries.
            T1 = sWrite(TotIncassiTicket, "N", 8, "####0.00")
            pPiede = pPiede.Replace("&TTTICKET", T1)

            T1 = sWrite(TotIncassoCommissioni, "N", 8, "####0.00")
            pPiede = pPiede.Replace("&TTCOMM", T1)
            ' ***************************************************************

        Catch ex As Exception
            ' Any exception from a query, a cast or a lookup ends here. The message names the
            ' function so the failing report can be identified.
            CompilaDati_TO = False
            MessageBox.Show("CompilaDati_TO. Errore: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Lists customer messages, one body line per message with sender and destination details,
    ''' under the same header logic as the other reports. The footer template is copied without any
    ''' replacement. It returns False after a message box if anything throws.
    ''' </summary>
    Private Function CompilaDati_MS() As Boolean

        Dim ds As DataSet = New DataSet
        Dim i As Integer
        Dim a As String()
        Dim sSQL As String

        Try
            CompilaDati_MS = True

            ' ***************************************************************
            ' LEGGO DATI NECESSARI
            ' ***************************************************************
            ' Messaggi clienti
            sSQL = "SELECT * FROM MessaggiClienti inner join clienti on messaggiclienti.cliente=clienti.cliente WHERE messaggiclienti.InHost = 0 "
            LoadData.LoadDSTable(ds, sSQL, "Messaggi")
            ' ***************************************************************

            ' ***************************************************************
            ' TESTA
            ' ***************************************************************
            pTesta = pLayoutTESTA
            pTesta = pTesta.Replace("&DATA", Now.ToString("dd/MM/yyyy"))
            pTesta = pTesta.Replace("&ORA", Now.ToString("HH:mm"))
            If gCodAgenteSostitutivo <> "000" Then
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgenteSostitutivo.Trim, ""))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gDesAgenteSostitutivo.Trim, ""))
            Else
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgente.Trim, ""))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gAgenteRagSociale.Trim, ""))
            End If
            pTesta = pTesta.Replace("&TITLE", "   M E S S A G G I   C L I E N T I   ")
            ' ***************************************************************

            ' ***************************************************************
            ' CORPO
            ' ***************************************************************
            pCorpo = ""

            If ds.Tables.Contains("Messaggi") AndAlso ds.Tables("Messaggi").Rows.Count > 0 Then

                Dim Riga As String
                Dim Campo As String

                For i = 0 To ds.Tables("Messaggi").Rows.Count - 1
                    Riga = Trim(pLayoutCORPO)
                    ' CStr on a NULL column value throws, so a NULL in Codice or any field read
                    ' below ends the report through the Catch with False.
                    Riga = Riga.Replace("&CODI", CStr(ds.Tables("Messaggi").Rows(i)("Codice")))
                    ' Codice is split on "/", and a(1) is the part after the first slash. "123/0"
                    ' prints IDEM in place of the destination name, while "123/2" prints
                    ' DESTRagSoc. A code with no slash has no a(1), so indexing it throws and the
                    ' report fails.
                    a = Split(CStr(ds.Tables("Messaggi").Rows(i)("Codice")), "/")
                    If a(1).Trim = "0" Then
                        Campo = sWrite("IDEM", "A", 30)
                    Else
                        Campo = sWrite(Trim(CStr(ds.Tables("Messaggi").Rows(i)("DESTRagSoc"))), "A", 30)
                    End If
                    Riga = Riga.Replace("&RSO1", Campo)

                    ' The sender fields are the customer's name, address, postal code, town and
                    ' province, each written at its own width.
                    Campo = sWrite(Trim(CStr(ds.Tables("Messaggi").Rows(i)("RagioneSociale1"))), "A", 50)
                    Riga = Riga.Replace("&FRS1", Campo)

                    Campo = sWrite(Trim(CStr(ds.Tables("Messaggi").Rows(i)("Indirizzo"))), "A", 35)
                    Riga = Riga.Replace("&FIND", Campo)

                    Campo = sWrite(Trim(CStr(ds.Tables("Messaggi").Rows(i)("Cap"))), "A", 5)
                    Riga = Riga.Replace("&FCAP", Campo)

                    Campo = sWrite(Trim(CStr(ds.Tables("Messaggi").Rows(i)("Comune"))), "A", 35)
                    Riga = Riga.Replace("&FCOM", Campo)

                    Campo = sWrite(Trim(CStr(ds.Tables("Messaggi").Rows(i)("Provincia"))), "A", 2)
                    ' The province field is wrapped in parentheses only when it holds non-space
                    ' text. For example, MI becomes (MI), so a blank province prints no empty
                    ' brackets.
                    If Campo.Trim <> "" Then Campo = "(" & Campo & ")"
                    Riga = Riga.Replace("&FPRO", Campo)

                    Campo = sWrite(Trim(CStr(ds.Tables("Messaggi").Rows(i)("DESTIndirizzo"))), "A", 35)
                    Riga = Riga.Replace("&INDI", Campo)

                    Campo = sWrite(Trim(CStr(ds.Tables("Messaggi").Rows(i)("DESTCap"))), "A", 5)
                    Riga = Riga.Replace("&CAPE", Campo)


                    Campo = sWrite(Trim(CStr(ds.Tables("Messaggi").Rows(i)("DESTComune"))), "A", 35)
                    Riga = Riga.Replace("&COMU", Campo)

                    ' The destination province gets the same bracket rule as the customer
                    ' province.
                    Campo = sWrite(Trim(CStr(ds.Tables("Messaggi").Rows(i)("DESTProvincia"))), "A", 2)
                    If Campo.Trim <> "" Then Campo = "(" & Campo & ")"
                    Riga = Riga.Replace("&PROV", Campo)

                    ' The message text is written at width 99.
                    Campo = sWrite(Trim(CStr(ds.Tables("Messaggi").Rows(i)("Messaggio"))), "A", 99)
                    Riga = Riga.Replace("&MES", Campo)

                    ' Each message line gets a trailing space and a line break before it is
                    ' appended to pCorpo.
                    Riga = Riga.Trim & " " & ControlChars.NewLine

                    pCorpo = pCorpo & Riga
                Next
            Else

                Dim Riga As String
                Dim Campo As String

                Riga = Trim(pLayoutCORPO)

                ' The notice goes where the customer's name goes, and the code, address and
                ' message codes are replaced with empty text.
                Campo = sWrite("*** NESSUN MESSAGGIO CLIENTI ***", "A", 35)
                Riga = Riga.Replace("&FRS1", Campo)
                Riga = Riga.Replace("&CODI", "")
                Riga = Riga.Replace("&RSO1", "")
                Riga = Riga.Replace("&FIND", "")
                Riga = Riga.Replace("&FCAP", "")
                Riga = Riga.Replace("&FCOM", "")
                Riga = Riga.Replace("&FPRO", "")
                Riga = Riga.Replace("&INDI", "")
                Riga = Riga.Replace("&CAPE", "")
                Riga = Riga.Replace("&COMU", "")
                Riga = Riga.Replace("&PROV", "")
                Riga = Riga.Replace("&MES", "")

                ' The notice line is closed and appended exactly like a data line.
                Riga = Riga.Trim & " " & ControlChars.NewLine
                pCorpo = pCorpo & Riga

            End If
            ' This report has no totals, so the footer is the layout template as it stands.
            pPiede = pLayoutPIEDE
            ' ***************************************************************

        Catch ex As Exception
            ' On failure the result is False and a message box names this function.
            CompilaDati_MS = False
            MessageBox.Show("CompilaDati_MS. Errore: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Lists every cheque with its name, collection date, Estremi and amount, and puts the sum of
    ''' cheque amounts in the footer. It returns False after a message box if any step throws.
    ''' </summary>
    Private Function CompilaDati_TA() As Boolean

        Dim ds As DataSet = New DataSet
        Dim i As Integer
        Dim sSQL As String

        Try
            CompilaDati_TA = True

            ' ***************************************************************
            ' LEGGO DATI NECESSARI
            ' ***************************************************************
            ' Totale Assegni
            sSQL = "SELECT SUM(Importo) AS Incasso FROM Assegni WHERE InHost = 0 and Annullato = 0"
            ' The total counts only cheques with InHost = 0 and Annullato = 0. The list query
            ' below filters on InHost alone.
            LoadData.LoadDSTable(ds, sSQL, "TotAssegni")
            ' ***************************************************************

            ' Assegni
            sSQL = "SELECT A.Cliente, A.DataIncasso, A.DataAssegno, A.Importo, C.RagioneSociale1, C.RagioneSociale2, A.Estremi FROM Assegni as A LEFT JOIN Clienti as C ON C.Cliente = A.Cliente WHERE A.InHost = 0 ORDER BY A.Assegno"
            ' Same cheque list as in CompilaDati_TO, plus the Estremi column. The LEFT JOIN keeps
            ' cheques with no matching customer.
            LoadData.LoadDSTable(ds, sSQL, "Assegni")
            ' ***************************************************************

            ' ***************************************************************
            ' TESTA
            ' ***************************************************************
            pTesta = pLayoutTESTA
            pTesta = pTesta.Replace("&DATA", Now.ToString("dd/MM/yyyy"))
            pTesta = pTesta.Replace("&ORA", Now.ToString("HH:mm"))
            If gCodAgenteSostitutivo <> "000" Then
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgenteSostitutivo.Trim, ""))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gDesAgenteSostitutivo.Trim, ""))
            Else
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgente.Trim, ""))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gAgenteRagSociale.Trim, ""))
            End If
            pTesta = pTesta.Replace("&TITLE", "   A S S E G N I    C L I E N T I   ")
            ' ***************************************************************

            ' ***************************************************************
            ' CORPO
            ' ***************************************************************
            pCorpo = ""

            If ds.Tables.Contains("Assegni") AndAlso ds.Tables("Assegni").Rows.Count > 0 Then

                Dim Riga As String
                Dim Campo As String

                For i = 0 To ds.Tables("Assegni").Rows.Count - 1

                    Riga = Trim(pLayoutCORPO)

                    Campo = ChkNull(ds.Tables("Assegni").Rows(i)("RagioneSociale1"), "")

                    ' An empty name, whether from a NULL join result or a blank RagioneSociale1,
                    ' is printed as ASSEGNO CIRCOLARE.
                    If Campo = "" Then
                        Campo = "ASSEGNO CIRCOLARE"
                    End If

                    ' The name is padded and then cut to exactly 35 characters, as in the totals
                    ' report.
                    Campo = Campo.PadRight(35).Substring(0, 35)
                    Campo = sWrite(Campo, "A", 35)
                    Riga = Riga.Replace("&RS135", Campo)

                    Campo = sWrite(ChkNull(ds.Tables("Assegni").Rows(i)("DataIncasso"), ""), "A", 10)
                    Riga = Riga.Replace("&DASS", Campo)

                    ' Estremi is written at width 30. A NULL value becomes an empty field through
                    ' ChkNull.
                    Campo = sWrite(ChkNull(ds.Tables("Assegni").Rows(i)("Estremi"), ""), "A", 30)
                    Riga = Riga.Replace("&ESTR", Campo)

                    ' The amount uses the same ####0.00 pattern as the other reports.
                    Campo = sWrite(ChkNull(ds.Tables("Assegni").Rows(i)("Importo"), 0), "N", 8, "####0.00")
                    Riga = Riga.Replace("&IASS", Campo)

                    Riga = Riga.Trim & " " & ControlChars.NewLine

                    pCorpo = pCorpo & Riga

                Next

            Else

                Dim Riga As String
                Dim Campo As String

                Riga = Trim(pLayoutCORPO)

                ' In the notice line, the same 10-wide blank fills both the date and the Estremi
                ' codes, and the amount code gets an 8-wide blank.
                Campo = sWrite("*** NESSUN ASSEGNO INCASSATO ***", "A", 35)
                Riga = Riga.Replace("&RS135", Campo)

                Campo = sWrite("", "A", 10)
                Riga = Riga.Replace("&DASS", Campo)
                Riga = Riga.Replace("&ESTR", Campo)

                Campo = sWrite("", "A", 8)
                Riga = Riga.Replace("&IASS", Campo)

                Riga = Riga.Trim & " " & ControlChars.NewLine

                pCorpo = pCorpo & Riga

            End If

            ' ***************************************************************

            ' ***************************************************************
            ' PIEDE
            ' ***************************************************************
            pPiede = pLayoutPIEDE

            ' The cheque total goes to &TOTAS. If the table is absent or has no row, a formatted
            ' zero is printed instead.
            If ds.Tables.Contains("TotAssegni") AndAlso ds.Tables("TotAssegni").Rows.Count > 0 Then
                Dim t As String

                t = sWrite(ChkNull(ds.Tables("TotAssegni").Rows(0)("Incasso"), 0), "N", 8, "####0.00")
                pPiede = pPiede.Replace("&TOTAS", t)

            Else
                Dim t As String

                ' Totale Assegni
                t = sWrite(0, "N", 8, "####0.00")
                pPiede = pPiede.Replace("&TOTAS", t)
            End If

            ' ***************************************************************

        Catch ex As Exception
            ' On failure the result is False and a message box names this function.
            CompilaDati_TA = False
            MessageBox.Show("CompilaDati_TA. Errore: " & ex.Message)
        End Try
    End Function

End Module
