' Builds two printable reports of documents that are not yet sent to host and not cancelled. One
' report is limited to type 'B' documents and the other covers the remaining documents. Each
' function loads its rows into a DataSet with LoadDSTable and looks up a payment description per
' customer through gConn. It then fills the shared pTesta, pCorpo and pPiede strings by replacing
' &-tokens in the pLayoutTESTA, pLayoutCORPO and pLayoutPIEDE templates. The header gets the
' current date, time and agent, each document becomes one body line, and the footer gets the
' summed document and collection amounts.
Imports System.Data.SqlServerCe

Partial Module Stampe


    '********************************************************************************
    '   7.23 - Compila il documento (incassi da bolle Documenti emessi BE)
    '********************************************************************************
    Private Function CompilaDati_BE() As Boolean

        ' Locals are reused across rows: codice holds each formatted field in turn, rec holds the
        ' body line being built, and the Decimal amounts hold the current row's values and the
        ' running totals that go to the footer.
        Dim dsDatiStampa As New DataSet
        Dim sql_str As String = ""
        Dim ris As Integer
        Dim codice As String
        Dim cmd As SqlCeCommand
        Dim rec As String
        Dim TotaleDocumenti As Decimal
        Dim TotaleIncassi As Decimal
        Dim ImportoDocumento As Decimal
        Dim ImportoIncasso As Decimal

        Try
            ' The result is set True first and only reset to False in the Catch, so any exception
            ' from a query, a missing column or a formatting call fails the whole report.
            CompilaDati_BE = True

            sql_str = "SELECT D.*, C.Cliente, C.Codice, C.RagioneSociale1, C.RagioneSociale2, C.Indirizzo, C.DESTRagSoc, C.DESTIndirizzo, D.TipoDocumento, T.Descrizione AS TIPODOC, I.Importo " + _
                      "FROM DocumentiTeste AS D INNER JOIN Clienti as C ON C.Cliente = D.Cliente INNER JOIN TipiDocumento as T ON T.TipoDocumento = D.TipoDocumento LEFT JOIN Incassi as I ON I.Incasso = D.Incasso " + _
                      "WHERE D.Tipodocumento='B' and D.InHost = 0 and D.Annullato = 0 AND ((I.Annullato IS NULL) OR (I.Annullato = 0)) AND  " + sql_SoloDocVendita("D.TipoDocumento") + _
                      " ORDER BY D.DocumentoTesta"

            ' The rows land in a table named EmessiDOCUMENTI, which the Contains check below
            ' guards before any row is read.
            LoadDSTable(dsDatiStampa, sql_str, "EmessiDOCUMENTI")

            ' Totals only grow inside the loop, so with no rows the footer receives 0 for both.
            TotaleIncassi = 0
            TotaleDocumenti = 0

            ' Testata
            '##########################################################################################################
            pTesta = pLayoutTESTA
            ' Each call starts again from the untouched pLayoutTESTA, so a previous header never
            ' carries over.
            pTesta = pTesta.Replace("&DATA", Now.ToString("dd/MM/yyyy"))
            pTesta = pTesta.Replace("&ORA", Now.ToString("HH:mm"))
            ' Any code other than "000" in gCodAgenteSostitutivo puts the substitute agent's code
            ' and name into &AAGE and &ARAG; "000" uses the regular agent. Trim runs before
            ' ChkNull, so a Nothing global throws here and ends in the Catch.
            If Not gCodAgenteSostitutivo = "000" Then
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgenteSostitutivo.Trim))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gDesAgenteSostitutivo.Trim))
            Else
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgente.Trim))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gAgenteRagSociale.Trim))
            End If
            pTesta = pTesta.Replace("&TITLE", "       BOLLE  EMESSE        ")

            ' Documenti Emessi
            '##########################################################################################################
            pCorpo = ""
            ' A body is built from rows only when the table exists and holds at least one row;
            ' otherwise the Else branch writes a single placeholder line.
            If dsDatiStampa.Tables.Contains("EmessiDOCUMENTI") AndAlso dsDatiStampa.Tables("EmessiDOCUMENTI").Rows.Count > 0 Then
                For ris = 0 To dsDatiStampa.Tables("EmessiDOCUMENTI").Rows.Count - 1
                    ' codicepag is reset for each document, so a customer with no payment row gets
                    ' an empty description instead of the previous row's value.
                    Dim codicepag As String = ""
                    'carico la descrizione deo pagamento 
                    sql_str = "SELECT Pagamenti.Descrizione FROM Pagamenti inner join ClientiAltro  ON Pagamenti.Codice = ClientiAltro.Pagamento   WHERE ClientiAltro.Cliente = @Cliente"
                    ' One scalar query runs per document on the shared gConn, keyed by the row's
                    ' Cliente, and the command is disposed before the reply is checked.
                    cmd = New SqlCeCommand(sql_str, gConn)
                    cmd.Parameters.AddWithValue("@Cliente", dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("Cliente"))
                    ' ExecuteScalar gives Nothing when no row matches and DBNull when the
                    ' description is NULL; both leave codicepag empty.
                    Dim result1 As Object = cmd.ExecuteScalar()
                    cmd.Dispose()
                    If Not result1 Is Nothing AndAlso Not IsDBNull(result1) Then
                        codicepag = ChkNull(result1, " ")
                    End If
                    ' carico lo scdheltro
                    rec = Trim(pLayoutCORPO)
                    ' When &DPRE does not come before &NDOC, the layout's own slashes are removed
                    ' here, before any field is filled, so slashes in the data are kept.
                    If rec.IndexOf("&DPRE") >= rec.IndexOf("&NDOC") Then
                        rec = rec.Replace("/", "")
                    End If
                    ' Every field goes through sWrite with a kind code and a width before it
                    ' replaces its token; the payment description uses kind "A" and width 20.
                    codice = sWrite(codicepag, "A", 20)
                    rec = rec.Replace("&DPAG", codice)
                    codice = ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("Codice"))
                    ' PadRight followed by Substring forces exactly 11 characters: "C1" becomes
                    ' "C1" plus nine spaces, and a 14-character code keeps only its first 11.
                    codice = codice.PadRight(11).Substring(0, 11)
                    codice = sWrite(codice, "A", 11)
                    rec = rec.Replace("&CODI", codice)
                    codice = ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("RagioneSociale1"))
                    ' The same fixed-width cut gives 30 characters for the first company name and
                    ' 35 for the second name and the destination name below.
                    codice = codice.PadRight(30).Substring(0, 30)
                    codice = sWrite(codice, "A", 30)
                    rec = rec.Replace("&RS135", codice)
                    codice = ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("RagioneSociale2"))
                    codice = codice.PadRight(35).Substring(0, 35)
                    codice = sWrite(codice, "A", 35)
                    rec = rec.Replace("&RS235", codice)
                    codice = ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("DestRagSoc"))
                    codice = codice.PadRight(35).Substring(0, 35)
                    codice = sWrite(codice, "A", 35)
                    rec = rec.Replace("&RSD35", codice)
                    codice = ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("Indirizzo"))
                    ' The main address gets a 50-character slot in &INDI.
                    codice = codice.PadRight(50).Substring(0, 50)
                    codice = sWrite(codice, "A", 50)
                    rec = rec.Replace("&INDI", codice)
                    codice = ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("DESTIndirizzo"))
                    ' A destination address that is blank or only spaces falls back to the main
                    ' address, which is then cut to 35 characters for &DIND35.
                    If codice.Trim = "" Then
                        codice = ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("Indirizzo"))
                    End If
                    codice = codice.PadRight(35).Substring(0, 35)
                    codice = sWrite(codice, "A", 35)
                    rec = rec.Replace("&DIND35", codice)
                    '***==> *** AGGIUNTO TIPO DOCUMENTO *****
                    codice = ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("TIPODOC"))
                    ' The type description is upper-cased and given width 10.
                    codice = sWrite(codice.ToUpper, "A", 10)
                    rec = rec.Replace("&TIPO", codice)

                    Dim cc1, cc2 As Integer

                    ' The positions are read again on the line after the name and address fields
                    ' are filled, and their order picks the number layout. IndexOf returns -1 for
                    ' a missing token, so a layout with &NDOC but no &DPRE takes the first branch,
                    ' where &DPRE has nothing to replace.
                    cc1 = rec.IndexOf("&DPRE")
                    cc2 = rec.IndexOf("&NDOC")
                    ' With &DPRE first, the numerator and the number fill separate slots of widths
                    ' 2 and 15, and the layout's slashes, kept at load time, stay between them.
                    If cc1 < cc2 Then

                        codice = sWrite(ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("NumeratoreDocumento"), ""), "A", 2)
                        rec = rec.Replace("&DPRE", codice)
                        codice = sWrite(ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("NumeroDocumento")), "A", 15)
                        rec = rec.Replace("&NDOC", codice)
                    Else
                        rec = rec.Replace("&DPRE", "")
                        ' The layout's slashes were removed when the line was loaded, before the
                        ' name, address and type fields were filled. The date is filled later, so
                        ' its slashes survive.
                        ' controllo numero / numeratore
                        codice = Trim(ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("NumeroDocumento"), "")) + "/" + Trim(ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("NumeratoreDocumento"), ""))
                        codice = sWrite(codice, "A", 18)
                        rec = rec.Replace("&NDOC", codice)
                    End If


                    ' DataDocumento passes through ChkNull and sWrite with width 10 into &DDOC.
                    codice = sWrite(ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("DataDocumento")), "A", 10)
                    rec = rec.Replace("&DDOC", codice)

                    ' Types "E" and "O" print zero for both amounts and add nothing to the totals.
                    ' Every other type prints its gross total and its linked incasso and adds both
                    ' to the sums. The type is trimmed first, so padded codes still match.
                    If Trim(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("TipoDocumento").ToString()) = "E" Or _
                       Trim(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("TipoDocumento").ToString()) = "O" Then
                        ImportoDocumento = 0
                        ' Amounts use kind "N", width 8 and the pattern ####0.00, so the value 0
                        ' prints as 0.00.
                        codice = sWrite(ImportoDocumento, "N", 8, "####0.00")
                        rec = rec.Replace("&DVAL", codice)
                        ImportoIncasso = 0
                        codice = sWrite(ImportoIncasso, "N", 8, "####0.00")
                        rec = rec.Replace("&INCA", codice)
                    Else
                        ' A NULL total or a NULL Importo (document with no incasso) becomes 0.
                        ImportoDocumento = ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("TotaleLordoDocumento"), 0D)
                        codice = sWrite(ImportoDocumento, "N", 8, "####0.00")
                        rec = rec.Replace("&DVAL", codice)
                        ImportoIncasso = ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("Importo"), 0D)
                        codice = sWrite(ImportoIncasso, "N", 8, "####0.00")
                        rec = rec.Replace("&INCA", codice)
                        ' Example: two rows with totals 100.00 and 50.50 and incassi 100.00 and
                        ' NULL give TotaleDocumenti 150.50 and TotaleIncassi 100.00.
                        TotaleDocumenti += ImportoDocumento
                        TotaleIncassi += ImportoIncasso
                    End If

                    ' The finished line is trimmed and ends with a space and CRLF, so pCorpo gets
                    ' one line per document in DocumentoTesta order.
                    rec = rec.Trim + " " + vbCrLf
                    pCorpo += rec
                Next
            Else
                ' With no rows, one line is built from the same template: the message goes in the
                ' &CODI slot at width 35 and the other body tokens are emptied.
                rec = Trim(pLayoutCORPO)
                codice = sWrite("*** NESSUNA BOLLA EMESSA ***", "A", 35)
                rec = rec.Replace("&CODI", codice)
                rec = rec.Replace("&RS135", "")
                rec = rec.Replace("&RS235", "")
                rec = rec.Replace("&RSD35", "")
                rec = rec.Replace("&DIND35", "")
                rec = rec.Replace("&INDI", "")
                rec = rec.Replace("&TIPO", "")
                rec = rec.Replace("&DPRE", "")
                ' Every slash is dropped here whatever the token order, because no number is
                ' written.
                rec = rec.Replace("/", "")
                rec = rec.Replace("&NDOC", "")
                rec = rec.Replace("&DDOC", "")
                rec = rec.Replace("&DVAL", "")
                rec = rec.Replace("&INCA", "")

                rec = rec.Trim + " " + vbCrLf
                pCorpo += rec
            End If

            '##########################################################################################################
            ' Piede
            '##########################################################################################################
            pPiede = pLayoutPIEDE
            ' Footer totals use the same numeric format as the body amounts.
            codice = sWrite(TotaleDocumenti, "N", 8, "####0.00")
            pPiede = pPiede.Replace("&TVAL", codice)

            codice = sWrite(TotaleIncassi, "N", 8, "####0.00")
            pPiede = pPiede.Replace("&TINCA", codice)


        Catch ex As Exception
            ' On failure the message is shown, and pTesta, pCorpo and pPiede keep whatever was
            ' assigned before the throw.
            CompilaDati_BE = False
            MessageBox.Show("CompilaDati_BE. Errore: " & ex.Message)

        End Try

    End Function

    '********************************************************************************
    '   7.23 - Compila il documento (incassi da DOCUMENTI Documenti emessi DE)
    '********************************************************************************
    Private Function CompilaDati_DE() As Boolean

        ' The flow matches the B report; only the row filter, the header title and the placeholder
        ' text differ.
        Dim dsDatiStampa As New DataSet
        Dim sql_str As String = ""
        Dim ris As Integer
        Dim codice As String
        Dim cmd As SqlCeCommand
        Dim rec As String
        Dim TotaleDocumenti As Decimal
        Dim TotaleIncassi As Decimal
        Dim ImportoDocumento As Decimal
        Dim ImportoIncasso As Decimal

        Try
            CompilaDati_DE = True

            ' When gSFGEscludiBolleB is set, type 'B' documents are excluded, so they appear only
            ' in the B report. When it is clear, no type test is added beyond sql_SoloDocVendita.
            If gSFGEscludiBolleB Then
                sql_str = "SELECT D.*, C.Cliente, C.Codice, C.RagioneSociale1, C.RagioneSociale2, C.Indirizzo, C.DESTRagSoc, C.DESTIndirizzo, D.TipoDocumento, T.Descrizione AS TIPODOC, I.Importo " + _
                          "FROM DocumentiTeste AS D INNER JOIN Clienti as C ON C.Cliente = D.Cliente INNER JOIN TipiDocumento as T ON T.TipoDocumento = D.TipoDocumento LEFT JOIN Incassi as I ON I.Incasso = D.Incasso " + _
                          "WHERE D.TipoDocumento<>'B' and D.InHost = 0 and D.Annullato = 0 AND ((I.Annullato IS NULL) OR (I.Annullato = 0)) AND  " + sql_SoloDocVendita("D.TipoDocumento") + _
                          " ORDER BY D.DocumentoTesta"
            Else
                ' Apart from the missing type test, the joins, the cancellation filters and the
                ' ordering match the other query.
                sql_str = "SELECT D.*, C.Cliente, C.Codice, C.RagioneSociale1, C.RagioneSociale2, C.Indirizzo, C.DESTRagSoc, C.DESTIndirizzo, D.TipoDocumento, T.Descrizione AS TIPODOC, I.Importo " + _
                          "FROM DocumentiTeste AS D INNER JOIN Clienti as C ON C.Cliente = D.Cliente INNER JOIN TipiDocumento as T ON T.TipoDocumento = D.TipoDocumento LEFT JOIN Incassi as I ON I.Incasso = D.Incasso " + _
                          "WHERE D.InHost = 0 and D.Annullato = 0 AND ((I.Annullato IS NULL) OR (I.Annullato = 0)) AND  " + sql_SoloDocVendita("D.TipoDocumento") + _
                          " ORDER BY D.DocumentoTesta"
            End If


            ' The table name matches the one the row loop reads.
            LoadDSTable(dsDatiStampa, sql_str, "EmessiDOCUMENTI")

            TotaleIncassi = 0
            TotaleDocumenti = 0

            ' Testata
            '##########################################################################################################
            pTesta = pLayoutTESTA
            pTesta = pTesta.Replace("&DATA", Now.ToString("dd/MM/yyyy"))
            pTesta = pTesta.Replace("&ORA", Now.ToString("HH:mm"))
            ' The agent choice works the same way: any code other than "000" selects the
            ' substitute.
            If Not gCodAgenteSostitutivo = "000" Then
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgenteSostitutivo.Trim))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gDesAgenteSostitutivo.Trim))
            Else
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgente.Trim))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gAgenteRagSociale.Trim))
            End If
            ' Only the title text differs from the B header.
            pTesta = pTesta.Replace("&TITLE", "       DOCUMENTI  EMESSI        ")

            ' Documenti Emessi
            '##########################################################################################################
            pCorpo = ""
            If dsDatiStampa.Tables.Contains("EmessiDOCUMENTI") AndAlso dsDatiStampa.Tables("EmessiDOCUMENTI").Rows.Count > 0 Then
                For ris = 0 To dsDatiStampa.Tables("EmessiDOCUMENTI").Rows.Count - 1
                    Dim codicepag As String = ""
                    'carico la descrizione deo pagamento 
                    sql_str = "SELECT Pagamenti.Descrizione FROM Pagamenti inner join ClientiAltro  ON Pagamenti.Codice = ClientiAltro.Pagamento   WHERE ClientiAltro.Cliente = @Cliente"
                    cmd = New SqlCeCommand(sql_str, gConn)
                    cmd.Parameters.AddWithValue("@Cliente", dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("Cliente"))
                    Dim result1 As Object = cmd.ExecuteScalar()
                    cmd.Dispose()
                    If Not result1 Is Nothing AndAlso Not IsDBNull(result1) Then
                        codicepag = ChkNull(result1, " ")
                    End If
                    ' carico lo scdheltro
                    rec = Trim(pLayoutCORPO)
                    ' With both tokens missing, both positions are -1 and the test holds, so the
                    ' slashes go. With only &NDOC present, -1 is smaller, so the slashes stay.
                    If rec.IndexOf("&DPRE") >= rec.IndexOf("&NDOC") Then
                        rec = rec.Replace("/", "")
                    End If
                    codice = sWrite(codicepag, "A", 20)
                    rec = rec.Replace("&DPAG", codice)
                    codice = ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("Codice"))
                    ' The code is cut or padded to exactly 11 characters, as in the B report.
                    codice = codice.PadRight(11).Substring(0, 11)
                    codice = sWrite(codice, "A", 11)
                    rec = rec.Replace("&CODI", codice)
                    codice = ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("RagioneSociale1"))
                    codice = codice.PadRight(30).Substring(0, 30)
                    codice = sWrite(codice, "A", 30)
                    rec = rec.Replace("&RS135", codice)
                    codice = ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("RagioneSociale2"))
                    codice = codice.PadRight(35).Substring(0, 35)
                    codice = sWrite(codice, "A", 35)
                    rec = rec.Replace("&RS235", codice)
                    codice = ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("DestRagSoc"))
                    codice = codice.PadRight(35).Substring(0, 35)
                    codice = sWrite(codice, "A", 35)
                    rec = rec.Replace("&RSD35", codice)
                    codice = ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("Indirizzo"))
                    codice = codice.PadRight(50).Substring(0, 50)
                    codice = sWrite(codice, "A", 50)
                    rec = rec.Replace("&INDI", codice)
                    codice = ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("DESTIndirizzo"))
                    ' A blank destination address falls back to the main address here too.
                    If codice.Trim = "" Then
                        codice = ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("Indirizzo"))
                    End If
                    codice = codice.PadRight(35).Substring(0, 35)
                    codice = sWrite(codice, "A", 35)
                    rec = rec.Replace("&DIND35", codice)
                    '***==> *** AGGIUNTO TIPO DOCUMENTO *****
                    codice = ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("TIPODOC"))
                    codice = sWrite(codice.ToUpper, "A", 10)
                    rec = rec.Replace("&TIPO", codice)

                    Dim cc1, cc2 As Integer
                    cc1 = rec.IndexOf("&DPRE")
                    cc2 = rec.IndexOf("&NDOC")
                    ' The two branches give the same layouts as in the B report: separate slots of
                    ' widths 2 and 15, or one joined field of width 18.
                    If cc1 < cc2 Then
                        codice = sWrite(ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("NumeratoreDocumento"), ""), "A", 2)
                        rec = rec.Replace("&DPRE", codice)
                        codice = sWrite(ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("NumeroDocumento")), "A", 15)
                        rec = rec.Replace("&NDOC", codice)
                    Else
                        rec = rec.Replace("&DPRE", "")
                        ' Same rule as the B report: the layout's slashes were removed when the
                        ' line was loaded, before the joined "number/numerator" is inserted.
                        ' controllo numero / numeratore
                        codice = Trim(ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("NumeroDocumento"), "")) + "/" + Trim(ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("NumeratoreDocumento"), ""))
                        codice = sWrite(codice, "A", 18)
                        rec = rec.Replace("&NDOC", codice)
                    End If

                    codice = sWrite(ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("DataDocumento")), "A", 10)
                    rec = rec.Replace("&DDOC", codice)

                    ' Types "E" and "O" print 0.00 in both amount columns and leave the footer
                    ' totals unchanged.
                    If Trim(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("TipoDocumento").ToString()) = "E" Or _
                       Trim(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("TipoDocumento").ToString()) = "O" Then
                        ImportoDocumento = 0
                        codice = sWrite(ImportoDocumento, "N", 8, "####0.00")
                        rec = rec.Replace("&DVAL", codice)
                        ImportoIncasso = 0
                        codice = sWrite(ImportoIncasso, "N", 8, "####0.00")
                        rec = rec.Replace("&INCA", codice)
                    Else
                        ImportoDocumento = ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("TotaleLordoDocumento"), 0D)
                        codice = sWrite(ImportoDocumento, "N", 8, "####0.00")
                        rec = rec.Replace("&DVAL", codice)
                        ImportoIncasso = ChkNull(dsDatiStampa.Tables("EmessiDOCUMENTI").Rows(ris)("Importo"), 0D)
                        codice = sWrite(ImportoIncasso, "N", 8, "####0.00")
                        rec = rec.Replace("&INCA", codice)
                        ' Only rows of other types add to the totals printed in the footer.
                        TotaleDocumenti += ImportoDocumento
                        TotaleIncassi += ImportoIncasso
                    End If

                    ' Each document adds one trimmed line ending in a space and CRLF.
                    rec = rec.Trim + " " + vbCrLf
                    pCorpo += rec
                Next
            Else
                rec = Trim(pLayoutCORPO)
                ' The placeholder text differs from the B report but uses the same &CODI slot and
                ' width.
                codice = sWrite("*** NESSUN DOCUMENTO EMESSO ***", "A", 35)
                rec = rec.Replace("&CODI", codice)
                rec = rec.Replace("&RS135", "")
                rec = rec.Replace("&RS235", "")
                rec = rec.Replace("&RSD35", "")
                rec = rec.Replace("&DIND35", "")
                rec = rec.Replace("&INDI", "")
                rec = rec.Replace("&TIPO", "")
                rec = rec.Replace("&DPRE", "")
                ' Slashes are removed regardless of token order, because the number field stays
                ' empty.
                rec = rec.Replace("/", "")
                rec = rec.Replace("&NDOC", "")
                rec = rec.Replace("&DDOC", "")
                rec = rec.Replace("&DVAL", "")
                rec = rec.Replace("&INCA", "")

                rec = rec.Trim + " " + vbCrLf
                pCorpo += rec
            End If

            '##########################################################################################################
            ' Piede
            '##########################################################################################################
            pPiede = pLayoutPIEDE
            ' With no rows, both footer totals are 0 in the ####0.00 format.
            codice = sWrite(TotaleDocumenti, "N", 8, "####0.00")
            pPiede = pPiede.Replace("&TVAL", codice)

            codice = sWrite(TotaleIncassi, "N", 8, "####0.00")
            pPiede = pPiede.Replace("&TINCA", codice)

        Catch ex As Exception
            ' The result becomes False and the error text is shown; the shared strings keep
            ' whatever was assigned before the failure.
            CompilaDati_DE = False
            MessageBox.Show("CompilaDati_DE. Errore: " & ex.Message)
        End Try

    End Function

End Module
