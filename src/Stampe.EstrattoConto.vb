' Builds a customer's account statement as text by filling the layout template in pLayoutEC, and
' computes the customer's ledger balance from the Sospesi and Incassi tables.
' Compila_EstrattoCONTO splits the layout into header, row and footer sections by marker tokens.
' It merges rows from three queries into one date-sorted table, expands the row section once per
' entry, then fills the footer with running totals and stores the result in pEstrattoCONTO.
' Calcola_SaldoContabile works on its own with two aggregate queries. Both functions catch every
' exception and show a message box instead of passing the error on.
Option Strict Off
Option Explicit On

Partial Module Stampe



    ''' <summary>
    ''' Returns True unless an exception occurs; the statement itself is written to pEstrattoCONTO,
    ''' which is set to an empty string when the merged table has no rows.
    ''' </summary>
    Private Function Compila_EstrattoCONTO(ByVal Cliente As Integer) As Boolean
        Dim rowS As DataRow
        Dim rowV As DataRowView
        Dim dsDocumenti As New DataSet
        Dim Ritorno As Boolean

        Try
            Dim strEC As String
            Dim strPiede As String
            Dim strTesta As String
            Dim strCorpo As String
            Dim indice, i As Integer

            Dim xNumeroDocumento As Decimal
            Dim xImportoIncasso As Decimal
            Dim lT As Decimal
            Dim PrimaParte As String
            Dim SecondaParte As String

            Dim str As String

            Dim Select_AGENTE As String

            Dim tVenduto As Decimal
            Dim tIncassato As Decimal
            Dim tOnere As Decimal


            Ritorno = True

            PrimaParte = ""
            ' Without any markers the whole layout is used as the row template, so there is then
            ' no header and no footer.
            SecondaParte = pLayoutEC
            strCorpo = ""

            If InStr(pLayoutEC, "&ECTESTASTART") > 0 Then
                PrimaParte = Mid(pLayoutEC, InStr(pLayoutEC, "&ECTESTASTART"))
                ' Each end marker is 11 characters long, so adding 10 to its start position keeps
                ' the text up to and including the marker, which the next Replace then removes.
                PrimaParte = Mid(PrimaParte, 1, InStr(PrimaParte, "&ECTESTAEND") + 10)
                PrimaParte = Replace(PrimaParte, "&ECTESTASTART", "")
                PrimaParte = Replace(PrimaParte, "&ECTESTAEND", "")

                ' Everything after the header's end marker becomes the row template, trimmed of
                ' leading and trailing CRLF characters; if body markers are also present, the
                ' block below overwrites it.
                SecondaParte = Mid(pLayoutEC, InStr(pLayoutEC, "&ECTESTAEND"))
                SecondaParte = SecondaParte.Replace("&ECTESTAEND", "")
                SecondaParte = SecondaParte.TrimStart(CRLF)
                SecondaParte = SecondaParte.TrimEnd(CRLF)
            End If

            ' With body markers the row template is only the text between the markers, and the
            ' text after the end marker is kept in strCorpo, which is later used as the footer;
            ' without them strCorpo stays empty and no footer is produced.
            If InStr(pLayoutEC, "&ECCORPOSTART") > 0 Then
                SecondaParte = Mid(pLayoutEC, InStr(pLayoutEC, "&ECCORPOSTART"))
                SecondaParte = Mid(SecondaParte, 1, InStr(SecondaParte, "&ECCORPOEND") + 10)
                SecondaParte = Replace(SecondaParte, "&ECCORPOSTART", "")
                SecondaParte = Replace(SecondaParte, "&ECCORPOEND", "")

                strCorpo = Mid(pLayoutEC, InStr(pLayoutEC, "&ECCORPOEND"))
                strCorpo = strCorpo.Replace("&ECCORPOEND", "")
                strCorpo = strCorpo.TrimStart(CRLF)
                strCorpo = strCorpo.TrimEnd(CRLF)
            End If

            ' The INNER JOIN keeps only documents linked to an Incassi row that is not cancelled,
            ' where a NULL Annullato counts as not cancelled.
            str = "SELECT D.*, I.Importo, D.TipoDocumento AS TIPODOC, T.Descrizione AS DESDOC" & _
                  " FROM DocumentiTeste AS D LEFT JOIN TipiDocumento as T ON T.TipoDocumento = D.TipoDocumento INNER JOIN Incassi AS I ON I.Incasso = D.Incasso" & _
                  " WHERE D.Cliente = " & Cliente & _
                  " AND ((I.Annullato IS NULL) or (I.Annullato = 0))"

            ' Adds an exclusion clause for each of the 14 entries of gTipoDocumento whose
            ' GestionePagamenti flag is off.
            For i = 0 To 13
                If Not gTipoDocumento(i).GestionePagamenti Then
                    str = str & " AND D.TipoDocumento <> '" & gTipoDocumento(i).Sigla & "'"
                End If
            Next
            str = str & " ORDER BY D.DataDocumento"
            LoadDSTable(dsDocumenti, str, "SaldoVENDITE")

            ' Incassi rows that are not cancelled and refer to a Sospesi row (RifSospeso
            ' non-zero).
            Select_AGENTE = "SELECT I.*, I.ImportoTicket, I.ImportoCommissione, I.TipoDocumento AS TIPODOC, T.Descrizione AS DESDOC" & _
                                " FROM Incassi AS I LEFT JOIN TipiDocumento as T ON T.TipoDocumento = I.TipoDocumento" & _
                                " WHERE I.Annullato = 0 AND I.RifSospeso <> 0 AND I.Cliente = " & Cliente & _
                                " ORDER BY I.DataDocumento"
            LoadDSTable(dsDocumenti, Select_AGENTE, "SospesiINCASSATI")

            'Sospesi <> Fatture
            Select_AGENTE = "SELECT S.*, S.TipoDocumento AS TIPODOC, T.Descrizione AS DESDOC" & _
                               " FROM Sospesi AS S LEFT JOIN TipiDocumento as T ON T.TipoDocumento = S.TipoDocumento" & _
                               " WHERE S.Annullato = 0 AND S.Cliente = " & Cliente & _
                               " ORDER BY S.DataDocumento"
            LoadDSTable(dsDocumenti, Select_AGENTE, "SospesiNonINCASSATI")

            ' Common schema for the three sources; DataDocumento is typed DateTime so that the
            ' later sort is chronological and not alphabetical.
            dsDocumenti.Tables.Add("EC_SOSPESI")
            dsDocumenti.Tables("EC_SOSPESI").Columns.Add("DesDoc", Type.GetType("System.String"))
            dsDocumenti.Tables("EC_SOSPESI").Columns.Add("NumeratoreDocumento", Type.GetType("System.String"))
            dsDocumenti.Tables("EC_SOSPESI").Columns.Add("NumeroDocumento", Type.GetType("System.String"))
            dsDocumenti.Tables("EC_SOSPESI").Columns.Add("DataDocumento", Type.GetType("System.DateTime"))
            dsDocumenti.Tables("EC_SOSPESI").Columns.Add("Importo", Type.GetType("System.Decimal"))
            dsDocumenti.Tables("EC_SOSPESI").Columns.Add("Incasso", Type.GetType("System.Decimal"))
            dsDocumenti.Tables("EC_SOSPESI").Columns.Add("Ticket", Type.GetType("System.Decimal"))
            dsDocumenti.Tables("EC_SOSPESI").Columns.Add("Commissione", Type.GetType("System.Decimal"))

            ' Each source is read only if LoadDSTable actually added its table, so a missing table
            ' is simply skipped.
            If dsDocumenti.Tables.Contains("SaldoVENDITE") Then

                '*********************
                'CARICO LE FATTURE IN SALDO
                '*********************
                If dsDocumenti.Tables("SaldoVENDITE").Rows.Count > 0 Then
                    For i = 0 To dsDocumenti.Tables("SaldoVENDITE").Rows.Count - 1
                        rowS = dsDocumenti.Tables("EC_SOSPESI").NewRow
                        rowS("DesDoc") = ChkNullDesDoc(dsDocumenti.Tables("SaldoVENDITE").Rows(i)("DESDOC"), Convert.ToString(dsDocumenti.Tables("SaldoVENDITE").Rows(i)("TIPODOC")))
                        rowS("NumeratoreDocumento") = ChkNull(dsDocumenti.Tables("SaldoVENDITE").Rows(i)("NumeratoreDocumento"), "")
                        rowS("NumeroDocumento") = ChkNull(dsDocumenti.Tables("SaldoVENDITE").Rows(i)("NumeroDocumento"), "")
                        rowS("DataDocumento") = ChkNull(dsDocumenti.Tables("SaldoVENDITE").Rows(i)("DataDocumento"), "")
                        ' For paid documents Importo is the gross document total and Incasso is
                        ' the amount of the joined Incassi row.
                        rowS("Importo") = ChkNull(dsDocumenti.Tables("SaldoVENDITE").Rows(i)("TotaleLordoDocumento"), 0D)
                        rowS("Incasso") = ChkNull(dsDocumenti.Tables("SaldoVENDITE").Rows(i)("Importo"), 0D)
                        rowS("Ticket") = 0
                        rowS("Commissione") = 0
                        dsDocumenti.Tables("EC_SOSPESI").Rows.Add(rowS)
                    Next
                End If
            End If

            '*********************
            'CARICO GLI ALTRI SOSPESI <> FATTURE NON COMPLETAMENTE INCASSATI (SENZA IL SOSPESO SU INCASSI)
            '*********************
            If dsDocumenti.Tables.Contains("SospesiNonINCASSATI") Then
                If dsDocumenti.Tables("SospesiNonINCASSATI").Rows.Count > 0 Then
                    For i = 0 To dsDocumenti.Tables("SospesiNonINCASSATI").Rows.Count - 1
                        rowS = dsDocumenti.Tables("EC_SOSPESI").NewRow
                        rowS("DesDoc") = ChkNullDesDoc(dsDocumenti.Tables("SospesiNonINCASSATI").Rows(i)("DESDOC"), Convert.ToString(dsDocumenti.Tables("SospesiNonINCASSATI").Rows(i)("TIPODOC")))
                        rowS("NumeratoreDocumento") = ChkNull(dsDocumenti.Tables("SospesiNonINCASSATI").Rows(i)("NumeratoreDocumento"), "")
                        rowS("NumeroDocumento") = ChkNull(dsDocumenti.Tables("SospesiNonINCASSATI").Rows(i)("NumeroDocumento"), "")
                        rowS("DataDocumento") = ChkNull(dsDocumenti.Tables("SospesiNonINCASSATI").Rows(i)("DataDocumento"), "")
                        ' Sospesi rows carry their full amount with nothing collected, so each
                        ' adds its whole Importo to the balance.
                        rowS("Importo") = ChkNull(dsDocumenti.Tables("SospesiNonINCASSATI").Rows(i)("Importo"), 0D)
                        rowS("Incasso") = 0
                        rowS("Ticket") = 0
                        rowS("Commissione") = 0
                        dsDocumenti.Tables("EC_SOSPESI").Rows.Add(rowS)
                    Next
                End If
            End If

            '*********************
            'CARICO I SOSPESI DI TIPO FATTURA PARZIALMENTE INCASSATI E TUTTI GLI ALTRI SOSPESI INCASSATI
            '*********************
            If dsDocumenti.Tables.Contains("SospesiINCASSATI") Then
                If dsDocumenti.Tables("SospesiINCASSATI").Rows.Count > 0 Then
                    For i = 0 To dsDocumenti.Tables("SospesiINCASSATI").Rows.Count - 1
                        rowS = dsDocumenti.Tables("EC_SOSPESI").NewRow
                        rowS("DesDoc") = ChkNullDesDoc(dsDocumenti.Tables("SospesiINCASSATI").Rows(i)("DESDOC"), Convert.ToString(dsDocumenti.Tables("SospesiINCASSATI").Rows(i)("TIPODOC")))
                        rowS("NumeratoreDocumento") = ChkNull(dsDocumenti.Tables("SospesiINCASSATI").Rows(i)("NumeratoreDocumento"), "")
                        rowS("NumeroDocumento") = ChkNull(dsDocumenti.Tables("SospesiINCASSATI").Rows(i)("NumeroDocumento"), "")
                        rowS("DataDocumento") = ChkNull(dsDocumenti.Tables("SospesiINCASSATI").Rows(i)("DataDocumento"), "")
                        ' For linked Incassi rows the original amount is the debit and Importo is
                        ' what was collected; ticket and commission amounts are kept only here.
                        rowS("Importo") = ChkNull(dsDocumenti.Tables("SospesiINCASSATI").Rows(i)("ImportoOriginale"), 0D)
                        rowS("Incasso") = ChkNull(dsDocumenti.Tables("SospesiINCASSATI").Rows(i)("Importo"), 0D)
                        rowS("Ticket") = ChkNull(dsDocumenti.Tables("SospesiINCASSATI").Rows(i)("ImportoTicket"), 0D)
                        rowS("Commissione") = ChkNull(dsDocumenti.Tables("SospesiINCASSATI").Rows(i)("ImportoCommissione"), 0D)
                        dsDocumenti.Tables("EC_SOSPESI").Rows.Add(rowS)
                    Next
                End If
            End If

            ' The header is saved now because PrimaParte is reused below as scratch space for
            ' every placeholder value.
            strTesta = PrimaParte
            tVenduto = 0
            tIncassato = 0
            tOnere = 0
            strEC = ""

            If dsDocumenti.Tables.Contains("EC_SOSPESI") Then
                If dsDocumenti.Tables("EC_SOSPESI").Rows.Count > 0 Then
                    Dim dw As DataView

                    ' Sorting the default view interleaves the three sources by date; rows are
                    ' read through the view, not the table.
                    dsDocumenti.Tables("EC_SOSPESI").DefaultView.Sort = "DataDocumento"
                    dw = dsDocumenti.Tables("EC_SOSPESI").DefaultView

                    For indice = 0 To dw.Count - 1
                        rowV = dw.Item(indice)

                        str = Trim(SecondaParte)

                        ' Only rows with a non-zero ticket get the "*T*" mark, and only their
                        ' commissions go into tOnere for the footer's &ECCOMM.
                        If rowV("Ticket") <> 0 Then
                            str = str.Replace("&TICKET", "*T*")
                            lT = ChkNull(rowV("Commissione"), 0D)
                            tOnere += lT
                        Else
                            str = str.Replace("&TICKET", "")
                        End If

                        PrimaParte = ChkNull(rowV("DesDoc"), "")
                        PrimaParte = sWrite(PrimaParte.ToUpper, "A", 10)
                        str = str.Replace("&ECTIPO", PrimaParte)

                        PrimaParte = ChkNull(rowV("DesDoc"), "")
                        ' First three letters of the description, upper-cased and padded, e.g.
                        ' "Fattura" gives "FAT" and "FT" gives "FT ".
                        PrimaParte = PrimaParte.ToUpper.PadRight(3).Substring(0, 3)
                        str = str.Replace("&ECTIP3", PrimaParte)

                        PrimaParte = sWrite(ChkNull(rowV("NumeratoreDocumento"), ""), "A", 2)
                        str = str.Replace("&ECDPRE", PrimaParte)

                        PrimaParte = sWrite(ChkNull(rowV("NumeroDocumento"), ""), "A", 15)
                        str = str.Replace("&ECNDOC", PrimaParte)

                        PrimaParte = sWrite(ChkNull(rowV("NumeroDocumento"), ""), "A", 7)
                        str = str.Replace("&ECND7", PrimaParte)

                        PrimaParte = ChkNull(rowV("NumeroDocumento"), "")
                        ' Document number cut to 7 characters and trimmed, then a slash and the
                        ' numerator, padded to 10; e.g. number "123" and numerator "A" give "123/A
                        ' ". A result longer than 10 is not shortened.
                        PrimaParte = PrimaParte.PadRight(7).Substring(0, 7).Trim & "/" & ChkNull(rowV("NumeratoreDocumento"), "")
                        PrimaParte = PrimaParte.PadRight(10)
                        str = str.Replace("&ECRIF10", PrimaParte)

                        PrimaParte = sWrite(ChkNull(rowV("DataDocumento"), ""), "A", 10)
                        str = str.Replace("&ECDDOC", PrimaParte)

                        ' Padding to 10 keeps Substring from throwing on short strings; for a
                        ' dd/mm/yyyy string this keeps "dd/mm/" plus the last two digits of the
                        ' year.
                        PrimaParte = ChkNull(rowV("DataDocumento"), "")
                        PrimaParte = PrimaParte.PadRight(10)
                        PrimaParte = PrimaParte.Substring(0, 6) & PrimaParte.Substring(8, 2)
                        str = str.Replace("&ECDDS", PrimaParte)

                        ' xImportoIncasso holds the document amount and xNumeroDocumento, below,
                        ' the collected amount; each is printed in an 8-wide and a 7-wide format.
                        xImportoIncasso = ChkNull(rowV("Importo"), 0D)
                        PrimaParte = sWrite(xImportoIncasso, "N", 8, "####0.00")
                        str = str.Replace("&ECDVAL", PrimaParte)

                        PrimaParte = sWrite(xImportoIncasso, "N", 7, "###0.00")
                        str = str.Replace("&ECDVA7", PrimaParte)

                        xNumeroDocumento = ChkNull(rowV("Incasso"), 0D)
                        PrimaParte = sWrite(xNumeroDocumento, "N", 8, "####0.00")
                        str = str.Replace("&ECINCA", PrimaParte)

                        PrimaParte = sWrite(xNumeroDocumento, "N", 7, "###0.00")
                        str = str.Replace("&ECINC7", PrimaParte)

                        ' Running totals for the footer, summed over every row whatever its
                        ' source.
                        tVenduto += xImportoIncasso
                        tIncassato += xNumeroDocumento

                        ' Non-blank lines are appended with a trailing space and CRLF; a blank
                        ' expansion sets strEC to a single space, which replaces the lines built
                        ' so far but keeps strEC non-empty.
                        If str.Trim <> "" Then
                            str = str.Trim & " " & vbCrLf
                            strEC = strEC & str
                        Else
                            strEC = " "
                        End If
                    Next

                End If
            End If

            ' Footer placeholders get the totals; the balance is sold minus collected, e.g. 150.00
            ' sold and 100.00 collected give 50.00 for &ECSALD and &ECSAL7.
            strPiede = strCorpo
            PrimaParte = sWrite(tVenduto, "N", 8, "####0.00")
            strPiede = strPiede.Replace("&ECTVAL", PrimaParte)

            PrimaParte = sWrite(tVenduto, "N", 7, "###0.00")
            strPiede = strPiede.Replace("&ECTVA7", PrimaParte)


            PrimaParte = sWrite(tIncassato, "N", 8, "####0.00")
            strPiede = strPiede.Replace("&ECTINC", PrimaParte)

            PrimaParte = sWrite(tIncassato, "N", 7, "###0.00")
            strPiede = strPiede.Replace("&ECTIN7", PrimaParte)

            PrimaParte = sWrite(tVenduto - tIncassato, "N", 8, "####0.00")
            strPiede = strPiede.Replace("&ECSALD", PrimaParte)

            PrimaParte = sWrite(tVenduto - tIncassato, "N", 7, "###0.00")
            strPiede = strPiede.Replace("&ECSAL7", PrimaParte)

            ' The commission total has only a 7-wide placeholder.
            PrimaParte = sWrite(tOnere, "N", 7, "###0.00")
            strPiede = strPiede.Replace("&ECCOMM", PrimaParte)


            ' strEC is empty only when no row was expanded, and then even the header and footer
            ' are dropped.
            If strEC <> "" Then
                pEstrattoCONTO = strTesta & strEC & strPiede
            Else
                pEstrattoCONTO = ""
            End If

        Catch ex As Exception
            ' On failure pEstrattoCONTO keeps whatever value it had before the call.
            Ritorno = False
            MessageBox.Show("Compila_EstrattoCONTO. Errore: " & ex.Message)
        Finally
            ' Sets the return value in Finally, so both the success path and the error path return
            ' Ritorno.
            Compila_EstrattoCONTO = Ritorno
        End Try

    End Function

    ''' <summary>
    ''' Balance = sum of Importo over Sospesi that are not cancelled + (ImportoOriginale − Importo)
    ''' summed over linked Incassi that are not cancelled; e.g. Sospesi 200, Incassi original 300
    ''' and collected 250 give 200 + 50 = 250.
    ''' </summary>
    Private Function Calcola_SaldoContabile(ByVal Cliente As Integer) As Decimal
        Dim Str As String
        Dim dTot As Decimal

        Try
            Calcola_SaldoContabile = 0

            '*****************************
            'CALCOLO IL SALDO CONTABILE: SOSPESI NON INCASSATI + SOSPESI PARZIALMENTE NON INCASSATI
            '*****************************
            Str = "SELECT SUM(Importo) AS SaldoS FROM Sospesi WHERE Annullato = 0 AND Cliente = " & Cliente
            ' SUM returns NULL when no rows match, which ChkNull turns into 0.
            dTot = ChkNull(EseguiSQL(Str, True), 0D)

            ' The CASE expressions turn each NULL sum into 0, so the subtraction gives a number
            ' and not NULL when one of the sums is NULL.
            Str = "SELECT CASE WHEN SUM(ImportoOriginale) is NULL THEN 0 ELSE SUM(ImportoOriginale) END - CASE WHEN SUM(Importo) is NULL THEN 0 ELSE SUM(Importo) END AS SaldoI FROM Incassi WHERE Annullato = 0 AND Cliente = " & Cliente & " AND RifSospeso <> 0"
            dTot = dTot + ChkNull(EseguiSQL(Str, True), 0D)

            Calcola_SaldoContabile = dTot

        Catch ex As Exception
            ' Errors return 0, which the caller cannot tell apart from a real zero balance.
            Calcola_SaldoContabile = 0
            MessageBox.Show("Calcola_SaldoContabile. Errore: " & ex.Message)
        End Try

    End Function

End Module
