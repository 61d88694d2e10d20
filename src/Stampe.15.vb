Imports System.Data.SqlServerCe

Partial Module Stampe

    ''' <summary>
    ''' One line of the VAT summary of a document: code, description and type from CodiciIva, the
    ''' rate, and the taxable amount and tax summed over the rows with that code.
    ''' </summary>
    Public Structure TabellaIVA
        Dim CodiceIVA As Short
        Dim DescrizioneIVA As String
        Dim TipoIVA As Short
        Dim AliquotaIVA As Decimal
        Dim ImponibileIVA As Decimal
        Dim ImpostaIVA As Decimal
    End Structure

    ''' <summary>
    ''' Takes the block from TagInizio to TagFine out of Testo and returns what lies between the two
    ''' tags. Posizione receives the place where the block stood, so the filled block can be put
    ''' back there with Insert. Without the block, "" is returned and Posizione is left as it is.
    ''' </summary>
    Private Function GetSubText(ByRef Testo As String, ByVal TagInizio As String, ByVal TagFine As String, ByRef Posizione As Integer) As String
        Dim Inizio As Integer = Testo.IndexOf(TagInizio)
        If Inizio < 0 Then Return ""
        Dim Fine As Integer = Testo.IndexOf(TagFine, Inizio + TagInizio.Length)
        If Fine < 0 Then Return ""

        GetSubText = Testo.Substring(Inizio + TagInizio.Length, Fine - Inizio - TagInizio.Length)
        Testo = Testo.Remove(Inizio, Fine + TagFine.Length - Inizio)
        Posizione = Inizio
    End Function

    ''' <summary>
    ''' Valore with zeros on the left up to Lunghezza characters; a longer value stays as it is.
    ''' </summary>
    Private Function AggiungiZeri(ByVal Lunghezza As Integer, ByVal Valore As String) As String
        Return Valore.PadLeft(Lunghezza, "0"c)
    End Function

    ''' <summary>
    ''' OCR line of a page of a document for the customers delivered on behalf of others
    ''' (ConsegnaCT.StringaOCR = "S"): numerator, number and page, zero-filled to 3, 7 and 2 digits.
    ''' </summary>
    Private Function CalcolaStringaOCR(ByVal NumeroDocumento As Integer, ByVal Numeratore As String, ByVal Pagina As Integer) As String
        Return AggiungiZeri(3, Numeratore.Trim) & AggiungiZeri(7, NumeroDocumento.ToString) & AggiungiZeri(2, Pagina.ToString)
    End Function

    ''' <summary>
    ''' Quantity of the article in the rows of the valid documents whose row type is that of the
    ''' reason gCausaleRiga(Causale), e.g. 5 for the unsaleable returns, 6 for the saleable ones.
    ''' </summary>
    Private Function GetQtaReso(ByVal Articolo As Integer, ByVal Causale As Integer) As Decimal
        Dim Cmd As New SqlCeCommand("SELECT SUM(R.Quantita1) FROM DocumentiRighe R INNER JOIN DocumentiTeste T ON T.DocumentoTesta = R.DocumentoTesta " & _
                                    "WHERE T.Annullato = 0 AND R.Articolo = @Articolo AND R.TipoRiga = @TipoRiga", gConn)
        Try
            Cmd.Parameters.AddWithValue("@Articolo", Articolo)
            Cmd.Parameters.AddWithValue("@TipoRiga", gCausaleRiga(Causale).TipoRiga.ToString)
            Return ChkNull(Cmd.ExecuteScalar, 0D)
        Finally
            Cmd.Dispose()
        End Try
    End Function

End Module
