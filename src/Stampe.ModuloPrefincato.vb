' Builds the printable text of one document on a pre-printed form by filling `&`-prefixed
' placeholder tokens in three templates: the header (`pTesta`), the body row template
' (`pLayoutCORPO`) and the footer (`pPiede`). Header data comes from row 0 of `DocumentiTeste` and
' from the customer loaded into a `clCliente`. A first pass over the rows estimates the total
' printed lines (`cnt2`) so the page count can be known. One of three body branches then appends
' lines to `pCorpo` and advances the shared `pRighe` counter: a single payment line, a list of
' open documents, or the priced document rows. Whenever a page fills, the code pads it, emits a
' footer through `CompilaPIEDE_ModuloPrefincato` and repeats the header. At the end it pads the
' last page, adds optional consignee and payment blocks, computes totals and the page count, and
' writes the closing footer.
Imports InTheHand.Net
Imports CompressVB.IO
Imports CompressVB.Archiving
Imports System.Data.SqlServerCe
Partial Module Stampe

    ''' <summary>
    ''' `Tipo` selects the branch: `pTDIncasso` prints one payment line, `pTDSospeso` lists the rows
    ''' of `DocumentiTeste`, and anything else prints `DocumentiRighe`. `Cliente` is used only in
    ''' the query for collected amounts on cancelled documents in the `pTDSospeso` branch. The
    ''' function relies on `pDS` and the layout globals already being loaded. `pRighe` is
    ''' incremented but never reset here, so the count starts from whatever value it has on entry.
    ''' The only exit is the final `Return True`.
    ''' </summary>
    Private Function Compila_ModuloPrefincato(ByVal Tipo As String, ByVal Documento As Long, Optional ByVal Cliente As Integer = 0) As Boolean
        ' `cnt2` accumulates the estimated number of printed lines for the whole document and
        ' feeds the page count near the end, while `cnt` is the loop index.
        Dim cnt As Integer, cnt2 As Integer
        Dim OLDTipoRiga As String = ""
        Dim wRigaDes As String = ""
        Dim wDesCausale As String
        Dim wApp As String, wApp2 As String, wApp3 As String
        Dim wApp4() As String
        Dim wSconto1 As String, wSconto2 As String, wSconto3 As String
        Dim wRigaStampa As String
        Dim wSQL As String
        Dim strSql As String
        ' Stays `True` when the consignee block must be printed at the foot of the body. It
        ' becomes `False` when the header template itself has the `&NC1` slot and receives the
        ' consignee lines there.
        Dim wStampaConsCCT As Boolean = True
        Dim CliCessato As clCliente
        ' Stays 0 while page breaks call `CompilaPIEDE_ModuloPrefincato`. It only gets its real
        ' value from `cnt2` just before the last footer.
        Dim wContPagine As Integer
        ' Number of physical lines the current row will take on the page: 1, plus the extra price
        ' lines, plus one for each discount or lot continuation and for a group heading.
        Dim wTipoRIGHEDizionario As Integer
        Dim drDocumenti As DataRow, drDocumentiCNT As DataRow
        Dim wImporto As Decimal, WImponibile As Decimal, Imposta As Decimal
        Dim wImportoIncassato As Decimal
        Dim wCounter As Integer
        Dim wTotImportoDoc As Decimal
        Dim wTotColliDoc As Integer
        Dim WTotArticoliVenduti As Decimal
        ' Lines reserved for the consignee block at the foot of the body: 3 when it is printed
        ' there, otherwise 0.
        Dim wpDettaglio As Integer
        Dim ObjDoc As clDocumento
        ' Body lines available per page. A value of 0 or less turns off all page breaking, because
        ' every break test also requires `wLungCorpo > 0`.
        Dim wLungCorpo As Int16
        ' Page sequence number inside the document. It starts at 1, grows at each page break, and
        ' is passed to the footer and to `CalcolaStringaOCR`.
        Dim wProgressivoDocumento As Integer
        ' Flags for continuation lines still owed by the current row: one for the lot, one for the
        ' second discount and one for the third. The loop after the main row prints a line for
        ' each flag still set.
        Dim RigaSCROLotto As Boolean, RigaSCROphe As Boolean, RigaSCROMM As Boolean

        wTotImportoDoc = 0
        ' Two customer objects are kept apart. `CliCessato` holds the document's own customer,
        ' while `CliCessati` is filled through `GetDati_CCT` with the customer the goods are
        ' consigned for.
        CliCessato = New clCliente
        ObjDoc = Nothing
        Dim CliCessati As New clCliente
        Dim cliente_CCT As Integer = 0

        wLungCorpo = gLungCORPO
        ' Documents of type X use their own body length, `gLungCORPOXE`, instead of `gLungCORPO`.
        If Tipo = "X" Then wLungCorpo = gLungCORPOXE
        ' The templates are copied fresh on every call, so placeholders replaced for one document
        ' never leak into the next, and the body buffer starts empty.
        pTesta = pLayoutTESTA
        pCorpo = ""
        pPiede = pLayoutPIEDE

        ' Only row 0 feeds the header, even in the `pTDSospeso` branch, where the same table holds
        ' several documents.
        drDocumenti = pDS.Tables("DocumentiTeste").Rows(0)
        ' A null customer gives ID 0. The two clears run before the loads, so an ID of 0 leaves
        ' the customer fields blank rather than carrying over old data.
        CliCessato.CliID = Main.ChkNull(drDocumenti("Cliente"), 0D)
        CliCessato.ClearDatiGENERALI()
        CliCessato.ClearDatiCONTABILI()
        If CliCessato.CliID > 0 Then
            CliCessato.GetDatiGenerali()
            CliCessato.GetDatiContabili()
        End If

        '-------------------------------------------------
        'VERIFICO SE C DA STAMPARE IL PREZZO E LO SCONTO
        '-------------------------------------------------
        Dim wStampaPrezzi As Boolean
        ' The document types at positions 10 and 1 of `gTipoDocumento` never print prices. For the
        ' others, the customer's `NoPrzDoc` flag decides, and a null result defaults to `True` and
        ' is negated, so a missing flag also hides prices.
        If Tipo = gTipoDocumento(10).Sigla Or Tipo = gTipoDocumento(1).Sigla Then
            wStampaPrezzi = False
        Else
            wStampaPrezzi = Not Main.ChkNull(Main.EseguiSQL("SELECT NoPrzDoc FROM ClientiAltro WHERE Cliente = " & CliCessato.CliID, True), True)
        End If


        Dim wSegnoValore As Int16
        ' Payments, open-document lists and type 10 use a fixed sign of 1 and leave `ObjDoc` as
        ' `Nothing`. Every other type builds a `clDocumento` from the header's `TipoDocumento`,
        ' takes its sign, and may further switch price printing off.
        If Tipo = pTDIncasso Or Tipo = pTDSospeso Then
            wSegnoValore = 1
        ElseIf Tipo = gTipoDocumento(10).Sigla Then
            wSegnoValore = 1
        Else
            ObjDoc = New clDocumento(Convert.ToString(drDocumenti("TipoDocumento")))
            wSegnoValore = ObjDoc.pSegnoValore

            If ObjDoc.pStampaPrezzi = False Then wStampaPrezzi = False

        End If

        Dim wTipoValorizzazione As String
        Dim wGestioneIVA As Boolean

        ' With no `clDocumento` the row calculations receive an empty valuation type and VAT
        ' handling turned off.
        If (ObjDoc Is Nothing) Then
            wTipoValorizzazione = ""
            wGestioneIVA = False
        Else
            wTipoValorizzazione = ObjDoc.pTipoValorizzazione
            wGestioneIVA = ObjDoc.pGestioneIVA
        End If

        ' `String.Replace` changes every occurrence of a token, and a token missing from the
        ' template is simply left alone. This lets one routine serve several form layouts.
        If Tipo = pTDIncasso Then
            pTesta = pTesta.Replace("&DTINC", Format(Main.ChkNull(drDocumenti("DataIncasso"), Today()), "dd/MM/yyyy"))
            ' The payment number is rendered 7 characters wide with the `sWrite` numeric format
            ' `######0`.
            wApp = sWrite(Main.ChkNull(drDocumenti("Incasso"), 0D), "N", 7, "######0")
            pTesta = pTesta.Replace("&NINC", wApp)
            pTesta = pTesta.Replace("&TIPO", "INCASSO ")
        ElseIf Tipo = pTDSospeso Then
            pTesta = pTesta.Replace("&DDOC", Format(gDataDocumenti, "dd/MM/yyyy"))
            pTesta = pTesta.Replace("&TIPO", "SOSPESI")
            ' A substitute agent overrides the regular agent whenever `gCodAgenteSostitutivo` is
            ' not "000". The same rule is repeated for ordinary documents further down.
            If gCodAgenteSostitutivo <> "000" Then
                pTesta = pTesta.Replace("&AAGE", gCodAgenteSostitutivo.Trim)
                pTesta = pTesta.Replace("&AR25", gDesAgenteSostitutivo.Trim)
            Else
                pTesta = pTesta.Replace("&AAGE", gCodAgente.Trim)
                pTesta = pTesta.Replace("&AR25", gAgenteRagSociale.Trim)
            End If
            ' The truck plate is forced to exactly 16 characters: a 7-character plate gets 9
            ' trailing spaces, and a longer one is cut at 16.
            pTesta = pTesta.Replace("&TCAM", gTargaCamion.Trim.PadRight(16).Substring(0, 16))
        Else
            ' The same `DataDocumento` value fills both the date and the time slot. When it is
            ' null, the date falls back to `gDataDocumenti` and the time to the current clock.
            pTesta = pTesta.Replace("&DDOC", Format(Main.ChkNull(drDocumenti("DataDocumento"), gDataDocumenti), "dd/MM/yyyy"))
            pTesta = pTesta.Replace("&HDOC", Format(Main.ChkNull(drDocumenti("DataDocumento"), Now()), "HH:mm"))

            ' A non-empty numerator is passed through `AggiungiZeri` with width 3 before going
            ' into `&NTER`. An empty one is left empty.
            wApp = Main.ChkNull(drDocumenti("NumeratoreDocumento"), "")
            If wApp <> "" Then
                wApp = AggiungiZeri(3, Trim(wApp))
            End If

            pTesta = pTesta.Replace("&NTER", wApp)

            ' For E and O documents, `&NDOC` is the numerator at width 3 joined directly to the
            ' number at width 7. Other types put only the number, in a 7-wide numeric field, and
            ' use a 2-wide numerator in `&N1DOC`.
            If Trim(Convert.ToString(drDocumenti("TipoDocumento"))) = "E" Or Trim(Convert.ToString(drDocumenti("TipoDocumento"))) = "O" Then
                wApp = AggiungiZeri(3, Trim(Main.ChkNull(drDocumenti("NumeratoreDocumento"), ""))) & AggiungiZeri(7, Main.ChkNull(drDocumenti("NumeroDocumento"), ""))

                pTesta = pTesta.Replace("&NDOC", wApp)

                wApp = Main.ChkNull(drDocumenti("NumeratoreDocumento"), "")
                If wApp <> "" Then
                    wApp = AggiungiZeri(3, Trim(wApp))
                End If
                pTesta = pTesta.Replace("&N1DOC", wApp)
            Else

                ' The number is converted to `Int32` first, so the `######0` format prints no
                ' decimals.
                wApp = sWrite(Convert.ToInt32(Main.ChkNull(drDocumenti("NumeroDocumento"), 0D)), "N", 7, "######0")
                pTesta = pTesta.Replace("&NDOC", wApp)

                wApp = sWrite(Main.ChkNull(drDocumenti("NumeratoreDocumento"), ""), "A", 2)
                pTesta = pTesta.Replace("&N1DOC", wApp)
            End If
            '-----

            wApp = sWrite((CliCessato.DesPagamento), "A", 15)

            pTesta = pTesta.Replace("&TPAG", wApp)

            ' Collection status is driven by `Incassato`: `True` prints "PAGATO", while `False` or
            ' null prints "SOSPESO", both padded to 15.
            wApp = If(Main.ChkNull(drDocumenti("Incassato"), False) = True, sWrite("PAGATO", "A", 15), sWrite("SOSPESO", "A", 15))
            pTesta = pTesta.Replace("&DINC", wApp)
            '-----

            pTesta = pTesta.Replace("&DCON", Format(Main.ChkNull(drDocumenti("DataConsegna"), Today()), "dd/MM/yyyy"))
            ' Delivery date is offered in two layouts, `dd/MM/yyyy` for `&DCON` and `dd/MM/yy` for
            ' `&DC8`. Both default to today when the value is null.
            pTesta = pTesta.Replace("&DC8", Format(Main.ChkNull(drDocumenti("DataConsegna"), Today()), "dd/MM/yy"))


            If gCodAgenteSostitutivo <> "000" Then
                pTesta = pTesta.Replace("&AAGE", gCodAgenteSostitutivo.Trim)
                pTesta = pTesta.Replace("&AR25", gDesAgenteSostitutivo.Trim)
            Else
                pTesta = pTesta.Replace("&AAGE", gCodAgente.Trim)
                pTesta = pTesta.Replace("&AR25", gAgenteRagSociale.Trim)
            End If
            pTesta = pTesta.Replace("&TCAM", gTargaCamion.Trim.PadRight(16).Substring(0, 16))

            ' Maps the document type letter to an 8–10 character label. A letter not listed here
            ' leaves `&TIPO` in the header untouched.
            Select Case Trim(Convert.ToString(drDocumenti("TipoDocumento")))
                Case "B"
                    pTesta = pTesta.Replace("&TIPO", "DDT VAL.")
                Case "E"
                    pTesta = pTesta.Replace("&TIPO", "DDT N/C ")
                Case "F"
                    pTesta = pTesta.Replace("&TIPO", "FATTURA ")
                Case "S"
                    pTesta = pTesta.Replace("&TIPO", "DDT Q.TA")
                Case "R"
                    pTesta = pTesta.Replace("&TIPO", "RESO    ")
                Case "O"
                    pTesta = pTesta.Replace("&TIPO", "ORD. N/C")
                Case "D", "P"
                    pTesta = pTesta.Replace("&TIPO", "ORDINE  ")
                Case "C"
                    pTesta = pTesta.Replace("&TIPO", "RIORDINO")
                Case "X"
                    pTesta = pTesta.Replace("&TIPO", "BOLLA XE")
                Case "M"
                    pTesta = pTesta.Replace("&TIPO", "TRASF.MERC")
                Case "G"
                    pTesta = pTesta.Replace("&TIPO", "INVENT. ")
                Case "N"
                    pTesta = pTesta.Replace("&TIPO", "NOTA ACC.")
            End Select
        End If
        ' Only for the document type at position 12 of `gTipoDocumento`. The optional
        ' `DocumentiTesteAltro` table gives the direction, the movement reason and the exchange
        ' agent. When the table is absent, each slot is blanked with spaces of its field width.
        If Tipo = gTipoDocumento(12).Sigla Then
            If pDS.Tables.Contains("DocumentiTesteAltro") Then
                Dim drTestaAltro As DataRow = pDS.Tables("DocumentiTesteAltro").Rows(0)
                ' Segno "-" prints "SCARICO A:", and any other value, null included, prints
                ' "CARICO DA:".
                If Main.ChkNull(drTestaAltro("Segno"), "") = "-" Then
                    wApp = "SCARICO A:"
                Else
                    wApp = "CARICO DA:"
                End If
                pTesta = pTesta.Replace("&SEGNOMM", wApp)

                wApp = sWrite(Main.ChkNull(drTestaAltro("CausaleMMDes"), ""), "A", 30)
                pTesta = pTesta.Replace("&CMM", wApp)

                ' A missing agent, empty or "0", prints blank. Any other code is left-padded with
                ' zeros to 3, so "7" becomes "007".
                wApp = Main.ChkNull(drTestaAltro("AgenteScambio"), "0")
                If wApp = "" Or wApp = "0" Then
                    wApp = ""
                Else
                    wApp = wApp.PadLeft(3, "0"c)
                End If
                pTesta = pTesta.Replace("&AGECSC", wApp)
                wApp = sWrite(Main.ChkNull(drTestaAltro("AgenteDes"), ""), "A", 30)
                pTesta = pTesta.Replace("&AGEDSC", wApp)
                drTestaAltro = Nothing
            Else
                pTesta = pTesta.Replace("&SEGNOMM", Space(7))
                pTesta = pTesta.Replace("&CMM", Space(30))
                pTesta = pTesta.Replace("&AGECSC", Space(3))
                pTesta = pTesta.Replace("&AGEDSC", Space(30))
            End If
        End If


        'cliente cedente e destinatario
        'SE UN CLIENTE E INTESTATO X CONTO DI UN ALTRO CLIENTE
        'IL CAMPO CliCessato.Codice contiene il codice del Cliente Vero
        'valorizziamo il client vero
        Dim DESTListSplit() As String = Split(CliCessato.Codice.Trim, "/")
        ' The customer code has the form "code/destination". Part 0 goes to `&CODI`, and a
        ' destination part of "0" prints "IDEM" in place of the destination name. For example,
        ' "1234567/0" gives code "1234567" and "IDEM". An empty code prints a single space.
        If (CliCessato.Codice.Trim = "") Then
            wApp = " "
        Else
            If DESTListSplit(1).Trim = "0" Then
                wApp = sWrite("IDEM", "A", 30)
            Else
                wApp = sWrite((CliCessato.DESTRagSoc.Trim), "A", 30)
            End If
        End If

        pTesta = pTesta.Replace("&RSO1", wApp)

        wApp = sWrite((CliCessato.DESTIndirizzo.Trim), "A", 20)
        pTesta = pTesta.Replace("&INDI", wApp)

        wApp = sWrite((CliCessato.DESTCap.Trim), "A", 5)
        pTesta = pTesta.Replace("&CAPE", wApp)

        wApp = sWrite((CliCessato.DESTLocalita.Trim), "A", 40)
        pTesta = pTesta.Replace("&LOCA", wApp)

        wApp = sWrite((CliCessato.DESTComune.Trim), "A", 15)
        pTesta = pTesta.Replace("&COMU", wApp)

        wApp = sWrite((CliCessato.DESTProvincia.Trim), "A", 2)
        ' Province codes are wrapped in brackets only when not blank: "MI" becomes "(MI)", and an
        ' empty value stays empty.
        If (wApp.Trim <> "") Then
            wApp = "(" + wApp + ")"
        End If
        pTesta = pTesta.Replace("&PROV", wApp)

        ' These three slots are always cleared, so they never print on this form.
        pTesta = pTesta.Replace("&TPE", "")
        pTesta = pTesta.Replace("&RSO2", "")
        pTesta = pTesta.Replace("&PIVA", "")

        ' A new customer leaves 35 blanks in the company-name slot. A known customer gets its
        ' `RagSoc` in a 50-wide field.
        If (CliCessato.Nuovo) Then
            wApp = Space(35)
        Else
            wApp = sWrite(Trim(CliCessato.RagSoc), "A", 50)
        End If

        '-------------------------------------------------------
        ' NUOVO FORMATO DEL CODICE FINALE DI 7 CARATTERI
        '-------------------------------------------------------
        If (CliCessato.Codice.Trim = "") Then
            pTesta = pTesta.Replace("&CODI", " ")
        Else
            pTesta = pTesta.Replace("&CODI", DESTListSplit(0))
        End If
        pTesta = pTesta.Replace("&FRS1", wApp)

        wApp = sWrite(Trim(CliCessato.CFParIVA), "A", 16)
        pTesta = pTesta.Replace("&FCFI", wApp)

        wApp = sWrite(Trim(CliCessato.NomeEsercizio), "A", 35)
        pTesta = pTesta.Replace("&FRS2", wApp)

        wApp = sWrite(Trim(CliCessato.Indirizzo), "A", 20)
        pTesta = pTesta.Replace("&FIND", wApp)

        wApp = sWrite(Trim(CliCessato.Cap), "A", 5)
        pTesta = pTesta.Replace("&FCAP", wApp)

        wApp = sWrite(Trim(CliCessato.Localita), "A", 30)
        pTesta = pTesta.Replace("&FLOC", wApp)

        wApp = sWrite(Trim(CliCessato.Comune), "A", 15)
        pTesta = pTesta.Replace("&FCOM", wApp)

        wApp = sWrite(Trim(CliCessato.Provincia), "A", 2)
        If (wApp.Trim <> "") Then
            wApp = "(" + wApp + ")"
        End If
        pTesta = pTesta.Replace("&FPRO", wApp)

        ' `&FCOD` receives the whole trimmed code, destination suffix included, unlike `&CODI`.
        pTesta = pTesta.Replace("&FCOD", Trim(CliCessato.Codice))

        'Gestione codice cliente cumulativo articoli

        If Tipo <> pTDSospeso Then

            ' The consignee is read from `CodiceFornitore` of the first row, so `DocumentiRighe`
            ' must have at least one row here. The last 4 characters are taken as the customer
            ' number: "000012345" gives 2345. A value of "0" means there is no consignee and the
            ' three header slots are blanked.
            drDocumentiCNT = pDS.Tables("DocumentiRighe").Rows(0)
            wApp = Trim(sWrite(drDocumentiCNT("CodiceFornitore"), "A", 15))

            If wApp <> "0" Then
                cliente_CCT = CInt(Right(wApp, 4))
                CliCessati.GetDati_CCT(cliente_CCT)
                ' When the header template has an `&NC1` slot, the consignee lines go into the
                ' header and the block at the foot of the body is suppressed.
                If ((pTesta.IndexOf("&NC1") > 0)) Then
                    wStampaConsCCT = False
                    pTesta = pTesta.Replace("&NC1", CliCessati.RigaI)
                    pTesta = pTesta.Replace("&NC2", CliCessati.RigaII)
                    pTesta = pTesta.Replace("&NC3", CliCessati.RigaIII)
                Else
                    wStampaConsCCT = True
                End If
            Else
                pTesta = pTesta.Replace("&NC1", " ")
                pTesta = pTesta.Replace("&NC2", " ")
                pTesta = pTesta.Replace("&NC3", " ")
            End If
        End If

        ' Start of the line pre-count used only to work out the page count.
        cnt2 = 0
        wContPagine = 0
        wRigaDes = ""
        OLDTipoRiga = ""

        ' Finds the position of the document type among the 14 configured types. The last match
        ' wins, and with no match `wCounter` stays 0.
        For cnt = 0 To 13
            If Trim(Convert.ToString(drDocumenti("TipoDocumento"))) = gTipoDocumento(cnt).Sigla Then
                wCounter = cnt
            End If
        Next
        ' With grouping on, each change of `TipoRiga` between consecutive rows adds one heading
        ' line. For example, rows V, V, O, V give 3 headings.
        If gTipoDocumento(wCounter).RaggruppaCausali = True Then
            '------ Conto il numero di righe che verranno stampate, per pagina, con la
            '       presenza del Raggruppamento Causale
            For cnt = 0 To pDS.Tables("DocumentiRighe").Rows.Count - 1
                drDocumentiCNT = pDS.Tables("DocumentiRighe").Rows(cnt)
                If ((drDocumentiCNT("TipoRiga")).ToString().Trim() <> wRigaDes) Then
                    wRigaDes = (drDocumentiCNT("TipoRiga")).ToString().Trim()
                    cnt2 = cnt2 + 1
                End If
            Next
        End If
        wRigaDes = ""
        ' This pass mirrors the height calculation of the body loop below, so the estimate matches
        ' what is printed. Rows that are not printed on the line (`pTDIncasso`) are still counted
        ' here.
        For cnt = 0 To pDS.Tables("DocumentiRighe").Rows.Count - 1
            drDocumentiCNT = pDS.Tables("DocumentiRighe").Rows(cnt)
            wTipoRIGHEDizionario = 1
            wSconto1 = Space(2)
            wSconto2 = Space(2)
            wSconto3 = Space(2)
            If wStampaPrezzi Then
                wTipoRIGHEDizionario = wTipoRIGHEDizionario + gRigheAggiunteModuloPrefincatoVal
                If Convert.ToDecimal(drDocumentiCNT("PercSconto1")) > 0 Then
                    wSconto1 = sWrite((drDocumentiCNT("PercSconto1")), "N", 2, "#0")
                End If
                If Convert.ToDecimal(drDocumentiCNT("PercSconto2")) > 0 Then
                    wSconto2 = sWrite((drDocumentiCNT("PercSconto2")), "N", 2, "#0")
                End If
                If Convert.ToDecimal(drDocumentiCNT("PercSconto3")) > 0 Then
                    wSconto3 = sWrite((drDocumentiCNT("PercSconto3")), "N", 2, "#0")
                End If
                ' An empty first discount is shifted left twice, so the discounts that are present
                ' fill the slots from the first. For example, 0, 5, 10 becomes 5, 10, blank, and
                ' 0, 0, 10 becomes 10, blank, blank.
                If wSconto1.Trim = "" Then
                    wSconto1 = wSconto2
                    wSconto2 = wSconto3
                    wSconto3 = Space(3)
                End If
                If wSconto1.Trim = "" Then
                    wSconto1 = wSconto2
                    wSconto2 = wSconto3
                    wSconto3 = Space(3)
                End If
                ' A second or third discount costs one extra line only when the body template
                ' contains its slot.
                If wSconto2.Trim <> "" And pLayoutCORPO.TrimEnd.IndexOf("&ASC2") > 0 Then wTipoRIGHEDizionario = wTipoRIGHEDizionario + 1
                If wSconto3.Trim <> "" And pLayoutCORPO.TrimEnd.IndexOf("&ASC3") > 0 Then wTipoRIGHEDizionario = wTipoRIGHEDizionario + 1
            End If
            ' A lot number adds a line only while the row is still one line high, that is when
            ' nothing else has added a line.
            If Trim(Main.ChkNull(drDocumentiCNT("Lotto"), "")) <> "" And pLayoutCORPO.TrimEnd.IndexOf("&ALOT") > 0 Then
                If wTipoRIGHEDizionario = 1 Then wTipoRIGHEDizionario = wTipoRIGHEDizionario + 1
            End If

            ' With gNoteArticoliTelnevex on and an OCR customer, each row reserves one more line for
            ' its article message.
            If gNoteArticoliTelnevex = 1 And CliCessati.StringaOCR = "S" Then
                cnt2 = cnt2 + 1
            End If

            '----------------------------------------------------------------------
            '-------- VERIFICO CAUSALI CHE SONO STAMPATE SU PI RIGHE
            cnt2 = cnt2 + wTipoRIGHEDizionario
            '-------- fine verifica
            '----------------------------------------------------------------------
        Next
        '------ FINE CONTEGGIO


        '--------- VERIFICO SE E NECESSARIO STAMPARE SU INIZIO DOCUMENTO I DATI DEL CLIENTE CUMULATIVO
        wpDettaglio = 0
        ' For E and O documents, 3 lines are reserved for the consignee block when the header did
        ' not take it. `drDocumentiCNT` here is the last row left by the pre-count loop, and its
        ' `CodiceFornitore` reloads the consignee. A value of "0" keeps the number found earlier.
        If Tipo <> pTDIncasso And Tipo <> pTDSospeso Then
            If Trim(Convert.ToString(drDocumenti("TipoDocumento"))) = "E" Or Trim(Convert.ToString(drDocumenti("TipoDocumento"))) = "O" Then
                Select Case Trim(Convert.ToString(drDocumenti("TipoDocumento")))
                    Case "E", "O"
                        If wStampaConsCCT = True Then
                            wpDettaglio = 3
                        End If
                        wApp = Trim(sWrite(drDocumentiCNT("CodiceFornitore"), "A", 15))
                        If wApp <> "0" Then
                            cliente_CCT = CInt(Right(wApp, 4))
                        End If
                        CliCessati.GetDati_CCT(cliente_CCT)
                End Select
            End If
        End If


        '-------------------------STAMPA JOLLY---------------------------

        Dim wAppRecCountJOLLY As Integer
        wAppRecCountJOLLY = 0
        ' With `gStampaIncassi` set to 1 or 2, the payment list takes one heading line, one line
        ' per `Incassi` row and one closing line. For example, 3 payments reserve 5 lines.
        If gStampaIncassi = 1 Or gStampaIncassi = 2 Then
            If Tipo <> pTDIncasso And Tipo <> pTDSospeso Then
                If pDS.Tables.Contains("Incassi") AndAlso pDS.Tables("Incassi").Rows.Count > 0 Then
                    wAppRecCountJOLLY = 1 + pDS.Tables("Incassi").Rows.Count + 1
                End If
            End If
        End If

        ' In the `pTDSospeso` branch, each listed document counts one line in the page estimate.
        If Tipo = pTDSospeso Then
            cnt2 += pDS.Tables("DocumentiTeste").Rows.Count
        End If


        ' Both VAT summary accumulators are reset before the row loop feeds them through
        ' `Prepara_CastelletoIVA`.
        Azzera_CastelletoIVA()
        Azzera_CastelletoIVA_Nuovo()

        wProgressivoDocumento = 1
        wTotColliDoc = 0

        ' A payment prints one line. The reference is the type (2), numerator (2) and number (7)
        ' separated by spaces. If all three are blank, `RifSospeso` is used as a 15-digit number
        ' instead. The result is padded to 15, and the amount uses a comma as decimal separator.
        If Tipo = pTDIncasso Then

            wRigaStampa = pLayoutCORPO.TrimEnd
            wApp4 = New String() {sWrite(drDocumenti("TipoDocumento"), "A", 2), " ", sWrite(drDocumenti("NumeratoreDocumento"), "A", 2), " ", sWrite(drDocumenti("NumeroDocumento"), "A", 7)}
            wApp = String.Concat(wApp4)
            If wApp.Trim() = "" Then
                wApp = sWrite((Main.ChkNull(drDocumenti("RifSospeso"), 0D)), "N", 15, "##############0")
            End If
            wApp = wApp.PadRight(15)
            wRigaStampa = wRigaStampa.Replace("&RIFINC", wApp)
            wApp = Format((Main.ChkNull(drDocumenti("DataDocumento"), Today())), "dd/MM/yy")
            wRigaStampa = wRigaStampa.Replace("&RDINC", wApp)
            wApp = sWrite(drDocumenti("Importo"), "N", 6, "##0.00")
            wRigaStampa = wRigaStampa.Replace("&IMPINC", wApp.Replace(".", ","))

            pCorpo = pCorpo + wRigaStampa.TrimEnd + vbCrLf
            pRighe = pRighe + 1
        ElseIf Tipo = pTDSospeso Then

            ' Each header row is one open document. `wTotColliDoc` counts lines printed here
            ' rather than quantities.
            For cnt = 0 To pDS.Tables("Documentiteste").Rows.Count - 1
                drDocumentiCNT = pDS.Tables("Documentiteste").Rows(cnt)
                wTotColliDoc = wTotColliDoc + 1
                wApp = ""
                wApp2 = ""
                ' This branch breaks the page only once `pRighe` has already exceeded the page
                ' length.
                If pRighe > wLungCorpo And wLungCorpo > 0 Then
                    For cnt0 As Integer = pRighe To wLungCorpo
                        pCorpo = pCorpo + vbCrLf
                    Next

                    ' A mid-document footer is flagged `True` and receives the current page number
                    ' and the still-zero page count.
                    CompilaPIEDE_ModuloPrefincato(CliCessato.CliID, True, wProgressivoDocumento, wContPagine)
                    ' The page is closed with the footer and `pENDDoc`, and the next one opens
                    ' with `pINITDoc` plus the already filled header. The header therefore repeats
                    ' identically on every page.
                    pCorpo = pCorpo + pPiede + pENDDoc + vbCrLf
                    pCorpo = pCorpo + pINITDoc + pTesta
                    wProgressivoDocumento += 1
                    pRighe = 0
                End If
                pRighe = pRighe + 1
                wRigaStampa = pLayoutCORPO.TrimEnd
                wApp3 = pLayoutCORPO.TrimEnd
                ' Cancelled documents are marked with a leading "*" on the main line. `wApp3`
                ' builds an unmarked second line for any unpaid balance.
                If Convert.ToBoolean(drDocumentiCNT("Annullato")) = True Then
                    wApp = "*"
                End If

                Select Case Trim(Convert.ToString(drDocumentiCNT("TipoDocumento")))
                    Case "F"
                        wApp = wApp & sWrite("FATT.  ", "A", 7)
                        wApp2 = sWrite("FATT.  ", "A", 7)
                    Case "B"
                        wApp = wApp & sWrite("BOLLA  ", "A", 7)
                        wApp2 = sWrite("BOLLA  ", "A", 7)
                    Case "N"
                        wApp = wApp & sWrite("N.ACC. ", "A", 7)
                        wApp2 = sWrite("N.ACC. ", "A", 7)
                End Select

                ' `wApp` and `wApp2` hold the same reference, "NUM. n" in 11 characters and a
                ' 3-character series, and differ only by the "*" mark.
                wApp4 = New String() {wApp, " ", sWrite("NUM. " & Convert.ToString(drDocumentiCNT("NumeroDocumento")), "A", 11), " SERIE ", sWrite(drDocumentiCNT("NumeratoreDocumento"), "A", 3)}
                wApp = String.Concat(wApp4)
                wApp4 = New String() {wApp2, " ", sWrite("NUM. " & Convert.ToString(drDocumentiCNT("NumeroDocumento")), "A", 11), " SERIE ", sWrite(drDocumentiCNT("NumeratoreDocumento"), "A", 3)}
                wApp2 = String.Concat(wApp4)

                wApp = wApp.PadRight(30)
                wRigaStampa = wRigaStampa.Replace("&RIFINC", wApp)
                wApp3 = wApp3.Replace("&RIFINC", wApp2)

                wApp = "DEL " + Format((Main.ChkNull(drDocumentiCNT("DataDocumento"), Today())), "dd/MM/yy")
                wRigaStampa = wRigaStampa.Replace("&RDINC", wApp)
                wApp3 = wApp3.Replace("&RDINC", wApp)

                ' For a cancelled document, the main line shows the amount found in the
                ' non-cancelled `Incassi` rows for the same document and customer. Any positive
                ' remainder goes on the second line. For example, an amount of 100 with 40
                ' collected prints 40,00 and then 60,00.
                If Convert.ToBoolean(drDocumentiCNT("Annullato")) = True Then

                    wSQL = "SELECT Importo " & _
                            " FROM Incassi WHERE AnnoDocumento=" & Convert.ToString(drDocumentiCNT("AnnoDocumento")) & _
                            " and TipoDocumento='" & Convert.ToString(drDocumentiCNT("TipoDocumento")).Replace("'", "''") & _
                            "' and NumeratoreDocumento='" & Convert.ToString(drDocumentiCNT("NumeratoreDocumento")).Replace("'", "''") & _
                            "' and NumeroDocumento=" & Convert.ToString(drDocumentiCNT("NumeroDocumento")) & _
                            " and Annullato = 0 AND Cliente = " & Cliente

                    wImportoIncassato = Main.ChkNull(Main.EseguiSQL(wSQL, True), 0D)
                    wApp = "   " & sWrite(wImportoIncassato, "N", 6, "##0.00")
                    wRigaStampa = wRigaStampa.Replace("&IMPINC", wApp.Replace(".", ","))

                    If Convert.ToDecimal(drDocumentiCNT("Importo")) - wImportoIncassato > 0 Then
                        wApp = "   " & sWrite(Convert.ToDecimal(drDocumentiCNT("Importo")) - wImportoIncassato, "N", 6, "##0.00")
                        wApp3 = wApp3.Replace("&IMPINC", wApp.Replace(".", ","))
                    End If
                Else
                    wApp = "   " & sWrite(drDocumentiCNT("Importo"), "N", 6, "##0.00")
                    wRigaStampa = wRigaStampa.Replace("&IMPINC", wApp.Replace(".", ","))
                End If

                ' Only non-cancelled documents add their full amount to the total. For cancelled
                ' ones, only the printed remainder is added, a few lines below.
                If Convert.ToBoolean(drDocumentiCNT("Annullato")) = False Then
                    wTotImportoDoc = wTotImportoDoc + Convert.ToDecimal(drDocumentiCNT("Importo"))
                End If
                pCorpo = pCorpo + wRigaStampa.TrimEnd + vbCrLf
                If Convert.ToBoolean(drDocumentiCNT("Annullato")) = True Then
                    If Convert.ToDecimal(drDocumentiCNT("Importo")) - wImportoIncassato > 0 Then
                        pCorpo = pCorpo + wApp3.TrimEnd + vbCrLf
                        wTotImportoDoc = wTotImportoDoc + (Convert.ToDecimal(drDocumentiCNT("Importo")) - wImportoIncassato)
                        pRighe = pRighe + 1
                        wTotColliDoc = wTotColliDoc + 1
                    End If
                End If
            Next
        Else

            WTotArticoliVenduti = 0

            ' Priced rows branch. Each row is valued, counted into the VAT summary and totals,
            ' then printed as one main line plus any continuation lines.
            For cnt = 0 To pDS.Tables("DocumentiRighe").Rows.Count - 1
                drDocumentiCNT = pDS.Tables("DocumentiRighe").Rows(cnt)

                WImponibile = 0
                Imposta = 0

                Dim wTipoArticoloDM As String = Convert.ToString(drDocumentiCNT("TipoArticolo"))
                Dim wTipoRigaDM As String = Convert.ToString(drDocumentiCNT("TipoRiga"))
                Dim wEsenteIVA As Boolean = CliCessato.EsenteIVA
                Dim wPrezzoUnitarioDM As Decimal = Convert.ToDecimal(drDocumentiCNT("PrezzoUnitario"))
                Dim wQuantita1DM As Decimal = Convert.ToDecimal(drDocumentiCNT("Quantita1"))
                Dim wPercSconto1DM As Decimal = Convert.ToDecimal(drDocumentiCNT("PercSconto1"))
                Dim wPercSconto2DM As Decimal = Convert.ToDecimal(drDocumentiCNT("PercSconto2"))
                Dim wPercSconto3DM As Decimal = Convert.ToDecimal(drDocumentiCNT("PercSconto3"))
                Dim wTipoValorizzazioneDM As String = wTipoValorizzazione


                Dim wValoreRigaDM As Decimal
                Dim wCalcPercSconto2 As Decimal = 0
                Dim wCalcPercSconto3 As Decimal = 0
                Dim wCalcPercUnitario As Decimal = 0

                ' `Calcola_TotaliRiga` is relied on to set the row value, the taxable amount and
                ' the tax in the variables passed to it. These feed both the printed amounts and
                ' the VAT summary.
                modDocumenti.Calcola_TotaliRiga(wTipoArticoloDM, wTipoRigaDM, wEsenteIVA, wPrezzoUnitarioDM, wQuantita1DM, wPercSconto1DM, wPercSconto2DM, wPercSconto3DM, wTipoValorizzazioneDM, wValoreRigaDM, WImponibile, Imposta, wCalcPercSconto2, wCalcPercSconto3, wCalcPercUnitario)

                ' `wImporto` is the VAT-inclusive amount derived from the taxable amount, the tax
                ' and the row's rate, following the document's VAT handling.
                wImporto = modDocumenti.Calcola_ImportoIvato(WImponibile, Imposta, CDec(drDocumentiCNT("AliquotaIVA")), wGestioneIVA)

                'Conteggio Castelletto iva per stampa totali
                If Convert.ToChar(drDocumentiCNT("TipoRiga")) <> gCausaleRiga(3).TipoRiga Then
                    Prepara_CastelletoIVA(Convert.ToDecimal(drDocumentiCNT("AliquotaIVA")), WImponibile, Imposta)
                End If


                ' Zeroing here only blanks the printed amounts of this row. The VAT summary
                ' already has them.
                If wStampaPrezzi = False Then
                    wValoreRigaDM = 0
                    WImponibile = 0
                    wImporto = 0
                End If

                ' `wTotColliDoc` counts rows, while `WTotArticoliVenduti` sums `Quantita1`.
                wTotColliDoc = wTotColliDoc + 1
                WTotArticoliVenduti = WTotArticoliVenduti + Convert.ToDecimal(drDocumentiCNT("Quantita1"))

                wTipoRIGHEDizionario = 1
                wSconto1 = Space(2)
                wSconto2 = Space(2)
                wSconto3 = Space(2)

                RigaSCROphe = False
                RigaSCROMM = False
                RigaSCROLotto = False

                ' Same height and discount-shift logic as the pre-count. In addition, it sets the
                ' continuation flags that the loop after the main line consumes.
                If wStampaPrezzi Then


                    wTipoRIGHEDizionario = wTipoRIGHEDizionario + gRigheAggiunteModuloPrefincatoVal
                    If Convert.ToDecimal(drDocumentiCNT("PercSconto1")) > 0 Then
                        wSconto1 = sWrite((drDocumentiCNT("PercSconto1")), "N", 2, "#0")

                    End If
                    If Convert.ToDecimal(drDocumentiCNT("PercSconto2")) > 0 Then
                        wSconto2 = sWrite((drDocumentiCNT("PercSconto2")), "N", 2, "#0")
                    End If
                    If Convert.ToDecimal(drDocumentiCNT("PercSconto3")) > 0 Then
                        wSconto3 = sWrite((drDocumentiCNT("PercSconto3")), "N", 2, "#0")
                    End If

                    If wSconto1.Trim = "" Then
                        wSconto1 = wSconto2
                        wSconto2 = wSconto3
                        wSconto3 = Space(3)
                    End If
                    If wSconto1.Trim = "" Then
                        wSconto1 = wSconto2
                        wSconto2 = wSconto3
                        wSconto3 = Space(3)
                    End If
                    If wSconto2.Trim <> "" And pLayoutCORPO.TrimEnd.IndexOf("&ASC2") > 0 Then
                        RigaSCROphe = True
                        wTipoRIGHEDizionario = wTipoRIGHEDizionario + 1

                    End If
                    If wSconto3.Trim <> "" And pLayoutCORPO.TrimEnd.IndexOf("&ASC3") > 0 Then
                        RigaSCROMM = True
                        wTipoRIGHEDizionario = wTipoRIGHEDizionario + 1

                    End If
                End If
                If Trim(Main.ChkNull(drDocumentiCNT("Lotto"), "")) <> "" And pLayoutCORPO.TrimEnd.IndexOf("&ALOT") > 0 Then
                    If wTipoRIGHEDizionario = 1 Then
                        RigaSCROLotto = True
                        wTipoRIGHEDizionario = wTipoRIGHEDizionario + 1
                    End If
                End If

                'Raggruppo causali dello stesso tipo che schizano su pi righe
                If gTipoDocumento(wCounter).RaggruppaCausali = True Then
                    If OLDTipoRiga <> (drDocumentiCNT("TipoRiga")).ToString().Trim() Then
                        OLDTipoRiga = (drDocumentiCNT("TipoRiga")).ToString().Trim()
                        wTipoRIGHEDizionario = wTipoRIGHEDizionario + 1
                    End If
                End If
                ' Breaks before a row that would not fit. For example, with 20 lines per page,
                ' `pRighe` at 18 and a row 3 lines high, 3 blank lines are added from 18 to 20,
                ' then the footer and a fresh header.
                If pRighe + wTipoRIGHEDizionario > wLungCorpo And wLungCorpo > 0 Then
                    For cnt0 As Integer = pRighe To wLungCorpo
                        pCorpo = pCorpo + vbCrLf
                    Next

                    CompilaPIEDE_ModuloPrefincato(CliCessato.CliID, True, wProgressivoDocumento, wContPagine)
                    pCorpo = pCorpo + pPiede + pENDDoc + vbCrLf
                    pCorpo = pCorpo + pINITDoc + pTesta
                    wProgressivoDocumento += 1
                    pRighe = 0
                End If

                wRigaStampa = pLayoutCORPO.TrimEnd
                ' On the first row of every page of an OCR customer, `&SOCR` becomes a line break,
                ' 10 spaces, the OCR string for this document and page, then two line breaks. This
                ' takes 3 lines on the page and in the estimate.
                If CliCessati.StringaOCR = "S" And pRighe = 0 Then
                    wRigaStampa = wRigaStampa.Replace("&SOCR", vbCrLf & Space(10) & CalcolaStringaOCR(Convert.ToInt32(drDocumenti("NumeroDocumento")), Convert.ToString(drDocumenti("NumeratoreDocumento")), wProgressivoDocumento) & vbCrLf & vbCrLf & Space(2))
                    pRighe = pRighe + 3
                    cnt2 = cnt2 + 3
                Else
                    wRigaStampa = wRigaStampa.Replace("&SOCR", "")
                End If
                pRighe = pRighe + wTipoRIGHEDizionario

                ' Writes a one-letter reason code into `&ATRI`. `wDesCausale`, used for group
                ' headings, is set only for the reasons at positions 1 to 6 of `gCausaleRiga`.
                ' Other reasons keep whatever the previous row set.
                Select Case Convert.ToChar(drDocumentiCNT("TipoRiga"))
                    Case gCausaleRiga(1).TipoRiga
                        wDesCausale = "Art. Venduti"

                        If Trim(Convert.ToString(drDocumenti("TipoDocumento"))) = "E" Or Trim(Convert.ToString(drDocumenti("TipoDocumento"))) = "O" Then
                            wRigaStampa = wRigaStampa.Replace("&ATRI", "V")
                        Else
                            Dim wCampagna As Boolean = (Trim(Main.ChkNull(drDocumentiCNT("CampagnaSconto"), "")) <> "") And Main.ChkNull(drDocumentiCNT("PrendiXperY"), False) = False
                            Dim wQtaMinZero As Boolean = Main.ChkNull(drDocumentiCNT("QtaMinCampagna"), 0D) = 0
                            Dim wQtaRaggiunta As Integer = If(Main.ChkNull(drDocumentiCNT("QtaMinCampagna"), 0D) > 0 AndAlso Main.ChkNull(drDocumentiCNT("Quantita1"), 0D) >= Main.ChkNull(drDocumentiCNT("QtaMinCampagna"), 0D), 1, 0)
                            If (wCampagna And (wQtaMinZero Or wQtaRaggiunta)) Then
                                wRigaStampa = wRigaStampa.Replace("&ATRI", "V")
                            Else
                                wRigaStampa = wRigaStampa.Replace("&ATRI", "V")
                            End If
                        End If
                    Case gCausaleRiga(2).TipoRiga
                        wDesCausale = "Art. Omaggio"

                        ' Gift rows print "G" for articles of type O and "O" otherwise. VAT always
                        ' shows "--" for these rows.
                        If Convert.ToString(drDocumentiCNT("TipoArticolo")) = "O" Then
                            wRigaStampa = wRigaStampa.Replace("&ATRI", "G")
                            wRigaStampa = wRigaStampa.Replace("&AIVA", "--")
                        Else
                            wRigaStampa = wRigaStampa.Replace("&ATRI", "O")
                            wRigaStampa = wRigaStampa.Replace("&AIVA", "--")
                        End If
                    Case gCausaleRiga(3).TipoRiga
                        wDesCausale = "Art. Sconto Merce"
                        wRigaStampa = wRigaStampa.Replace("&ATRI", "M")
                    Case gCausaleRiga(4).TipoRiga

                        wDesCausale = "Art. Reso Vend."
                        wRigaStampa = wRigaStampa.Replace("&ATRI", "R")
                    Case gCausaleRiga(6).TipoRiga
                        wDesCausale = "Art. Reso Vend."
                        wRigaStampa = wRigaStampa.Replace("&ATRI", "R")
                    Case gCausaleRiga(5).TipoRiga

                        wDesCausale = "Art. Reso non Vend."
                        wRigaStampa = wRigaStampa.Replace("&ATRI", "N")
                    Case gCausaleRiga(7).TipoRiga

                        wRigaStampa = wRigaStampa.Replace("&ATRI", "C")
                    Case gCausaleRiga(8).TipoRiga

                        wRigaStampa = wRigaStampa.Replace("&ATRI", "D")
                    Case gCausaleRiga(9).TipoRiga

                        wRigaStampa = wRigaStampa.Replace("&ATRI", "I")
                    Case Else
                        wRigaStampa = wRigaStampa.Replace("&ATRI", Convert.ToString(drDocumentiCNT("TipoRiga")))
                End Select


                ' When the reason changes, the heading is placed before the row text: 10 spaces,
                ' the description, a line break and 2 spaces to realign the row.
                If gTipoDocumento(wCounter).RaggruppaCausali = True Then


                    If wRigaDes <> (drDocumentiCNT("TipoRiga")).ToString().Trim() Then
                        wRigaDes = (drDocumentiCNT("TipoRiga")).ToString().Trim()
                        wRigaStampa = wRigaStampa.Replace("&ATIP", Space(10) & wDesCausale & vbCrLf & Space(2))
                    Else
                        wRigaStampa = wRigaStampa.Replace("&ATIP", "")
                    End If
                End If
                ' The article code is taken 10 wide. The `&AC6` and `&AC5` slots use its first 6
                ' and 5 characters.
                wApp = sWrite(drDocumentiCNT("CodArticolo"), "A", 10)


                ' The article message is split on "/" into two parts for &ACN and &ANB; without a
                ' "/" the second part is blank. Each such message counts one more line on the
                ' page; cnt2 already has that line from the pre-count.
                If gNoteArticoliTelnevex = 1 And CliCessati.StringaOCR = "S" Then


                    Dim appMessaggio As String
                    Dim stSplit() As String
                    '------------------------------------
                    '--- Messaggio articolo
                    strSql = "SELECT Messaggio" & " FROM Articoli WHERE Codice ='" & (drDocumentiCNT("CodArticolo")).ToString().Trim().Replace("'", "''") & "'"
                    ' The article message comes from `Articoli` by trimmed code, with quotes
                    ' doubled. A null result becomes empty, which selects the branch that prints
                    ' the short code in `&AC6`.
                    appMessaggio = Main.ChkNull(Main.EseguiSQL(strSql, True), "")
                    appMessaggio = appMessaggio.Trim
                    If appMessaggio.Length > 0 Then

                        stSplit = Split(appMessaggio, "/")
                        Dim FirstName As String = stSplit(0)
                        Dim LastName As String = If(stSplit.Length > 1, stSplit(1), "")
                        wRigaStampa = wRigaStampa.Replace("&ACN", FirstName)
                        wRigaStampa = wRigaStampa.Replace("&ANB", LastName)
                        wRigaStampa = wRigaStampa.Replace("&AC6", "")
                        pRighe = pRighe + 1
                    Else
                        wRigaStampa = wRigaStampa.Replace("&ACN", "")
                        wRigaStampa = wRigaStampa.Replace("&ANB", "")
                        wRigaStampa = wRigaStampa.Replace("&AC6", wApp.Substring(0, 6))
                    End If
                Else
                    wRigaStampa = wRigaStampa.Replace("&ACN", "")
                    wRigaStampa = wRigaStampa.Replace("&ANB", "")
                    wRigaStampa = wRigaStampa.Replace("&AC6", wApp.Substring(0, 6))
                End If
                wRigaStampa = wRigaStampa.Replace("&ACOD", wApp)
                wRigaStampa = wRigaStampa.Replace("&AC5", wApp.Substring(0, 5))

                ' The description is taken 35 wide once. Each shorter slot takes a prefix of it,
                ' so every layout gets a fixed-width field.
                wApp = sWrite(drDocumentiCNT("DesArticolo"), "A", 35)
                wRigaStampa = wRigaStampa.Replace("&ADES", wApp)
                wRigaStampa = wRigaStampa.Replace("&AD30", wApp.Substring(0, 30))
                wRigaStampa = wRigaStampa.Replace("&AD20", wApp.Substring(0, 20))
                wRigaStampa = wRigaStampa.Replace("&AD26", wApp.Substring(0, 26))
                wRigaStampa = wRigaStampa.Replace("&AD27", wApp.Substring(0, 27))
                wRigaStampa = wRigaStampa.Replace("&AD18", wApp.Substring(0, 18))
                wRigaStampa = wRigaStampa.Replace("&AD17", wApp.Substring(0, 17))
                wRigaStampa = wRigaStampa.Replace("&AD15", wApp.Substring(0, 15))

                ' When `NDEC` is 0, quantities print as whole numbers. Otherwise they print with
                ' three decimals, and the dot is replaced by a comma.
                If (Convert.ToInt16(drDocumentiCNT("NDEC"))) = 0 Then
                    wApp = sWrite(drDocumentiCNT("Quantita1"), "N", 7, "####0")
                Else
                    wApp = sWrite(drDocumentiCNT("Quantita1"), "N", 7, "#0.000")
                End If
                wRigaStampa = wRigaStampa.Replace("&AQT1", wApp.Replace(".", ","))
                wApp = sWrite(drDocumentiCNT("UM"), "A", 2)
                wRigaStampa = wRigaStampa.Replace("&AUM1", wApp)

                ' The unit price prints with 2 or 3 decimals according to `gNumDecimaliPrezzo`.
                ' When `gStampaPrezzoNettoSconti` is set, it prints the price net of all three
                ' discounts, rounded to cents: 10,00 with 10% and 5% gives 10 × 0.9 × 0.95 = 8,55.
                ' Hidden prices and rows with reason 3 print 6 blanks.
                If wStampaPrezzi And Convert.ToChar(drDocumentiCNT("TipoRiga")) <> gCausaleRiga(3).TipoRiga Then
                    If gNumDecimaliPrezzo = 2 Then
                        wApp = sWrite(drDocumentiCNT("PrezzoUnitario"), "N", 6, "##0.00")
                    End If
                    If gNumDecimaliPrezzo = 3 Then
                        wApp = sWrite(drDocumentiCNT("PrezzoUnitario"), "N", 6, "##0.000")
                    End If
                    If gStampaPrezzoNettoSconti Then
                        Dim wPrezzoNetto As Decimal
                        wPrezzoNetto = Convert.ToDecimal(drDocumentiCNT("PrezzoUnitario")) * (1 - (Convert.ToDecimal(drDocumentiCNT("PercSconto1")) / 100)) * (1 - (Convert.ToDecimal(drDocumentiCNT("PercSconto2")) / 100)) * (1 - (Convert.ToDecimal(drDocumentiCNT("PercSconto3")) / 100))
                        wPrezzoNetto = Utility.RoundCent(wPrezzoNetto, 2)
                        wApp = sWrite(wPrezzoNetto, "N", 6, "##0.00")
                    End If
                Else
                    wApp = Space(6)
                End If
                wRigaStampa = wRigaStampa.Replace("&APRE", wApp.Replace(".", ","))
                ' A present first discount gets a "%" sign. An absent one gets a space, so the
                ' field width is the same either way.
                If (wSconto1.Trim() <> "") Then
                    wSconto1 = wSconto1 + "%"
                Else
                    wSconto1 = wSconto1 + " "
                End If
                wRigaStampa = wRigaStampa.Replace("&ASC1", wSconto1)
                ' When the row template has the slot, the discount prints on the main line and its
                ' continuation flag is cleared.
                If wRigaStampa.IndexOf("&ASC2") >= 0 Then
                    wRigaStampa = wRigaStampa.Replace("&ASC2", wSconto2)
                    RigaSCROphe = False
                End If
                If wRigaStampa.IndexOf("&ASC3") >= 0 Then
                    wRigaStampa = wRigaStampa.Replace("&ASC3", wSconto3)
                    RigaSCROMM = False
                End If

                If wRigaStampa.IndexOf("&ALOT") >= 0 Then
                    wApp = sWrite((drDocumentiCNT("Lotto")), "A", 20)
                    wRigaStampa = wRigaStampa.Replace("&ALOT", wApp)
                    RigaSCROLotto = False
                End If

                ' The amount columns fill only with prices on, no pending discount line, and a
                ' reason other than 3. Rows with reasons 5 and 6 print negated: a taxable amount
                ' of 12,50 shows as -12,50. Gift rows leave all three columns blank.
                If wStampaPrezzi And (RigaSCROphe = False And RigaSCROMM = False) And Convert.ToChar(drDocumentiCNT("TipoRiga")) <> gCausaleRiga(3).TipoRiga Then
                    If Convert.ToChar(drDocumentiCNT("TipoRiga")) = gCausaleRiga(5).TipoRiga Or Convert.ToChar(drDocumentiCNT("TipoRiga")) = gCausaleRiga(6).TipoRiga Then
                        wApp = sWrite(wValoreRigaDM * -1, "N", 7, "###0.00")
                        wApp2 = sWrite(WImponibile * -1, "N", 7, "###0.00")
                        wApp3 = sWrite(wImporto * -1, "N", 7, "###0.00")
                    Else
                        wApp = sWrite(wValoreRigaDM, "N", 7, "###0.00")
                        wApp2 = sWrite(WImponibile, "N", 7, "###0.00")
                        wApp3 = sWrite(wImporto, "N", 7, "###0.00")
                    End If

                    If Convert.ToChar(drDocumentiCNT("TipoRiga")) = gCausaleRiga(2).TipoRiga Then
                        wRigaStampa = wRigaStampa.Replace("&AVR", Space(7))
                        wRigaStampa = wRigaStampa.Replace("&ATNE", Space(7))
                        wRigaStampa = wRigaStampa.Replace("&ATLO", Space(7))
                    Else
                        wRigaStampa = wRigaStampa.Replace("&AVR", wApp.Replace(".", ","))
                        wRigaStampa = wRigaStampa.Replace("&ATNE", wApp2.Replace(".", ","))
                        wRigaStampa = wRigaStampa.Replace("&ATLO", wApp3.Replace(".", ","))
                    End If
                Else
                    wRigaStampa = wRigaStampa.Replace("&AVR", Space(7))
                    wRigaStampa = wRigaStampa.Replace("&ATNE", Space(7))
                    wRigaStampa = wRigaStampa.Replace("&ATLO", Space(7))
                End If


                ' The VAT rate prints on the main line except on E and O documents, on rows with
                ' reason 3, or while a discount line is still pending.
                If ((RigaSCROphe = False And RigaSCROMM = False) And Trim(Convert.ToString(drDocumenti("TipoDocumento"))) <> "O") And Trim(Convert.ToString(drDocumenti("TipoDocumento"))) <> "E" And Convert.ToChar(drDocumentiCNT("TipoRiga")) <> gCausaleRiga(3).TipoRiga Then

                    wApp = sWrite(drDocumentiCNT("AliquotaIVA"), "N", 2, "#0")
                    wRigaStampa = wRigaStampa.Replace("&AIVA", wApp)

                Else
                    wRigaStampa = wRigaStampa.Replace("&AIVA", Space(2))
                End If

                pCorpo = pCorpo + wRigaStampa.TrimEnd + vbCrLf

                ' Prints the owed continuation lines from the same template with the article
                ' fields blanked. A lot line shows "lotto" and the lot number in 20 characters. A
                ' discount line carries the next discount in the first discount slot. The line
                ' that clears the last pending flag also carries the amounts and VAT rate.
                Do While RigaSCROLotto = True Or RigaSCROphe = True Or RigaSCROMM = True
                    wRigaStampa = pLayoutCORPO.TrimEnd
                    wRigaStampa = wRigaStampa.Replace("&ATRI", Space(1))
                    wRigaStampa = wRigaStampa.Replace("&ACOD", Space(4))
                    If RigaSCROLotto = True Then
                        wApp = sWrite("lotto " & drDocumentiCNT("Lotto").ToString(), "A", 20)
                        wRigaStampa = wRigaStampa.Replace("&ADES", wApp + Space(9))
                        wRigaStampa = wRigaStampa.Replace("&AD30", wApp + Space(3))
                        wRigaStampa = wRigaStampa.Replace("&AD20", wApp)
                        RigaSCROLotto = False
                    Else
                        wRigaStampa = wRigaStampa.Replace("&ADES", Space(35))
                        wRigaStampa = wRigaStampa.Replace("&AD30", Space(30))
                        wRigaStampa = wRigaStampa.Replace("&AD20", Space(20))
                        wRigaStampa = wRigaStampa.Replace("&ALOT", Space(20))
                    End If

                    wRigaStampa = wRigaStampa.Replace("&AQT1", Space(5))
                    wRigaStampa = wRigaStampa.Replace("&AUM1", Space(2))
                    wRigaStampa = wRigaStampa.Replace("&APRE", Space(6))
                    If RigaSCROphe = True Then
                        wRigaStampa = wRigaStampa.Replace("&ASC1", wSconto2)
                        RigaSCROphe = False
                    End If
                    If (RigaSCROMM = True And wRigaStampa.IndexOf("&ASC1") >= 0) Then
                        wRigaStampa = wRigaStampa.Replace("&ASC1", wSconto3)
                        RigaSCROMM = False
                    End If
                    If RigaSCROphe = True Or RigaSCROMM = True Then
                        wRigaStampa = wRigaStampa.Replace("&AIVA", Space(2))
                        wRigaStampa = wRigaStampa.Replace("&AVR", Space(7))
                        wRigaStampa = wRigaStampa.Replace("&ATNE", Space(7))
                        wRigaStampa = wRigaStampa.Replace("&ATLO", Space(7))
                    Else
                        wApp = sWrite(wValoreRigaDM, "N", 7, "###0.00")
                        wRigaStampa = wRigaStampa.Replace("&AVR", wApp.Replace(".", ","))
                        wApp = sWrite(WImponibile, "N", 7, "###0.00")
                        wRigaStampa = wRigaStampa.Replace("&ATNE", wApp.Replace(".", ","))
                        wApp = sWrite(wImporto, "N", 7, "###0.00")
                        wRigaStampa = wRigaStampa.Replace("&ATLO", wApp.Replace(".", ","))
                        wApp = sWrite(drDocumentiCNT("AliquotaIVA"), "N", 2, "#0")
                        wRigaStampa = wRigaStampa.Replace("&AIVA", wApp)
                    End If
                    pCorpo = pCorpo + wRigaStampa.TrimEnd + vbCrLf
                    pRighe = pRighe + 1
                Loop
            Next
        End If

        ' The consignee block and payment list lines are reserved before padding, so the padding
        ' leaves room for them on the last page.
        pRighe = pRighe + wpDettaglio
        pRighe = pRighe + wAppRecCountJOLLY
        'vai a capo per arrivare a fine pagina.
        For cnt0 As Integer = pRighe + 1 To wLungCorpo
            pCorpo = pCorpo & vbCrLf
        Next

        ' The consignee block is loaded into `CliCessato` through `GetDati_CCT` and printed after
        ' the padding as 3 lines plus a blank one. It adds 3 to the page estimate.
        If wpDettaglio > 0 And wStampaConsCCT = True Then
            CliCessato.GetDati_CCT(cliente_CCT)

            pCorpo = pCorpo & Space(2) & "Cons. per conto di " & CliCessato.RigaI & vbCrLf
            pCorpo = pCorpo & Space(21) & CliCessato.RigaII & vbCrLf
            pCorpo = pCorpo & Space(21) & CliCessato.RigaIII & vbCrLf & vbCrLf

            cnt2 = cnt2 + 3
        End If
        'STAMPA JOLLY
        If wAppRecCountJOLLY > 0 Then
            pCorpo = pCorpo & "  " & "INCASSI  ".PadRight(25, "*"c) & vbCrLf
            pRighe = pRighe + 1
            For cnt = 0 To pDS.Tables("Incassi").Rows.Count - 1
                drDocumentiCNT = pDS.Tables("Incassi").Rows(cnt)
                wApp4 = New String() {sWrite(drDocumentiCNT("TipoDocumento"), "A", 2), " ", sWrite(drDocumentiCNT("NumeratoreDocumento"), "A", 2), " ", sWrite(drDocumentiCNT("NumeroDocumento"), "A", 7)}
                wApp = String.Concat(wApp4)
                If wApp.Trim() = "" Then
                    wApp = sWrite((Main.ChkNull(drDocumentiCNT("RifSospeso"), 0D)), "N", 15, "##############0")
                End If
                wApp = wApp.PadRight(15)
                wApp4 = New String() {"  ", wApp, " ", Format((Main.ChkNull(drDocumentiCNT("DataDocumento"), Today())), "dd/MM/yy"), Space(21), sWrite(drDocumentiCNT("Importo"), "N", 6, "##0.00").Replace(".", ",")}
                wRigaStampa = String.Concat(wApp4)
                wTotImportoDoc = wTotImportoDoc + Convert.ToDecimal(drDocumentiCNT("Importo"))

                pCorpo = pCorpo & wRigaStampa.TrimEnd & vbCrLf
                pRighe = pRighe + 1
            Next
            pCorpo = pCorpo & "  " & "".PadRight(25, "*"c) & vbCrLf
            pRighe = pRighe + 1
        End If

        ' Document totals are worked out from the VAT summary together with the customer's
        ' goods-discount settings and the VAT flag.
        Calcola_TotaliDoc(CliCessato.TipoScontoMerce, CliCessato.ScontoMerce, wGestioneIVA)

        ' The page count is `cnt2` divided by the page length, rounded up: 45 lines at 20 per page
        ' gives 2 with remainder 5, so 3 pages. A short document or a page length of 0 or less
        ' gives 1.
        If wLungCorpo > 0 Then
            If cnt2 > wLungCorpo Then
                wContPagine = cnt2 \ wLungCorpo
                If cnt2 Mod wLungCorpo > 0 Then wContPagine = wContPagine + 1
            Else
                wContPagine = 1
            End If
        Else
            wContPagine = 1
        End If
        ' Only E and O documents store the page count back into `DocumentiTeste`, with a guard
        ' that turns 0 into 1.
        If Trim(Convert.ToString(drDocumenti("TipoDocumento"))) = "E" Or Trim(Convert.ToString(drDocumenti("TipoDocumento"))) = "O" Then
            wApp4 = New String() {"UPDATE DocumentiTeste SET Pagine = ", Convert.ToInt32(IIf(wContPagine = 0, 1, wContPagine)).ToString, " WHERE TipoDocumento = '", Convert.ToString(drDocumenti("TipoDocumento")).Replace("'", "''"), _
                     "' AND NumeratoreDocumento = '", Convert.ToString(drDocumenti("NumeratoreDocumento")).Replace("'", "''"), "' AND  NumeroDocumento= ", Convert.ToString(drDocumenti("NumeroDocumento"))}
            Main.EseguiSQL(String.Concat(wApp4), True)
        End If
        ' The final footer is flagged `False` and receives the real page count, the row and
        ' quantity totals, the sign and the customer's balance and payment terms.
        CompilaPIEDE_ModuloPrefincato(CliCessato.CliID, False, wProgressivoDocumento, wContPagine, wStampaPrezzi, wTotColliDoc, WTotArticoliVenduti, CliCessato.ScontoMerce, wSegnoValore, CliCessato.SaldoContabile, CliCessato.DesPagamento, wTotImportoDoc)

        Return True
    End Function


End Module
