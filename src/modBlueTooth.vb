' Points a Bluetooth virtual serial port at the right printer by writing registry values.
' VerifyBTPrinter picks the GV or FG printer name and address. If the address is empty, it
' searches the device list that ReadBTDevices builds from RegistryReadBTDevices. It then calls
' SetFavoriteBTPrinter, and on failure calls ResetFavoriteBTPrinter to put the port back in search
' mode. Last_BTPrinter_MacAddress remembers the address last set successfully, so a repeat call
' for the same printer returns early. BTDevices keeps the parsed device list between calls.
Imports InTheHand.Net
Imports InTheHand.Net.Bluetooth
Imports InTheHand.Net.Sockets
Imports Microsoft.Win32


Module modBlueTooth

    ''' <summary>
    ''' Cache filled by ReadBTDevices. It stays Nothing when the registry lists no devices, so
    ''' VerifyBTPrinter reads the registry again on its next call.
    ''' </summary>
    Friend BTDevices() As structureBTDevices
    Friend GV_BTPrinter_MacAddress As String
    Friend FG_BTPrinter_MacAddress As String
    ''' <summary>
    ''' Address last applied with success by SetFavoriteBTPrinter. Empty means no favourite is known
    ''' to be set.
    ''' </summary>
    Friend Last_BTPrinter_MacAddress As String

    ''' <summary>
    ''' StampeGV True uses gBTPrinterGV with GV_BTPrinter_MacAddress, and False uses the FG pair.
    ''' Any exception is shown in a message box and swallowed, so the caller never learns of a
    ''' failure.
    ''' </summary>
    Friend Sub VerifyBTPrinter(Optional ByVal StampeGV As Boolean = True)
        Dim InputName As String
        Dim PrinterMacAddress As String
        Dim SetOK As Boolean
        Dim i As Integer

        Try

            'tipo stampante
            If StampeGV Then
                InputName = gBTPrinterGV
                PrinterMacAddress = GV_BTPrinter_MacAddress
            Else
                InputName = gBTPrinterFG
                PrinterMacAddress = FG_BTPrinter_MacAddress
            End If

            'per evitare di ripetere ogni volta la SetFavoriteBTPrinter, controllo se ho già letto lo stesso Mac Address
            'quello in InputName e PrinterMacAddress è stato già impostato come Favorite BluTooth
            If Last_BTPrinter_MacAddress <> "" Then
                ' Alternating between the GV and FG printers gives different addresses here, so
                ' the registry is rewritten on each switch.
                If Last_BTPrinter_MacAddress = PrinterMacAddress Then
                    Exit Sub
                End If
            End If

            'se non riesco a leggere il MacAddress da GestioniPocketPC, cerco di prenderlo dal Registry
            If PrinterMacAddress = "" Then
                If BTDevices Is Nothing Then
                    ReadBTDevices()
                End If
                If Not BTDevices Is Nothing Then
                    ' Each device whose name starts with InputName, ignoring case, is matched, and
                    ' the loop does not stop at the first match, so the last match in registry
                    ' order wins. The address is also stored in the GV or FG global, so later
                    ' calls skip this search.
                    For i = 0 To BTDevices.GetUpperBound(0)
                        ' DeviceName is Nothing only for entries whose string had no ';', which
                        ' happens when RegistryReadBTDevices could not open that device's subkey.
                        If Not BTDevices(i).DeviceName Is Nothing AndAlso BTDevices(i).DeviceName.ToUpper.StartsWith(InputName.ToUpper) Then
                            If StampeGV Then
                                GV_BTPrinter_MacAddress = BTDevices(i).MacAddress
                                PrinterMacAddress = GV_BTPrinter_MacAddress
                            Else
                                FG_BTPrinter_MacAddress = BTDevices(i).MacAddress
                                PrinterMacAddress = FG_BTPrinter_MacAddress
                            End If
                        End If
                    Next i
                End If
            End If

            'ora se ho un MacAddress, provo a recuperare la stampante BTPrinter in questione
            If PrinterMacAddress <> "" Then
                SetOK = SetFavoriteBTPrinter(PrinterMacAddress)
            Else
                SetOK = False
            End If


            ' A failed or impossible set clears the port settings, so no earlier printer stays the
            ' favourite.
            If SetOK Then
                Last_BTPrinter_MacAddress = PrinterMacAddress
            Else
                ' Last_BTPrinter_MacAddress is cleared here, so the next call sets the favourite again.
                Last_BTPrinter_MacAddress = ""
                ResetFavoriteBTPrinter()
            End If


        Catch ex As Exception
            MessageBox.Show("Gestione verifica stampante BlueTooth. Errore!")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds BTDevices from scratch, one entry per 'address;name' string in registry subkey
    ''' order. For example, 'A1;PRN' gives MacAddress 'A1' and DeviceName 'PRN'. The function
    ''' returns no value.
    ''' </summary>
    Friend Function ReadBTDevices()

        Dim StringaDevice() As String = RegistryReadBTDevices()
        Dim StringaDevicePiece() As String
        Dim s As String
        Dim i As Integer = -1

        BTDevices = Nothing
        If Not StringaDevice Is Nothing Then
            For Each s In StringaDevice
                i = i + 1
                ReDim Preserve BTDevices(i)
                StringaDevicePiece = s.Split(New Char() {CType(";", Char)})
                BTDevices(i).MacAddress = StringaDevicePiece(0)
                If StringaDevicePiece.GetUpperBound(0) >= 1 Then
                    BTDevices(i).DeviceName = StringaDevicePiece(1)
                End If
            Next s
        End If
    End Function

    ''' <summary>
    ''' Returns one string per subkey under Devices, built from the subkey name, ';' and its
    ''' DeviceName value (empty if that value is missing). The subkey names are the device
    ''' addresses, the same names SetFavoriteBTPrinter opens. If the key is absent, the result is
    ''' Nothing. After an exception, whatever was built so far is returned from Finally.
    ''' </summary>
    Friend Function RegistryReadBTDevices() As String()
        Dim rk As RegistryKey
        Dim StringaRitorno() As String
        Dim i As Integer
        Dim DeviceName As String

        Try
            Dim regKey As String = "SOFTWARE\Socket Communications\BtDevWin\1.0\Devices"
            rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regKey, False)
            If Not rk Is Nothing Then
                StringaRitorno = rk.GetSubKeyNames()
                rk.Close()
            End If
            If Not StringaRitorno Is Nothing Then
                For i = 0 To StringaRitorno.GetUpperBound(0)
                    rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regKey & "\" & StringaRitorno(i), False)
                    If Not rk Is Nothing Then
                        DeviceName = CType(rk.GetValue("DeviceName", ""), String)
                        ' The entry is appended to in place, so a subkey that cannot be opened
                        ' keeps its bare name with no ';'.
                        StringaRitorno(i) &= ";" & DeviceName
                        rk.Close()
                    End If
                Next i
            End If
        Catch ex As Exception
            MessageBox.Show("RegistryReadBTDevices. Errore: " & ex.Message)
        Finally
            If Not rk Is Nothing Then
                rk.Close()
            End If
            RegistryReadBTDevices = StringaRitorno
        End Try
    End Function

    ''' <summary>
    ''' Writes three keys: remote address, client mode and channel 1 on the COM port key;
    ''' UseFavoriteCom 1; and DefaultDev 1 on the device's own subkey. Returns True if any key could
    ''' be opened and written, even when others are missing. Returns False when none opened or an
    ''' exception occurred.
    ''' </summary>
    Friend Function SetFavoriteBTPrinter(ByVal MacAddress) As Boolean

        Dim rk As RegistryKey
        Dim regKey As String
        Dim SetOK As Boolean

        Try

            regKey = "SOFTWARE\Socket Communications\Bluetooth\Socket BT COM Port"
            rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regKey, True)
            If Not rk Is Nothing Then
                rk.SetValue("Remote Address", MacAddress, RegistryValueKind.String)
                rk.SetValue("Mode", "client", RegistryValueKind.String)
                rk.SetValue("BTVCOMM Channel", 1, RegistryValueKind.DWord)
                SetOK = True
                rk.Close()
            End If

            regKey = "SOFTWARE\Socket Communications\BtDevWin\1.0"
            rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regKey, True)
            If Not rk Is Nothing Then
                rk.SetValue("UseFavoriteCom", 1, RegistryValueKind.DWord)
                SetOK = True
                rk.Close()
            End If

            ' MacAddress is untyped, so it is converted to String to name the per-device subkey.
            regKey = "SOFTWARE\Socket Communications\BtDevWin\1.0\Devices\" & CType(MacAddress, String)
            rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regKey, True)
            If Not rk Is Nothing Then
                rk.SetValue("DefaultDev", 1, RegistryValueKind.DWord)
                SetOK = True
                rk.Close()
            End If

        Catch ex As Exception
            SetOK = False
            MessageBox.Show("SetFavoriteBTPrinter. Errore: " & ex.Message)
        Finally
            If Not rk Is Nothing Then
                rk.Close()
            End If
            SetFavoriteBTPrinter = SetOK
        End Try

    End Function

    ''' <summary>
    ''' Reverses SetFavoriteBTPrinter: empty address, search mode, channel 0, UseFavoriteCom 0, and
    ''' DefaultDev 0 on every device subkey rather than on one. Returns True if at least one key was
    ''' written.
    ''' </summary>
    Friend Function ResetFavoriteBTPrinter() As Boolean

        Dim rk As RegistryKey
        Dim regKey As String
        Dim ResetOK As Boolean
        Dim StringaRitorno() As String
        Dim i As Integer

        Try

            regKey = "SOFTWARE\Socket Communications\Bluetooth\Socket BT COM Port"
            rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regKey, True)
            If Not rk Is Nothing Then
                rk.SetValue("Remote Address", "", RegistryValueKind.String)
                rk.SetValue("Mode", "search", RegistryValueKind.String)
                rk.SetValue("BTVCOMM Channel", 0, RegistryValueKind.DWord)
                ResetOK = True
                rk.Close()
            End If

            regKey = "SOFTWARE\Socket Communications\BtDevWin\1.0"
            rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regKey, True)
            If Not rk Is Nothing Then
                rk.SetValue("UseFavoriteCom", 0, RegistryValueKind.DWord)
                ResetOK = True
                rk.Close()
            End If

            regKey = "SOFTWARE\Socket Communications\BtDevWin\1.0\Devices"
            rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regKey, False)
            If Not rk Is Nothing Then
                StringaRitorno = rk.GetSubKeyNames()
                rk.Close()
            End If
            If Not StringaRitorno Is Nothing Then
                For i = 0 To StringaRitorno.GetUpperBound(0)
                    rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regKey & "\" & StringaRitorno(i), True)
                    If Not rk Is Nothing Then
                        rk.SetValue("DefaultDev", 0, RegistryValueKind.DWord)
                        ResetOK = True
                        rk.Close()
                    End If
                Next i
            End If
        Catch ex As Exception
            ResetOK = False
            MessageBox.Show("ResetFavoriteBTPrinter. Errore: " & ex.Message)
        Finally
            If Not rk Is Nothing Then
                rk.Close()
            End If
            ResetFavoriteBTPrinter = ResetOK
        End Try
    End Function

    ''' <summary>
    ''' One registry device. MacAddress is the subkey name and DeviceName is its DeviceName value.
    ''' </summary>
    Friend Structure structureBTDevices
        Public MacAddress As String
        Public DeviceName As String
    End Structure


End Module
