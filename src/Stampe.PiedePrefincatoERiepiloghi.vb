' Fills plain-text print layouts by replacing "&" placeholder tokens with fixed-width values,
' building the header, body and footer in the module-level strings pTesta, pCorpo and pPiede.
' CompilaPIEDE_ModuloPrefincato fills the footer of a preprinted form from pLayoutPIEDE:
' continuation pages get blanks, and the last page gets VAT, totals, agent and truck data.
' StampaRiepilogo picks a layout file by index and splits it into pLayoutTESTA, pLayoutCORPO and
' pLayoutPIEDE. It then calls the matching CompilaDati_ routine, writes the three filled parts to
' a temp file and sends that file through InviaSuSERIALE. CompilaDati_GC is one of those routines
' and lists available stock for one article category; it relies on the layout having been split
' first.
Imports InTheHand.Net.Ports
Imports System.Data
Imports System.Data.SqlServerCe
Imports System.IO

Partial Module Stampe
    ''' <summary>
    ''' Short overload that prints prices with zero rows, quantity, discount and sign, and a
    ''' single-space payment text; the zero SaldoContabile is replaced anyway on the last page by
    ''' Calcola_SaldoContabile.
    ''' </summary>
    Friend Sub CompilaPIEDE_ModuloPrefincato(ByVal CodiceCliente As Integer, ByVal PerSaltoPagina As Boolean, ByVal Pagina As Integer, ByVal TotalePagine As Integer)
        CompilaPIEDE_ModuloPrefincato(CodiceCliente, PerSaltoPagina, Pagina, TotalePagine, True, 0, 0, 0, 0, 0, " ", 0)
    End Sub
    ''' <summary>
    ''' SegnoDoc multiplies pTOTALE before printing, so -1 shows the document total negated; the VAT
    ''' and totals come from module fields, not from parameters.
    ''' </summary>
    Friend Sub CompilaPIEDE_ModuloPrefincato(ByVal CodiceCliente As Integer, ByVal PerSaltoPagina As Boolean, ByVal Pagina As Integer, ByVal TotalePagine As Integer, ByVal StampaPrezzi As Boolean, ByVal TotRighe As Integer, ByVal TotQta As Decimal, ByVal ScontoMerce As Decimal, ByVal SegnoDoc As Short, ByVal SaldoContabile As Decimal, ByVal DesPagamento As String, ByVal IncassoSospesi As Single)
        Dim ImpostaCalcolata As Decimal
        Dim n As Integer
        Dim CampoDesPag As String
        Dim valIVAA, valIMPIVAA, valIVA As String
        ' PIEDE DOCUMENTO
        pPiede = pLayoutPIEDE
        ' On a page that continues, every value token becomes spaces of its field width, so the
        ' preprinted columns stay aligned, and only the page marker shows text.
        If PerSaltoPagina Then
            ' One set of tokens per slot of pIVA; layout tokens are numbered from 1, so slot n
            ' fills "&CIVAA(n+1)" and its siblings.
            For n = 0 To pIVA.GetUpperBound(0)
                pPiede = pPiede.Replace("&CIVAA" & (n + 1), Space(7))
                pPiede = pPiede.Replace("&CIVAI" & (n + 1), Space(7))
                pPiede = pPiede.Replace("&CIVAT" & (n + 1), Space(7))
            Next
            pPiede = pPiede.Replace("&TIMP", Space(8))
            pPiede = pPiede.Replace("&TIVA", Space(8))
            pPiede = pPiede.Replace("&TPSM", Space(7))
            pPiede = pPiede.Replace("&TDOC", Space(8))
            pPiede = pPiede.Replace("&TINC", Space(8))
            pPiede = pPiede.Replace("&TIES", Space(8))
            pPiede = pPiede.Replace("&SCIMP", Space(8))
            pPiede = pPiede.Replace("&TOTR", Space(4))
            pPiede = pPiede.Replace("&TOTQTA", Space(8))
            pPiede = pPiede.Replace("&AAGE", Space(1))
            pPiede = pPiede.Replace("&ARAG", Space(1))
            pPiede = pPiede.Replace("&AR30", Space(1))
            pPiede = pPiede.Replace("&AR25", Space(1))
            pPiede = pPiede.Replace("&FIRMA", Space(1))
            pPiede = pPiede.Replace("&FIRMCLI", Space(1))
            pPiede = pPiede.Replace("&TCAM", Space(1))
            pPiede = pPiede.Replace("&INCS", Space(1))
            ' The payment token gets a single space here, not 18 characters.
            pPiede = pPiede.Replace("&TPAG", " ")
            pPiede = pPiede.Replace("&PAGINA", "Pag." & Pagina & " SEGUE...")
        Else
            'calcolo del saldo contabile
            SaldoContabile = Calcola_SaldoContabile(CodiceCliente)
            ' On the last page, StampaPrezzi decides whether amounts are shown at all; quantities,
            ' agent and truck are filled after this branch in both cases.
            If StampaPrezzi Then
                For n = 0 To pIVA.GetUpperBound(0)
                    ' Only the first pNumIVA slots hold real rates; the remaining slots are
                    ' blanked to 7 spaces, the same width as a filled field.
                    If n <= pNumIVA - 1 Then
                        ' Tax per rate is taxable times rate over 100, rounded to cents, for
                        ' example 100.00 at rate 22 gives 22.00.
                        ImpostaCalcolata = Utility.RoundCent(pImponibiliIVA(n) * pIVA(n) / 100, 2)
                        ' Three spaces plus a 4-wide rate make 7 characters, matching the width of
                        ' the other VAT columns.
                        valIVAA = Space(3) & sWrite(pIVA(n), "N", 4, "###0")
                        valIMPIVAA = sWrite(pImponibiliIVA(n), "N", 7, "###0.00")
                        valIVA = sWrite(CDec(ImpostaCalcolata), "N", 7, "###0.00")
                    Else
                        valIVAA = Space(7)
                        valIMPIVAA = Space(7)
                        valIVA = Space(7)
                    End If
                    pPiede = pPiede.Replace("&CIVAA" & (n + 1), valIVAA)
                    pPiede = pPiede.Replace("&CIVAI" & (n + 1), valIMPIVAA)
                    pPiede = pPiede.Replace("&CIVAT" & (n + 1), valIVA)
                Next
                pPiede = pPiede.Replace("&TIMP", sWrite(pTotImportoNonIvato, "N", 8, "#,##0.00"))
                pPiede = pPiede.Replace("&TIVA", sWrite(pTotImposta, "N", 8, "#,##0.00"))
                ' Goods discount text appears only for a positive percentage; zero or negative
                ' leaves a 7-space blank.
                If ScontoMerce > 0 Then
                    pPiede = pPiede.Replace("&TPSM", "Sconto merce" & sWrite(ScontoMerce, "N", 6, "##0.00") & "%")
                Else
                    pPiede = pPiede.Replace("&TPSM", Space(7))
                End If
                pPiede = pPiede.Replace("&TDOC", sWrite(pTOTALE * SegnoDoc, "N", 8, "#,##0.00"))
                ' Collected amount: when gMonteSospesiSuConfermaDocumento is 1 the global
                ' gIncassoDaStampare is used; otherwise the document's own collected amount only
                ' if pDocIncassato is set, else blanks.
                If gMonteSospesiSuConfermaDocumento = 1 Then
                    pPiede = pPiede.Replace("&TINC", sWrite(gIncassoDaStampare, "N", 8, "#,##0.00"))
                Else
                    If pDocIncassato Then
                        pPiede = pPiede.Replace("&TINC", sWrite(pImportoDocIncassato, "N", 8, "#,##0.00"))
                    Else
                        pPiede = pPiede.Replace("&TINC", Space(8))
                    End If
                End If
                pPiede = pPiede.Replace("&INCS", sWrite(IncassoSospesi, "N", 8, "#,##0.00"))
                pPiede = pPiede.Replace("&TIES", sWrite(pTotEsenteIva, "N", 8, "#,##0.00"))
                pPiede = pPiede.Replace("&SCIMP", sWrite(SaldoContabile, "N", 8, "#,##0.00"))
                ' These signature texts are longer than the ones written after the branch; because
                ' the tokens are already gone, the later replacements have no effect on this path.
                pPiede = pPiede.Replace("&FIRMA", "Firma conducente ........")
                pPiede = pPiede.Replace("&FIRMCLI", "Firma destinatario....")
                ' The payment description is trimmed and passed to sWrite as an 18-wide
                ' alphanumeric field before filling "&TPAG".
                CampoDesPag = sWrite(DesPagamento.Trim, "A", 18)
                pPiede = pPiede.Replace("&TPAG", CampoDesPag)
            Else
                ' Without prices all amounts are blanked, but the accounting balance is still
                ' printed.
                For n = 0 To pIVA.GetUpperBound(0)
                    pPiede = pPiede.Replace("&CIVAA" & (n + 1), Space(7))
                    pPiede = pPiede.Replace("&CIVAI" & (n + 1), Space(7))
                    pPiede = pPiede.Replace("&CIVAT" & (n + 1), Space(7))
                Next
                pPiede = pPiede.Replace("&TIMP", Space(8))
                pPiede = pPiede.Replace("&TIVA", Space(8))
                pPiede = pPiede.Replace("&TPSM", Space(7))
                pPiede = pPiede.Replace("&TDOC", Space(8))
                pPiede = pPiede.Replace("&TINC", Space(8))
                pPiede = pPiede.Replace("&TIES", Space(8))
                pPiede = pPiede.Replace("&SCIMP", sWrite(SaldoContabile, "N", 8, "#,##0.00"))
                pPiede = pPiede.Replace("&INCS", Space(8))
                pPiede = pPiede.Replace("&TPAG", " ")

            End If
            ' Row count and total quantity are filled on the last page whether or not prices are
            ' printed.
            pPiede = pPiede.Replace("&TOTR", sWrite(TotRighe, "N", 4, "###0"))
            pPiede = pPiede.Replace("&TOTQTA", sWrite(TotQta, "N", 8, "###0.000"))
            ' "000" means no substitute agent, so the regular agent's code and name are used
            ' instead.
            If gCodAgenteSostitutivo <> "000" Then
                pPiede = pPiede.Replace("&AAGE", gCodAgenteSostitutivo.Trim)
                pPiede = pPiede.Replace("&ARAG", gDesAgenteSostitutivo.Trim)
                ' PadRight then Substring always yields exactly 30 characters: longer names are
                ' cut, shorter ones padded.
                pPiede = pPiede.Replace("&AR30", gDesAgenteSostitutivo.Trim.PadRight(30).Substring(0, 30))
                pPiede = pPiede.Replace("&AR25", gDesAgenteSostitutivo.Trim.PadRight(25).Substring(0, 25))
            Else
                pPiede = pPiede.Replace("&AAGE", gCodAgente.Trim)
                pPiede = pPiede.Replace("&ARAG", gAgenteRagSociale.Trim)
                pPiede = pPiede.Replace("&AR30", gAgenteRagSociale.Trim.PadRight(30).Substring(0, 30))
                pPiede = pPiede.Replace("&AR25", gAgenteRagSociale.Trim.PadRight(25).Substring(0, 25))
            End If
            ' Truck plate is forced to exactly 16 characters, in the same way as the agent name.
            pPiede = pPiede.Replace("&TCAM", gTargaCamion.Trim.PadRight(16).Substring(0, 16))
            pPiede = pPiede.Replace("&FIRMA", "Firma conducente ......")
            pPiede = pPiede.Replace("&FIRMCLI", "Firma destinatario...")
            ' The last page shows the total page count, without the continuation text.
            pPiede = pPiede.Replace("&PAGINA", "Pag." & TotalePagine.ToString)
        End If

        ' Guarantees the footer ends with a line break, so whatever is written after it starts on
        ' a new line.
        If Not pPiede.EndsWith(vbCrLf) Then
            pPiede &= vbCrLf
        End If

    End Sub
    ''' <summary>
    ''' Returns True only when the layout exists and InviaSuSERIALE reports success; idxSTAMPA picks
    ''' the layout name, and index 99 chooses the general layout for category 0 or the per-category
    ''' layout otherwise.
    ''' </summary>
    Public Function StampaRiepilogo(ByVal idxSTAMPA As Integer, Optional ByVal Categoria As Short = 0, Optional ByVal NomeCategoria As String = "") As Boolean
        Dim FileLayout As String, NomeLayout As String
        Dim OKStampa As Boolean = False
        Dim spRiepilogo As System.IO.StreamWriter
        Dim readerLayout As StreamReader
        Dim rowsLayout As String
        Dim FileTemp As String = Nothing
        StampaRiepilogo = False
        Select Case idxSTAMPA
            Case 0
                NomeLayout = "TOTGA"
            Case 1
                NomeLayout = "TOTCV"
            Case 2
                NomeLayout = "TOTRV"
            Case 3
                NomeLayout = "TOTDI"
            Case 4
                NomeLayout = "TOTNI"
            Case 5
                NomeLayout = "TOTIS"
            Case 6
                NomeLayout = "TOTTO"
            Case 7
                NomeLayout = "TOTTI"
            Case 8
                NomeLayout = "TOTND"
            Case 9
                NomeLayout = "TOTAS"
            Case 10
                NomeLayout = "TOTDE"
            Case 11
                NomeLayout = "TOTPE"
            Case 12
                NomeLayout = "TOTMS"
            Case 13
                NomeLayout = "TOTRNV"
            Case 14
                NomeLayout = "TOTGAN"
            Case 15                     'Esposizione pagamenti
                NomeLayout = "TOTPV"
            Case 16
                NomeLayout = "TOTBE"
            Case 98                      'Riepilogo incassi
                NomeLayout = "TOTRI"
            Case 99
                If Categoria = 0 Then
                    NomeLayout = "TOTGA"
                Else
                    NomeLayout = "TOTGC"
                End If
        End Select
        ' Layout files are named "Layout" plus the layout name plus ".txt" under gPathLayout; a
        ' missing file shows a message and the function returns False.
        FileLayout = IO.Path.Combine(gPathLayout, "Layout" & NomeLayout & ".txt")
        If Not File.Exists(FileLayout) Then
            MessageBox.Show("Layout di stampa '" & NomeLayout & "' non presente!", "STAMPA di RIEPILOGO", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
        Else
            readerLayout = File.OpenText(FileLayout)
            rowsLayout = readerLayout.ReadToEnd
            readerLayout.Close()
            readerLayout.Dispose()
            ' Header is everything before the "&CORPOSTART" marker.
            pLayoutTESTA = Mid(rowsLayout, 1, InStr(rowsLayout, "&CORPOSTART") - 1)
            pLayoutCORPO = Mid(rowsLayout, InStr(rowsLayout, "&CORPOSTART"))
            ' Adding 8 to the marker position keeps all 9 characters of "&CORPOEND", which are
            ' then removed together with the start marker.
            pLayoutCORPO = Mid(pLayoutCORPO, 1, InStr(pLayoutCORPO, "&CORPOEND") + 8)
            pLayoutCORPO = Replace(pLayoutCORPO, "&CORPOSTART", "")
            pLayoutCORPO = Replace(pLayoutCORPO, "&CORPOEND", "")
            ' Trailing characters contained in CRLF are trimmed, so the body template does not end
            ' in blank lines.
            pLayoutCORPO = pLayoutCORPO.TrimEnd(CRLF)
            ' Skipping 11 characters passes the 9-character end marker and the line break after
            ' it, so the footer starts on the following line.
            pLayoutPIEDE = Mid(rowsLayout, InStr(rowsLayout, "&CORPOEND") + 11)
            pLayoutPIEDE = pLayoutPIEDE.TrimEnd(CRLF)

            Dim risultatoOK As Boolean = False
            ' Each CompilaDati_ routine fills pTesta, pCorpo and pPiede from the split templates
            ' and returns False on failure.
            Select Case NomeLayout
                Case "TOTGA"
                    risultatoOK = CompilaDati_GA()
                Case "TOTRV"
                    risultatoOK = CompilaDati_RV()
                Case "TOTCV"
                    risultatoOK = CompilaDati_CV()
                Case "TOTTO"
                    risultatoOK = CompilaDati_TO()
                Case "TOTDI"
                    risultatoOK = CompilaDati_DI()
                Case "TOTNI"
                    risultatoOK = CompilaDati_NI()
                Case "TOTIS"
                    risultatoOK = CompilaDati_IS()
                Case "TOTTI"
                    risultatoOK = CompilaDati_TI()
                Case "TOTND"
                    risultatoOK = CompilaDati_ND()
                Case "TOTAS"
                    risultatoOK = CompilaDati_TA()
                Case "TOTDE"
                    risultatoOK = CompilaDati_DE()
                Case "TOTPE"
                    risultatoOK = CompilaDati_PE()
                Case "TOTGC"
                    risultatoOK = CompilaDati_GC(Categoria, NomeCategoria)
                Case "TOTRI"
                    risultatoOK = CompilaDati_RI()
                Case "TOTMS"
                    risultatoOK = CompilaDati_MS()
                Case "TOTRNV"
                    risultatoOK = CompilaDati_RNV()
                Case "TOTGAN"
                    risultatoOK = CompilaDati_GAN()
                Case "TOTPV"
                    risultatoOK = CompilaDati_PV()      'Esposizione pagamenti
                Case "TOTBE"
                    risultatoOK = CompilaDati_BE()
            End Select
            ' The temp file is overwritten, not appended, so each print sends only the current
            ' report.
            If risultatoOK Then
                FileTemp = System.IO.Path.Combine(gAppPath, "StampaTemp.txt")
                spRiepilogo = New System.IO.StreamWriter(FileTemp, False)
                ' Header, body and footer are joined in order, with one extra line break at the
                ' end.
                rowsLayout = pTesta & pCorpo & pPiede & vbCrLf
                spRiepilogo.Write(rowsLayout)
                spRiepilogo.Close()
                spRiepilogo.Dispose()

            End If
            OKStampa = InviaSuSERIALE(FileTemp, False)
            StampaRiepilogo = OKStampa
        End If
    End Function


    ''' <summary>
    ''' Builds the stock report for one article category; returns False and shows the error message
    ''' if anything in the Try fails.
    ''' </summary>
    Private Function CompilaDati_GC(ByVal Categoria As Short, ByVal NomeCategoria As String) As Boolean
        Dim righeCorpo As String
        Dim n As Integer


        Dim dsTesti As New DataSet
        Dim cmdSQL As String
        Dim valStrCodArt As String
        Dim valStrDesArt As String
        Dim valQta1 As String
        Dim valUM1 As String
        Dim TotaleQtaGiaceneti As Decimal
        Dim OKGiacenze As Boolean

        Try
            OKGiacenze = True
            ' Quantities are summed per article over all its Progressivi rows; the column used for
            ' the initial quantity is named by gNomeCampo_FiltroArtCaricatiStampeGiacenze.
            cmdSQL = "SELECT A.Codice, A.Descrizione, A.UnitaMisura, A.NumDecimali, A.CategoriaArticolo1, SUM(P." & gNomeCampo_FiltroArtCaricatiStampeGiacenze & ") AS TotQtaIniziale, SUM(P.QtaDisponibile) AS TotDisponibile " +
                     "FROM Progressivi as P INNER JOIN Articoli as A ON A.Articolo = P.Articolo " +
                     "WHERE A.CategoriaArticolo1=" & Categoria & " GROUP BY A.Codice, A.Descrizione, A.UnitaMisura, A.NumDecimali, A.CategoriaArticolo1 "
            ' With gFiltraArtCarico only articles with a positive loaded total are listed;
            ' otherwise any article whose availability is not zero, negatives included.
            If gFiltraArtCarico Then
                cmdSQL &= "HAVING SUM(P." & gNomeCampo_FiltroArtCaricatiStampeGiacenze & ") > 0 "
            Else
                cmdSQL &= "HAVING SUM(P.QtaDisponibile) <> 0 "
            End If
            ' Personalisation "4M" sorts by article code; every other setting sorts by
            ' description.
            If gPersonalizzazione = "4M" Then
                cmdSQL &= "ORDER BY A.Codice"
            Else
                cmdSQL &= "ORDER BY A.Descrizione"
            End If
            FillDataSet(dsTesti, cmdSQL, "Giacenze")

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

            'Selezione del titolo:
            pTesta = pTesta.Replace("&TITLE", "G I A C.   A R T .  P E R  C A T E G O R I A")
            ' Article count and category name are only filled when the query produced the table.
            If dsTesti.Tables.Contains("Giacenze") Then
                pTesta = pTesta.Replace("&NART", dsTesti.Tables("Giacenze").Rows.Count.ToString)
                pTesta = pTesta.Replace("&NCAT", NomeCategoria)
            End If

            'CORPO DOCUMENTO
            pCorpo = ""
            TotaleQtaGiaceneti = 0
            If dsTesti.Tables.Contains("Giacenze") AndAlso dsTesti.Tables("Giacenze").Rows.Count > 0 Then
                For n = 0 To dsTesti.Tables("Giacenze").Rows.Count - 1
                    ' Each article gets a fresh trimmed copy of the body template.
                    righeCorpo = Trim(pLayoutCORPO)
                    'Prelievo articolo
                    valStrCodArt = sWrite(ChkNull(dsTesti.Tables("Giacenze").Rows(n).Item("Codice"), ""), "A", 12)
                    righeCorpo = righeCorpo.Replace("&ACOD", valStrCodArt)
                    valStrDesArt = sWrite(ChkNull(dsTesti.Tables("Giacenze").Rows(n).Item("Descrizione"), ""), "A", 35)
                    righeCorpo = righeCorpo.Replace("&ADES", valStrDesArt)
                    righeCorpo = righeCorpo.Replace("&AD30", valStrDesArt.PadRight(30).Substring(0, 30))
                    ' Articles with no decimals print the quantity as an integer; the others get
                    ' three decimals.
                    If ChkNull(dsTesti.Tables("Giacenze").Rows(n).Item("NumDecimali"), 0) = 0 Then
                        valQta1 = sWrite(ChkNull(dsTesti.Tables("Giacenze").Rows(n).Item("TotDisponibile"), 0), "N", 8, "####0")
                    Else
                        valQta1 = sWrite(ChkNull(dsTesti.Tables("Giacenze").Rows(n).Item("TotDisponibile"), 0), "N", 8, "###0.000")
                    End If
                    ' The decimal point is printed as a comma.
                    righeCorpo = righeCorpo.Replace("&AQT1", valQta1.Replace(".", ","))

                    ' The footer total adds the raw availability of every row, whatever its
                    ' printed format.
                    TotaleQtaGiaceneti += ChkNull(dsTesti.Tables("Giacenze").Rows(n).Item("TotDisponibile"), 0)

                    valUM1 = sWrite(ChkNull(dsTesti.Tables("Giacenze").Rows(n).Item("UnitaMisura"), ""), "A", 2)
                    righeCorpo = righeCorpo.Replace("&AUM1", valUM1)

                    ' Each body line is trimmed and ends with a space and a line break.
                    righeCorpo = righeCorpo.Trim & " " & vbCrLf
                    pCorpo += righeCorpo
                Next
            Else
                ' With no rows one placeholder line is still printed, with blanks and a zero
                ' quantity, so the body is never empty.
                righeCorpo = Trim(pLayoutCORPO)
                valStrCodArt = sWrite("", "A", 12)
                righeCorpo = righeCorpo.Replace("&ACOD", valStrCodArt)
                valStrDesArt = sWrite("", "A", 35)
                righeCorpo = righeCorpo.Replace("&ADES", valStrDesArt)
                righeCorpo = righeCorpo.Replace("&AD30", valStrDesArt.PadRight(30).Substring(0, 30))

                valQta1 = sWrite(0, "N", 8, "###0.000")
                righeCorpo = righeCorpo.Replace("&AQT1", valQta1.Replace(".", ","))

                valUM1 = sWrite("", "A", 2)
                righeCorpo = righeCorpo.Replace("&AUM1", valUM1)

                righeCorpo = righeCorpo.Trim & " " & vbCrLf
                pCorpo += righeCorpo
            End If
            'PIEDE DOCUMENTO
            pPiede = pLayoutPIEDE
            ' Only the total quantity token of the footer is replaced here; any other footer token
            ' stays as written in the layout.
            pPiede = pPiede.Replace("&TOTQTA", sWrite(TotaleQtaGiaceneti, "N", 8, "###0.000"))

        Catch ex As Exception
            ' Any exception during query or formatting marks the report as failed, and the Finally
            ' block returns that flag.
            OKGiacenze = False
            MessageBox.Show("CompilaDati_GC. Errore: " & ex.Message)
        Finally
            CompilaDati_GC = OKGiacenze
        End Try
    End Function


End Module
