Imports System.Data.SqlServerCe
Imports System.IO
Imports System.IO.Ports
Imports System.Threading
Imports InTheHand.Net.Sockets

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

    ''' <summary>
    ''' Sends the print file to the printer. With a port in [Stampa] PortaCom the file goes out on
    ''' that serial port, with its speed, parity, data and stop bits, and a pause of gUsaRitardo ms
    ''' after each line when that is set; without a port it goes to the Bluetooth printer.
    ''' Documento is True for a document of the round, False for an end-of-day summary. True only
    ''' when the whole file was sent: only then does the caller mark it printed. A summary that
    ''' could not be built passes Nothing and gets False.
    ''' </summary>
    Private Function InviaSuSERIALE(ByVal FileStampa As String, ByVal Documento As Boolean) As Boolean
        Dim Porta As String = gPortaCom.TrimEnd(":"c).Trim

        If FileStampa Is Nothing Then Return False
        If Porta = "" Then Return InviaSuBluetooth(FileStampa, Documento)

        Try
            Using Seriale As New SerialPort(Porta, CInt(gPortaComBaud), CType(gPortaComParity, Parity), gPortaComByteSize, CType(gPortaComStopBit, StopBits))
                Seriale.ReceivedBytesThreshold = gPortaComRThreshold
                Seriale.Encoding = System.Text.Encoding.UTF8
                Seriale.Open()
                For Each Riga As String In File.ReadAllLines(FileStampa)
                    Seriale.Write(Riga & vbCrLf)
                    If gUsaRitardo > 0 Then Thread.Sleep(gUsaRitardo)
                Next
            End Using
            Return True
        Catch ex As Exception
            MessageBox.Show("Errore di stampa sulla porta " & Porta & ": " & ex.Message, "STAMPA", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends the print file to the active Bluetooth printer, chosen and connected by
    ''' CollegaBluetooth with the PIN gPinStampante. Unless the user switches printers from the
    ''' menu (CambiaStampante), documents go to the GV printer and summaries to the FG one (the GV
    ''' one when no FG is set); a change drops the printer chosen before, as the menu does. With no
    ''' printer reached the error is shown and False returned.
    ''' </summary>
    Private Function InviaSuBluetooth(ByVal FileStampa As String, ByVal Documento As Boolean) As Boolean
        Dim cliBT As New BluetoothClient
        Dim Stampante As String
        Dim Dati() As Byte

        If Not gCambiaStampante Then
            Stampante = If(Documento OrElse gBTPrinterFG = "", gBTPrinterGV, gBTPrinterFG)
            If Stampante <> gBTPrinterAttiva Then
                gBTPrinterAttiva = Stampante
                cApp.StampanteSelezionata = -1
            End If
        End If

        Try
            Dati = File.ReadAllBytes(FileStampa)
            If Not CollegaBluetooth(cliBT, gPinStampante) Then Return False
            cliBT.GetStream.Write(Dati, 0, Dati.Length)
            Return True
        Catch ex As Exception
            MessageBox.Show("Errore nella stampa BLUETOOTH: " & ex.Message, "Gestione Bluetooth")
            Return False
        Finally
            cliBT.Close()
        End Try
    End Function

End Module
