' Builds the printable summary from the Incassi, NotaSpese, Distinta and Assegni tables, pads
' values into fixed-width fields for the printer, and opens a Bluetooth serial link to the
' printer. CompilaDati_ND loads all queries into one DataSet through LoadDSTable, then replaces
' &-placeholders in the pLayoutTESTA, pLayoutCORPO and pLayoutPIEDE templates, leaving the filled
' text in the module-level pTesta, pCorpo and pPiede. Every amount passes through the sWrite
' overloads, which collapse into the five-argument version. CollegaBluetooth either reuses the
' printer cached in cApp or discovers devices and picks one, then connects to its SerialPort
' service. The layout templates must be set before CompilaDati_ND runs, because it reads them and
' overwrites the three output strings.
Imports System.Threading
Imports InTheHand.Net
Imports InTheHand.Net.Bluetooth
Imports InTheHand.Net.Sockets
Imports InTheHand.Windows.Forms
Partial Module Stampe


    ''' <summary>
    ''' Returns True unless any step throws, in which case a message box shows the error and False
    ''' is returned; the output strings may then be only partly filled.
    ''' </summary>
    Private Function CompilaDati_ND() As Boolean
        ' -----------------------------------------------------
        ' Stampa riepilogo NOTA DI DEBITO
        '
        ' -----------------------------------------------------
        Dim dsDati As New DataSet
        Dim Sql As String

        Dim iR As Integer

        Dim tVoce As String
        ' Running totals: cTotIN is receipts, cTotNS the expense note total, and cTotal the
        ' counted cash plus cheques; the footer figures are differences of these.
        Dim cTotIN As Decimal
        Dim cTotTicket As Decimal
        Dim cTotNS As Decimal
        Dim cTotal As Decimal

        Try

            CompilaDati_ND = True

            ' SUM with no matching rows still yields one row whose columns are NULL, so the
            ' Rows.Count check below passes and ChkNull turns the NULLs into 0.
            Sql = "SELECT SUM(Importo) AS Incasso, SUM(ImportoTicket) as IncassoTicket FROM Incassi WHERE InHost = 0 and Annullato = 0"
            LoadDSTable(dsDati, Sql, "Incasso")

            Sql = "SELECT * FROM NotaSpese WHERE IDNota = 1"
            LoadDSTable(dsDati, Sql, "NOtaSpese")

            Sql = "SELECT * FROM Distinta WHERE IDDistinta = 1"
            LoadDSTable(dsDati, Sql, "Distinta")

            Sql = "SELECT sum(Importo) as Incasso FROM Assegni WHERE InHost = 0 and Annullato = 0"
            LoadDSTable(dsDati, Sql, "Assegni")

            ' Only the row count of this detail query is used, as the number of cheques printed in
            ' &NASS.
            Sql = "SELECT * FROM Assegni WHERE InHost = 0 and Annullato = 0"
            LoadDSTable(dsDati, Sql, "NumAssegni")

            ' sostituzione variabili testata
            pTesta = pLayoutTESTA



            pTesta = pTesta.Replace("&DATA", Now.ToString("dd/MM/yyyy"))
            pTesta = pTesta.Replace("&ORA", Now.ToString("HH:mm"))
            ' The code "000" means no substitute agent, so the agent's own code and company name
            ' go into the header.
            If gCodAgenteSostitutivo <> "000" Then
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgenteSostitutivo.Trim, ""))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gDesAgenteSostitutivo.Trim, ""))
            Else
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgente.Trim, ""))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gAgenteRagSociale.Trim, ""))
            End If
            pTesta = pTesta.Replace("&TITLE", "   R I E P I L O G O    F I N A L E   ")

            If dsDati.Tables.Contains("Incasso") AndAlso dsDati.Tables("Incasso").Rows.Count > 0 Then
                ' sWrite right-aligns the formatted amount in 8 characters, e.g. 1234.5 with
                ' "####0.00" becomes " 1234.50".
                Sql = sWrite(ChkNull(dsDati.Tables("Incasso").Rows(0)("Incasso"), 0), "N", 8, "####0.00")
                pTesta = pTesta.Replace("&TOTIN", Sql)
                Sql = sWrite(ChkNull(dsDati.Tables("Incasso").Rows(0)("IncassoTicket"), 0), "N", 8, "####0.00")
                pTesta = pTesta.Replace("&TOTTICKET", Sql)
                ' Totals are kept as Decimal for the footer arithmetic.
                cTotIN = CDec(ChkNull(dsDati.Tables("Incasso").Rows(0)("Incasso"), 0))
                cTotTicket = CDec(ChkNull(dsDati.Tables("Incasso").Rows(0)("IncassoTicket"), 0))
            Else
                pTesta = pTesta.Replace("&TOTIN", "0,00")
                pTesta = pTesta.Replace("&TOTTICKET", "0,00")
                cTotIN = 0
            End If

            If dsDati.Tables.Contains("NotaSpese") AndAlso dsDati.Tables("NotaSpese").Rows.Count > 0 Then
                Sql = sWrite(ChkNull(dsDati.Tables("NotaSpese").Rows(0)("TotSpese"), 0), "N", 8, "####0.00")
                pTesta = pTesta.Replace("&TOTNS", Sql)
                cTotNS = CDec(ChkNull(dsDati.Tables("NotaSpese").Rows(0)("TotSpese"), 0))
            Else
                pTesta = pTesta.Replace("&TOTNS", "0,00")
                cTotNS = 0
            End If

            ' Scorporo la sezione del corpo
            pCorpo = ""

            If dsDati.Tables.Contains("NotaSpese") AndAlso dsDati.Tables("NotaSpese").Rows.Count > 0 Then
                ' Voci spesa NOTA di debito
                For iR = 1 To 8
                    Sql = ChkNull(dsDati.Tables("NotaSpese").Rows(0)("DesVoce" & iR.ToString), "")
                    If Sql.Trim <> "" Then
                        tVoce = Trim(pLayoutCORPO)
                        ' Padding and cutting to 20 characters caps the description; sWrite "A"
                        ' then trims again and re-pads, so leading spaces in the description are
                        ' dropped.
                        Sql = Sql.PadRight(20).Substring(0, 20)
                        Sql = sWrite(Sql, "A", 20)
                        tVoce = tVoce.Replace("&NDES", Sql)
                        Sql = sWrite(ChkNull(dsDati.Tables("NotaSpese").Rows(0)("Voce" & iR.ToString), 0), "N", 8, "####0.00")
                        tVoce = tVoce.Replace("&NIMP", Sql)
                        ' The trimmed template plus one space and CRLF makes each item exactly one
                        ' printed line.
                        tVoce = tVoce.Trim & " " & vbCrLf
                        pCorpo &= tVoce
                    End If
                Next
            Else
                ' Without an expense note the body still gets one line with an empty description
                ' and a zero amount.
                tVoce = Trim(pLayoutCORPO)
                tVoce = tVoce.Replace("&NDES", "")
                tVoce = tVoce.Replace("&NIMP", "0,00")
                tVoce = tVoce.Trim & " " & vbCrLf
                pCorpo &= tVoce
            End If

            pPiede = pLayoutPIEDE

            Sql = sWrite(cTotIN - cTotNS, "N", 8, "####0.00")
            pPiede = pPiede.Replace("&TOTDV", Sql)

            cTotal = 0
            ' The value of &NDIS is taken from gNumeroDistinta, not from the loaded Distinta row.
            If dsDati.Tables.Contains("Distinta") AndAlso dsDati.Tables("Distinta").Rows.Count > 0 Then
                pPiede = pPiede.Replace("&NDIS", gNumeroDistinta.ToString)
                ' 500
                Sql = ChkNull(dsDati.Tables("Distinta").Rows(0)("Num500"), "0")
                pPiede = pPiede.Replace("&P500", Sql)
                Sql = sWrite(ChkNull(dsDati.Tables("Distinta").Rows(0)("Num500"), 0) * 500, "N", 8, "####0.00")
                pPiede = pPiede.Replace("&T500", Sql)
                ' cTotal accumulates count times face value, e.g. Num500 = 2, Num50 = 3 and Moneta
                ' = 1.50 give 1000 + 150 + 1.50 = 1151.50.
                cTotal = CDec(ChkNull(dsDati.Tables("Distinta").Rows(0)("Num500"), 0) * 500)
                ' 200
                Sql = ChkNull(dsDati.Tables("Distinta").Rows(0)("Num200"), "0")
                pPiede = pPiede.Replace("&P200", Sql)
                Sql = sWrite(ChkNull(dsDati.Tables("Distinta").Rows(0)("Num200"), 0) * 200, "N", 8, "####0.00")
                pPiede = pPiede.Replace("&T200", Sql)
                cTotal += CDec(ChkNull(dsDati.Tables("Distinta").Rows(0)("Num200"), 0) * 200)
                ' 100
                Sql = ChkNull(dsDati.Tables("Distinta").Rows(0)("Num100"), "0")
                pPiede = pPiede.Replace("&P100", Sql)
                Sql = sWrite(ChkNull(dsDati.Tables("Distinta").Rows(0)("Num100"), 0) * 100, "N", 8, "####0.00")
                pPiede = pPiede.Replace("&T100", Sql)
                cTotal += CDec(ChkNull(dsDati.Tables("Distinta").Rows(0)("Num100"), 0) * 100)
                ' 50
                Sql = ChkNull(dsDati.Tables("Distinta").Rows(0)("Num50"), "0")
                pPiede = pPiede.Replace("&P50", Sql)
                Sql = sWrite(ChkNull(dsDati.Tables("Distinta").Rows(0)("Num50"), 0) * 50, "N", 8, "####0.00")
                pPiede = pPiede.Replace("&T50", Sql)
                cTotal += CDec(ChkNull(dsDati.Tables("Distinta").Rows(0)("Num50"), 0) * 50)
                ' 20
                Sql = ChkNull(dsDati.Tables("Distinta").Rows(0)("Num20"), "0")
                pPiede = pPiede.Replace("&P20", Sql)
                Sql = sWrite(ChkNull(dsDati.Tables("Distinta").Rows(0)("Num20"), 0) * 20, "N", 8, "####0.00")
                pPiede = pPiede.Replace("&T20", Sql)
                cTotal += CDec(ChkNull(dsDati.Tables("Distinta").Rows(0)("Num20"), 0) * 20)
                ' 10
                Sql = ChkNull(dsDati.Tables("Distinta").Rows(0)("Num10"), "0")
                pPiede = pPiede.Replace("&P10", Sql)
                Sql = sWrite(ChkNull(dsDati.Tables("Distinta").Rows(0)("Num10"), 0) * 10, "N", 8, "####0.00")
                pPiede = pPiede.Replace("&T10", Sql)
                cTotal += CDec(ChkNull(dsDati.Tables("Distinta").Rows(0)("Num10"), 0) * 10)
                ' 5
                Sql = ChkNull(dsDati.Tables("Distinta").Rows(0)("Num5"), "0")
                pPiede = pPiede.Replace("&P5", Sql)
                Sql = sWrite(ChkNull(dsDati.Tables("Distinta").Rows(0)("Num5"), 0) * 5, "N", 8, "####0.00")
                pPiede = pPiede.Replace("&T5", Sql)
                cTotal += CDec(ChkNull(dsDati.Tables("Distinta").Rows(0)("Num5"), 0) * 5)
                ' 2
                Sql = ChkNull(dsDati.Tables("Distinta").Rows(0)("Num2"), "0")
                pPiede = pPiede.Replace("&P2", Sql)
                Sql = sWrite(ChkNull(dsDati.Tables("Distinta").Rows(0)("Num2"), 0) * 2, "N", 8, "####0.00")
                pPiede = pPiede.Replace("&T2", Sql)
                cTotal += CDec(ChkNull(dsDati.Tables("Distinta").Rows(0)("Num2"), 0) * 2)
                ' 1
                Sql = ChkNull(dsDati.Tables("Distinta").Rows(0)("Num1"), "0")
                pPiede = pPiede.Replace("&P1", Sql)
                Sql = sWrite(ChkNull(dsDati.Tables("Distinta").Rows(0)("Num1"), 0) * 1, "N", 8, "####0.00")
                pPiede = pPiede.Replace("&T1", Sql)
                cTotal += CDec(ChkNull(dsDati.Tables("Distinta").Rows(0)("Num1"), 0) * 1)
                ' moneta
                Sql = ChkNull(dsDati.Tables("Distinta").Rows(0)("Moneta"), "0")
                Sql = sWrite(ChkNull(dsDati.Tables("Distinta").Rows(0)("Moneta"), 0), "N", 8, "####0.00")
                pPiede = pPiede.Replace("&T0", Sql)
                ' Moneta is an amount rather than a count, so it is added as is and only its total
                ' (&T0) is printed.
                cTotal += CDec(ChkNull(dsDati.Tables("Distinta").Rows(0)("Moneta"), 0))
            Else
                ' Nessuna distinta
                pPiede = pPiede.Replace("&NDIS", " ")
                ' 500
                pPiede = pPiede.Replace("&P500", "0")
                pPiede = pPiede.Replace("&T500", "0")
                ' 200
                pPiede = pPiede.Replace("&P200", "0")
                pPiede = pPiede.Replace("&T200", "0")
                ' 100
                pPiede = pPiede.Replace("&P100", "0")
                pPiede = pPiede.Replace("&T100", "0")
                ' 50
                pPiede = pPiede.Replace("&P50", "0")
                pPiede = pPiede.Replace("&T50", "0")
                ' 20
                pPiede = pPiede.Replace("&P20", "0")
                pPiede = pPiede.Replace("&T20", "0")
                ' 10
                pPiede = pPiede.Replace("&P10", "0")
                pPiede = pPiede.Replace("&T10", "0")
                ' 5
                pPiede = pPiede.Replace("&P5", "0")
                pPiede = pPiede.Replace("&T5", "0")
                ' 2
                pPiede = pPiede.Replace("&P2", "0")
                pPiede = pPiede.Replace("&T2", "0")
                ' 1
                pPiede = pPiede.Replace("&P1", "0")
                pPiede = pPiede.Replace("&T1", "0")
                ' moneta
                pPiede = pPiede.Replace("&T0", "0")
            End If

            If dsDati.Tables.Contains("Assegni") AndAlso dsDati.Tables("Assegni").Rows.Count > 0 Then
                ' The cheque sum is added to cTotal, so &TOTVE and &TOTDI cover cash plus cheques.
                cTotal += CDec(ChkNull(dsDati.Tables("Assegni").Rows(0)("Incasso"), 0))
                Sql = dsDati.Tables("NumAssegni").Rows.Count.ToString
                pPiede = pPiede.Replace("&NASS", Sql)
                Sql = sWrite(ChkNull(dsDati.Tables("Assegni").Rows(0)("Incasso"), 0) * 1, "N", 8, "####0.00")
                pPiede = pPiede.Replace("&TASS", Sql)
            Else
                pPiede = pPiede.Replace("&NASS", "0")
                pPiede = pPiede.Replace("&TASS", "0")
            End If

            ' &TOTVE and &TOTDI both show cTotal.
            Sql = sWrite(cTotal, "N", 8, "####0.00")
            pPiede = pPiede.Replace("&TOTVE", Sql)

            Sql = sWrite(cTotIN - cTotNS, "N", 8, "####0.00")
            pPiede = pPiede.Replace("&TOTDV", Sql)
            Sql = sWrite(cTotal, "N", 8, "####0.00")
            pPiede = pPiede.Replace("&TOTDI", Sql)


            ' The remainder is what was counted minus what was due, e.g. cTotal 1351.50, cTotIN
            ' 1500 and cTotNS 100 give 1351.50 - 1400 = -48.50.
            Sql = sWrite(cTotal - (cTotIN - cTotNS), "N", 8, "####0.00")
            pPiede = pPiede.Replace("&TOTRE", Sql)

        Catch ex As Exception
            CompilaDati_ND = False
            MessageBox.Show("CompilaDati_ND. Errore: " & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Shorthand overload with no format string, so numbers are converted with CType and a NULL
    ''' number becomes blanks.
    ''' </summary>
    Private Function sWrite(ByVal s As Object, ByVal Tipo As String, ByVal Lung As Short) As String
        Return sWrite(s, Tipo, Lung, "")
    End Function

    ''' <summary>
    ''' Overload with a format string but no blanking of zeros.
    ''' </summary>
    Private Function sWrite(ByVal s As Object, ByVal Tipo As String, ByVal Lung As Short, ByVal Fmt As String) As String
        Return sWrite(s, Tipo, Lung, Fmt, False)
    End Function

    ''' <summary>
    ''' Tipo "A" gives left-aligned text cut or padded to Lung; Tipo "N" gives a right-aligned
    ''' number; any other Tipo returns an empty string.
    ''' </summary>
    Private Function sWrite(ByVal s As Object, ByVal Tipo As String, ByVal Lung As Short, ByVal Fmt As String, ByVal SpaziSeZero As Boolean) As String
        Dim Ris As String = ""
        ' For NULL or Nothing input, text and unformatted numbers become Lung spaces, while a
        ' formatted number returns Format(0, Fmt) unpadded, e.g. "0.00" rather than "    0.00".
        If IsDBNull(s) OrElse IsNothing(s) Then
            If Tipo = "A" Then
                Return Space(Lung)
            Else
                If Fmt = "" Or SpaziSeZero Then
                    Return Space(Lung)
                Else
                    Return Format(0, Fmt)
                End If
            End If
        Else
            If Tipo = "A" Then
                ' Text is trimmed before being fitted, so leading and trailing spaces of the input
                ' never reach the output.
                Ris = Trim(CType(s, String)).Trim
                If Ris.Length > Lung Then
                    Ris = Ris.Substring(0, Lung)
                Else
                    If Ris.Length < Lung Then
                        Ris = Ris.PadRight(Lung, " "c)
                    End If
                End If
            Else
                If Tipo = "N" Then
                    If Fmt <> "" Then
                        Ris = Format(s, Fmt).Trim
                    Else
                        Ris = CType(s, String)
                        Ris = Ris.Trim
                    End If
                    ' A value longer than Lung loses its rightmost characters, e.g. "123456.78" at
                    ' length 8 becomes "123456.7", so the width must fit the largest expected
                    ' amount.
                    If Ris.Length > Lung Then
                        Ris = Ris.Substring(0, Lung)
                    Else
                        If Ris.Length < Lung Then
                            Ris = Ris.PadLeft(Lung, " "c)
                        End If
                    End If
                    ' With SpaziSeZero, a numeric zero is printed as Lung spaces after formatting,
                    ' leaving the field blank.
                    If IsNumeric(s) Then
                        If SpaziSeZero Then
                            If CDec(s) = 0 Then
                                Ris = Space(Lung)
                            End If
                        End If
                    End If
                End If
            End If
            Return Ris
        End If
    End Function


    ' FUNZIONI BLUETOOTH 

    ''' <param name="cliBT">Riferimento al BluetoothClient</param>
    ''' <param name="PinStampante">PIN della Stampante</param>
    Private Function CollegaBluetooth(ByRef cliBT As BluetoothClient, ByVal PinStampante As String) As Boolean
        ' Stays True until a step fails, and gates both device selection and the final Connect.
        Dim ris As Boolean = True
        Dim btinfo As BluetoothDeviceInfo
        Dim serviceEndPoint As BluetoothEndPoint

        Dim pos As Integer
        Dim NumPayAttivi As Integer

        Try

            ' A powered-off radio is switched to Connectable, and the 5 second pause gives it time
            ' to come up before discovery or connection.
            If BluetoothRadio.PrimaryRadio.Mode = InTheHand.Net.Bluetooth.RadioMode.PowerOff Then
                BluetoothRadio.PrimaryRadio.Mode = InTheHand.Net.Bluetooth.RadioMode.Connectable
                Thread.Sleep(5000)
            End If

            ' A value of -1 means no printer has been chosen yet; once one is chosen, its name and
            ' address are cached in cApp and later calls skip discovery and connect to the cached
            ' address directly.
            If cApp.StampanteSelezionata = -1 Then
                Dim btList As BluetoothDeviceInfo()
                Dim n As Integer
                Dim ListaStampanti As New List(Of String)

                'Cerca tutte le stampati BT agganciate al telef
                btList = cliBT.DiscoverDevices
                ' With no devices found, an error is shown and the function returns False without
                ' trying to connect.
                If btList.Length = 0 Then
                    MessageBox.Show("Errore nel collegamento BLUETOOTH: Nessun device trovato.", "Gestione Bluetooth")
                    ris = False
                End If

                If ris Then
                    pos = -1
                    NumPayAttivi = 0
                    ' A device matches when its trimmed name equals gBTPrinterAttiva; every device
                    ' is also listed as "name - address" for the selection dialog.
                    For n = 0 To btList.Length - 1
                        If btList(n).DeviceName.Trim = gBTPrinterAttiva Then
                            pos = n
                            NumPayAttivi += 1
                        End If
                        ListaStampanti.Add(btList(n).DeviceName.Trim & " - " & btList(n).DeviceAddress.ToString)
                    Next
                    'Se non trova la PRINTER-BT attiva
                    'Oppure ne trova di più allora mostra la lista
                    If pos = -1 Or NumPayAttivi > 1 Then
                        Using scelta As New frmSceltaStampante
                            scelta.ListaStampanti = ListaStampanti
                            scelta.ShowDialog()
                            ' The chosen index is used directly on btList, which relies on
                            ' ListaStampanti having been built in the same order; an index outside
                            ' btList throws and ends in the Catch, returning False.
                            pos = scelta.StampanteSelezionata
                        End Using
                    End If

                    btinfo = btList(pos)
                    ' An unauthenticated device gets the given PIN registered before connecting,
                    ' so pairing can complete during Connect.
                    If btinfo.Authenticated = False Then BluetoothSecurity.SetPin(btinfo.DeviceAddress, PinStampante)

                    ' Setting 0 marks the printer as chosen, so the next call bypasses discovery.
                    cApp.StampanteSelezionata = 0
                    cApp.StampanteSelezionataNome = btinfo.DeviceName.Trim
                    cApp.StampanteSelezionataIndirizzoBT = btinfo.DeviceAddress
                End If

            End If

            If ris Then
                ' The connection targets the SerialPort service, meaning the printer is reached
                ' over a serial-port profile link on the same cliBT passed in by reference.
                serviceEndPoint = New BluetoothEndPoint(cApp.StampanteSelezionataIndirizzoBT, BluetoothService.SerialPort)
                cliBT.Connect(serviceEndPoint)
            End If

        Catch ex As Exception
            MessageBox.Show("Errore nel collegamento BLUETOOTH: " & ex.Message, "Gestione Bluetooth")
            ris = False
        End Try
        Return ris
    End Function

    ''' <summary>
    ''' Overload that forwards the file with the second argument set to True.
    ''' </summary>
    Private Function InviaSuBluetooth(ByVal FileSTAMPA As String) As Boolean
        Return InviaSuBluetooth(FileSTAMPA, True)
    End Function

End Module
