' Builds the VAT summary for a printed document and works out its totals. Prepara_CastelletoIVA
' adds amounts per VAT rate into the parallel arrays pIVA, pImportiNonIvati and pImponibiliIVA,
' with pNumIVA as the count of used slots. Calcola_TotaliDoc then walks those slots to get the
' exempt, gift, tax and grand totals, and reads payment state from pDS. A separate table keyed by
' VAT code, TabIVA, is filled by Prepara_CastelletoIVA_Nuovo after Azzera_CastelletoIVA_Nuovo
' clears it. No code here resets pNumIVA, so the caller must zero it before each document.
Partial Module Stampe

    Private pNumIVA As Short
    Private pNumIVANuovo As Short
    Private pTotImportoNonIvato As Decimal
    Private pTotEsenteIva As Decimal
    Private pTotOmaggiato As Decimal
    Private pTotImposta As Decimal
    Private pTOTALE As Decimal
    Private pDocIncassato As Boolean
    Private pImportoDocIncassato As Decimal



    ''' <summary>
    ''' Clears slots 0 to 10, so TabIVA must have at least 11 entries. TipoIVA is reset to 1, not 0.
    ''' </summary>
    Private Sub Azzera_CastelletoIVA_Nuovo()
        Dim i As Short

        pNumIVANuovo = 0
        For i = 0 To 10
            TabIVA(i).AliquotaIVA = 0
            TabIVA(i).CodiceIVA = 0
            TabIVA(i).DescrizioneIVA = " "
            TabIVA(i).ImponibileIVA = 0
            TabIVA(i).ImpostaIVA = 0
            TabIVA(i).TipoIVA = 1
        Next
    End Sub
    Private Sub Prepara_CastelletoIVA(ByVal AliquotaIVA As Decimal, _
                                            ByVal ImportoNonIvato As Decimal, _
                                            ByVal ImponibileIVA As Decimal)

        Dim i As Short
        Dim TrovatoIVA As Boolean = False
        ' Matches on the exact rate. A rate not seen before goes into the next free slot, pNumIVA.
        For i = 0 To pNumIVA - 1
            If AliquotaIVA = pIVA(i) Then
                TrovatoIVA = True
                Exit For
            End If
        Next
        If Not TrovatoIVA Then
            i = pNumIVA
            pIVA(i) = AliquotaIVA
            pImportiNonIvati(i) = 0
            pImponibiliIVA(i) = 0
            pNumIVA = pNumIVA + 1
        End If
        pImportiNonIvati(i) = pImportiNonIvati(i) + ImportoNonIvato
        pImponibiliIVA(i) = pImponibiliIVA(i) + ImponibileIVA
    End Sub
    ''' <summary>
    ''' Entries are keyed by CodiceIva. TipoIva arrives as text and is converted with CType, which
    ''' throws if the text is not numeric.
    ''' </summary>
    Private Sub Prepara_CastelletoIVA_Nuovo(ByVal CodiceIva As Short, ByVal Descrizione As String, ByVal TipoIva As String, ByVal AliquotaIVA As Decimal, ByVal ImponibileIVA As Decimal)

        Dim i As Short
        Dim TrovatoIVA As Boolean = False
        For i = 0 To pNumIVANuovo - 1
            If CodiceIva = TabIVA(i).CodiceIVA Then
                TabIVA(i).ImponibileIVA += ImponibileIVA
                ' Matched by code only, so the entry keeps the rate, description and type of its
                ' first call. The full rate is applied (22 gives 0.22), and tax is added per call
                ' without rounding.
                TabIVA(i).ImpostaIVA += ImponibileIVA * TabIVA(i).AliquotaIVA / 100
                TrovatoIVA = True
                Exit For
            End If
        Next
        If Not TrovatoIVA Then
            i = pNumIVANuovo
            TabIVA(i).AliquotaIVA = AliquotaIVA
            TabIVA(i).CodiceIVA = CodiceIva
            TabIVA(i).DescrizioneIVA = Descrizione
            TabIVA(i).ImponibileIVA = ImponibileIVA
            ' For example, a base of 100 at rate 22 gives a tax of 22.
            TabIVA(i).ImpostaIVA = ImponibileIVA * TabIVA(i).AliquotaIVA / 100
            TabIVA(i).TipoIVA = CType(TipoIva, Short)
            pNumIVANuovo += 1
        End If
    End Sub
    Private Sub Calcola_TotaliDoc(ByVal TipoScontoMerce As Short, ByVal ScontoMerce As Decimal, ByVal GestioneIVA As Boolean)
        Dim i As Short
        ' --------------------------------------------------------------
        ' Calcolo totali documento
        ' --------------------------------------------------------------
        pTotImportoNonIvato = 0
        pTotEsenteIva = 0
        pTotOmaggiato = 0
        pTotImposta = 0

        For i = 0 To pNumIVA - 1
            pTotImportoNonIvato += pImportiNonIvati(i)
            ' A positive difference goes to the exempt total. Otherwise the difference, zero or
            ' negative, goes to pTotOmaggiato: non-VAT 100 against taxable 120 adds -20.
            If pImportiNonIvati(i) > pImponibiliIVA(i) Then pTotEsenteIva += pImportiNonIvati(i) - pImponibiliIVA(i) Else pTotOmaggiato += pImportiNonIvati(i) - pImponibiliIVA(i)
            ' Tax is rounded for each rate and then summed, so it can differ from rounding the
            ' summed tax once.
            pTotImposta += Utility.RoundCent(pImponibiliIVA(i) * pIVA(i) / 100, 2)
        Next
        pTOTALE = pTotImportoNonIvato
        If GestioneIVA Then pTOTALE += pTotImposta
        ' With net 100, tax 22 and a 10% discount, type 1 discounts the taxed total (122 becomes
        ' 109.80). Type 2 discounts only the net and adds the tax back (90 + 22 = 112). Any other
        ' type applies no discount.
        If TipoScontoMerce = 1 Then
            pTOTALE -= (pTOTALE * ScontoMerce) / 100
        ElseIf TipoScontoMerce = 2 Then
            pTOTALE = pTotImportoNonIvato - (pTotImportoNonIvato * ScontoMerce) / 100
            If GestioneIVA Then
                pTOTALE += pTotImposta
            End If
        End If

        pTOTALE = Utility.RoundCent(pTOTALE, 2)
        pDocIncassato = False
        pImportoDocIncassato = 0
        ' The payment fields stay False and 0 unless the table exists and has a row. Only the
        ' first row is read.
        If pDS.Tables.Contains("IncassoDOC") Then
            If pDS.Tables("IncassoDOC").Rows.Count > 0 Then
                pDocIncassato = ChkNull(pDS.Tables("IncassoDOC").Rows(0)("Incassato"), False)
                pImportoDocIncassato = ChkNull(pDS.Tables("IncassoDOC").Rows(0)("Importo"), 0D)
            End If
        End If
    End Sub
End Module
