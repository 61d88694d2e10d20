' Builds the three text parts of a printed document: header pTesta, body pCorpo and footer pPiede.
' It reads the module's loaded dataset pDS, the customer records and global print settings. For
' one printer type the parts are built by appending fixed-width lines, page breaks and control
' sequences. For the others, '&' placeholders in the layout strings are replaced with values. The
' body lists either open documents (statement kind) or one line per document row, and each row
' also feeds the VAT summaries so that Calcola_TotaliDoc can set the totals the footer reads.
' Because String.Replace consumes every occurrence, the first replacement of a placeholder wins
' and later ones find nothing.
Imports System.Data.SqlServerCe

Partial Module Stampe


    ''' <summary>
    ''' Tipo selects the document kind by comparing it with pTDIncasso, pTDSospeso and the sigle
    ''' held in gTipoDocumento. Cliente filters only the Incassi queries of the statement branch and
    ''' defaults to 0. The results go to the module-level strings pTesta, pCorpo and pPiede, and to
    ''' module-level counters and totals such as pRighe and pTotValoreNominale.
    ''' </summary>
    Private Function Compila_ModuloBianco(ByVal Tipo As String, ByVal Documento As Integer, Optional ByVal Cliente As Integer = 0) As Boolean

        Dim xSQL As String
        Dim xCMD As SqlCeCommand
        Dim DR As SqlCeDataReader, DRIva As SqlCeDataReader
        Dim IvaLetta As Boolean
        Dim drDoc As DataRow, drRighe As DataRow

        Dim JJ As Integer, II As Integer
        Dim Conta As Integer
        ' ImportoNonIvato and ImportoIvato are refilled for each document row by
        ' Calcola_TotaliRiga. ImportoIvatoConIva is then derived from both with the row's VAT rate
        ' and the GestioneIVA setting.
        Dim ImportoIvato As Decimal, ImportoNonIvato As Decimal, ImportoIvatoConIva As Decimal
        Dim RigaDoc As String, RigaDoc2 As String, Stringa As String, Stringa2 As String, Stringa3 As String
        Dim QtaTot As Decimal, Totale As Decimal
        Dim xCliente As clCliente, xClienteOCR As clCliente
        Dim xDocumento As clDocumento
        Dim xTabella As String
        ' Either +1 or the document type's sign value. Every grand total printed at the end is
        ' multiplied by it, so a negative sign value prints totals as negatives.
        Dim xSegno As Int16
        Dim AppoStringa As String, AppoStringa2 As String
        Dim TotOmaggio As Decimal
        ' Statement accumulators: TotFatture sums amounts still open, and TotImportiAnn sums
        ' amounts already collected on rows flagged Annullato. TotImportiNonIvati sums quantity
        ' times price on type X documents only.
        Dim TotFatture As Decimal, TotImportiAnn As Decimal, TotImportiNonIvati As Decimal
        Dim ImportoTotaleINCS As Decimal
        Dim qSaldoContabile As Decimal
        Dim ExecutePrintEC As Boolean

        Dim TipoValorizzazione As String
        Dim GestioneIVA As Boolean
        ' Decides whether prices and amounts are printed. Several rules below switch it on or off,
        ' and the value at the moment of each use is what counts.
        Dim StampaPrezzidaDoc As Boolean

        Dim xStrSplit() As String
        Dim xCodiceSostituzione As String
        Dim xRiferimento As Integer

        Dim NoteArticoliNestle As String, NBNA As String, CNA As String


        TotOmaggio = 0
        ' Reset to "0" before each document row. It holds the VAT code looked up from the article
        ' when the customer is not exempt.
        xCodiceSostituzione = "0"
        TotFatture = 0
        TotImportiAnn = 0
        xCliente = New clCliente
        xClienteOCR = New clCliente
        xRiferimento = 0
        TotImportiNonIvati = 0


        'valorizzo testa, corpo e piede con i layout di stampa
        pTesta = pLayoutTESTA
        ' The body is rebuilt from empty. Header and footer start as copies of their layouts, with
        ' every placeholder still in place.
        pCorpo = ""
        pPiede = pLayoutPIEDE


        'dati del documento dalla tabella DocumentiTeste
        drDoc = pDS.Tables("DocumentiTeste").Rows(0)

        ' A null customer becomes 0, which skips both lookups. The data was cleared just before,
        ' so later code reads empty customer fields rather than values left from an earlier call.
        xCliente.CliID = Convert.ToInt32(ChkNull(drDoc("Cliente"), 0))
        xCliente.ClearDatiGENERALI()
        xCliente.ClearDatiCONTABILI()

        If xCliente.CliID > 0 Then
            '.. GENERALI ..
            xCliente.GetDatiGenerali()

            '.. CONTABILI ..
            xCliente.GetDatiContabili()

        End If


        ' Types 10 and 1 of gTipoDocumento start with prices off. For other kinds the customer's
        ' NoPrzDoc flag decides. Its fallback is True, so a customer with no ClientiAltro value
        ' starts with prices off as well.
        If Tipo = gTipoDocumento(10).Sigla Or Tipo = gTipoDocumento(1).Sigla Then
            StampaPrezzidaDoc = False
        Else
            StampaPrezzidaDoc = (Not (ChkNull(EseguiSQL("SELECT NoPrzDoc FROM ClientiAltro WHERE Cliente = " & xCliente.CliID, True), True)))

        End If


        '______________________________
        'Ricavo il SEGNO dal documento
        '______________________________

        If Tipo = pTDIncasso Or Tipo = pTDSospeso Then
            ' Receipts, statements and type 10 are always positive and build no clDocumento, so
            ' xDocumento stays Nothing for them.
            xSegno = 1
        Else
            If Tipo = gTipoDocumento(10).Sigla Then
                xSegno = 1
            Else

                ' The document type's own settings supply the sign. They can also switch price
                ' printing off even when the customer's flag allows prices.
                xDocumento = New clDocumento(Convert.ToString(drDoc("TipoDocumento")))
                xSegno = xDocumento.pSegnoValore
                If Not xDocumento.pStampaPrezzi Then
                    StampaPrezzidaDoc = False
                End If

            End If
        End If



        ' Types X and D print prices whatever the customer flag and the document type setting say,
        ' because this check runs after both of them.
        If Trim(Convert.ToString(drDoc("TipoDocumento"))) = "X" Or Trim(Convert.ToString(drDoc("TipoDocumento"))) = "D" Then
            StampaPrezzidaDoc = True
        End If


        ' Without a clDocumento (receipt, statement or type 10), row valuation runs with an empty
        ' valuation type and with VAT handling off.
        If xDocumento Is Nothing Then
            TipoValorizzazione = ""
            GestioneIVA = False
        Else
            TipoValorizzazione = xDocumento.pTipoValorizzazione
            GestioneIVA = xDocumento.pGestioneIVA
        End If

        '..xxxxxx..HEADER ((( TESTATA )))..xxxxxx..

        If gTipoStampa = gSTAMPANTE.Intermec Then
            ' Five blank lines move the first printed line down the page for this printer type.
            pTesta = pTesta & vbCrLf
            pTesta = pTesta & vbCrLf
            pTesta = pTesta & vbCrLf
            pTesta = pTesta & vbCrLf
            pTesta = pTesta & vbCrLf
        End If


        If xCliente.CliID > 0 Then

            If gTipoStampa = gSTAMPANTE.Intermec Then

                'Stampo ragione sociale 1 del destinatario
                Stringa = Space(16) & "    " & sWrite(xCliente.RagSoc, "A", 43)
                pTesta = pTesta & Stringa & vbCrLf

                'Stampo numero del documento
                If Tipo = pTDIncasso Then
                    Stringa = (sWrite("", "A", 16) & "    ")
                Else
                    ' The number is written 15 wide and split into its first 11 characters, a
                    ' slash and the last 4. For example, ABCDEFGHIJKLMNO prints as
                    ' ABCDEFGHIJK/LMNO. The Substring calls need at least 11 characters back from
                    ' sWrite.
                    Stringa = sWrite(ChkNull(drDoc("NumeroDocumento"), "0"), "N", 15)
                    Stringa = Stringa.Substring(0, 11) & "/" & Stringa.Substring(11) & "    "
                End If

                'Stampo indirizzo del destinatario
                Stringa = Stringa & sWrite(xCliente.Indirizzo, "A", 43)
                pTesta = pTesta & Stringa & vbCrLf

                'Stampo comune e provincia sotto indirizzo 
                Stringa = Space(16) & "    " & sWrite(xCliente.Comune, "A", 40) & " " & sWrite(xCliente.Provincia, "A", 2)
                pTesta = pTesta & Stringa & vbCrLf


                'Stampo data e codice fiscale o partita iva + codice agente
                If Tipo = pTDIncasso Then
                    ' A receipt prints the session date gDataDocumenti. Other documents print
                    ' their own date, falling back to gDataDocumenti when it is null.
                    Stringa = sWrite(Format(gDataDocumenti, "dd/MM/yyyy"), "A", 16)
                Else
                    Stringa = sWrite(Format(ChkNull(drDoc("DataDocumento"), gDataDocumenti), "dd/MM/yyyy"), "A", 16)
                End If

                Stringa = Stringa & "    C. " & sWrite(xCliente.Codice, "A", 6) & " "

                ' A 16-character value is labelled as a fiscal code and any other length as a VAT
                ' number. The same rule is applied to the placeholder layouts and to the billing
                ' customer.
                If xCliente.CFParIVA.Trim.Length = 16 Then
                    Stringa = Stringa & "COD.FISCALE "
                Else
                    Stringa = Stringa & "PARTITA I.V.A  "
                End If

                Stringa = Stringa & sWrite(xCliente.CFParIVA, "A", 16)
                pTesta = pTesta & Stringa & vbCrLf

                ' This line ends with spaces but no line break, so the next header text appended
                ' for this printer type continues on the same row.
                pTesta = pTesta & Space(13) & sWrite(gCodAgente, "A", 3) & "    "

            Else

                '..xxxxxx.....DESTINATARIO.....xxxxxx

                Dim xStr() As String
                ' Codice is split on "/". The part before the slash fills &CODI. When the code is
                ' not blank, the part after the slash is read further down, so a non-blank code
                ' must contain a slash.
                xStr = Split(xCliente.Codice.Trim, "/")

                AppoStringa = sWrite(Trim(xCliente.RagSoc), "A", 50)

                If xCliente.Codice.Trim = "" Then
                    pTesta = pTesta.Replace("&CODI", " ")
                Else
                    pTesta = pTesta.Replace("&CODI", xStr(0))

                End If

                pTesta = pTesta.Replace("&FRS1", AppoStringa)

                AppoStringa = sWrite(Trim(xCliente.CFParIVA), "A", 16)
                pTesta = pTesta.Replace("&FCFI", AppoStringa)

                AppoStringa = sWrite(Trim(xCliente.NomeEsercizio), "A", 35)
                pTesta = pTesta.Replace("&FRS2", AppoStringa)

                AppoStringa = sWrite(Trim(xCliente.Indirizzo), "A", 35)
                pTesta = pTesta.Replace("&FIND", AppoStringa)

                AppoStringa = sWrite(Trim(xCliente.Cap), "A", 5)
                pTesta = pTesta.Replace("&FCAP", AppoStringa)

                AppoStringa = sWrite(Trim(xCliente.Localita), "A", 35)
                pTesta = pTesta.Replace("&FLOC", AppoStringa)

                AppoStringa = sWrite(Trim(xCliente.Comune), "A", 35)
                pTesta = pTesta.Replace("&FCOM", AppoStringa)

                AppoStringa = sWrite(Trim(xCliente.Provincia), "A", 2)
                ' The province is put in brackets only when it is not blank. For example, MI
                ' prints as (MI), while a blank value passes through as spaces.
                If AppoStringa.Trim <> "" Then
                    AppoStringa = "(" & AppoStringa & ")"
                End If
                pTesta = pTesta.Replace("&FPRO", AppoStringa)

                pTesta = pTesta.Replace("&FCOD", Trim(xCliente.Codice))

                If xCliente.Codice.Trim = "" Then
                    AppoStringa = " "
                Else
                    ' A destination part of "0" prints IDEM in place of the destination name. Any
                    ' other value prints the destination's own name, 30 wide.
                    If xStr(1).Trim = "0" Then
                        AppoStringa = sWrite("IDEM", "A", 30)
                    Else
                        AppoStringa = sWrite(xCliente.DESTRagSoc.Trim, "A", 30)
                    End If
                End If
                pTesta = pTesta.Replace("&RSO1", AppoStringa)

                AppoStringa = sWrite(xCliente.DESTIndirizzo.Trim, "A", 35)
                pTesta = pTesta.Replace("&INDI", AppoStringa)

                AppoStringa = sWrite(xCliente.DESTCap.Trim, "A", 5)
                pTesta = pTesta.Replace("&CAPE", AppoStringa)

                AppoStringa = sWrite(xCliente.DESTLocalita.Trim, "A", 35)
                pTesta = pTesta.Replace("&LOCA", AppoStringa)

                AppoStringa = sWrite(xCliente.DESTComune.Trim, "A", 35)
                pTesta = pTesta.Replace("&COMU", AppoStringa)

                AppoStringa = sWrite(xCliente.DESTProvincia.Trim, "A", 2)
                If AppoStringa.Trim <> "" Then
                    AppoStringa = "(" & AppoStringa & ")"
                End If
                pTesta = pTesta.Replace("&PROV", AppoStringa)

                If xCliente.CFParIVA.Trim.Length = 16 Then
                    Stringa = "C.FISC."
                Else
                    Stringa = "P.IVA  "
                End If

                pTesta = pTesta.Replace("&TPE", Stringa)

                pTesta = pTesta.Replace("&PIVA", xCliente.CFParIVA)


                pTesta = pTesta.Replace("&TPAG", sWrite(xCliente.DesPagamento, "A", 20))
                ' &TP10 always takes exactly 10 characters: shorter text is padded with spaces and
                ' longer text is cut. For example, BONIFICO BANCARIO becomes "BONIFICO B".
                pTesta = pTesta.Replace("&TP10", xCliente.DesPagamento.PadRight(10).Substring(0, 10))

                ' For ordinary documents the header shows PAGATO or SOSPESO from the Incassato
                ' flag, with null read as not collected. Receipts and statements leave the
                ' header's &DIN7 untouched here.
                If Not (Tipo = pTDIncasso) And Not (Tipo = pTDSospeso) Then


                    If ChkNull(drDoc("Incassato"), False) Then
                        pTesta = pTesta.Replace("&DIN7", "PAGATO ")
                    Else
                        pTesta = pTesta.Replace("&DIN7", "SOSPESO")
                    End If

                End If

            End If

        Else

            If gTipoStampa = gSTAMPANTE.Intermec Then
                pTesta = pTesta & vbCrLf
                pTesta = pTesta & vbCrLf
                pTesta = pTesta & vbCrLf
                pTesta = pTesta & sWrite(Format(ChkNull(drDoc("DataDocumento"), gDataDocumenti), "dd/MM/yyyy"), "A", 16) & vbCrLf
                pTesta = pTesta & Space(13) & sWrite(gCodAgente, "A", 3) & "    "
            Else
                ' With no customer, the collected/pending field is blanked with 7 spaces, so the
                ' layout keeps its width.
                pTesta = pTesta.Replace("&DIN7", Space(7))
            End If

        End If

        '..xxxxxx.....DOCUMENTO.....xxxxxx

        If gTipoStampa <> gSTAMPANTE.Intermec Then

            'Stampo numeratore, numero e data del documento
            AppoStringa = ChkNull(drDoc("NumeroDocumento"), "")
            ' Padding to 7 and cutting to 7 keeps only the first 7 characters, and the trim then
            ' removes the padding. For example, 42 prints as 42 and 12345678 prints as 1234567.
            AppoStringa = AppoStringa.PadRight(7).Substring(0, 7)
            pTesta = pTesta.Replace("&NDO7", AppoStringa.Trim)

            If Trim(Convert.ToString(drDoc("TipoDocumento"))) = "E" Then
                ' Type E documents also get a combined identifier: the numerator passed to
                ' AggiungiZeri with 3, followed by the number passed with 7.
                AppoStringa = AggiungiZeri(3, Trim(ChkNull(drDoc("NumeratoreDocumento"), ""))) & AggiungiZeri(7, ChkNull(drDoc("NumeroDocumento"), ""))
                pTesta = pTesta.Replace("&NDNESTLE", AppoStringa)
            End If


            pTesta = pTesta.Replace("&NDOC", ChkNull(drDoc("NumeroDocumento"), ""))
            pTesta = pTesta.Replace("&N1DOC", ChkNull(drDoc("NumeratoreDocumento"), ""))
            ' A statement is dated with today's date, not with the date of its first row.
            If Tipo = pTDSospeso Then
                pTesta = pTesta.Replace("&DDOC", Date.Today.ToShortDateString)
            Else
                pTesta = pTesta.Replace("&DDOC", Format(ChkNull(drDoc("DataDocumento"), gDataDocumenti), "dd/MM/yyyy"))
            End If
            ' The time comes from the document date and falls back to the current moment when the
            ' date is null.
            pTesta = pTesta.Replace("&HDOC", Format(ChkNull(drDoc("DataDocumento"), Now), "HH:mm"))


            'agente sostitutivo o agente del palmare
            If gCodAgenteSostitutivo <> "000" Then
                pTesta = pTesta.Replace("&AAGE", gCodAgenteSostitutivo.Trim)
                pTesta = pTesta.Replace("&ARAG", gDesAgenteSostitutivo.Trim)
                pTesta = pTesta.Replace("&AR15", gDesAgenteSostitutivo.PadRight(15).Substring(0, 15))

            Else
                pTesta = pTesta.Replace("&AAGE", gCodAgente.Trim)
                pTesta = pTesta.Replace("&ARAG", gAgenteRagSociale.Trim)
                pTesta = pTesta.Replace("&AR15", gAgenteRagSociale.PadRight(15).Substring(0, 15))


            End If

            pTesta = pTesta.Replace("&TCAM", gTargaCamion)


            ' Replace consumes every &TIPO. For receipts and statements the label set here wins,
            ' and the Select below finds nothing left to replace. Other kinds get their label from
            ' the header's TipoDocumento code.
            If Tipo = pTDIncasso Then
                pTesta = pTesta.Replace("&TIPO", "INCASSO ")
            ElseIf Tipo = pTDSospeso Then
                pTesta = pTesta.Replace("&TIPO", "ESTR.CONTO")
            Else

                'STAMPO LA DATA DI CONSEGNA
                pTesta = pTesta.Replace("&DCON", Format(ChkNull(drDoc("DataConsegna"), Today), "dd/MM/yyyy"))
                pTesta = pTesta.Replace("&DC8", Format(ChkNull(drDoc("DataConsegna"), Today), "dd/MM/yy"))


            End If
            ' A TipoDocumento code not listed here leaves &TIPO as literal text in the header.
            Select Case Trim(Convert.ToString(drDoc("TipoDocumento")))
                Case "B"
                    pTesta = pTesta.Replace("&TIPO", "DDT     ")
                Case "E"
                    pTesta = pTesta.Replace("&TIPO", "DDT N/C ")
                Case "F"
                    pTesta = pTesta.Replace("&TIPO", "FATTURA ")
                Case "S"
                    pTesta = pTesta.Replace("&TIPO", "DDT     ")
                Case "R"
                    pTesta = pTesta.Replace("&TIPO", "RESO    ")
                Case "O"
                    pTesta = pTesta.Replace("&TIPO", "ORD. N/C")
                Case "D"
                    pTesta = pTesta.Replace("&TIPO", "ORDINE  ")
                Case "P"
                    pTesta = pTesta.Replace("&TIPO", "ORDINE  ")
                Case "C"
                    pTesta = pTesta.Replace("&TIPO", "RIORDINO")
                Case "I"
                    pTesta = pTesta.Replace("&TIPO", "INCASSO ")
                Case "X"
                    pTesta = pTesta.Replace("&TIPO", "BOLLA XE")
                Case "M"
                    pTesta = pTesta.Replace("&TIPO", "MOV.MERC")
                Case "G"
                    pTesta = pTesta.Replace("&TIPO", "INVENT. ")
                Case "N"
                    pTesta = pTesta.Replace("&TIPO", "NOTA ACC. ")
            End Select


            'movimento merce: segno, causale e agente di scambio
            If Tipo = gTipoDocumento(12).Sigla Then
                ' For the movement kind, gTipoDocumento(12), the extra header table supplies
                ' direction, reason and exchange agent when it is loaded. Without that table, the
                ' fields become spaces of their printed widths so the columns stay aligned.
                If pDS.Tables.Contains("DocumentiTesteAltro") Then
                    Dim drp As DataRow = pDS.Tables("DocumentiTesteAltro").Rows(0)
                    ' A Segno of "-" prints SCARICO. Any other value, null included, prints
                    ' CARICO, padded to the same 7 characters.
                    If ChkNull(drp("Segno"), "") = "-" Then
                        AppoStringa = "SCARICO"
                    Else
                        AppoStringa = "CARICO "
                    End If
                    pTesta = pTesta.Replace("&SEGNOMM", AppoStringa)

                    AppoStringa = sWrite(ChkNull(drp("CausaleMMDes"), ""), "A", 30)
                    pTesta = pTesta.Replace("&CMM", AppoStringa)


                    'codice agente movimento merce
                    AppoStringa = ChkNull(drp("AgenteScambio"), "0")
                    If AppoStringa = "" Or AppoStringa = "0" Then
                        AppoStringa = ""
                    Else
                        AppoStringa = AppoStringa.PadLeft(3, "0"c)
                    End If

                    pTesta = pTesta.Replace("&AGECSC", AppoStringa)

                    'descrizione agente movimento merce
                    AppoStringa = sWrite(ChkNull(drp("AgenteDes"), ""), "A", 30)
                    pTesta = pTesta.Replace("&AGEDSC", AppoStringa)


                    drp = Nothing

                Else
                    pTesta = pTesta.Replace("&SEGNOMM", Space(7))
                    pTesta = pTesta.Replace("&CMM", Space(30))

                    pTesta = pTesta.Replace("&AGECSC", Space(3))
                    pTesta = pTesta.Replace("&AGEDSC", Space(30))

                End If
            End If

        End If


        'dati del cliente di fatturazione se diverso
        If xCliente.CliFatt > 0 Then
            ' The billing customer's row is read into DR. On success the reader stays open, so the
            ' next block can print from it and then close it. When no row matches, CliFatt is
            ' reset to 0 and the reader is closed here, which sends the next block to its "same as
            ' above" branch.
            xCMD = New SqlCeCommand(String.Empty, gConn)
            xCMD.CommandText = "SELECT Codice, RagioneSociale1, RagioneSociale2, Indirizzo, CAP, Localita, Comune, Provincia, CFParIVA FROM Clienti WHERE Cliente = " & xCliente.CliFatt
            xCMD.CommandType = CommandType.Text

            DR = xCMD.ExecuteReader

            If Not DR.Read Then
                xCliente.CliFatt = 0
                DR.Close()
            End If


        End If

        '-------------------------
        '..xxxxxx.....DESTINIFATT.....xxxxxx


        If xCliente.CliFatt > 0 Then
            If gTipoStampa = gSTAMPANTE.Intermec Then
                'Stampo ragione sociale 
                pTesta = pTesta & sWrite(ChkNull(DR.Item("RagioneSociale1"), ""), "A", 43) & vbCrLf


                'Stampo Agente ragione sociale
                pTesta = pTesta & sWrite(gAgenteRagSociale.Trim, "A", 16) & "    "

                'Stampo indirizzo del Cliente fatturazione
                pTesta = pTesta & sWrite(ChkNull(DR.Item("Indirizzo"), ""), "A", 43) & vbCrLf
                'Stampo comune e provincia sotto indirizzo 
                pTesta = pTesta & Space(16) & "    " & sWrite(DR.Item("Comune"), "A", 40) & " " & sWrite(DR.Item("Provincia"), "A", 2) & vbCrLf


                'Stampo targa camion
                Stringa = (sWrite(gTargaCamion, "A", 16) & "    C. " & sWrite(DR.Item("Codice"), "A", 6) & " ")
                If CStr(DR.Item("CFParIVA")).Trim.Length = 16 Then
                    Stringa = Stringa & "COD.FISCALE "
                Else
                    Stringa = Stringa & "PARTITA I.V.A  "
                End If


                Stringa = Stringa & sWrite(DR.Item("CFParIVA"), "A", 16)

                pTesta = pTesta & Stringa & vbCrLf

            Else

                ' Fills any billing placeholders still present in the header with the billing
                ' customer's fields, trimmed, with null read as empty text.
                pTesta = pTesta.Replace("&FCOD", Trim(ChkNull(DR.Item("Codice"), "")))
                pTesta = pTesta.Replace("&FRS1", Trim(ChkNull(DR.Item("RagioneSociale1"), "")))
                pTesta = pTesta.Replace("&FRS2", Trim(ChkNull(DR.Item("RagioneSociale2"), "")))
                pTesta = pTesta.Replace("&FIND", Trim(ChkNull(DR.Item("Indirizzo"), "")))
                pTesta = pTesta.Replace("&FCAP", Trim(ChkNull(DR.Item("Cap"), "")))
                pTesta = pTesta.Replace("&FLOC", Trim(ChkNull(DR.Item("Localita"), "")))
                pTesta = pTesta.Replace("&FCOM", Trim(ChkNull(DR.Item("Comune"), "")))
                pTesta = pTesta.Replace("&FPRO", Trim(ChkNull(DR.Item("Provincia"), "")))
                If CStr(DR.Item("CFParIVA")).Trim.Length = 16 Then
                    Stringa = "C.FISC."
                Else
                    Stringa = "P.IVA  "
                End If
                pTesta = pTesta.Replace("&FTPE", Stringa)
                pTesta = pTesta.Replace("&FCFI", Convert.ToString(DR.Item("CFParIVA")))


            End If
            ' The reader opened for the billing customer is closed only after either printer
            ' branch has finished reading from it.
            DR.Close()
        Else
            If gTipoStampa = gSTAMPANTE.Intermec Then
                pTesta = pTesta & vbCrLf
                ' Without a separate billing customer, this printer type prints the agent name
                ' followed by COME SOPRA, then the truck plate.
                pTesta = pTesta & sWrite(gAgenteRagSociale.Trim, "A", 16) & "    COME SOPRA" & vbCrLf
                pTesta = pTesta & vbCrLf
                pTesta = pTesta & sWrite(gTargaCamion, "A", 16) & vbCrLf
            Else
                ' The remaining billing placeholders are cleared so that no &-codes reach the
                ' printout.
                pTesta = pTesta.Replace("&FCOD", "")
                pTesta = pTesta.Replace("&FRS1", "")
                pTesta = pTesta.Replace("&FRS2", "")
                pTesta = pTesta.Replace("&FIND", "")
                pTesta = pTesta.Replace("&FCAP", "")
                pTesta = pTesta.Replace("&FLOC", "")
                pTesta = pTesta.Replace("&FCOM", "")
                pTesta = pTesta.Replace("&FPRO", "")
                pTesta = pTesta.Replace("&FTPE", "")
                pTesta = pTesta.Replace("&FCFI", "")
            End If
        End If

        '-------------------------
        'xxxxxx.....SOCR.....xxxxxx

        If gTipoStampa <> gSTAMPANTE.Intermec Then
            ' Type E documents read the supplier code from the first body row, so DocumentiRighe
            ' must have a row. The last 4 characters are converted to a number that loads the OCR
            ' customer data; for example, ABC0123 gives 123. A code of "0" skips the load, and
            ' xClienteOCR then keeps the values of a newly created clCliente.
            If (Trim(Convert.ToString(drDoc("TipoDocumento"))) = "E") Then
                drRighe = pDS.Tables("DocumentiRighe").Rows(0)
                AppoStringa = Trim(sWrite(drRighe("CodiceFornitore"), "A", 15))

                If AppoStringa <> "0" Then
                    xRiferimento = CInt(Right(AppoStringa, 4))
                    xClienteOCR.GetDati_CCT(xRiferimento)
                End If

                If xClienteOCR.StringaOCR = "S" Then
                    ' When the OCR flag is "S", &SOCR becomes a line break, 14 spaces, the
                    ' CalcolaStringaOCR result and another line break. Otherwise the placeholder
                    ' is removed.
                    pTesta = pTesta.Replace("&SOCR", vbCrLf & Space(14) & CalcolaStringaOCR(Convert.ToInt32(drDoc("NumeroDocumento")), Convert.ToString(drDoc("NumeratoreDocumento")), 1) & vbCrLf)
                Else
                    pTesta = pTesta.Replace("&SOCR", "")
                End If

            End If

        End If

        'Saldo contabile ed estratto conto
        If gTipoStampa <> gSTAMPANTE.Intermec Then

            ' The balance block is used only when its layout is not empty. The filled text is
            ' inserted into the footer at pPosSC_Start rather than replacing a placeholder.
            If pLayoutSC <> "" Then
                qSaldoContabile = Calcola_SaldoContabile(xCliente.CliID)
                pLayoutSC = pLayoutSC.Replace("&ECSALD", sWrite(qSaldoContabile, "N", 9, "##,##0.00"))
                pPiede = pPiede.Insert(pPosSC_Start, pLayoutSC)
            End If

            If pLayoutEC <> "" Then

                ExecutePrintEC = False
                ' gStampaSaldoCliente 1 always adds the account statement. 2 asks the user, with
                ' No as the default button. Any other value never adds it.
                If gStampaSaldoCliente = 1 Then
                    ExecutePrintEC = True
                ElseIf gStampaSaldoCliente = 2 Then
                    If MessageBox.Show("Stampare ESTRATTO CONTO del Cliente?", "STAMPA DOCUMENTO", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        ExecutePrintEC = True
                    End If
                    ' DoEvents lets the form process pending messages after the dialog closes,
                    ' before the statement is built.
                    System.Windows.Forms.Application.DoEvents()
                End If

                If ExecutePrintEC = True Then
                    ' Compila_EstrattoCONTO fills pEstrattoCONTO, which is inserted at
                    ' pPosEC_Start right after. The call must therefore come before the insert.
                    Compila_EstrattoCONTO(xCliente.CliID)
                    pPiede = pPiede.Insert(pPosEC_Start, pEstrattoCONTO)
                End If

            End If


        End If


        '-------------------------------
        'Stampo corpo del documento

        Call Azzera_CastelletoIVA()
        ' Both VAT summaries are reset before any row is processed, because each document row
        ' below adds to them.
        Call Azzera_CastelletoIVA_Nuovo()

        QtaTot = 0
        Conta = 0

        ' The running nominal total and the gift total start from zero. pRighe is not reset in
        ' this function and keeps counting from its value on entry.
        pTotValoreNominale = 0
        TotOmaggio = 0

        ' The statement lists documents instead of articles, printing one body line per document
        ' plus a second line when a flagged document still has an amount left.
        If Tipo = pTDSospeso Then

            Dim nImporto As Decimal
            Dim Appo4 As Decimal, Appo5 As Decimal
            Dim Appo1 As String
            Dim Ticket As Boolean

            Appo5 = 0
            nImporto = 0
            Ticket = False


            ' Each DocumentiTeste row is one document to list. The first of these rows also
            ' supplied the header fields above.
            For JJ = 0 To pDS.Tables("Documentiteste").Rows.Count - 1


                drRighe = pDS.Tables("Documentiteste").Rows(JJ)

                Conta = Conta + 1

                AppoStringa = ""
                AppoStringa2 = ""

                pRighe = pRighe + 1

                '-------------------------
                '..xxxxxx.....CORPO DEL DOCUMENTO.....xxxxxx

                RigaDoc = pLayoutCORPO.TrimEnd
                RigaDoc2 = pLayoutCORPO.TrimEnd
                ' Rows flagged Annullato get a leading asterisk on the main line only.
                If Convert.ToBoolean(drRighe("Annullato")) Then
                    AppoStringa = "*"
                End If
                ' Only types F, B and N get a 7-character label. Any other code starts the
                ' reference directly with its number.
                Select Case Trim(Convert.ToString(drRighe("TipoDocumento")))
                    Case "F"
                        AppoStringa = AppoStringa & sWrite("FATT.  ", "A", 7)
                        AppoStringa2 = sWrite("FATT.  ", "A", 7)
                    Case "B"
                        AppoStringa = AppoStringa & sWrite("BOLLA  ", "A", 7)
                        AppoStringa2 = sWrite("BOLLA  ", "A", 7)
                    Case "N"
                        AppoStringa = AppoStringa & sWrite("N.ACC. ", "A", 7)
                        AppoStringa2 = sWrite("N.ACC. ", "A", 7)

                End Select

                AppoStringa = AppoStringa & " " & _
                sWrite("NUM. " & Convert.ToString(drRighe("NumeroDocumento")), "A", 11) & _
                " SERIE " & sWrite(drRighe("NumeratoreDocumento"), "A", 3)

                AppoStringa2 = AppoStringa2 & " " & _
                sWrite("NUM. " & Convert.ToString(drRighe("NumeroDocumento")), "A", 11) & _
                " SERIE " & sWrite(drRighe("NumeratoreDocumento"), "A", 3)

                ' Only the main line's reference is padded to at least 30 characters before it
                ' replaces &RIFINC.
                AppoStringa = AppoStringa.PadRight(30)
                RigaDoc = RigaDoc.Replace("&RIFINC", AppoStringa)

                RigaDoc2 = RigaDoc2.Replace("&RIFINC", AppoStringa2)

                'Data del documento
                AppoStringa = "DEL " & Format(ChkNull(drRighe("DataDocumento"), Today), "dd/MM/yy")
                RigaDoc = RigaDoc.Replace("&RDINC", AppoStringa)
                RigaDoc2 = RigaDoc2.Replace("&RDINC", AppoStringa)

                'Valore da incassare e/o incassato
                If Convert.ToBoolean(drRighe("Annullato")) Then


                    ' For a flagged row, the amount already collected is read from Incassi rows
                    ' with the same year, type, numerator and number, not flagged Annullato, for
                    ' this Cliente. Quotes in text values are doubled. A missing value counts as
                    ' 0.
                    Appo1 = "SELECT Importo  FROM Incassi WHERE AnnoDocumento=" & Convert.ToString(drRighe("AnnoDocumento")) & " and TipoDocumento='" & Convert.ToString(drRighe("TipoDocumento")).Replace("'", "''") & "' and NumeratoreDocumento='" & Convert.ToString(drRighe("NumeratoreDocumento")).Replace("'", "''") & "' and NumeroDocumento=" & Convert.ToString(drRighe("NumeroDocumento")) & " and Annullato = 0 AND Cliente = " & Cliente

                    Appo4 = ChkNull(EseguiSQL(Appo1, True), 0)


                    ' The commission on the same receipt is read in the same way. Any positive
                    ' commission turns on the ticket mark and is added to nImporto.
                    Appo1 = "SELECT  ImportoCommissione  FROM Incassi WHERE AnnoDocumento=" & Convert.ToString(drRighe("AnnoDocumento")) & " and TipoDocumento='" & Convert.ToString(drRighe("TipoDocumento")).Replace("'", "''") & "' and NumeratoreDocumento='" & Convert.ToString(drRighe("NumeratoreDocumento")).Replace("'", "''") & "' and NumeroDocumento=" & Convert.ToString(drRighe("NumeroDocumento")) & " and Annullato = 0 AND Cliente = " & Cliente

                    Appo5 = ChkNull(EseguiSQL(Appo1, True), 0)

                    If Appo5 > 0 Then
                        Ticket = True
                        nImporto = nImporto + Appo5
                    End If


                    ' Amounts print with a comma as the decimal separator, so 30.00 prints as
                    ' 30,00.
                    AppoStringa = "   " & sWrite(Appo4, "N", 6, "##0.00")
                    RigaDoc = RigaDoc.Replace("&IMPINC", AppoStringa.Replace(".", ","))

                    ' Worked example: Importo 100 with 30 collected. The main line prints 30,00
                    ' and the second line prints 70,00. TotImportiAnn grows by 30 and TotFatture
                    ' by 70, and pRighe and Conta each grow by one extra.
                    If Convert.ToDecimal(drRighe("Importo")) - Appo4 > 0 Then

                        AppoStringa = "   " & sWrite(Convert.ToDecimal(drRighe("Importo")) - Appo4, "N", 6, "##0.00")
                        RigaDoc2 = RigaDoc2.Replace("&IMPINC", AppoStringa.Replace(".", ","))

                    End If
                Else

                    AppoStringa = "   " & sWrite(drRighe("Importo"), "N", 6, "##0.00")
                    RigaDoc = RigaDoc.Replace("&IMPINC", AppoStringa.Replace(".", ","))

                End If

                'importi non annullati per i totali
                If Not Convert.ToBoolean(drRighe("Annullato")) Then
                    ' Unflagged rows add their full amount to the open total; flagged rows add
                    ' only the collected part to TotImportiAnn.
                    TotFatture = TotFatture + Convert.ToDecimal(drRighe("Importo"))
                Else
                    TotImportiAnn = TotImportiAnn + Appo4

                End If

                pCorpo = pCorpo & RigaDoc.TrimEnd & vbCrLf

                If Convert.ToBoolean(drRighe("Annullato")) Then
                    If Convert.ToDecimal(drRighe("Importo")) - Appo4 > 0 Then
                        pCorpo = pCorpo & RigaDoc2.TrimEnd & vbCrLf
                        TotFatture = TotFatture + (Convert.ToDecimal(drRighe("Importo")) - Appo4)
                        pRighe = pRighe + 1
                        Conta = Conta + 1
                    End If
                End If


            Next

            ' &INCS gets the open total and &TINC the collected total. Since Replace consumes
            ' &TINC here, the footer code further down finds no &TINC left for a statement.
            pPiede = pPiede.Replace("&INCS", sWrite(TotFatture, "N", 8, "#,##0.00"))
            pPiede = pPiede.Replace("&TINC", sWrite(TotImportiAnn, "N", 8, "#,##0.00"))

            ' Both branches print the commission total; only the ticket mark differs.
            If Ticket Then
                pPiede = pPiede.Replace("&TICKET", "(*T*)")
                pPiede = pPiede.Replace("&INCCOMM", sWrite(nImporto, "N", 8, "#,##0.00"))
            Else
                pPiede = pPiede.Replace("&TICKET", "")
                pPiede = pPiede.Replace("&INCCOMM", sWrite(nImporto, "N", 8, "#,##0.00"))
            End If

        Else

            For JJ = 0 To pDS.Tables("DocumentiRighe").Rows.Count - 1

                xCodiceSostituzione = "0"
                drRighe = pDS.Tables("DocumentiRighe").Rows(JJ)

                ' An exempt customer uses the exemption VAT code on every row. Otherwise the
                ' article's own code is looked up, and a missing one falls back to 0 before the
                ' CodiciIVA query.
                If xCliente.EsenteIVA Then
                    'cliente esente IVA
                    xSQL = "SELECT * FROM CodiciIVA where CodiceIva=" & xCliente.CodiceIVAEsente.ToString
                    xCMD = New SqlCeCommand(xSQL, gConn)
                Else
                    xSQL = "SELECT CodiceIva FROM Articoli WHERE Articolo = " & Convert.ToString(drRighe("ArtID"))

                    xCodiceSostituzione = ChkNull(EseguiSQL(xSQL, True), 0)
                    xSQL = "SELECT * FROM CodiciIVA where CodiceIva=" & Convert.ToString(xCodiceSostituzione)
                    xCMD = New SqlCeCommand(xSQL, gConn)

                End If

                ' The reader and its command are closed and disposed in the Finally block at the
                ' end of each row, so only one CodiciIVA reader is open at a time.
                DRIva = xCMD.ExecuteReader
                Try


                ' Both amounts are reset so that after the call they hold only this row's results
                ' from Calcola_TotaliRiga.
                ImportoNonIvato = 0 ' Imponibile iva
                ImportoIvato = 0


                ' With gSconto1aValore = 1 the first discount passed is the amount ScontoValore.
                ' Otherwise it is the percentage PercSconto1. Discounts 2 and 3 are percentages in
                ' both cases.
                If gSconto1aValore = 1 Then

                    Calcola_TotaliRiga(Convert.ToString(drRighe("TipoArticolo")), Convert.ToString(drRighe("TipoRiga")), xCliente.EsenteIVA, Convert.ToDecimal(drRighe("PrezzoUnitario")), Convert.ToDecimal(drRighe("Quantita1")), Convert.ToDecimal(drRighe("ScontoValore")), Convert.ToDecimal(drRighe("PercSconto2")), Convert.ToDecimal(drRighe("PercSconto3")), TipoValorizzazione, 0, ImportoNonIvato, ImportoIvato, 0, 0, 0)

                Else

                    Calcola_TotaliRiga(Convert.ToString(drRighe("TipoArticolo")), Convert.ToString(drRighe("TipoRiga")), xCliente.EsenteIVA, Convert.ToDecimal(drRighe("PrezzoUnitario")), Convert.ToDecimal(drRighe("Quantita1")), Convert.ToDecimal(drRighe("PercSconto1")), Convert.ToDecimal(drRighe("PercSconto2")), Convert.ToDecimal(drRighe("PercSconto3")), TipoValorizzazione, 0, ImportoNonIvato, ImportoIvato, 0, 0, 0)

                End If


                ' Gift rows of type gCausaleRiga(2) add list price times quantity to TotOmaggio;
                ' for example, 2.50 × 3 adds 7.50. The running total is rounded to 2 decimals
                ' after every row.
                If Convert.ToChar(drRighe("TipoRiga")) = gCausaleRiga(2).TipoRiga Then
                    TotOmaggio = TotOmaggio + (Convert.ToDecimal(drRighe("PrezzoUnitario")) * Convert.ToDecimal(drRighe("Quantita1")))
                End If

                TotOmaggio = RoundCent(TotOmaggio, 2)

                ImportoIvatoConIva = Calcola_ImportoIvato(ImportoNonIvato, ImportoIvato, Convert.ToDecimal(drRighe("AliquotaIVA")), GestioneIVA)


                ' The nominal value is PrezzoUFF5 times quantity, so 1.20 × 10 gives 12.00. A
                ' missing price or quantity gives 0.
                xSQL = "SELECT PrezzoUFF5 FROM Articoli WHERE Articolo = " & Convert.ToString(drRighe("ArtID"))
                pValoreNominale = ChkNull(EseguiSQL(xSQL, True), 0)
                pValoreNominale = pValoreNominale * ChkNull(drRighe("Quantita1"), 0)
                ' The VAT summary is fed before the no-price rule zeroes the amounts, so rows with
                ' hidden prices still count in the VAT totals.
                Call Prepara_CastelletoIVA(Convert.ToDecimal(drRighe("AliquotaIVA")), ImportoNonIvato, ImportoIvato)


                ' When the CodiciIVA row exists, the new summary takes different amounts. For
                ' exempt customers it takes the full gift value on gift rows and the taxable
                ' amount on other rows. For other customers it takes the VAT-inclusive amount.
                ' Without that row, this summary leaves the row out.
                IvaLetta = DRIva.Read
                If IvaLetta Then
                    If xCliente.EsenteIVA Then
                        If Convert.ToChar(drRighe("TipoRiga")) = gCausaleRiga(2).TipoRiga Then
                            Call Prepara_CastelletoIVA_Nuovo(CShort(DRIva.Item("CodiceIva")), DRIva.Item("Descrizione").ToString, CStr(CShort(DRIva.Item("TipoIva"))), Convert.ToDecimal(DRIva.Item("Aliquota")), Convert.ToDecimal(drRighe("PrezzoUnitario")) * Convert.ToDecimal(drRighe("Quantita1")))
                        Else
                            Call Prepara_CastelletoIVA_Nuovo(CShort(DRIva.Item("CodiceIva")), DRIva.Item("Descrizione").ToString, CStr(CShort(DRIva.Item("TipoIva"))), Convert.ToDecimal(DRIva.Item("Aliquota")), ImportoNonIvato)
                        End If
                    Else
                        Call Prepara_CastelletoIVA_Nuovo(CShort(DRIva.Item("CodiceIva")), DRIva.Item("Descrizione").ToString, CStr(CShort(DRIva.Item("TipoIva"))), Convert.ToDecimal(DRIva.Item("Aliquota")), ImportoIvato)
                    End If
                End If

                'NO STAMPA PREZZI
                If Not (StampaPrezzidaDoc) Then
                    ImportoNonIvato = 0
                    ImportoIvatoConIva = 0
                    pValoreNominale = 0
                End If

                QtaTot = QtaTot + Convert.ToDecimal(drRighe("Quantita1"))
                Conta = Conta + 1

                pTotValoreNominale = pTotValoreNominale + pValoreNominale
                '-------------------------------------
                ' -----CORPO-----
                'Stampo le righe del corpo del documento

                pRighe = pRighe + 1

                If gTipoStampa = gSTAMPANTE.Intermec Then
                    'RIGA
                    Stringa = sWrite(drRighe("CodArticolo"), "A", 4) & "  "
                    ' The first discount percentage follows a shorter description only when it is
                    ' non-zero and prices are printed.
                    If Convert.ToDecimal(drRighe("PercSconto1")) <> 0 And StampaPrezzidaDoc Then
                        Stringa = Stringa & sWrite(drRighe("DesArticolo"), "A", 30) & " - " & sWrite(drRighe("PercSconto1"), "N", 2, "#0") & "% "
                    Else
                        Stringa = Stringa & sWrite(drRighe("DesArticolo"), "A", 36) & " "
                    End If

                    Stringa = Stringa & sWrite(drRighe("Quantita1"), "N", 3) & "  "
                    If StampaPrezzidaDoc Then
                        ' A non-blank gift type replaces price, amount and rate with the gift
                        ' label, padded to keep the row's width.
                        If Trim(Convert.ToString(drRighe("TipoOmaggio"))) <> "" Then
                            Stringa = Stringa & "Omaggio Tipo " & sWrite(drRighe("TipoOmaggio"), "A", 1) & Space(6)
                        Else
                            Stringa = Stringa & sWrite(drRighe("PrezzoUnitario"), "N", 7, "##0.00") & " "
                            Stringa = Stringa & sWrite(ImportoNonIvato, "N", 9, "##0.00") & " " & _
                                        sWrite(drRighe("AliquotaIVA"), "N", 2, "00")
                        End If

                    Else
                        Stringa = Stringa & Space(7) & " "
                        Stringa = Stringa & Space(9) & " "
                        Stringa = Stringa & Space(2)
                    End If
                    pCorpo = pCorpo & Stringa & vbCrLf

                    ' When the row count reaches gLungCORPO the page is closed. Two blank lines,
                    ' gPiePAGINA − 7 more, the SEGUE marker and 8 blank lines are added, then the
                    ' whole header is repeated and counting restarts at 0.
                    If pRighe = gLungCORPO Then
                        pCorpo = pCorpo & vbCrLf
                        pCorpo = pCorpo & vbCrLf
                        For II = 1 To gPiePAGINA - 7
                            pCorpo = pCorpo & vbCrLf
                        Next
                        pCorpo = pCorpo & Space(53) & "** SEGUE **" & vbCrLf
                        For II = 1 To 8
                            pCorpo = pCorpo & vbCrLf
                        Next
                        pCorpo = pCorpo & pTesta & vbCrLf
                        pRighe = 0
                    End If
                Else

                    Dim iRig As Int16 = 0

                    'pezzi per confezione dell'articolo
                    xSQL = "SELECT peso FROM Articoli WHERE Articolo = " & Convert.ToString(drRighe("ArtID"))


                    ' The peso column is read as pieces per pack, with null giving 0. For any
                    ' value other than 1 the row shows PZ with quantity times that value; for
                    ' example, 3 packs of 12 print 36.
                    iRig = ChkNull(EseguiSQL(xSQL, True), 0S)


                    If Trim(Convert.ToString(drDoc("TipoDocumento"))) = "X" Then
                        StampaPrezzidaDoc = True
                    End If

                    ' Each row starts from the full body layout, trimmed. Every placeholder that
                    ' layout may hold is then replaced below.
                    RigaDoc = pLayoutCORPO.Trim

                    ' The article code is offered in widths 8, 10, 4, 5 and 6, so each layout can
                    ' pick the column width it needs.
                    AppoStringa = sWrite(drRighe("CodArticolo"), "A", 8)
                    RigaDoc = RigaDoc.Replace("&ACOD", AppoStringa)

                    AppoStringa = sWrite(drRighe("CodArticolo"), "A", 10)
                    RigaDoc = RigaDoc.Replace("&AC10", AppoStringa)

                    AppoStringa = sWrite(drRighe("CodArticolo"), "A", 4)
                    RigaDoc = RigaDoc.Replace("&ACO4", AppoStringa)

                    AppoStringa = sWrite(drRighe("CodArticolo"), "A", 5)
                    RigaDoc = RigaDoc.Replace("&ACO5", AppoStringa)

                    AppoStringa = sWrite(drRighe("CodArticolo"), "A", 6)
                    RigaDoc = RigaDoc.Replace("&ACO6", AppoStringa)


                    AppoStringa = sWrite(drRighe("CodArticolo"), "A", 10)
                    RigaDoc = RigaDoc.Replace("&AC10", AppoStringa)


                    If iRig <> 1 Then
                        AppoStringa = sWrite(Convert.ToDecimal(drRighe("Quantita1")) * iRig, "N", 5, "####0")
                        RigaDoc = RigaDoc.Replace("&APZ", "PZ: " & AppoStringa)
                    Else
                        RigaDoc = RigaDoc.Replace("&APZ", "")
                    End If

                    ' NDEC 0 prints whole quantities. Any other value prints three decimals in
                    ' &AQT1 and two in &AQT4, so 1.5 prints as 1,500 and 1,50.
                    If Convert.ToInt16(drRighe("NDEC")) = 0 Then
                        AppoStringa = sWrite(drRighe("Quantita1"), "N", 7, "####0")
                    Else

                        AppoStringa = sWrite(drRighe("Quantita1"), "N", 7, "###0.000")
                    End If
                    RigaDoc = RigaDoc.Replace("&AQT1", AppoStringa.Replace(".", ","))

                    If Convert.ToInt16(drRighe("NDEC")) = 0 Then
                        AppoStringa = sWrite(drRighe("Quantita1"), "N", 4, "###0")
                    Else

                        AppoStringa = sWrite(drRighe("Quantita1"), "N", 4, "0.00")
                    End If
                    RigaDoc = RigaDoc.Replace("&AQT4", AppoStringa.Replace(".", ","))

                    AppoStringa = sWrite(drRighe("UM"), "A", 2)
                    RigaDoc = RigaDoc.Replace("&AUM1", AppoStringa)

                    ' The second unit's quantity follows the same rule with NDEC2: whole units
                    ' when it is 0, two decimals otherwise.
                    If Convert.ToInt16(drRighe("NDEC2")) = 0 Then
                        AppoStringa = sWrite(drRighe("Quantita2"), "N", 6, "###0")
                    Else

                        AppoStringa = sWrite(drRighe("Quantita2"), "N", 6, "##0.00")
                    End If
                    RigaDoc = RigaDoc.Replace("&AQT2", AppoStringa.Replace(".", ","))

                    AppoStringa = sWrite(drRighe("UM2"), "A", 2)
                    RigaDoc = RigaDoc.Replace("&AUM2", AppoStringa)


                    If StampaPrezzidaDoc Then
                        ' A zero price prints blank even when prices are shown.
                        If CDec(drRighe("PrezzoUnitario")) = 0 Then
                            AppoStringa = Space(6)
                        Else
                            AppoStringa = sWrite(drRighe("PrezzoUnitario"), "N", 6, "##0.00")
                        End If
                    Else
                        AppoStringa = Space(6)
                    End If

                    RigaDoc = RigaDoc.Replace("&APRE", AppoStringa.Replace(".", ","))
                    'valore nominale della riga
                    AppoStringa = sWrite(pValoreNominale, "N", 7, "###0.00")
                    RigaDoc = RigaDoc.Replace("&ATL7", AppoStringa)

                    'differenza tra valore nominale e imponibile
                    AppoStringa = sWrite(pValoreNominale - ImportoNonIvato, "N", 6, "##0.00")
                    RigaDoc = RigaDoc.Replace("&AAGGIO", AppoStringa)


                    If gTipoStampa <> gSTAMPANTE.Intermec Then
                        ' Type E turns price printing on from this row onward, because the flag is
                        ' not reset between rows.
                        If Trim(Convert.ToString(drDoc("TipoDocumento"))) = "E" Then
                            StampaPrezzidaDoc = True
                            ' When the article-notes flag is 1, Messaggio is read by article code.
                            ' A value longer than one character has the form content/pieces, printed
                            ' in &ACN and &ANB; without a "/" the pieces are blank.
                            If gNoteArticoliTelnevex = 1 Then

                                'note articolo nel formato contenuto/numero pezzi
                                xSQL = "SELECT Messaggio FROM Articoli WHERE Codice ='" & drRighe("CodArticolo").ToString.Trim.Replace("'", "''") & "'"

                                ' A missing message reads as empty and is trimmed before the
                                ' length test.
                                NoteArticoliNestle = ChkNull(EseguiSQL(xSQL, True), "")
                                NoteArticoliNestle = NoteArticoliNestle.Trim

                                If NoteArticoliNestle.Length > 1 Then

                                    ' For example, 12x100/24 gives &ACN "12x100" and &ANB "24",
                                    ' and the code column &ACON is cleared.
                                    xStrSplit = Split(NoteArticoliNestle, "/")
                                    CNA = xStrSplit(0)
                                    NBNA = If(xStrSplit.Length > 1, xStrSplit(1), "")
                                    RigaDoc = RigaDoc.Replace("&ACN", CNA)
                                    RigaDoc = RigaDoc.Replace("&ANB", NBNA)
                                    RigaDoc = RigaDoc.Replace("&ACON", "")
                                Else
                                    AppoStringa = sWrite(drRighe("CodArticolo"), "A", 8)
                                    RigaDoc = RigaDoc.Replace("&ACON", AppoStringa)
                                    RigaDoc = RigaDoc.Replace("&ACN", "")
                                    RigaDoc = RigaDoc.Replace("&ANB", "")

                                End If
                            Else
                                RigaDoc = RigaDoc.Replace("&ACN", "")
                                RigaDoc = RigaDoc.Replace("&ANB", "")

                                AppoStringa = sWrite(drRighe("CodArticolo"), "A", 8)
                                RigaDoc = RigaDoc.Replace("&ACON", AppoStringa)

                            End If

                        End If

                    End If

                    If StampaPrezzidaDoc Then

                        AppoStringa = sWrite(drRighe("DesArticolo"), "A", 35)
                        ' Each description placeholder gets the description cut or padded to its
                        ' own width. &AD15 takes 15 characters of the text padded to 18.
                        RigaDoc = RigaDoc.Replace("&AD30", AppoStringa.PadRight(30).Substring(0, 30))
                        RigaDoc = RigaDoc.Replace("&AD18", AppoStringa.PadRight(18).Substring(0, 18))
                        RigaDoc = RigaDoc.Replace("&AD15", AppoStringa.PadRight(18).Substring(0, 15))
                        RigaDoc = RigaDoc.Replace("&AD22", AppoStringa.PadRight(22).Substring(0, 22))
                        RigaDoc = RigaDoc.Replace("&AD15", AppoStringa.PadRight(18).Substring(0, 15))

                        RigaDoc = RigaDoc.Replace("&ADES", AppoStringa)

                        ' Ordinary rows are those not of type 2 (gift), 3 (goods discount), 5 or 6
                        ' (returns). They print amounts, discounts and VAT. The other four types
                        ' print a fixed label instead.
                        If Convert.ToChar(drRighe("TipoRiga")) <> gCausaleRiga(2).TipoRiga And Convert.ToChar(drRighe("TipoRiga")) <> gCausaleRiga(3).TipoRiga And Convert.ToChar(drRighe("TipoRiga")) <> gCausaleRiga(5).TipoRiga And Convert.ToChar(drRighe("TipoRiga")) <> gCausaleRiga(6).TipoRiga Then

                            ' Type X replaces the taxable amount with plain quantity times price,
                            ' without discounts. It adds this to the sum shown in the &TIM8 footer
                            ' field.
                            If Trim(Convert.ToString(drDoc("TipoDocumento"))) = "X" Then
                                ImportoNonIvato = CDec(drRighe("Quantita1")) * Convert.ToDecimal(drRighe("PrezzoUnitario"))
                                TotImportiNonIvati = TotImportiNonIvati + ImportoNonIvato
                            End If

                            ' Substitution rows, gCausaleRiga(10), print Sostit. and blank both
                            ' VAT fields.
                            If Convert.ToChar(drRighe("TipoRiga")) = gCausaleRiga(10).TipoRiga Then
                                RigaDoc = RigaDoc.Replace("&ATNE", "Sostit.")
                                RigaDoc = RigaDoc.Replace("&AIVA", " ")
                                RigaDoc = RigaDoc.Replace("&COIVA", " ")
                            Else
                                If Trim(Convert.ToString(drDoc("TipoDocumento"))) = "E" Then
                                    RigaDoc = RigaDoc.Replace("&ATNE", "Vend.")
                                Else


                                    AppoStringa = sWrite(ImportoNonIvato, "N", 9, "###0.00") 'totale merce
                                    ' A zero price leaves the goods total blank; otherwise it
                                    ' prints with a decimal comma.
                                    If CDec(drRighe("PrezzoUnitario")) = 0 Then
                                        AppoStringa = " "
                                    End If
                                    RigaDoc = RigaDoc.Replace("&ATNE", AppoStringa.Replace(".", ","))

                                End If
                            End If

                            AppoStringa = sWrite(ImportoNonIvato, "N", 7, "###0.00")
                            RigaDoc = RigaDoc.Replace("&ATN7", AppoStringa.Replace(".", ","))

                            ' &ATLO shows the VAT-inclusive amount, which is 0 when prices are
                            ' hidden.
                            AppoStringa = sWrite(ImportoIvatoConIva, "N", 9, "###0.00")
                            RigaDoc = RigaDoc.Replace("&ATLO", AppoStringa.Replace(".", ","))

                            'sconti
                            If CDec(drRighe("PercSconto1")) > 0 Or CDec(drRighe("ScontoValore")) > 0 Then
                                If gSconto1aValore = 1 Then
                                    RigaDoc = RigaDoc.Replace("&SCV", "Sc. euro:")
                                    AppoStringa = sWrite(drRighe("ScontoValore"), "N", 5, "##0.00")
                                    RigaDoc = RigaDoc.Replace("&ASCV", AppoStringa.Replace(".", ","))

                                Else
                                    RigaDoc = RigaDoc.Replace("&SC1", "Sc.1:")
                                    AppoStringa = sWrite(drRighe("PercSconto1"), "N", 6, "##0.00") & "%"
                                End If
                            Else
                                RigaDoc = RigaDoc.Replace("&SCV", "")
                                RigaDoc = RigaDoc.Replace("&SC1", "")
                                AppoStringa = Space(6)
                            End If
                            RigaDoc = RigaDoc.Replace("&ASC1", AppoStringa.Replace(".", ","))
                            RigaDoc = RigaDoc.Replace("&ASCV", AppoStringa.Replace(".", ","))


                            ' The second and third discounts print only when positive; otherwise
                            ' they print six spaces, which keeps the columns aligned.
                            If CDec(drRighe("PercSconto2")) > 0 Then
                                RigaDoc = RigaDoc.Replace("&SC2", "Sc.2:")
                                AppoStringa = sWrite(drRighe("PercSconto2"), "N", 6, "##0.00") & "%"
                            Else
                                RigaDoc = RigaDoc.Replace("&SC2", "")
                                AppoStringa = Space(6)
                            End If
                            RigaDoc = RigaDoc.Replace("&ASC2", AppoStringa.Replace(".", ","))


                            If CDec(drRighe("PercSconto3")) > 0 Then
                                RigaDoc = RigaDoc.Replace("&SC3", "Sc.3:")
                                AppoStringa = sWrite(drRighe("PercSconto3"), "N", 6, "##0.00") & "%"
                            Else
                                RigaDoc = RigaDoc.Replace("&SC3", "")
                                AppoStringa = Space(6)
                            End If
                            RigaDoc = RigaDoc.Replace("&ASC3", AppoStringa.Replace(".", ","))


                            ' Zero-price lines, and lines with no CodiciIVA row, print no VAT
                            ' code. Other lines take it from this line's CodiciIVA row.
                            If CDec(drRighe("PrezzoUnitario")) = 0 OrElse Not IvaLetta Then
                                RigaDoc = RigaDoc.Replace("&COIVA", "  ")
                            Else
                                'codice iva dal record iva appena letto
                                RigaDoc = RigaDoc.Replace("&COIVA", DRIva.Item("CodiceIva").ToString)

                            End If
                            ' The rate prints with no decimals in a 2-wide field, so 22 prints as
                            ' 22.
                            AppoStringa = sWrite(drRighe("AliquotaIVA"), "N", 2, "#0")
                            RigaDoc = RigaDoc.Replace("&AIVA", AppoStringa.Replace(".", ","))

                        Else

                            If Convert.ToChar(drRighe("TipoRiga")) = gCausaleRiga(2).TipoRiga Then
                                'RIGA OMAGGIO
                                RigaDoc = RigaDoc.Replace("&COIVA", If(IvaLetta, DRIva.Item("CodiceIva").ToString, "  "))

                                ' Article type O prints Gadget with no rate. Other gifts print
                                ' Omaggio, and show the rate only when gRecuperoIVAOmaggi is set
                                ' and the customer is not exempt.
                                If Convert.ToString(drRighe("TipoArticolo")) = "O" Then
                                    RigaDoc = RigaDoc.Replace("&AIVA", Space(2))
                                    AppoStringa = "Gadget".PadLeft(9)
                                Else
                                    If gRecuperoIVAOmaggi And Not (xCliente.EsenteIVA) Then
                                        AppoStringa = sWrite(drRighe("AliquotaIVA"), "N", 2, "#0")
                                        RigaDoc = RigaDoc.Replace("&AIVA", AppoStringa.Replace(".", ","))
                                    Else
                                        RigaDoc = RigaDoc.Replace("&AIVA", Space(2))
                                    End If
                                    AppoStringa = "Omaggio".PadLeft(9)
                                End If
                                RigaDoc = RigaDoc.Replace("&SCV", "")
                                RigaDoc = RigaDoc.Replace("&SC1", "")
                                RigaDoc = RigaDoc.Replace("&SC2", "")
                                RigaDoc = RigaDoc.Replace("&SC3", "")
                                ' The 9-wide label fills the amount columns, and its first 7
                                ' characters fill &ATN7, so "  Omaggio" gives "  Omagg".
                                RigaDoc = RigaDoc.Replace("&ATLO", AppoStringa)
                                RigaDoc = RigaDoc.Replace("&ATNE", AppoStringa)
                                RigaDoc = RigaDoc.Replace("&ATN7", AppoStringa.Substring(0, 7))
                                RigaDoc = RigaDoc.Replace("&ASCV", Space(6))
                                RigaDoc = RigaDoc.Replace("&ASC1", Space(6))
                                RigaDoc = RigaDoc.Replace("&ASC2", Space(6))
                                RigaDoc = RigaDoc.Replace("&ASC3", Space(6))
                            ElseIf Convert.ToChar(drRighe("TipoRiga")) = gCausaleRiga(3).TipoRiga Then
                                'RIGA DI STAMPA SOLO SCONTI MERCE
                                RigaDoc = RigaDoc.Replace("&SCV", "")
                                RigaDoc = RigaDoc.Replace("&SC1", "")
                                RigaDoc = RigaDoc.Replace("&SC2", "")
                                RigaDoc = RigaDoc.Replace("&SC3", "")
                                ' "Sc. merce" is already 9 characters, so padding adds nothing and
                                ' the whole label fills &ATN7.
                                AppoStringa = "Sc. merce".PadLeft(9)

                                RigaDoc = RigaDoc.Replace("&AIVA", Space(2))
                                RigaDoc = RigaDoc.Replace("&COIVA", " ")
                                RigaDoc = RigaDoc.Replace("&ATLO", AppoStringa)
                                RigaDoc = RigaDoc.Replace("&ATNE", AppoStringa)
                                RigaDoc = RigaDoc.Replace("&ATN7", AppoStringa.Substring(0, 9))
                                RigaDoc = RigaDoc.Replace("&ASCV", Space(6))
                                RigaDoc = RigaDoc.Replace("&ASC1", Space(6))
                                RigaDoc = RigaDoc.Replace("&ASC2", Space(6))
                                RigaDoc = RigaDoc.Replace("&ASC3", Space(6))

                            ElseIf Convert.ToChar(drRighe("TipoRiga")) = gCausaleRiga(6).TipoRiga Then
                                'RIGA DI STAMPA SOLO RESI
                                AppoStringa = sWrite(drRighe("AliquotaIVA"), "N", 2, "#0")
                                RigaDoc = RigaDoc.Replace("&AIVA", AppoStringa.Replace(".", ","))
                                RigaDoc = RigaDoc.Replace("&COIVA", If(IvaLetta, DRIva.Item("CodiceIva").ToString, "  "))
                                AppoStringa = "Reso ven.".PadLeft(9)

                                RigaDoc = RigaDoc.Replace("&SCV", "")
                                RigaDoc = RigaDoc.Replace("&SC1", "")
                                RigaDoc = RigaDoc.Replace("&SC2", "")
                                RigaDoc = RigaDoc.Replace("&SC3", "")
                                RigaDoc = RigaDoc.Replace("&ATLO", AppoStringa)
                                RigaDoc = RigaDoc.Replace("&ATNE", AppoStringa)
                                RigaDoc = RigaDoc.Replace("&ATN7", AppoStringa.Substring(0, 9))
                                RigaDoc = RigaDoc.Replace("&ASCV", Space(6))
                                RigaDoc = RigaDoc.Replace("&ASC1", Space(6))
                                RigaDoc = RigaDoc.Replace("&ASC2", Space(6))
                                RigaDoc = RigaDoc.Replace("&ASC3", Space(6))

                            ElseIf Convert.ToChar(drRighe("TipoRiga")) = gCausaleRiga(5).TipoRiga Then
                                'RIGA DI STAMPA SOLO RESI NON VENDIBILI
                                AppoStringa = sWrite(drRighe("AliquotaIVA"), "N", 2, "#0")
                                RigaDoc = RigaDoc.Replace("&COIVA", If(IvaLetta, DRIva.Item("CodiceIva").ToString, "  "))
                                RigaDoc = RigaDoc.Replace("&AIVA", AppoStringa.Replace(".", ","))
                                AppoStringa = "Reso n.v.".PadLeft(9)

                                RigaDoc = RigaDoc.Replace("&SCV", "")
                                RigaDoc = RigaDoc.Replace("&SC1", "")
                                RigaDoc = RigaDoc.Replace("&SC2", "")
                                RigaDoc = RigaDoc.Replace("&SC3", "")
                                RigaDoc = RigaDoc.Replace("&ATLO", AppoStringa)
                                RigaDoc = RigaDoc.Replace("&ATNE", AppoStringa)
                                RigaDoc = RigaDoc.Replace("&ATN7", AppoStringa.Substring(0, 9))
                                RigaDoc = RigaDoc.Replace("&ASCV", Space(6))
                                RigaDoc = RigaDoc.Replace("&ASC1", Space(6))
                                RigaDoc = RigaDoc.Replace("&ASC2", Space(6))
                                RigaDoc = RigaDoc.Replace("&ASC3", Space(6))

                            End If
                        End If

                    Else
                        ' Without prices a non-gift row still prints code, quantity and
                        ' description, and every amount and VAT field becomes spaces of its width.
                        If Convert.ToChar(drRighe("TipoRiga")) <> gCausaleRiga(2).TipoRiga Then
                            'riga senza prezzi

                            AppoStringa = sWrite(drRighe("DesArticolo"), "A", 35)
                            RigaDoc = RigaDoc.Replace("&AD30", AppoStringa.PadRight(30).Substring(0, 30))
                            RigaDoc = RigaDoc.Replace("&ADES", AppoStringa)
                            RigaDoc = RigaDoc.Replace("&AD18", AppoStringa.PadRight(18).Substring(0, 18))
                            RigaDoc = RigaDoc.Replace("&ATLO", Space(9))

                            RigaDoc = RigaDoc.Replace("&ATNE", Space(9))

                            RigaDoc = RigaDoc.Replace("&ATN7", Space(7))
                            RigaDoc = RigaDoc.Replace("&ASC1", Space(6))
                            RigaDoc = RigaDoc.Replace("&ASC2", Space(6))
                            RigaDoc = RigaDoc.Replace("&ASC3", Space(6))
                            RigaDoc = RigaDoc.Replace("&AIVA", Space(2))
                            RigaDoc = RigaDoc.Replace("&COIVA", Space(2))

                        Else

                            'riga omaggio senza prezzi
                            If Convert.ToString(drRighe("TipoArticolo")) = "O" Then
                                Stringa = " Gadget"
                            Else
                                Stringa = "Omaggio"
                            End If
                            AppoStringa = Convert.ToString(drRighe("DesArticolo"))
                            AppoStringa = AppoStringa.PadRight(30).Substring(0, 22)
                            AppoStringa = AppoStringa & " " & Stringa.ToUpper
                            RigaDoc = RigaDoc.Replace("&AD30", AppoStringa)

                            RigaDoc = RigaDoc.Replace("&AD18", AppoStringa.PadRight(18).Substring(0, 18))

                            AppoStringa = Convert.ToString(drRighe("DesArticolo"))
                            AppoStringa = AppoStringa.PadRight(35).Substring(0, 27)
                            AppoStringa = AppoStringa & " " & Stringa.ToUpper
                            RigaDoc = RigaDoc.Replace("&ADES", AppoStringa)

                            AppoStringa = Stringa.PadLeft(9)
                            RigaDoc = RigaDoc.Replace("&ATLO", AppoStringa)
                            RigaDoc = RigaDoc.Replace("&ATNE", AppoStringa)
                            RigaDoc = RigaDoc.Replace("&ATN7", AppoStringa.Substring(0, 7))

                            RigaDoc = RigaDoc.Replace("&ASCV", Space(6))
                            RigaDoc = RigaDoc.Replace("&ASC1", Space(6))
                            RigaDoc = RigaDoc.Replace("&ASC2", Space(6))
                            RigaDoc = RigaDoc.Replace("&ASC3", Space(6))
                            RigaDoc = RigaDoc.Replace("&AIVA", Space(2))
                            RigaDoc = RigaDoc.Replace("&COIVA", Space(2))
                        End If
                    End If

                    'lotto della riga
                    AppoStringa = sWrite(drRighe("Lotto"), "A", 15)
                    ' A non-blank lot is prefixed with "Lotto: ". A blank one leaves the 15-wide
                    ' field as it came back from sWrite.
                    If AppoStringa.Trim <> "" Then AppoStringa = "Lotto: " & AppoStringa
                    RigaDoc = RigaDoc.Replace("&ALOT", AppoStringa)
                    ' Both ends are trimmed, then a space and a line break end the row.
                    RigaDoc = RigaDoc.Trim & " " & vbCrLf
                    pCorpo = pCorpo & RigaDoc

                End If

                Finally
                    ' Runs after every row, printed or not, so each row's reader and command are
                    ' released before the next row opens new ones.
                    DRIva.Close()
                    DRIva.Dispose()
                    xCMD.Dispose()
                End Try
            Next

        End If

        ' For a receipt the receipt rows are the document heads themselves. For every other kind
        ' they come from the Incassi table, when it is loaded.
        If Tipo = pTDIncasso Then
            xTabella = "DocumentiTeste"
        Else
            xTabella = "Incassi"
        End If

        If pDS.Tables.Contains(xTabella) Then
            If pDS.Tables(xTabella).Rows.Count > 0 Then
                ' gStampaIncassi 1 or 2 prints the receipt list. Any other value only sums the
                ' amounts for the footer.
                If gStampaIncassi = 1 Or gStampaIncassi = 2 Then


                    If gTipoStampa = gSTAMPANTE.Intermec Then

                        ' If fewer than three lines are left on the page, a new page starts first.
                        ' Setting pRighe to -1 makes it 1 once the two heading lines are counted.
                        ' For example, with gLungCORPO 20 and pRighe 18, 18 + 3 = 21 > 20, so the
                        ' break happens.
                        If (pRighe + 3) > gLungCORPO And gLungCORPO > 0 Then
                            For II = pRighe To gLungCORPO
                                pCorpo = pCorpo & vbCrLf
                            Next
                            For II = 1 To gPiePAGINA - 6
                                pCorpo = pCorpo & vbCrLf
                            Next
                            pCorpo = pCorpo & Space(53) & "** SEGUE **" & vbCrLf
                            For II = 1 To 8
                                pCorpo = pCorpo & vbCrLf
                            Next
                            pCorpo = pCorpo & pTesta
                            pRighe = -1
                        End If

                        pCorpo = pCorpo & vbCrLf
                        pCorpo = pCorpo & "AG. DOC.            DATA          IMPORTO" & vbCrLf
                        pRighe = pRighe + 2
                        ImportoTotaleINCS = 0
                        For JJ = 0 To pDS.Tables(xTabella).Rows.Count - 1
                            drRighe = pDS.Tables(xTabella).Rows(JJ)
                            pCorpo = pCorpo & sWrite(gCodAgente, "A", 3) & " " & _
                            sWrite(drRighe("NumeroDocumento"), "A", 4) & "/" & _
                            ChkNull(drRighe("NumeratoreDocumento"), "") & " "
                            pCorpo = pCorpo & sWrite(Format(drRighe("DataDocumento"), "dd/MM/yyyy"), "A", 10) & " "

                            pCorpo = pCorpo & sWrite(drRighe("Importo"), "N", 10, "##0.00")
                            ' A receipt whose Importo differs from ImportoOriginale is marked IN
                            ' ACCONTO; an equal one is marked A SALDO.
                            If Convert.ToDecimal(drRighe("Importo")) <> Convert.ToDecimal(drRighe("ImportoOriginale")) Then
                                pCorpo = pCorpo & "       IN ACCONTO"
                            Else
                                pCorpo = pCorpo & "       A SALDO"
                            End If
                            pCorpo = pCorpo & vbCrLf
                            ImportoTotaleINCS = ImportoTotaleINCS + Convert.ToDecimal(drRighe("Importo"))
                            pRighe = pRighe + 1
                            ' Same page break as the article rows. The loop adds one line because
                            ' pRighe equals gLungCORPO, and counting restarts at 0 after the
                            ' repeated header.
                            If pRighe = gLungCORPO Then
                                For II = pRighe To gLungCORPO
                                    pCorpo = pCorpo & vbCrLf
                                Next
                                pCorpo = pCorpo & vbCrLf
                                pCorpo = pCorpo & vbCrLf
                                For II = 1 To gPiePAGINA - 7
                                    pCorpo = pCorpo & vbCrLf
                                Next
                                pCorpo = pCorpo & Space(53) & "** SEGUE **" & vbCrLf
                                For II = 1 To 8
                                    pCorpo = pCorpo & vbCrLf
                                Next
                                pCorpo = pCorpo & pTesta
                                pCorpo = pCorpo & vbCrLf
                                pRighe = 0
                            End If
                        Next
                    ElseIf gTipoStampa = gSTAMPANTE.RW420 Then
                        ' This printer type prefixes each line with its "! U1 RY 1" command and
                        ' ends the list with a rule and the total.
                        pCorpo = pCorpo & "! U1 RY 1 _____________________________________________________________" & vbCrLf
                        pCorpo = pCorpo & "! U1 RY 1  INCASSO Rifer.     Data          IMPORTO " & vbCrLf


                        ImportoTotaleINCS = 0
                        For JJ = 0 To pDS.Tables(xTabella).Rows.Count - 1
                            drRighe = pDS.Tables(xTabella).Rows(JJ)
                            pCorpo = pCorpo & "! U1 RY 1  " & sWrite(drRighe("NumeroDocumento"), "A", 4) & "/" & _
                                ChkNull(drRighe("NumeratoreDocumento"), "") & Space(3) & " "
                            pCorpo = pCorpo & sWrite(Format(drRighe("DataDocumento"), "dd/MM/yyyy"), "A", 10) & " "
                            pCorpo = pCorpo & sWrite(drRighe("Importo"), "N", 10, "##0.00")
                            If Convert.ToDecimal(drRighe("Importo")) <> Convert.ToDecimal(drRighe("ImportoOriginale")) Then
                                pCorpo = pCorpo & "       IN ACCONTO"
                            Else
                                pCorpo = pCorpo & "       A SALDO"
                            End If
                            pCorpo = pCorpo & " " & vbCrLf
                            ImportoTotaleINCS = ImportoTotaleINCS + Convert.ToDecimal(drRighe("Importo"))
                        Next
                        pCorpo = pCorpo & "! U1 RY 1 _____________________________________________________________" & vbCrLf
                        pCorpo = pCorpo & "! U1 RY 1 " & Space(30) & " " & sWrite(ImportoTotaleINCS, "N", 10, "##0.00") & vbCrLf
                        pCorpo = pCorpo & vbCrLf
                    ElseIf gTipoStampa = gSTAMPANTE.Custom_SPrint Then
                        ' The 40-column list shows ACC. or SALD in a 4-character column and prints
                        ' the total under the amount column.
                        pCorpo = pCorpo & "________________________________________" & vbCrLf
                        pCorpo = pCorpo & "INCASSO Rifer.  Data       Pag. IMPORTO" & vbCrLf
                        ImportoTotaleINCS = 0
                        For JJ = 0 To pDS.Tables(xTabella).Rows.Count - 1
                            drRighe = pDS.Tables(xTabella).Rows(JJ)
                            AppoStringa = ChkNull(drRighe("NumeroDocumento"), "") & "/" & _
                            ChkNull(drRighe("NumeratoreDocumento"), "")
                            pCorpo = pCorpo & sWrite(AppoStringa, "A", 15) & Space(1)
                            pCorpo = pCorpo & sWrite(Format(drRighe("DataDocumento"), "dd/MM/yyyy"), "A", 10) & Space(1)
                            If Convert.ToDecimal(drRighe("Importo")) <> Convert.ToDecimal(drRighe("ImportoOriginale")) Then
                                pCorpo = pCorpo & "ACC."
                            Else
                                pCorpo = pCorpo & "SALD"
                            End If
                            pCorpo = pCorpo & Space(1) & sWrite(drRighe("Importo"), "N", 7, "###0.00")
                            pCorpo = pCorpo & vbCrLf
                            ImportoTotaleINCS = ImportoTotaleINCS + Convert.ToDecimal(drRighe("Importo"))
                        Next
                        pCorpo = pCorpo & "________________________________________" & vbCrLf
                        pCorpo = pCorpo & Space(31) & sWrite(ImportoTotaleINCS, "N", 8, "####0.00") & vbCrLf
                        pCorpo = pCorpo & vbCrLf
                    End If
                Else
                    ' Without printing, the receipt total is still summed, because the footer uses
                    ' it.
                    ImportoTotaleINCS = 0
                    For JJ = 0 To pDS.Tables(xTabella).Rows.Count - 1
                        drRighe = pDS.Tables(xTabella).Rows(JJ)
                        ImportoTotaleINCS = ImportoTotaleINCS + Convert.ToDecimal(drRighe("Importo"))
                    Next
                End If

            End If

        End If

        '-------------------------

        If gTipoStampa = gSTAMPANTE.Intermec Then
            'completo il corpo del modulo con righe vuote
            For JJ = pRighe To gLungCORPO - 1
                ' Blank lines fill the body up to gLungCORPO so the totals start at a fixed
                ' position. Nothing is added when pRighe has already reached it.
                pCorpo = pCorpo & vbCrLf
            Next
            pCorpo = pCorpo & vbCrLf
            pCorpo = pCorpo & vbCrLf
        End If

        '..xxxxxx.....PIEDE.....xxxxxx
        Call Calcola_TotaliDoc(xCliente.TipoScontoMerce, xCliente.ScontoMerce, GestioneIVA)

        If gTipoStampa = gSTAMPANTE.Intermec Then

            ' Totals are multiplied by xSegno, so 150.00 with a sign of -1 prints as -150.00.
            pCorpo = pCorpo & sWrite(xCliente.DesPagamento, "A", 30) & " " & _
                     sWrite(QtaTot, "N", 12, "#,##0") & " " & _
                     sWrite(pTOTALE * xSegno, "N", 19, "#,##0.00")
            pCorpo = pCorpo & vbCrLf


            pCorpo = pCorpo & vbCrLf


            If StampaPrezzidaDoc Then
                pCorpo = pCorpo & sWrite(ImportoTotaleINCS, "N", 17, "#,##0.00") & " "
                ' With the document paid, the paid column shows the document total, and the
                ' collected total adds pImportoDocIncassato to the receipts. Otherwise the paid
                ' column is 0.
                If pDocIncassato Then
                    pCorpo = pCorpo & sWrite(pTOTALE * xSegno, "N", 22, "#,##0.00") & " "
                    pCorpo = pCorpo & sWrite(ImportoTotaleINCS + pImportoDocIncassato, "N", 22, "#,##0.00")
                Else
                    pCorpo = pCorpo & sWrite(0, "N", 22, "#,##0.00") & " "
                    pCorpo = pCorpo & sWrite(ImportoTotaleINCS, "N", 22, "#,##0.00")

                End If
            Else
                pCorpo = pCorpo & Space(17) & " "
                pCorpo = pCorpo & Space(22) & " "
                pCorpo = pCorpo & Space(22)
            End If


            pCorpo = pCorpo & vbCrLf


            ' Receipts print Incasso. Other documents print a delivery text when the sign is
            ' positive and a return text otherwise.
            If Tipo = pTDIncasso Then
                pCorpo = pCorpo & "                Incasso"
            Else
                If xSegno > 0 Then
                    pCorpo = pCorpo & "                Bolla Consegna segue Fattura"
                Else
                    pCorpo = pCorpo & "                Reso da Cliente segue Nota di Accredito"
                End If
            End If
            pCorpo = pCorpo & " " & vbCrLf


            pCorpo = pCorpo & " " & vbCrLf

        Else

            ' For type E the three footer lines come from the OCR customer data loaded earlier
            ' with the supplier code.
            If Trim(Convert.ToString(drDoc("TipoDocumento"))) = "E" Then
                pPiede = pPiede.Replace("&NC1", "Merce cons. in N./C. " & xClienteOCR.RigaI.Trim)
                pPiede = pPiede.Replace("&NC2", xClienteOCR.RigaII.Trim)
                pPiede = pPiede.Replace("&NC3", xClienteOCR.RigaIII.Trim)
            End If

            If StampaPrezzidaDoc Then

                'castelletto IVA
                For JJ = 0 To pIVA.GetUpperBound(0)
                    If JJ <= pNumIVA - 1 Then
                        Totale = RoundCent((pImponibiliIVA(JJ) * pIVA(JJ)) / 100, 2)
                        Stringa3 = sWrite(pIVA(JJ), "N", 7, "###0.00")
                        Stringa = sWrite(pImponibiliIVA(JJ), "N", 7, "###0.00")
                        Stringa2 = sWrite(Totale, "N", 7, "###0.00")
                    Else
                        Stringa3 = sWrite("-", "N", 7)
                        Stringa = sWrite("-", "N", 7)
                        Stringa2 = sWrite("-", "N", 7)
                    End If

                    ' For an exempt customer, the first slot's rate label becomes the exemption
                    ' text. Otherwise the two branches fill the same placeholders in the same way.
                    If xCliente.EsenteIVA Then
                        If JJ = 0 Then
                            pPiede = pPiede.Replace("&CIVAA" & Convert.ToString(JJ + 1), "Es. Art. 41")
                        Else
                            pPiede = pPiede.Replace("&CIVAA" & Convert.ToString(JJ + 1), Stringa3)
                        End If
                        pPiede = pPiede.Replace("&CIVAI" & Convert.ToString(JJ + 1), Stringa)
                        pPiede = pPiede.Replace("&CIVAT" & Convert.ToString(JJ + 1), Stringa2)

                        pPiede = pPiede.Replace("&ALIVA" & Convert.ToString(JJ + 1), sWrite(TabIVA(JJ).AliquotaIVA, "N", 7, "###0.00", True))

                        ' A TabIVA code of 0 puts the text &SALTARIGA in place of the code
                        ' placeholder.
                        If TabIVA(JJ).CodiceIVA = 0 Then
                            pPiede = pPiede.Replace("&COIVA" & Convert.ToString(JJ + 1), "&SALTARIGA")
                        Else
                            pPiede = pPiede.Replace("&COIVA" & Convert.ToString(JJ + 1), sWrite(TabIVA(JJ).CodiceIVA, "N", 3, "##0", True))
                        End If


                        pPiede = pPiede.Replace("&IMIVA" & Convert.ToString(JJ + 1), sWrite(TabIVA(JJ).ImponibileIVA, "N", 7, "###0.00", True))
                        pPiede = pPiede.Replace("&TOIVA" & Convert.ToString(JJ + 1), sWrite(TabIVA(JJ).ImpostaIVA, "N", 7, "###0.00", True))
                        pPiede = pPiede.Replace("&DEIVA" & Convert.ToString(JJ + 1), sWrite(TabIVA(JJ).DescrizioneIVA, "A", 15, ""))
                    Else
                        pPiede = pPiede.Replace("&CIVAA" & Convert.ToString(JJ + 1), Stringa3)
                        pPiede = pPiede.Replace("&CIVAI" & Convert.ToString(JJ + 1), Stringa)
                        pPiede = pPiede.Replace("&CIVAT" & Convert.ToString(JJ + 1), Stringa2)

                        pPiede = pPiede.Replace("&ALIVA" & Convert.ToString(JJ + 1), sWrite(TabIVA(JJ).AliquotaIVA, "N", 7, "###0.00", True))

                        If TabIVA(JJ).CodiceIVA = 0 Then
                            pPiede = pPiede.Replace("&COIVA" & Convert.ToString(JJ + 1), "&SALTARIGA")
                        Else
                            pPiede = pPiede.Replace("&COIVA" & Convert.ToString(JJ + 1), sWrite(TabIVA(JJ).CodiceIVA, "N", 3, "##0", True))
                        End If


                        pPiede = pPiede.Replace("&IMIVA" & Convert.ToString(JJ + 1), sWrite(TabIVA(JJ).ImponibileIVA, "N", 7, "###0.00", True))
                        pPiede = pPiede.Replace("&TOIVA" & Convert.ToString(JJ + 1), sWrite(TabIVA(JJ).ImpostaIVA, "N", 7, "###0.00", True))
                        pPiede = pPiede.Replace("&DEIVA" & Convert.ToString(JJ + 1), sWrite(TabIVA(JJ).DescrizioneIVA, "A", 15, ""))
                    End If
                Next

                ' &TIMP and &TDOC add the gift value back, while &TAPG and &TAP8 do not. For
                ' example, pTOTALE 120.00 with TotOmaggio 7.50 prints 127.50 and 120.00.
                pPiede = pPiede.Replace("&TIMP", sWrite(pTotImportoNonIvato + TotOmaggio, "N", 22, "#,##0.00"))
                pPiede = pPiede.Replace("&TOMA", sWrite(TotOmaggio, "N", 22, "#,##0.00"))

                ' Type X shows its own undiscounted sum in a 12-wide field. Other kinds show
                ' pTotImportoNonIvato in an 8-wide field.
                If Trim(Convert.ToString(drDoc("TipoDocumento"))) = "X" Then
                    pPiede = pPiede.Replace("&TIM8", sWrite(TotImportiNonIvati, "N", 12, "#,##0.00"))
                Else
                    pPiede = pPiede.Replace("&TIM8", sWrite(pTotImportoNonIvato, "N", 8, "#,##0.00"))
                End If

                pPiede = pPiede.Replace("&TIVA", sWrite(pTotImposta, "N", 22, "#,##0.00"))
                pPiede = pPiede.Replace("&TIV8", sWrite(pTotImposta, "N", 8, "#,##0.00"))


                ' The customer's goods discount percentage prints only when it is positive.
                If xCliente.ScontoMerce > 0 Then
                    pPiede = pPiede.Replace("&TPSM", "Sconto merce" & sWrite(xCliente.ScontoMerce, "N", 9, "##0.00") & "%")
                Else
                    pPiede = pPiede.Replace("&TPSM", "")
                End If

                pPiede = pPiede.Replace("&TDOC", sWrite((pTOTALE + TotOmaggio) * xSegno, "N", 22, "#,##0.00"))
                pPiede = pPiede.Replace("&TDO8", sWrite((pTOTALE + TotOmaggio) * xSegno, "N", 8, "#,##0.00"))
                pPiede = pPiede.Replace("&TAPG", sWrite(pTOTALE * xSegno, "N", 22, "#,##0.00"))
                pPiede = pPiede.Replace("&TAP8", sWrite(pTOTALE * xSegno, "N", 8, "#,##0.00"))
                If pDocIncassato Then
                    pPiede = pPiede.Replace("&TINC", sWrite(ImportoTotaleINCS + pImportoDocIncassato, "N", 22, "#,##0.00"))
                    pPiede = pPiede.Replace("&TIN8", sWrite(ImportoTotaleINCS + pImportoDocIncassato, "N", 8, "#,##0.00"))
                Else
                    pPiede = pPiede.Replace("&TINC", sWrite(ImportoTotaleINCS, "N", 22, "#,##0.00"))
                    pPiede = pPiede.Replace("&TIN8", sWrite(ImportoTotaleINCS, "N", 8, "#,##0.00"))
                End If

                ' The 7-wide fields split the collected total into the document part, the receipts
                ' part and their sum.
                pPiede = pPiede.Replace("&TDI7", sWrite(pImportoDocIncassato, "N", 7, "###0.00"))
                pPiede = pPiede.Replace("&TSI7", sWrite(ImportoTotaleINCS, "N", 7, "###0.00"))
                pPiede = pPiede.Replace("&TDSI7", sWrite(ImportoTotaleINCS + pImportoDocIncassato, "N", 7, "###0.00"))
                If pDocIncassato Then
                    pPiede = pPiede.Replace("&DIN7", "PAGATO ")
                    pPiede = pPiede.Replace("&DESDI7", "A Saldo   ")
                Else
                    pPiede = pPiede.Replace("&DIN7", "SOSPESO")
                    pPiede = pPiede.Replace("&DESDI7", "In Acconto")
                End If

                ' &TOTA6 is total nominal value minus total taxable amount, the footer counterpart
                ' of each row's &AAGGIO.
                pPiede = pPiede.Replace("&TOTL7", sWrite(pTotValoreNominale, "N", 7, "###0.00"))
                pPiede = pPiede.Replace("&TOTA6", sWrite(pTotValoreNominale - pTotImportoNonIvato, "N", 6, "##0.00"))
                pPiede = pPiede.Replace("&TOTN7", sWrite(pTotImportoNonIvato, "N", 7, "###0.00"))


            Else
                ' With prices hidden, price fields are emptied or filled with spaces of their
                ' printed widths.
                pPiede = pPiede.Replace("&TIMP", "")
                pPiede = pPiede.Replace("&TOMA", "")
                pPiede = pPiede.Replace("&TIM8", "")
                pPiede = pPiede.Replace("&TIVA", "")
                pPiede = pPiede.Replace("&TIV8", "")
                pPiede = pPiede.Replace("&TPSM", "")
                pPiede = pPiede.Replace("&TDOC", "")
                pPiede = pPiede.Replace("&TDO8", "")
                pPiede = pPiede.Replace("&TINC", "")
                pPiede = pPiede.Replace("&TIN8", "")

                pPiede = pPiede.Replace("&TDI7", Space(7))
                pPiede = pPiede.Replace("&TSI7", Space(7))
                pPiede = pPiede.Replace("&TDSI7", Space(7))
                pPiede = pPiede.Replace("&DIN7", Space(7))
                pPiede = pPiede.Replace("&DESDI7", Space(10))
                pPiede = pPiede.Replace("&TOTL7", Space(7))
                pPiede = pPiede.Replace("&TOTA6", Space(6))
                pPiede = pPiede.Replace("&TOTN7", Space(7))

            End If


            ' &TOTR shows Conta, which for a statement includes the extra remainder lines.
            pPiede = pPiede.Replace("&TOTR", sWrite(Conta, "N", 4, "###0"))

            ' &TOTQTA prints three decimals and &TOTQT5 prints whole units.
            pPiede = pPiede.Replace("&TOTQTA", sWrite(QtaTot, "N", 8, "###0.000"))
            pPiede = pPiede.Replace("&TOTQT5", sWrite(QtaTot, "N", 5, "####0"))

            ' The agent fields are filled again in the footer, with the same rule on "000" used
            ' for the header.
            If gCodAgenteSostitutivo <> "000" Then
                pPiede = pPiede.Replace("&AAGE", gCodAgenteSostitutivo.Trim)
                pPiede = pPiede.Replace("&ARAG", gDesAgenteSostitutivo.Trim)
                pPiede = pPiede.Replace("&AR15", gDesAgenteSostitutivo.PadRight(15).Substring(0, 15))

            Else
                pPiede = pPiede.Replace("&AAGE", gCodAgente.Trim)
                pPiede = pPiede.Replace("&ARAG", gAgenteRagSociale.Trim)
                pPiede = pPiede.Replace("&AR15", gAgenteRagSociale.PadRight(15).Substring(0, 15))

            End If
            pPiede = pPiede.Replace("&TCAM", gTargaCamion)
        End If


        'sequenze di controllo della stampante Intermec
        If gTipoStampa = gSTAMPANTE.Intermec Then
            ' For this printer type the body is wrapped in control sequences and trailing blank
            ' lines; the header and footer strings are not wrapped here.
            pCorpo = Chr(27) & "@" & Chr(27) & Chr(15) & pCorpo & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & Chr(27) & Chr(1) & vbCrLf & " "
        End If


        ' The last command created, if any, is disposed here. In the row loop each command was
        ' already disposed in its Finally block.
        If Not xCMD Is Nothing Then
            xCMD.Dispose()
        End If

        ' The function returns True whenever it reaches the end. Failures surface as exceptions,
        ' not as False.
        Compila_ModuloBianco = True

    End Function


End Module
