' Builds the header, body and footer text for two XML-layout prints. The first lists document rows
' whose customer price differs from the unit price; the second lists collections with a non-zero
' RifSospeso, with totals. Each function runs one SQL query into a DataSet table, then replaces
' placeholders such as &DATA or &NDOC in the layouts pLayoutTESTA, pLayoutCORPO and pLayoutPIEDE.
' The results go into the shared strings pTesta, pCorpo and pPiede. The body layout is repeated
' once per row, or used once with a fixed message when the query returns nothing.
Imports System.Data.SqlServerCe


Partial Module Stampe

#Region "Stampe mediante FORMATTER su layout XML"


    ''' <summary>
    ''' Each result row becomes one line of pCorpo, built from a fresh copy of the body layout, so
    ''' replacements made for one row never carry into the next.
    ''' </summary>
    Private Function CompilaDati_PV() As Boolean
        Dim ds As DataSet = New DataSet
        Dim Ok As Boolean = True
        Dim i As Integer
        Dim iPos1 As Integer, iPos2 As Integer
        Dim dValue As Decimal
        Dim buff As String
        Dim sb As String
        Dim sSQL As String

        Try
            ' Selects every document row whose PrezzoCliente differs from PrezzoUnitario, on
            ' documents with InHost = 0 and Annullato = 0 that pass the sql_SoloDocVendita
            ' condition; ordering by DocumentoTesta keeps the rows of one document together.
            sSQL = "SELECT D.*, A.Codice, A.Descrizione, R.Articolo, R.PrezzoCliente, R.PrezzoUnitario" & _
                   " FROM DocumentiTeste AS D" & _
                   " INNER JOIN DocumentiRighe as R ON D.DocumentoTesta = R.DocumentoTesta" & _
                   " INNER JOIN Articoli as A ON R.Articolo = A.Articolo" & _
                   " WHERE R.PrezzoCliente<>R.PrezzoUnitario" & _
                   " and D.InHost = 0 and D.Annullato = 0" & _
                   " AND " & sql_SoloDocVendita("D.TipoDocumento") & _
                   " ORDER BY D.DocumentoTesta"
            ' LoadDSTable fills the table named PrezziVARIATI in ds; every later lookup uses that
            ' name, so the two must match.
            LoadDSTable(ds, sSQL, "PrezziVARIATI")

            ' TESTA 
            pTesta = pLayoutTESTA
            pTesta = pTesta.Replace("&DATA", Now.ToString("dd/MM/yyyy"))
            pTesta = pTesta.Replace("&ORA", Now.ToString("HH:mm"))
            ' Any substitute agent code other than "000" replaces the regular agent's code and
            ' name in the header; with "000" the regular agent is printed.
            If gCodAgenteSostitutivo <> "000" Then
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgenteSostitutivo.Trim, ""))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gDesAgenteSostitutivo.Trim, ""))
            Else
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgente.Trim, ""))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gAgenteRagSociale.Trim, ""))
            End If
            pTesta = pTesta.Replace("&TITLE", "    P R E Z Z I  V A R I A T I ")

            ' CORPO 
            pCorpo = ""
            ' If the table is absent or has no rows, the Else branch prints a single message line
            ' instead.
            If ds.Tables.Contains("PrezziVARIATI") AndAlso ds.Tables("PrezziVARIATI").Rows.Count > 0 Then

                For i = 0 To ds.Tables("PrezziVARIATI").Rows.Count - 1
                    buff = Trim(pLayoutCORPO)
                    ' The order of &DPRE and &NDOC picks the number style. IndexOf returns -1 for
                    ' a missing placeholder, so a layout with &NDOC but no &DPRE counts as
                    ' prefix-first and keeps its slashes, while a layout with neither placeholder
                    ' loses them.
                    If Not (buff.IndexOf("&DPRE") < buff.IndexOf("&NDOC")) Then buff = buff.Replace("/", "")

                    sb = sWrite(ChkNull(ds.Tables("PrezziVARIATI").Rows(i)("Codice"), ""), "A", 8)
                    buff = buff.Replace("&ACOD", sb)
                    buff = buff.Replace("&AC4", sWrite(ChkNull(ds.Tables("PrezziVARIATI").Rows(i)("Codice"), ""), "A", 4))
                    buff = buff.Replace("&AC5", sWrite(ChkNull(ds.Tables("PrezziVARIATI").Rows(i)("Codice"), ""), "A", 5))
                    buff = buff.Replace("&AC10", sWrite(ChkNull(ds.Tables("PrezziVARIATI").Rows(i)("Codice"), ""), "A", 10))
                    sb = sWrite(ChkNull(ds.Tables("PrezziVARIATI").Rows(i)("Descrizione"), ""), "A", 35)
                    buff = buff.Replace("&ADES", sb)
                    ' PadRight followed by Substring forces exactly the stated width whatever
                    ' sWrite returned: a longer value is cut and a shorter one is filled with
                    ' spaces, so 35 characters become the first 30 for &AD30.
                    buff = buff.Replace("&AD30", sb.PadRight(30).Substring(0, 30))
                    buff = buff.Replace("&AD27", sb.PadRight(27).Substring(0, 27))
                    buff = buff.Replace("&AD20", sb.PadRight(20).Substring(0, 20))

                    sb = ChkNull(ds.Tables("PrezziVARIATI").Rows(i)("TipoDocumento"), "")
                    sb = sWrite(sb.ToUpper, "A", 2)
                    buff = buff.Replace("&TIPO", sb)

                    ' Positions are read again after the earlier replacements, which can shift
                    ' both placeholders but keep their order, so this test takes the same branch
                    ' chosen when the line was started.
                    iPos1 = buff.IndexOf("&DPRE")
                    iPos2 = buff.IndexOf("&NDOC")
                    ' With layout "&DPRE/&NDOC" the slash stays and numerator and number fill
                    ' separate fields. With "&NDOC/&DPRE" the slash is gone, &DPRE is dropped and
                    ' &NDOC receives the trimmed number, a slash and the numerator as one string.
                    If iPos1 < iPos2 Then
                        sb = sWrite(ChkNull(ds.Tables("PrezziVARIATI").Rows(i)("NumeratoreDocumento"), ""), "A", 2)
                        buff = buff.Replace("&DPRE", sb)
                        sb = sWrite(ChkNull(ds.Tables("PrezziVARIATI").Rows(i)("NumeroDocumento"), ""), "A", 5)
                        buff = buff.Replace("&NDOC", sb)
                    Else
                        buff = buff.Replace("&DPRE", "")
                        ' The template's slashes were removed when the row was started, before
                        ' the article data was filled, so the slash inserted below is kept.
                        sb = Trim(ChkNull(ds.Tables("PrezziVARIATI").Rows(i)("NumeroDocumento"), "")) & "/" & _
                             Trim(ChkNull(ds.Tables("PrezziVARIATI").Rows(i)("NumeratoreDocumento"), ""))
                        buff = buff.Replace("&NDOC", sb)
                    End If

                    ' P V A R I A T I
                    dValue = ChkNull(ds.Tables("PrezziVARIATI").Rows(i)("PrezzoCliente"), 0D)
                    sb = sWrite(dValue, "N", 5, "####0.00")
                    buff = buff.Replace("&PCLI", sb)
                    dValue = ChkNull(ds.Tables("PrezziVARIATI").Rows(i)("PrezzoUnitario"), 0D)
                    sb = sWrite(dValue, "N", 5, "####0.00")
                    buff = buff.Replace("&PUNI", sb)

                    ' Trimming strips spaces left at the edges by padded fields; the trailing
                    ' space and CrLf put each row on its own line.
                    buff = buff.Trim & " " & vbCrLf
                    pCorpo = pCorpo & buff
                Next


            Else
                ' With no rows the layout is used once: the message takes the article code slot
                ' and every other placeholder becomes a single space, so no raw & tags reach the
                ' print.
                buff = Trim(pLayoutCORPO)

                sb = sWrite("*** NESSUN PREZZO VARIATO ***", "A", 35)
                buff = buff.Replace("&ACOD", sb)

                buff = buff.Replace("&AC4", " ")
                buff = buff.Replace("&AC5", " ")
                buff = buff.Replace("&AC10", " ")
                buff = buff.Replace("&ADES", " ")
                buff = buff.Replace("&AD30", " ")
                buff = buff.Replace("&AD27", " ")
                buff = buff.Replace("&AD20", " ")
                buff = buff.Replace("&TIPO", " ")
                buff = buff.Replace("&DPRE", " ")
                buff = buff.Replace("&NDOC", " ")
                buff = buff.Replace("&PCLI", " ")
                buff = buff.Replace("&PUNI", " ")
                buff = buff.Trim & " " & vbCrLf
                pCorpo = pCorpo & buff
            End If

            ' PIEDE 
            pPiede = pLayoutPIEDE
            ' &FINE is only blanked, since this print carries no totals.
            pPiede = pPiede.Replace("&FINE", " ")

        Catch ex As Exception
            ' Any failure shows the message and returns False; pTesta, pCorpo and pPiede keep
            ' whatever had been written before the error.
            Ok = False
            MessageBox.Show("CompilaDati_PV. Errore: " & ex.Message)
        End Try
        Return Ok
    End Function


    ''' <summary>
    ''' Follows the same flow as CompilaDati_PV but also keeps running totals of the original and
    ''' collected amounts, which are written into the footer.
    ''' </summary>
    Private Function CompilaDati_IS() As Boolean
        Dim ds As DataSet = New DataSet
        Dim Ok As Boolean = True
        Dim i As Integer
        Dim Importo As Decimal
        Dim TotImporto As Decimal = 0
        Dim ImportoOriginale As Decimal
        Dim TotImportoOriginale As Decimal = 0
        Dim iPos1 As Integer, iPos2 As Integer
        Dim buff As String
        Dim sb As String
        Dim sSQL As String

        Try
            ' Takes collections with RifSospeso <> 0, InHost = 0 and Annullato = 0, plus the
            ' customer's name and addresses. The LEFT OUTER JOIN keeps a collection whose
            ' TipoDocumento has no TipiDocumento row; DESDOC is then null.
            sSQL = "SELECT I.*, C.Codice, C.RagioneSociale1, C.RagioneSociale2, C.Indirizzo," & _
                    " C.DESTRagSoc, C.DESTIndirizzo, I.TipoDocumento AS TIPODOC, T.Descrizione AS DESDOC" & _
                    " FROM Incassi AS I INNER JOIN Clienti as C ON C.Cliente = I.Cliente" & _
                    " LEFT OUTER JOIN TipiDocumento as T ON T.TipoDocumento = I.TipoDocumento" & _
                    " WHERE I.InHost = 0 and I.Annullato = 0 AND I.RifSospeso <> 0" & _
                    " ORDER BY I.Incasso"

            LoadDSTable(ds, sSQL, "SospesiINCASSATI")

            ' TESTA 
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
            pTesta = pTesta.Replace("&TITLE", "       INCASSI  SU  SOSPESI      ")


            ' CORPO 
            pCorpo = ""
            If ds.Tables.Contains("SospesiINCASSATI") AndAlso ds.Tables("SospesiINCASSATI").Rows.Count > 0 Then

                For i = 0 To ds.Tables("SospesiINCASSATI").Rows.Count - 1
                    buff = Trim(pLayoutCORPO)
                    ' When the "number/numerator" form is used, template slashes go before any
                    ' data is inserted, so the inserted text keeps its own slashes.
                    If Not (buff.IndexOf("&DPRE") < buff.IndexOf("&NDOC")) Then buff = buff.Replace("/", "")

                    sb = ChkNull(ds.Tables("SospesiINCASSATI").Rows(i)("Codice"), "")
                    ' The code is padded or cut to 15 characters before sWrite, so "C001" becomes
                    ' "C001" followed by 11 spaces.
                    sb = sb.PadRight(15).Substring(0, 15)
                    sb = sWrite(sb, "A", 15)
                    buff = buff.Replace("&CODI", sb)

                    sb = ChkNull(ds.Tables("SospesiINCASSATI").Rows(i)("RagioneSociale1"), "")
                    sb = sb.PadRight(35).Substring(0, 35)
                    sb = sWrite(sb, "A", 35)
                    buff = buff.Replace("&RS135", sb)

                    sb = ChkNull(ds.Tables("SospesiINCASSATI").Rows(i)("RagioneSociale2"), "")
                    sb = sb.PadRight(35).Substring(0, 35)
                    sb = sWrite(sb, "A", 35)
                    buff = buff.Replace("&RS235", sb)

                    sb = ChkNull(ds.Tables("SospesiINCASSATI").Rows(i)("DestRagSoc"), "")
                    sb = sb.PadRight(35).Substring(0, 35)
                    sb = sWrite(sb, "A", 35)
                    buff = buff.Replace("&RSD35", sb)

                    sb = ChkNull(ds.Tables("SospesiINCASSATI").Rows(i)("Indirizzo"), "")
                    sb = sb.PadRight(50).Substring(0, 50)
                    sb = sWrite(sb, "A", 50)
                    buff = buff.Replace("&INDI", sb)

                    sb = ChkNull(ds.Tables("SospesiINCASSATI").Rows(i)("DESTIndirizzo"), "")
                    ' A delivery address that is blank after trimming falls back to the main
                    ' address, so &DIND35 shows the main address when no delivery address is
                    ' stored.
                    If sb.Trim = "" Then
                        sb = ChkNull(ds.Tables("SospesiINCASSATI").Rows(i)("Indirizzo"), "")
                    End If
                    sb = sb.PadRight(35).Substring(0, 35)
                    sb = sWrite(sb, "A", 35)
                    buff = buff.Replace("&DIND35", sb)

                    ' ChkNullDesDoc also receives the type code, for use when the joined
                    ' description is null; Convert.ToString turns a DBNull code into an empty
                    ' string.
                    sb = ChkNullDesDoc(ds.Tables("SospesiINCASSATI").Rows(i)("DESDOC"), Convert.ToString(ds.Tables("SospesiINCASSATI").Rows(i)("TIPODOC")))
                    sb = sWrite(sb.ToUpper(), "A", 10)
                    buff = buff.Replace("&TIPO", sb)

                    iPos1 = buff.IndexOf("&DPRE")
                    iPos2 = buff.IndexOf("&NDOC")
                    ' Same style choice as in CompilaDati_PV; the combined form gets width 18
                    ' instead of 15 to make room for the slash and the numerator.
                    If iPos1 < iPos2 Then
                        sb = sWrite(ChkNull(ds.Tables("SospesiINCASSATI").Rows(i)("NumeratoreDocumento"), ""), "A", 2)
                        buff = buff.Replace("&DPRE", sb)
                        sb = sWrite(ChkNull(ds.Tables("SospesiINCASSATI").Rows(i)("NumeroDocumento"), ""), "A", 15)
                        buff = buff.Replace("&NDOC", sb)
                    Else
                        buff = buff.Replace("&DPRE", "")
                        sb = Trim(ChkNull(ds.Tables("SospesiINCASSATI").Rows(i)("NumeroDocumento"), "")) & "/" & _
                             Trim(ChkNull(ds.Tables("SospesiINCASSATI").Rows(i)("NumeratoreDocumento"), ""))
                        sb = sWrite(sb, "A", 18)
                        buff = buff.Replace("&NDOC", sb)
                    End If

                    ' D A T A 
                    sb = sWrite(ChkNull(ds.Tables("SospesiINCASSATI").Rows(i)("DataDocumento"), ""), "A", 10)
                    buff = buff.Replace("&DDOC", sb)
                    ' I M P O R T O    O R I G I N A L E 
                    ImportoOriginale = ChkNull(ds.Tables("SospesiINCASSATI").Rows(i)("ImportoOriginale"), 0D)
                    sb = sWrite(ImportoOriginale, "N", 8, "####0.00")
                    buff = buff.Replace("&DVAL", sb)

                    ' I M P O R T O    PARZIALE
                    Importo = ChkNull(ds.Tables("SospesiINCASSATI").Rows(i)("Importo"), 0D)
                    sb = sWrite(Importo, "N", 8, "####0.00")
                    buff = buff.Replace("&INCA", sb)

                    buff = buff.Trim & " " & vbCrLf
                    pCorpo = pCorpo & buff

                    ' Totals add every printed row, with null amounts counted as zero. Rows with
                    ' original amounts 100.00 and 50.00 and collected amounts 40.00 and 50.00 give
                    ' footer totals of 150.00 and 90.00.
                    TotImportoOriginale = TotImportoOriginale + ImportoOriginale
                    TotImporto = TotImporto + Importo
                Next


            Else
                buff = Trim(pLayoutCORPO)
                ' Dashes become spaces and slashes are removed, so no separators surround the
                ' empty fields of the message line.
                buff = buff.Replace("-", " ")

                sb = sWrite("*** NESSUN SOSPESO INCASSATO ***", "A", 40)
                buff = buff.Replace("&CODI", sb)

                buff = buff.Replace("&RS135", "")
                buff = buff.Replace("&RS235", "")
                buff = buff.Replace("&RSD35", "")
                buff = buff.Replace("&INDI", "")
                buff = buff.Replace("&DIND35", "")
                buff = buff.Replace("&TIPO", "")
                buff = buff.Replace("&DPRE", "")
                buff = buff.Replace("/", "")
                buff = buff.Replace("&NDOC", "")
                buff = buff.Replace("&DDOC", "")
                buff = buff.Replace("&DVAL", "")
                buff = buff.Replace("&INCA", "")

                buff = buff.Trim & " " & vbCrLf
                pCorpo = pCorpo & buff
            End If

            ' PIEDE 
            pPiede = pLayoutPIEDE
            ' With no rows both totals keep their initial 0, so the footer still prints zero
            ' amounts.
            sb = sWrite(TotImportoOriginale, "N", 8, "####0.00")
            pPiede = pPiede.Replace("&TVAL", sb)
            sb = sWrite(TotImporto, "N", 8, "####0.00")
            pPiede = pPiede.Replace("&TINCA", sb)

        Catch ex As Exception
            Ok = False
            ' Same failure handling as CompilaDati_PV; the function name in the message tells the
            ' two prints apart.
            MessageBox.Show("CompilaDati_IS. Errore: " & ex.Message)
        End Try
        Return Ok
    End Function

#End Region

End Module
