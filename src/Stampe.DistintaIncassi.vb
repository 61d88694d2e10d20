' Builds the text of a collections summary printout by filling placeholder templates held in the
' shared layout fields into the shared output fields. CompilaDati_TI loads two tables into a
' DataSet: documents with their linked collection amounts, and collection rows that carry a
' nonzero RifSospeso. Each row fills a copy of a row template cut out of the body layout. The
' finished rows replace the template blocks in the body, and the totals go into the body and the
' footer. The header gets the current date, time and agent. The layout fields must be set before
' the call, and pTesta, pCorpo and pPiede hold the result afterwards.
Partial Module Stampe

#Region " Dichiarazioni "

#End Region

#Region " Compilazione Dati "
    ''' <summary>
    ''' Returns True when all three outputs are built. On any exception it shows a message box and
    ''' returns False, and pTesta, pCorpo and pPiede may then be only partly filled.
    ''' </summary>
    Private Function CompilaDati_TI() As Boolean
        Dim Ret As Boolean = False
        Dim CorpoDoc As String
        Dim CorpoSos As String
        Dim ds As New DataSet
        Try
            Ret = True

            Dim ImpLordo As Decimal
            Dim ImpIncassato As Decimal
            Dim ImpIncSospesi As Decimal
            Dim ImpLordoSospesi As Decimal
            Dim j As Integer
            Dim Start1 As Integer
            Dim Length1 As Integer
            Dim Start2 As Integer
            Dim Length2 As Integer
            Dim subCorpo1 As String
            Dim subCorpo2 As String

            ' InStr is 1-based, and the length runs from the start marker through the end of the
            ' end marker. For example, with "&SUBCORPO1START" at 11 and "&SUBCORPO1END" (13 chars)
            ' at 61, Length1 = 61 - 11 + 13 = 63. If a marker is missing, InStr gives 0, Mid
            ' raises an exception and the Catch returns False.
            Start1 = InStr(pLayoutCORPO, "&SUBCORPO1START")
            Length1 = InStr(pLayoutCORPO, "&SUBCORPO1END") - Start1 + Len("&SUBCORPO1END")
            subCorpo1 = Mid(pLayoutCORPO, Start1, Length1)
            subCorpo1 = Replace(subCorpo1, "&SUBCORPO1START", "")
            subCorpo1 = Replace(subCorpo1, "&SUBCORPO1END", "")
            ' Strips trailing line-break characters so the row template ends cleanly; each filled
            ' row gets exactly one vbCrLf later.
            subCorpo1 = subCorpo1.TrimEnd(CRLF)

            Start2 = InStr(pLayoutCORPO, "&SUBCORPO2START")
            ' Length2 is kept because the whole second block is removed from pCorpo later by this
            ' length.
            Length2 = InStr(pLayoutCORPO, "&SUBCORPO2END") - Start2 + Len("&SUBCORPO2END")
            subCorpo2 = Mid(pLayoutCORPO, Start2, Length2)
            subCorpo2 = Replace(subCorpo2, "&SUBCORPO2START", "")
            subCorpo2 = Replace(subCorpo2, "&SUBCORPO2END", "")
            subCorpo2 = subCorpo2.TrimEnd(CRLF)

            Dim SQL As String
            '-------------------------------------------------------------------------------------------------
            'DATASET 1)
            '-------------------------------------------------------------------------------------------------
            SQL = "SELECT D.*, C.Codice, C.RagioneSociale1, C.RagioneSociale2, C.Indirizzo, C.DESTRagSoc, C.DESTIndirizzo, T.Descrizione AS DESDOC, I.Importo " & _
                  "FROM DocumentiTeste AS D " & _
                    "INNER JOIN Clienti as C ON C.Cliente = D.Cliente " & _
                    "INNER JOIN TipiDocumento as T ON T.TipoDocumento = D.TipoDocumento " & _
                    "LEFT JOIN Incassi as I ON I.Incasso = D.Incasso " & _
                  "WHERE D.InHost = 0 and D.Annullato = 0 " & _
                        "AND ((I.Annullato IS NULL) OR (I.Annullato = 0)) " & _
                        "AND " & sql_SoloDocVendita("D.TipoDocumento")
            ' gEsportaIncassiDoc picks which documents count as collected: those linked to a
            ' collection record (Incasso > 0) or those whose Incassato flag is nonzero. The LEFT
            ' JOIN with the IS NULL test keeps documents that have no matching Incassi row.
            If gEsportaIncassiDoc Then
                SQL = SQL & " AND D.Incasso > 0"
            Else
                SQL = SQL & " AND D.Incassato <> 0"
            End If
            SQL = SQL & " ORDER BY D.DocumentoTesta"
            ' The table name is what the Tables.Contains check below relies on; the rows come back
            ' ordered by DocumentoTesta.
            LoadData.LoadDSTable(ds, SQL, "IncassoDOCUMENTI")
            '-------------------------------------------------------------------------------------------------
            'DATASET 2)
            '-------------------------------------------------------------------------------------------------
            SQL = "SELECT I.*, C.Codice, C.RagioneSociale1, C.RagioneSociale2, C.Indirizzo, C.DESTRagSoc, C.DESTIndirizzo, I.TipoDocumento AS TIPODOC, T.Descrizione AS DESDOC " & _
                  "FROM Incassi AS I " & _
                    "INNER JOIN Clienti as C ON C.Cliente = I.Cliente " & _
                    "LEFT OUTER JOIN TipiDocumento as T ON T.TipoDocumento = I.TipoDocumento " & _
                  "WHERE I.InHost = 0 and I.Annullato = 0 " & _
                        "AND I.RifSospeso <> 0 " & _
                  "ORDER BY I.Incasso"
            ' The LEFT OUTER JOIN keeps collection rows whose TipoDocumento has no match, with
            ' DESDOC then null, which ChkNullDesDoc handles when filling &TIPO.
            LoadData.LoadDSTable(ds, SQL, "SospesiINCASSATI")
            '-------------------------------------------------------------
            'ALTRI DATI
            '-------------------------------------------------------------
            'Totali documenti e documenti annullati
            SQL = "SELECT COUNT(*) as TotDoc FROM DocumentiTeste WHERE InHost = 0 and " & sql_SoloDocVendita("TipoDocumento")
            ' These counts are not limited by the collection filter: TOTDOC includes cancelled
            ' documents, and TOTLORD sums every non-cancelled document, so &TVALD can exceed the
            ' sum of the printed rows.
            Dim TOTDOC As Integer = ChkNull(EseguiSQL(SQL, True), 0)
            SQL = "SELECT COUNT(*) as TotAnnullati FROM DocumentiTeste WHERE InHost = 0 and Annullato <> 0 AND " & sql_SoloDocVendita("TipoDocumento")
            Dim TOTANN As Integer = ChkNull(EseguiSQL(SQL, True), 0)
            SQL = "SELECT SUM(TotaleLordoDocumento) AS TotLordo FROM DocumentiTeste WHERE InHost = 0 and Annullato = 0 AND " & sql_SoloDocVendita("TipoDocumento")
            Dim TOTLORD As Decimal = ChkNull(EseguiSQL(SQL, True), 0)
            'Compila Dati DocumentiTotali documenti e documenti annullati
            pTesta = pLayoutTESTA
            ' Date and time are taken when the report is compiled, not from the data.
            pTesta = pTesta.Replace("&DATA", Now.ToString("dd/MM/yyyy"))
            pTesta = pTesta.Replace("&ORA", Now.ToString("HH:mm"))
            ' Any code other than "000" selects the substitute agent's code and name for the
            ' header; otherwise the regular agent's are used.
            If gCodAgenteSostitutivo <> "000" Then
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgenteSostitutivo.Trim, ""))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gDesAgenteSostitutivo.Trim, ""))
            Else
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgente.Trim, ""))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gAgenteRagSociale.Trim, ""))
            End If
            'CORPO 
            pTesta = pTesta.Replace("&TITLE", "        DISTINTA  INCASSI        ")
            pCorpo = ""
            '--------------------------------------------
            '   DOCUMENTI
            '--------------------------------------------
            CorpoDoc = ""
            Dim Incassato As Decimal
            Dim RigaDoc As String
            Dim s As String
            ' ImpIncassato sums only the collected amount of each document row; it feeds &TINCD
            ' and is part of &TINCA.
            ImpIncassato = 0
            If ds.Tables.Contains("IncassoDOCUMENTI") AndAlso ds.Tables("IncassoDOCUMENTI").Rows.Count > 0 Then
                For j = 0 To ds.Tables("IncassoDOCUMENTI").Rows.Count - 1
                    RigaDoc = subCorpo1
                    '-CODI
                    s = ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(j).Item("Codice"), "")
                    ' PadRight followed by Substring forces exactly 15 characters: "ABC" becomes
                    ' "ABC" plus 12 spaces, and a 20-character code keeps its first 15.
                    s = s.PadRight(15).Substring(0, 15)
                    s = sWrite(s, "A", 15)
                    RigaDoc = RigaDoc.Replace("&CODI", s)
                    '-RS135
                    s = ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(j).Item("RagioneSociale1"), "")
                    s = s.PadRight(35).Substring(0, 35)
                    s = sWrite(s, "A", 35)
                    RigaDoc = RigaDoc.Replace("&RS135", s)
                    '-RS125
                    s = ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(j).Item("RagioneSociale1"), "")
                    s = s.PadRight(25).Substring(0, 25)
                    s = sWrite(s, "A", 25)
                    RigaDoc = RigaDoc.Replace("&RS125", s)
                    '-RSD25
                    s = ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(j).Item("DestRagSoc"), "")
                    s = s.PadRight(25).Substring(0, 25)
                    s = sWrite(s, "A", 25)
                    RigaDoc = RigaDoc.Replace("&RSD25", s)
                    '-TIPO
                    s = ChkNullDesDoc(ds.Tables("IncassoDOCUMENTI").Rows(j).Item("DESDOC"), ds.Tables("IncassoDOCUMENTI").Rows(j).Item("TIPODOCumento"))
                    s = sWrite(s.ToUpper(), "A", 10)
                    RigaDoc = RigaDoc.Replace("&TIPO", s)
                    '-DPRE
                    '--NDOC
                    Dim posN As Integer = RigaDoc.IndexOf("&DPRE")
                    Dim posD As Integer = RigaDoc.IndexOf("&NDOC")
                    If posN < posD Then
                        s = sWrite(ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(j).Item("NumeratoreDocumento"), ""), "A", 2)
                        RigaDoc = RigaDoc.Replace("&DPRE", s)
                        s = sWrite(ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(j).Item("NumeroDocumento"), ""), "A", 15)
                        RigaDoc = RigaDoc.Replace("&NDOC", s)
                    Else
                        RigaDoc = RigaDoc.Replace("&DPRE", "")
                        s = Trim(ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(j).Item("NumeroDocumento"), "")) & "/" & Trim(ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(j).Item("NumeratoreDocumento"), ""))
                        s = sWrite(s, "A", 18)
                        RigaDoc = RigaDoc.Replace("&NDOC", s)
                    End If
                    '-dDOC
                    s = sWrite(ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(j).Item("DataDocumento"), ""), "A", 10)
                    RigaDoc = RigaDoc.Replace("&DDOC", s)
                    '-dTOT
                    ImpLordo = ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(j).Item("TotaleLordoDocumento"), 0)
                    ' Amounts use width 9 and mask "##,##0.00", so 1234.5 prints as 1,234.50 with
                    ' the current culture's separators.
                    s = sWrite(ImpLordo, "N", 9, "##,##0.00")
                    RigaDoc = RigaDoc.Replace("&DVAL", s)
                    '-fINC
                    Incassato = ChkNull(ds.Tables("IncassoDOCUMENTI").Rows(j).Item("Importo"), 0)
                    s = sWrite(Incassato, "N", 9, "##,##0.00")
                    RigaDoc = RigaDoc.Replace("&INCA", s)
                    '-FINE CORPO DOC
                    RigaDoc = RigaDoc.Trim & vbCrLf
                    CorpoDoc = CorpoDoc & RigaDoc
                    ImpIncassato = ImpIncassato + Incassato


                Next
            Else
                '-----------  RIGA DI DEFAULT SE MANCANO I DOCUMENTI ---------------
                RigaDoc = subCorpo1
                ' Dashes in the template are blanked first; the "-----" placed into &CODI
                ' afterwards is therefore kept. Reversing the two steps would erase it.
                RigaDoc = RigaDoc.Replace("-", " ")
                '-CODI
                s = "-----".PadRight(15).Substring(0, 15)
                s = sWrite(s, "A", 15)
                RigaDoc = RigaDoc.Replace("&CODI", s)
                '-RS135
                RigaDoc = RigaDoc.Replace("&RS135", Space(35))
                '-RS125
                RigaDoc = RigaDoc.Replace("&RS125", Space(25))
                '-RSD25
                RigaDoc = RigaDoc.Replace("&RSD25", Space(25))
                '-TIPO
                RigaDoc = RigaDoc.Replace("&TIPO", "")
                '-DPRE
                RigaDoc = RigaDoc.Replace("&DPRE", "")
                ' Removes every "/" in the row, so the number separator does not print on the
                ' empty placeholder row.
                RigaDoc = RigaDoc.Replace("/", "")
                RigaDoc = RigaDoc.Replace("&NDOC", "")
                '-dDOC
                RigaDoc = RigaDoc.Replace("&DDOC", "")
                '-dTOT
                s = sWrite(0, "N", 9, "##,##0.00")
                RigaDoc = RigaDoc.Replace("&DVAL", s)
                '-fINC
                s = sWrite(0, "N", 9, "##,##0.00")
                RigaDoc = RigaDoc.Replace("&INCA", s)
                '-FINE CORPO DOC
                RigaDoc = RigaDoc & vbCrLf
                CorpoDoc = CorpoDoc & RigaDoc
            End If
            '--------------------------------------------
            '   SOSPESI INCASSATI
            '--------------------------------------------
            CorpoSos = ""
            ImpLordoSospesi = 0
            ImpIncSospesi = 0
            If ds.Tables.Contains("SospesiINCASSATI") AndAlso ds.Tables("SospesiINCASSATI").Rows.Count > 0 Then
                For j = 0 To ds.Tables("SospesiINCASSATI").Rows.Count - 1
                    RigaDoc = subCorpo2
                    '-CODi15
                    s = ChkNull(ds.Tables("SospesiINCASSATI").Rows(j).Item("Codice"), "")
                    s = s.PadRight(15).Substring(0, 15)
                    s = sWrite(s, "A", 15)
                    RigaDoc = RigaDoc.Replace("&CODI", s)
                    '-RS135
                    s = ChkNull(ds.Tables("SospesiINCASSATI").Rows(j).Item("RagioneSociale1"), "")
                    s = s.PadRight(35).Substring(0, 35)
                    s = sWrite(s, "A", 35)
                    RigaDoc = RigaDoc.Replace("&RS135", s)
                    '-RS125
                    s = ChkNull(ds.Tables("SospesiINCASSATI").Rows(j).Item("RagioneSociale1"), "")
                    s = s.PadRight(25).Substring(0, 25)
                    s = sWrite(s, "A", 25)
                    RigaDoc = RigaDoc.Replace("&RS125", s)
                    '-RSD25
                    s = ChkNull(ds.Tables("SospesiINCASSATI").Rows(j).Item("DestRagSoc"), "")
                    s = s.PadRight(25).Substring(0, 25)
                    s = sWrite(s, "A", 25)
                    RigaDoc = RigaDoc.Replace("&RSD25", s)
                    '-TIPO
                    s = ChkNullDesDoc(ds.Tables("SospesiINCASSATI").Rows(j).Item("DESDOC"), ds.Tables("SospesiINCASSATI").Rows(j).Item("TIPODOC"))
                    s = sWrite(s.ToUpper(), "A", 10)
                    RigaDoc = RigaDoc.Replace("&TIPO", s)
                    '-DPRE 
                    '--NDOC
                    Dim posN As Integer = RigaDoc.IndexOf("&DPRE")
                    Dim posD As Integer = RigaDoc.IndexOf("&NDOC")
                    If posN < posD Then
                        s = sWrite(ChkNull(ds.Tables("SospesiINCASSATI").Rows(j).Item("NumeratoreDocumento"), ""), "A", 2)
                        RigaDoc = RigaDoc.Replace("&DPRE", s)
                        s = sWrite(ChkNull(ds.Tables("SospesiINCASSATI").Rows(j).Item("NumeroDocumento"), ""), "A", 15)
                        RigaDoc = RigaDoc.Replace("&NDOC", s)
                    Else
                        RigaDoc = RigaDoc.Replace("&DPRE", "")
                        s = Trim(ChkNull(ds.Tables("SospesiINCASSATI").Rows(j).Item("NumeroDocumento"), "")) & "/" & _
                              Trim(ChkNull(ds.Tables("SospesiINCASSATI").Rows(j).Item("NumeratoreDocumento"), ""))
                        s = sWrite(s, "A", 18)
                        RigaDoc = RigaDoc.Replace("&NDOC", s)
                    End If
                    '-dDOC      
                    s = sWrite(ChkNull(ds.Tables("SospesiINCASSATI").Rows(j).Item("DataDocumento"), ""), "A", 10)
                    RigaDoc = RigaDoc.Replace("&DDOC", s)
                    '-dTOT
                    ImpLordo = ChkNull(ds.Tables("SospesiINCASSATI").Rows(j).Item("ImportoOriginale"), 0)
                    s = sWrite(ImpLordo, "N", 9, "##,##0.00")
                    RigaDoc = RigaDoc.Replace("&DVAL", s)
                    '-fINC
                    Incassato = ChkNull(ds.Tables("SospesiINCASSATI").Rows(j).Item("Importo"), 0)
                    s = sWrite(Incassato, "N", 9, "##,##0.00")
                    RigaDoc = RigaDoc.Replace("&INCA", s)
                    '-FINE CORPO DOC
                    RigaDoc = RigaDoc.Trim & vbCrLf
                    CorpoSos = CorpoSos & RigaDoc
                    ImpLordoSospesi = ImpLordoSospesi + ImpLordo
                    ' ImpIncSospesi feeds &TINCS and the second half of &TINCA.
                    ImpIncSospesi = ImpIncSospesi + Incassato
                Next
            Else
                '-----------  RIGA DI DEFAULT SE MANCANO I DOCUMENTI ---------------
                RigaDoc = subCorpo2
                RigaDoc = RigaDoc.Replace("-", " ")
                '-CODI
                s = "-----".PadRight(15).Substring(0, 15)
                s = sWrite(s, "A", 15)
                RigaDoc = RigaDoc.Replace("&CODI", s)
                '-RS135
                RigaDoc = RigaDoc.Replace("&RS135", Space(35))
                '-RS125
                RigaDoc = RigaDoc.Replace("&RS125", Space(25))
                '-RSD25
                RigaDoc = RigaDoc.Replace("&RSD25", Space(25))
                '-TIPO
                RigaDoc = RigaDoc.Replace("&TIPO", "")
                '-DPRE
                RigaDoc = RigaDoc.Replace("&DPRE", "")
                RigaDoc = RigaDoc.Replace("/", "")
                RigaDoc = RigaDoc.Replace("&NDOC", "")
                '-dDOC
                RigaDoc = RigaDoc.Replace("&DDOC", "")
                '-dTOT
                s = sWrite(0, "N", 9, "##,##0.00")
                RigaDoc = RigaDoc.Replace("&DVAL", s)
                '-fINC
                s = sWrite(0, "N", 9, "##,##0.00")
                RigaDoc = RigaDoc.Replace("&INCA", s)
                '-FINE CORPO DOC
                RigaDoc = RigaDoc & vbCrLf
                CorpoSos = CorpoSos & RigaDoc
            End If
            '-------------------------------------------------------------------------------------------------
            '-CORPO + PIEDE
            '-------------------------------------------------------------------------------------------------
            pCorpo = pLayoutCORPO
            '-CORPO DOCUMENTI - RigaDOCUMENTI
            Start1 = InStr(pCorpo, "&SUBCORPO1START")
            ' The body is rebuilt from the untouched layout, so Start1 matches the earlier
            ' position. Remove and Insert are 0-based, hence Start1 - 1, and Length1 removes both
            ' markers and the template between them.
            pCorpo = pCorpo.Remove(Start1 - 1, Length1)
            pCorpo = pCorpo.Insert(Start1 - 1, CorpoDoc)
            '-CORPO SOSPESI
            Start2 = InStr(pCorpo, "&SUBCORPO2START")
            pCorpo = pCorpo.Remove(Start2 - 1, Length2)
            pCorpo = pCorpo.Insert(Start2 - 1, CorpoSos)
            '-CORPO - TOTALE
            s = sWrite(ImpIncassato, "N", 9, "##,##0.00")
            ' The same totals can appear in the body as well as in the footer; each template gets
            ' its own replacements.
            pCorpo = pCorpo.Replace("&TINCD", s)
            s = sWrite(ImpIncSospesi, "N", 9, "##,##0.00")
            pCorpo = pCorpo.Replace("&TINCS", s)
            '-PIEDE - 
            pPiede = pLayoutPIEDE
            '-PIEDE - FORMATTAZIONE TOTALI
            s = sWrite(ImpIncassato, "N", 9, "##,##0.00")
            pPiede = pPiede.Replace("&TINCD", s)
            s = sWrite(ImpIncSospesi, "N", 9, "##,##0.00")
            pPiede = pPiede.Replace("&TINCS", s)
            '-totale valore documenti
            s = sWrite(TOTLORD, "N", 9, "##,##0.00")
            pPiede = pPiede.Replace("&TVALD", s)
            '-totale incassato
            s = sWrite(ImpIncassato + ImpIncSospesi, "N", 9, "##,##0.00")
            pPiede = pPiede.Replace("&TINCA", s)
            '-ALTRI PIEDE
            s = sWrite(TOTDOC, "N", 3, "##0")
            pPiede = pPiede.Replace("&TOTDE", s)
            s = sWrite(TOTANN, "N", 3, "##0")
            pPiede = pPiede.Replace("&TOTDA", s)

        Catch ex As Exception
            Ret = False
            MessageBox.Show("CompilaDati_TI. Errore: " & ex.Message)
        Finally
        End Try
        Return Ret
    End Function
#End Region

End Module
