' Drives the RAS dial-up functions of coredll.dll: dialing a phonebook entry with a user name and
' password, polling its state, turning state and error codes into text, hanging up, and hanging up
' every active connection. The native structures are built by hand in unmanaged buffers. Each
' buffer has a small declared header holding dwSize, followed by fixed-length character fields
' whose offsets come from the length constants times Marshal.SystemDefaultCharSize. Dial calls
' RasDial and then polls RasConnectStatus until the state reaches RASCS_Done or 40 polls pass. On
' failure it reads dwError through RasGetError and releases the handle through HangUp.
' StopAllConnections lists connections with RasEnumConnections, regrowing its buffer once if
' needed, and passes each handle to HangUp. No state is kept between calls; each method allocates
' and frees its own buffer.
#Region " IMPORT "

Imports System.Runtime.InteropServices

#End Region

Friend Module RAS

#Region " COSTANTI & ENUMS "

    ''' <summary>
    ''' Lengths of the character fields in the dial parameter buffer, counted in characters; Dial
    ''' multiplies each by Marshal.SystemDefaultCharSize to get bytes. A value written into one of
    ''' these fields must fit together with its terminating Chr(0), so the entry name can have at
    ''' most 20 characters.
    ''' </summary>
    Friend Const RAS_MaxEntryName As Int32 = 21
    Friend Const RAS_MaxPhoneNumber As Int32 = 129
    Friend Const RAS_MaxCallbackNumber As Int32 = 49
    Friend Const UNLEN As Int32 = 257
    Friend Const PWLEN As Int32 = 257
    Friend Const DNLEN As Int32 = 16

    ''' <summary>
    ''' Base values for RASCONNSTATE: paused states start at RASCS_Paused and final states at
    ''' RASCS_Done, which Dial compares against to decide whether the dial has finished.
    ''' </summary>
    Private Const RASCS_Paused As Int32 = &H1000
    Private Const RASCS_Done As Int32 = &H2000
    ''' <summary>
    ''' First RAS error code; the RasError members are written as offsets from it, and RasErrorDesc
    ''' prints it in its texts.
    ''' </summary>
    Private Const RASBase As Int32 = 600
    Private Const Success As Int32 = 0
    ''' <summary>
    ''' Device type and name field lengths in characters; they size the space after the
    ''' RASConnStatus header in RasConnectStatus and RasGetError.
    ''' </summary>
    Friend Const RAS_MAXDEVICETYPE As Int32 = 17
    Friend Const RAS_MAXDEVICENAME As Int32 = 129
    ''' <summary>
    ''' Byte size of one record in the RasEnumConnections buffer. StopAllConnections writes it into
    ''' the first record and multiplies it by the record count. With a 4-byte handle and 2-byte
    ''' chars it equals 4 + 4 + 22 * 2, the stride that StopAllConnections walks.
    ''' </summary>
    Private Const RasConnSize As Int32 = 52

    ''' <summary>
    ''' States 0 to 23 run in order. RASCS_Interactive through RASCS_PasswordExpired take &amp;H1000
    ''' to &amp;H1003, and RASCS_Connected and RASCS_DisConnected take &amp;H2000 and &amp;H2001.
    ''' Any value below RASCS_Done is therefore a state that has not finished.
    ''' </summary>
    Friend Enum RASCONNSTATE As Int32
        RASCS_OpenPort = 0
        RASCS_PortOpened = 1
        RASCS_ConnectDevice = 2
        RASCS_DeviceConnected = 3
        RASCS_AllDevicesConnected = 4
        RASCS_Authenticate = 5
        RASCS_AuthNotify = 6
        RASCS_AuthRetry = 7
        RASCS_AuthCallback = 8
        RASCS_AuthChangePassword = 9
        RASCS_AuthProject = 10
        RASCS_AuthLinkSpeed = 11
        RASCS_AuthAck = 12
        RASCS_ReAuthenticate = 13
        RASCS_Authenticated = 14
        RASCS_PrepareForCallback = 15
        RASCS_WaitForModemReset = 16
        RASCS_WaitForCallback = 17
        RASCS_Projected = 18
        RASCS_StartAuthentication = 19 'Windows CE 2.11 and later
        RASCS_CallbackComplete = 20 ' Windows CE 2.11 and later
        RASCS_LogonNetwork = 21   ' Windows CE 2.11 and later
        RASCS_SubEntryConnected = 22  ' Windows CE 3.0 and later
        RASCS_SubEntryDisconnected = 23  ' Windows CE 3.0 and later
        RASCS_Interactive = RASCS_Paused
        RASCS_RetryAuthentication
        RASCS_CallbackSetByCaller
        RASCS_PasswordExpired

        ''' <summary>
        ''' RASCS_DisConnected follows as &amp;H2001, so it ends Dial's polling loop but fails
        ''' Dial's equality test for success.
        ''' </summary>
        RASCS_Connected = RASCS_Done
        RASCS_DisConnected
    End Enum

    ''' <summary>
    ''' Codes run from 600 (PENDING) upward. Members up to ERROR_BAD_STRING (637) are written as
    ''' RASBase plus an offset, and the rest are literals continuing the same run.
    ''' ERROR_BUFFER_TOO_SMALL is 603, the value StopAllConnections tests.
    ''' </summary>
    Friend Enum RasError As Int32
        PENDING = RASBase + 0
        ERROR_INVALID_PORT_HANDLE = RASBase + 1
        ERROR_PORT_ALREADY_OPEN = RASBase + 2
        ERROR_BUFFER_TOO_SMALL = RASBase + 3
        ERROR_WRONG_INFO_SPECIFIED = RASBase + 4
        ERROR_CANNOT_SET_PORT_INFO = RASBase + 5
        ERROR_PORT_NOT_ConnECTED = RASBase + 6
        ERROR_EVENT_INVALID = RASBase + 7
        ERROR_DEVICE_DOES_NOT_EXIST = RASBase + 8
        ERROR_DEVICETYPE_DOES_NOT_EXIST = RASBase + 9
        ERROR_INVALID_BUFFER = RASBase + 10
        ERROR_ROUTE_NOT_AVAILABLE = RASBase + 11
        ERROR_ROUTE_NOT_ALLOCATED = RASBase + 12
        ERROR_INVALID_COMPRESSION_SPECIFIED = RASBase + 13
        ERROR_OUT_OF_BUFFERS = RASBase + 14
        ERROR_PORT_NOT_FOUND = RASBase + 15
        ERROR_ASYNC_REQUEST_PENDING = RASBase + 16
        ERROR_ALREADY_DISConnECTING = RASBase + 17
        ERROR_PORT_NOT_OPEN = RASBase + 18
        ERROR_PORT_DISConnECTED = RASBase + 19
        ERROR_NO_ENDPOINTS = RASBase + 20
        ERROR_CANNOT_OPEN_PHONEBOOK = RASBase + 21
        ERROR_CANNOT_LOAD_PHONEBOOK = RASBase + 22
        ERROR_CANNOT_FIND_PHONEBOOK_ENTRY = RASBase + 23
        ERROR_CANNOT_WRITE_PHONEBOOK = RASBase + 24
        ERROR_CORRUPT_PHONEBOOK = RASBase + 25
        ERROR_CANNOT_LOAD_STRING = RASBase + 26
        ERROR_KEY_NOT_FOUND = RASBase + 27
        ERROR_DISConnECTION = RASBase + 28
        ERROR_REMOTE_DISConnECTION = RASBase + 29
        ERROR_HARDWARE_FAILURE = RASBase + 30
        ERROR_USER_DISConnECTION = RASBase + 31
        ERROR_INVALID_SIZE = RASBase + 32
        ERROR_PORT_NOT_AVAILABLE = RASBase + 33
        ERROR_CANNOT_PROJECT_CLIENT = RASBase + 34
        ERROR_UNKNOWN = RASBase + 35
        ERROR_WRONG_DEVICE_ATTACHED = RASBase + 36
        ERROR_BAD_STRING = RASBase + 37
        ERROR_REQUEST_TIMEOUT = 638
        ERROR_CANNOT_GET_LANA = 639
        ERROR_NETBIOS_ERROR = 640
        ERROR_SERVER_OUT_OF_RESOURCES = 641
        ERROR_NAME_EXISTS_ON_NET = 642
        ERROR_SERVER_GENERAL_NET_FAILURE = 643
        WARNING_MSG_ALIAS_NOT_ADDED = 644
        ERROR_AUTH_INTERNAL = 645
        ERROR_RESTRICTED_LOGON_HOURS = 646
        ERROR_ACCT_DISABLED = 647
        ERROR_PASSWD_EXPIRED = 648
        ERROR_NO_DIALIN_PERMISSION = 649
        ERROR_SERVER_NOT_RESPONDING = 650
        ERROR_FROM_DEVICE = 651
        ERROR_UNRECOGNIZED_RESPONSE = 652
        ERROR_MACRO_NOT_FOUND = 653
        ERROR_MACRO_NOT_DEFINED = 654
        ERROR_MESSAGE_MACRO_NOT_FOUND = 655
        ERROR_DEFAULTOFF_MACRO_NOT_FOUND = 656
        ERROR_FILE_COULD_NOT_BE_OPENED = 657
        ERROR_DEVICENAME_TOO_LONG = 658
        ERROR_DEVICENAME_NOT_FOUND = 659
        ERROR_NO_RESPONSES = 660
        ERROR_NO_COMMAND_FOUND = 661
        ERROR_WRONG_KEY_SPECIFIED = 662
        ERROR_UNKNOWN_DEVICE_TYPE = 663
        ERROR_ALLOCATING_MEMORY = 664
        ERROR_PORT_NOT_CONFIGURED = 665
        ERROR_DEVICE_NOT_READY = 666
        ERROR_READING_INI_FILE = 667
        ERROR_NO_ConnECTION = 668
        ERROR_BAD_USAGE_IN_INI_FILE = 669
        ERROR_READING_SECTIONNAME = 670
        ERROR_READING_DEVICETYPE = 671
        ERROR_READING_DEVICENAME = 672
        ERROR_READING_USAGE = 673
        ERROR_READING_MAXConnECTBPS = 674
        ERROR_READING_MAXCARRIERBPS = 675
        ERROR_LINE_BUSY = 676
        ERROR_VOICE_ANSWER = 677
        ERROR_NO_ANSWER = 678
        ERROR_NO_CARRIER = 679
        ERROR_NO_DIALTONE = 680
        ERROR_IN_COMMAND = 681
        ERROR_WRITING_SECTIONNAME = 682
        ERROR_WRITING_DEVICETYPE = 683
        ERROR_WRITING_DEVICENAME = 684
        ERROR_WRITING_MAXConnECTBPS = 685
        ERROR_WRITING_MAXCARRIERBPS = 686
        ERROR_WRITING_USAGE = 687
        ERROR_WRITING_DEFAULTOFF = 688
        ERROR_READING_DEFAULTOFF = 689
        ERROR_EMPTY_INI_FILE = 690
        ERROR_AUTHENTICATION_FAILURE = 691
        ERROR_PORT_OR_DEVICE = 692
        ERROR_NOT_BINARY_MACRO = 693
        ERROR_DCB_NOT_FOUND = 694
        ERROR_STATE_MACHINES_NOT_STARTED = 695
        ERROR_STATE_MACHINES_ALREADY_STARTED = 696
        ERROR_PARTIAL_RESPONSE_LOOPING = 697
        ERROR_UNKNOWN_RESPONSE_KEY = 698
        ERROR_RECV_BUF_FULL = 699
        ERROR_CMD_TOO_LONG = 700
        ERROR_UNSUPPORTED_BPS = 701
        ERROR_UNEXPECTED_RESPONSE = 702
        ERROR_INTERACTIVE_MODE = 703
        ERROR_BAD_CALLBACK_NUMBER = 704
        ERROR_INVALID_AUTH_STATE = 705
        ERROR_WRITING_INITBPS = 706
        ERROR_INVALID_WIN_HANDLE = 707
        ERROR_NO_PASSWORD = 708
        ERROR_NO_USERNAME = 709
        ERROR_CANNOT_START_STATE_MACHINE = 710
        ERROR_GETTING_COMMSTATE = 711
        ERROR_SETTING_COMMSTATE = 712
        ERROR_COMM_FUNCTION = 713
        ERROR_CONFIGURATION_PROBLEM = 714
        ERROR_X25_DIAGNOSTIC = 715
        ERROR_TOO_MANY_LINE_ERRORS = 716
        ERROR_OVERRUN = 717
        ERROR_ACCT_EXPIRED = 718
        ERROR_CHANGING_PASSWORD = 719
        ERROR_NO_ACTIVE_ISDN_LINES = 720
        ERROR_NO_ISDN_CHANNELS_AVAILABLE = 721
    End Enum

#End Region

#Region " STRUCTURES "

    ''' <summary>
    ''' Header of the status buffer, as rasDialParams is of the dial buffer. The device type and
    ''' name fields follow it in raw memory, sized by RasConnectStatus and RasGetError.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> Friend Structure RASConnStatus
        Public dwSize As Int32
        Public ConnState As Int32
        Public dwError As Int32
    End Structure

    ''' <summary>
    ''' Only the dwSize header is declared. Dial places the entry name, phone, callback, user,
    ''' password and domain fields after it by pointer arithmetic, writing the characters straight
    ''' into the unmanaged buffer.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> Friend Structure rasDialParams
        Dim dwSize As Int32
    End Structure

    <StructLayout(LayoutKind.Sequential)> Friend Structure VBRasDialParams
        Dim EntryName As String
        Dim PhoneNumber As String
        Dim CallbackNumber As String
        Dim UserName As String
        Dim Password As String
        Dim Domain As String

        Dim SubEntryIndex As Int64
        Dim RasDialFunc2CallbackId As Int64
    End Structure

    ''' <summary>
    ''' Header of one record returned by RasEnumConnections; PtrToStructure fills only these two
    ''' fields, and StopAllConnections moves past them by hand to reach the entry name that follows.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> Friend Structure RasConn
        Dim dwSize As Int32
        Dim hRasConn As IntPtr
    End Structure

#End Region

#Region " FUNCTIONS "

    ''' <summary>
    ''' Dial passes 0 for the extensions, phonebook path, notifier type and notifier. The return
    ''' value is 0 on success and hRasConn receives the connection handle; Dial checks hRasConn in
    ''' both its success and failure branches.
    ''' </summary>
    <DllImport("coredll.dll")> Friend Function RasDial( _
        ByVal dialExtensions As Int32, _
        ByVal phoneBookPath As Int32, _
        ByVal rasDialParam As IntPtr, _
        ByVal NotifierType As Int32, _
        ByVal notifier As Int32, _
        ByRef hRasConn As IntPtr) As Int32
    End Function

    ''' <summary>
    ''' Returns 0 when the hang-up is accepted; HangUp turns that into True.
    ''' </summary>
    <DllImport("coredll.dll")> Friend Function RasHangUp(ByVal hRasConn As IntPtr) As Int32
    End Function

    ''' <summary>
    ''' lpRasConnStatus points to a caller-built buffer whose first Int32 holds the full buffer
    ''' size; the return value is 0 on success.
    ''' </summary>
    <DllImport("coredll.dll")> Friend Function RasGetConnectStatus(ByVal hRasConn As IntPtr, ByVal lpRasConnStatus As IntPtr) As Int32
    End Function

    ''' <summary>
    ''' lpcb goes in as the buffer size in bytes, and lpcConnections comes back as the number of
    ''' connections. StopAllConnections treats a 603 return with a positive count as a request for a
    ''' larger buffer.
    ''' </summary>
    <DllImport("coredll.dll")> Friend Function RasEnumConnections(ByVal lpRasConn As IntPtr, ByRef lpcb As Int32, ByRef lpcConnections As Int32) As Int32
    End Function

#End Region

#Region " METHODS "

    ''' <summary>
    ''' Dials the phonebook entry szRasConnection with the given credentials and waits for it to
    ''' reach RASCS_Connected. Returns 0 and sets hRasConnection on success. Otherwise it
    ''' returns a RAS error code (or -1 if the status cannot be read), 9000 when RasDial fails
    ''' without a handle, 9001 when RasDial returns 0 without a handle, 9002 on an exception, or
    ''' 9003 when the connection is still in progress after the polls.
    ''' A Nothing argument throws in GetBytes, before the Try, so it reaches the caller.
    ''' </summary>
    Friend Function Dial(ByVal szRasConnection As String, ByVal szUsername As String, ByVal szPassword As String, ByRef hRasConnection As IntPtr) As Int32

        Dim rasDialParam As New rasDialParams
        Dim hRasConn As IntPtr
        Dim dwSize As Int32

        ' Starts at zero so the checks after RasDial can tell whether a handle was returned.
        hRasConn = IntPtr.Zero

        Dim rasDialParamSize As Int32
        ' SizeOf gives 4 here, the single dwSize field; the additions below reserve the character
        ' fields after it.
        rasDialParamSize = System.Runtime.InteropServices.Marshal.SizeOf(rasDialParam)

        ' With 2-byte chars the total becomes 4 + 2 * (21 + 129 + 49 + 257 + 257 + 16) = 4 + 1458
        ' = 1462 bytes. That ends right after the 16-char domain field.
        rasDialParamSize += System.Runtime.InteropServices.Marshal.SystemDefaultCharSize * RAS_MaxEntryName
        rasDialParamSize += System.Runtime.InteropServices.Marshal.SystemDefaultCharSize * RAS_MaxPhoneNumber
        rasDialParamSize += System.Runtime.InteropServices.Marshal.SystemDefaultCharSize * RAS_MaxCallbackNumber
        rasDialParamSize += System.Runtime.InteropServices.Marshal.SystemDefaultCharSize * UNLEN
        rasDialParamSize += System.Runtime.InteropServices.Marshal.SystemDefaultCharSize * PWLEN
        rasDialParamSize += System.Runtime.InteropServices.Marshal.SystemDefaultCharSize * DNLEN

        Dim rasDialParamPtr As IntPtr = Marshal.AllocHGlobal(rasDialParamSize)
        ' As in RasConnectStatus, dwSize holds the full buffer size and is copied into the buffer
        ' for the API to check.
        rasDialParam.dwSize = rasDialParamSize
        ' Writes only the 4-byte size at offset 0. fDeleteOld is False because the freshly
        ' allocated memory holds no earlier structure whose fields could be released.
        System.Runtime.InteropServices.Marshal.StructureToPtr(rasDialParam, rasDialParamPtr, False)

        Dim array_bytes As Byte()
        Dim data_char As Char()
        Dim szData_Char As Char()

        ' The byte round trip yields the string's UTF-16 chars. VB array bounds are upper indices,
        ' so the array made next has one extra element left as Chr(0), and the copy carries its
        ' own terminator: "ISP" becomes 4 chars, 8 bytes.
        array_bytes = System.Text.Encoding.Unicode.GetBytes(szRasConnection)
        data_char = System.Text.Encoding.Unicode.GetChars(array_bytes)
        szData_Char = New Char(data_char.Length) {}
        Array.Copy(data_char, 0, szData_Char, 0, data_char.Length)

        Dim array_bytes1 As Byte()
        Dim data_char1 As Char()
        Dim szData_Char1 As Char()

        ' Same terminated copy for the user name; its 257-char field holds at most 256 characters
        ' plus the terminator.
        array_bytes1 = System.Text.Encoding.Unicode.GetBytes(szUsername)
        data_char1 = System.Text.Encoding.Unicode.GetChars(array_bytes1)
        szData_Char1 = New Char(data_char1.Length) {}
        Array.Copy(data_char1, 0, szData_Char1, 0, data_char1.Length)

        Dim array_bytes2 As Byte()
        Dim data_char2 As Char()
        Dim szData_Char2 As Char()

        ' Same for the password, also limited to 256 characters by its 257-char field.
        array_bytes2 = System.Text.Encoding.Unicode.GetBytes(szPassword)
        data_char2 = System.Text.Encoding.Unicode.GetChars(array_bytes2)
        szData_Char2 = New Char(data_char2.Length) {}
        Array.Copy(data_char2, 0, szData_Char2, 0, data_char2.Length)

        Dim P As IntPtr
        ' P starts just past the 4-byte header. Addresses are combined as Int32 here and in every
        ' later step, which requires 32-bit pointers.
        P = New IntPtr(rasDialParamPtr.ToInt32 + System.Runtime.InteropServices.Marshal.SizeOf(rasDialParam))

        ' The entry name goes at offset 4. Each step below adds a whole field length, so with
        ' 2-byte chars the fields start at 46 (phone), 304 (callback), 402 (user), 916
        ' (password) and 1430 (domain). The empty phone, callback and domain fields get their
        ' terminator, since the buffer is not cleared.
        System.Runtime.InteropServices.Marshal.Copy(szData_Char, 0, P, szData_Char.Length)
        P = New IntPtr(P.ToInt32 + (System.Runtime.InteropServices.Marshal.SystemDefaultCharSize * RAS_MaxEntryName))
        System.Runtime.InteropServices.Marshal.Copy(New Char() {Chr(0)}, 0, P, 1)
        P = New IntPtr(P.ToInt32 + (System.Runtime.InteropServices.Marshal.SystemDefaultCharSize * RAS_MaxPhoneNumber))

        System.Runtime.InteropServices.Marshal.Copy(New Char() {Chr(0)}, 0, P, 1)
        P = New IntPtr(P.ToInt32 + (System.Runtime.InteropServices.Marshal.SystemDefaultCharSize * RAS_MaxCallbackNumber))

        ' Writes the terminated user name; the length passed already includes the extra Chr(0)
        ' element.
        System.Runtime.InteropServices.Marshal.Copy(szData_Char1, 0, P, szData_Char1.Length)
        P = New IntPtr(P.ToInt32 + (System.Runtime.InteropServices.Marshal.SystemDefaultCharSize * UNLEN))

        System.Runtime.InteropServices.Marshal.Copy(szData_Char2, 0, P, szData_Char2.Length)
        P = New IntPtr(P.ToInt32 + (System.Runtime.InteropServices.Marshal.SystemDefaultCharSize * PWLEN))
        System.Runtime.InteropServices.Marshal.Copy(New Char() {Chr(0)}, 0, P, 1)

        ' Everything from the dial onward runs in this Try, so the Finally frees the parameter
        ' buffer on every return, including the early error returns.
        Try

            ' dwSize receives the RasDial return code, not a size; 0 means the call was accepted.
            dwSize = RasDial(0, 0, rasDialParamPtr, 0, 0, hRasConn)

            If dwSize = 0 Then

                ' A zero return with no handle is reported as 9001 below; polling starts only when
                ' a handle came back.
                If Not hRasConn.Equals(IntPtr.Zero) Then

                    Dim i As Object
                    Dim lResult As Int32 = -1
                    i = 0
                    ' Polls up to 40 times, 250 ms apart, about 10 seconds in all, while the state
                    ' is below RASCS_Done (&H2000). A failed status read returns -1 and a paused
                    ' state such as &H1000 is also below it, so both keep the loop going;
                    ' RASCS_Connected (&H2000) or RASCS_DisConnected (&H2001) end it. i is
                    ' declared As Object, so it is compared and incremented through late binding.
                    Do While lResult < RASCS_Done And i < 40

                        lResult = CInt(RasConnectStatus(hRasConn))
                        ' The sleep comes after the read. A connection already finished on the
                        ' first read still costs one 250 ms wait before the loop test sees it.
                        System.Threading.Thread.Sleep(250)
                        i += 1
                    Loop

                    ' Re-reads the state after the last sleep, so the decision below uses the
                    ' newest value rather than the one read before sleeping.
                    lResult = CInt(RasConnectStatus(hRasConn))

                    ' Only the exact value RASCS_Done counts as success. RASCS_DisConnected, -1
                    ' from a failed read, or a state still below &H2000 after 40 polls, such as
                    ' RASCS_Authenticate (5), all take the error branch.
                    If lResult = RASCS_Done Then

                        ' The handle is handed to the caller only here; Dial keeps no copy, so
                        ' ending the connection is left to the caller through HangUp.
                        hRasConnection = hRasConn
                        Return 0

                    Else

                        ' The error code is taken from the connection status (dwError), not
                        ' from the RasDial return value.
                        ' A connection still in progress after the polls has no error yet, so it
                        ' returns 9003 instead of the 0 of success.
                        Dim lError As Long = RasGetError(hRasConn)
                        If lError = 0 Then lError = 9003
                        Dim ceErr As String = RasErrorDesc(lError)

                        ' As when RasDial fails, the handle it returned is hung up.
                        HangUp(hRasConn)

                        ' Clears the caller's handle, since the connection was just hung up.
                        hRasConnection = IntPtr.Zero
                        Return CInt(lError)

                    End If

                Else

                    ' RasDial reported success but gave no handle, so there is nothing to poll or
                    ' hang up.
                    hRasConnection = IntPtr.Zero
                    Return 9001

                End If

            Else

                ' A failed RasDial can still have produced a handle. Its dwError is read while the
                ' handle is still open, before HangUp releases it.
                If Not hRasConn.Equals(IntPtr.Zero) Then

                    Dim lError As Long = RasGetError(hRasConn)
                    Dim ceErr As String = RasErrorDesc(lError)

                    HangUp(hRasConn)

                    hRasConnection = IntPtr.Zero
                    ' Returns dwError, not the RasDial code held in dwSize; if the status read
                    ' fails, this is -1.
                    Return CInt(lError)

                Else

                    ' No handle and a nonzero RasDial code: the code itself is dropped and 9000 is
                    ' returned.
                    Return 9000

                End If

            End If

        Catch exc As Exception
            ' Any exception thrown inside the Try shows its message and yields 9002.
            MsgBox(exc.Message)
            Return 9002
        Finally
            Marshal.FreeHGlobal(rasDialParamPtr)
        End Try

    End Function

    ''' <summary>
    ''' Reads the current RASCONNSTATE of hRasConn as a Long, or returns -1 after showing a message
    ''' box when RasGetConnectStatus fails or throws. It builds the same size-prefixed buffer as
    ''' RasGetError and differs only in the field it returns; Dial calls it in its polling loop.
    ''' </summary>
    Friend Function RasConnectStatus(ByVal hRasConn As IntPtr) As Long

        Dim rasConnStatus As New RASConnStatus
        Dim rasConnStatus_Size As Int32
        Dim P As IntPtr

        Dim ptrMem As IntPtr
        Try
            ' 12 bytes for the three Int32 fields plus 2 * (17 + 129) = 292 with 2-byte chars
            ' gives 304. dwSize is set to that full size, so the API is told about the room for
            ' the device strings.
            rasConnStatus_Size = System.Runtime.InteropServices.Marshal.SizeOf(rasConnStatus)

            rasConnStatus_Size += System.Runtime.InteropServices.Marshal.SystemDefaultCharSize * RAS_MAXDEVICETYPE
            rasConnStatus_Size += System.Runtime.InteropServices.Marshal.SystemDefaultCharSize * RAS_MAXDEVICENAME

            ptrMem = Marshal.AllocHGlobal(rasConnStatus_Size)
            rasConnStatus.dwSize = rasConnStatus_Size
            System.Runtime.InteropServices.Marshal.StructureToPtr(rasConnStatus, ptrMem, False)

            ' P walks to the device type field at offset 12 and then to the device name field at
            ' 12 + 34 = 46, with 2-byte chars.
            P = New IntPtr(ptrMem.ToInt32 + System.Runtime.InteropServices.Marshal.SizeOf(rasConnStatus))
            System.Runtime.InteropServices.Marshal.Copy("".ToCharArray, 0, P, "".Length)
            P = New IntPtr(P.ToInt32 + (System.Runtime.InteropServices.Marshal.SystemDefaultCharSize * RAS_MAXDEVICETYPE))
            System.Runtime.InteropServices.Marshal.Copy("".ToCharArray, 0, P, "".Length)

            Dim retval As Integer = RasGetConnectStatus(hRasConn, ptrMem)

            ' On success the header is read back and only ConnState is returned; the device
            ' strings are not read.
            If retval = 0 Then
                Dim res As RASConnStatus = _
                  CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptrMem, GetType(RASConnStatus)),  _
                    RASConnStatus)

                Return res.ConnState
            Else
                ' Any nonzero API result shows a message and returns -1. That value is below every
                ' RASCONNSTATE value, so Dial keeps polling.
                MessageBox.Show("RasGetConnectStatus: Errore")
                Return -1
            End If
        Catch ex As Exception
            MessageBox.Show("RasGetConnectStatus: Errore - " & ex.Message)
            Return -1
        Finally
            'libero la memoria
            Marshal.FreeHGlobal(ptrMem)
        End Try

    End Function

    ''' <summary>
    ''' Maps a state to display text. The states 19 to 23 have no case and, like any other unlisted
    ''' value including -1, give "Unknown".
    ''' </summary>
    Friend Function RasStatusDesc(ByVal Status As RASCONNSTATE) As String
        Select Case Status
            Case RASCONNSTATE.RASCS_OpenPort
                Return "Opening port"
            Case RASCONNSTATE.RASCS_PortOpened
                Return "Port opened"
            Case RASCONNSTATE.RASCS_ConnectDevice
                Return "Connecting Device"
            Case RASCONNSTATE.RASCS_DeviceConnected
                Return "Device Connected"
            Case RASCONNSTATE.RASCS_AllDevicesConnected
                Return "All Devices Connected"
            Case RASCONNSTATE.RASCS_Authenticate
                Return "Authenticating"
            Case RASCONNSTATE.RASCS_AuthNotify
                Return "Authenticate: Notify"
            Case RASCONNSTATE.RASCS_AuthRetry
                Return "Authenticate: Retry"
            Case RASCONNSTATE.RASCS_AuthCallback
                Return "Authenticate: Callback"
            Case RASCONNSTATE.RASCS_AuthChangePassword
                Return "Authenticate: Change Pwd"
            Case RASCONNSTATE.RASCS_AuthProject
                Return "Authenticate: Project"
            Case RASCONNSTATE.RASCS_AuthLinkSpeed
                Return "Authenticate: Link Speed"
            Case RASCONNSTATE.RASCS_AuthAck
                Return "Authenticate: Ack"
            Case RASCONNSTATE.RASCS_ReAuthenticate
                Return "Re-Authenticate"
            Case RASCONNSTATE.RASCS_Authenticated
                Return "Authenticated"
            Case RASCONNSTATE.RASCS_PrepareForCallback
                Return "PrepareForCallback"
            Case RASCONNSTATE.RASCS_WaitForModemReset
                Return "WaitForModemReset"
            Case RASCONNSTATE.RASCS_WaitForCallback
                Return "WaitForCallback"
            Case RASCONNSTATE.RASCS_Projected
                Return "Projected"
            Case RASCONNSTATE.RASCS_Interactive
                Return "Interactive!"
            Case RASCONNSTATE.RASCS_RetryAuthentication
                Return "Retry Authentication"
            Case RASCONNSTATE.RASCS_CallbackSetByCaller
                Return "Callback set by caller"
            Case RASCONNSTATE.RASCS_PasswordExpired
                Return "Password Expired"
            Case RASCONNSTATE.RASCS_Connected
                Return "Connected"
            Case RASCONNSTATE.RASCS_DisConnected
                Return "Disconnected"
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Builds the same 304-byte status buffer as RasConnectStatus but returns dwError, the error
    ''' recorded for the connection, or -1 if the status cannot be read. Dial calls it after a
    ''' failed or unfinished dial and turns a 0 result into 9003.
    ''' </summary>
    Friend Function RasGetError(ByVal hRasConn As IntPtr) As Long

        Dim rasConnStatus As New RASConnStatus
        Dim rasConnStatus_Size As Int32
        Dim P As IntPtr

        Dim ptrMem As IntPtr
        Try
            rasConnStatus_Size = System.Runtime.InteropServices.Marshal.SizeOf(rasConnStatus)

            rasConnStatus_Size += System.Runtime.InteropServices.Marshal.SystemDefaultCharSize * RAS_MAXDEVICETYPE
            rasConnStatus_Size += System.Runtime.InteropServices.Marshal.SystemDefaultCharSize * RAS_MAXDEVICENAME

            ptrMem = Marshal.AllocHGlobal(rasConnStatus_Size)
            rasConnStatus.dwSize = rasConnStatus_Size
            System.Runtime.InteropServices.Marshal.StructureToPtr(rasConnStatus, ptrMem, False)

            P = New IntPtr(ptrMem.ToInt32 + System.Runtime.InteropServices.Marshal.SizeOf(rasConnStatus))
            System.Runtime.InteropServices.Marshal.Copy("".ToCharArray, 0, P, "".Length)
            P = New IntPtr(P.ToInt32 + (System.Runtime.InteropServices.Marshal.SystemDefaultCharSize * RAS_MAXDEVICETYPE))
            System.Runtime.InteropServices.Marshal.Copy("".ToCharArray, 0, P, "".Length)

            Dim retval As Integer = RasGetConnectStatus(hRasConn, ptrMem)

            If retval = 0 Then

                Dim res As RASConnStatus = _
                CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptrMem, GetType(RASConnStatus)), _
                    RASConnStatus)

                ' dwError is an Int32 widened to Long; Dial narrows it back with CInt.
                Return res.dwError
            Else
                ' A nonzero API result gives -1, which Dial then returns as its error code.
                MessageBox.Show("RasGetError: Errore")
                Return -1
            End If
        Catch ex As Exception
            MessageBox.Show("RasGetConnectStatus: Errore - " & ex.Message)
            Return -1
        Finally
            'libero la memoria
            Marshal.FreeHGlobal(ptrMem)
        End Try

    End Function

    ''' <summary>
    ''' Turns a RAS error code into text. Codes 601 to 637 give their member names, 639 to 721 give
    ''' "ERR. 600+" with the offset (676 gives "ERR. 600+76"), and other values such as 9003 or -1
    ''' give "ERR. Unknown". Dial passes a Long, which converts to RasError implicitly.
    ''' </summary>
    Friend Function RasErrorDesc(ByVal ErrNum As RasError) As String
        Select Case ErrNum
            ' PENDING (600) has no statement, so the Select ends and the function returns Nothing
            ' rather than a string.
            Case RasError.PENDING
            Case RasError.ERROR_INVALID_PORT_HANDLE
                Return "ERROR_INVALID_PORT_HANDLE"
            Case RasError.ERROR_PORT_ALREADY_OPEN
                Return "ERROR_PORT_ALREADY_OPEN"
            Case RasError.ERROR_BUFFER_TOO_SMALL
                Return "ERROR_BUFFER_TOO_SMALL"
            Case RasError.ERROR_WRONG_INFO_SPECIFIED
                Return "ERROR_WRONG_INFO_SPECIFIED"
            Case RasError.ERROR_CANNOT_SET_PORT_INFO
                Return "ERROR_CANNOT_SET_PORT_INFO"
            Case RasError.ERROR_PORT_NOT_ConnECTED
                Return "ERROR_PORT_NOT_ConnECTED"
            Case RasError.ERROR_EVENT_INVALID
                Return "ERROR_EVENT_INVALID"
            Case RasError.ERROR_DEVICE_DOES_NOT_EXIST
                Return "ERROR_DEVICE_DOES_NOT_EXIST"
            Case RasError.ERROR_DEVICETYPE_DOES_NOT_EXIST
                Return "ERROR_DEVICETYPE_DOES_NOT_EXIST"
            Case RasError.ERROR_INVALID_BUFFER
                Return "ERROR_INVALID_BUFFER"
            Case RasError.ERROR_ROUTE_NOT_AVAILABLE
                Return "ERROR_ROUTE_NOT_AVAILABLE"
            Case RasError.ERROR_ROUTE_NOT_ALLOCATED
                Return "ERROR_ROUTE_NOT_ALLOCATED"
            Case RasError.ERROR_INVALID_COMPRESSION_SPECIFIED
                Return "ERROR_INVALID_COMPRESSION_SPECIFIED"
            Case RasError.ERROR_OUT_OF_BUFFERS
                Return "ERROR_OUT_OF_BUFFERS"
            Case RasError.ERROR_PORT_NOT_FOUND
                Return "ERROR_PORT_NOT_FOUND"
            Case RasError.ERROR_ASYNC_REQUEST_PENDING
                Return "ERROR_ASYNC_REQUEST_PENDING"
            Case RasError.ERROR_ALREADY_DISConnECTING
                Return "ERROR_ALREADY_DISConnECTING"
            Case RasError.ERROR_PORT_NOT_OPEN
                Return "ERROR_PORT_NOT_OPEN"
            Case RasError.ERROR_PORT_DISConnECTED
                Return "ERROR_PORT_DISConnECTED"
            Case RasError.ERROR_NO_ENDPOINTS
                Return "ERROR_NO_ENDPOINTS"
            Case RasError.ERROR_CANNOT_OPEN_PHONEBOOK
                Return "ERROR_CANNOT_OPEN_PHONEBOOK"
            Case RasError.ERROR_CANNOT_LOAD_PHONEBOOK
                Return "ERROR_CANNOT_LOAD_PHONEBOOK"
            Case RasError.ERROR_CANNOT_FIND_PHONEBOOK_ENTRY
                Return "ERROR_CANNOT_FIND_PHONEBOOK_ENTRY"
            Case RasError.ERROR_CANNOT_WRITE_PHONEBOOK
                Return "ERROR_CANNOT_WRITE_PHONEBOOK"
            Case RasError.ERROR_CORRUPT_PHONEBOOK
                Return "ERROR_CORRUPT_PHONEBOOK"
            Case RasError.ERROR_CANNOT_LOAD_STRING
                Return "ERROR_CANNOT_LOAD_STRING"
            Case RasError.ERROR_KEY_NOT_FOUND
                Return "ERROR_KEY_NOT_FOUND"
            Case RasError.ERROR_DISConnECTION
                Return "ERROR_DISConnECTION"
            Case RasError.ERROR_REMOTE_DISConnECTION
                Return "ERROR_REMOTE_DISConnECTION"
            Case RasError.ERROR_HARDWARE_FAILURE
                Return "ERROR_HARDWARE_FAILURE"
            Case RasError.ERROR_USER_DISConnECTION
                Return "ERROR_USER_DISConnECTION"
            Case RasError.ERROR_INVALID_SIZE
                Return "ERROR_INVALID_SIZE"
            Case RasError.ERROR_PORT_NOT_AVAILABLE
                Return "ERROR_PORT_NOT_AVAILABLE"
            Case RasError.ERROR_CANNOT_PROJECT_CLIENT
                Return "ERROR_CANNOT_PROJECT_CLIENT"
            Case RasError.ERROR_UNKNOWN
                Return "ERROR_UNKNOWN"
            Case RasError.ERROR_WRONG_DEVICE_ATTACHED
                Return "ERROR_WRONG_DEVICE_ATTACHED"
            Case RasError.ERROR_BAD_STRING
                Return "ERROR_BAD_STRING"
            Case RasError.ERROR_REQUEST_TIMEOUT
                Return "ERR. " & RASBase.ToString & " 38"
            Case RasError.ERROR_CANNOT_GET_LANA
                Return "ERR. " & RASBase.ToString & "+39"
            Case RasError.ERROR_NETBIOS_ERROR
                Return "ERR. " & RASBase.ToString & "+40"
            Case RasError.ERROR_SERVER_OUT_OF_RESOURCES
                Return "ERR. " & RASBase.ToString & "+41"
            Case RasError.ERROR_NAME_EXISTS_ON_NET
                Return "ERR. " & RASBase.ToString & "+42"
            Case RasError.ERROR_SERVER_GENERAL_NET_FAILURE
                Return "ERR. " & RASBase.ToString & "+43"
            Case RasError.WARNING_MSG_ALIAS_NOT_ADDED
                Return "ERR. " & RASBase.ToString & "+44"
            Case RasError.ERROR_AUTH_INTERNAL
                Return "ERR. " & RASBase.ToString & "+45"
            Case RasError.ERROR_RESTRICTED_LOGON_HOURS
                Return "ERR. " & RASBase.ToString & "+46"
            Case RasError.ERROR_ACCT_DISABLED
                Return "ERR. " & RASBase.ToString & "+47"
            Case RasError.ERROR_PASSWD_EXPIRED
                Return "ERR. " & RASBase.ToString & "+48"
            Case RasError.ERROR_NO_DIALIN_PERMISSION
                Return "ERR. " & RASBase.ToString & "+49"
            Case RasError.ERROR_SERVER_NOT_RESPONDING
                Return "ERR. " & RASBase.ToString & "+50"
            Case RasError.ERROR_FROM_DEVICE
                Return "ERR. " & RASBase.ToString & "+51"
            Case RasError.ERROR_UNRECOGNIZED_RESPONSE
                Return "ERR. " & RASBase.ToString & "+52"
            Case RasError.ERROR_MACRO_NOT_FOUND
                Return "ERR. " & RASBase.ToString & "+53"
            Case RasError.ERROR_MACRO_NOT_DEFINED
                Return "ERR. " & RASBase.ToString & "+54"
            Case RasError.ERROR_MESSAGE_MACRO_NOT_FOUND
                Return "ERR. " & RASBase.ToString & "+55"
            Case RasError.ERROR_DEFAULTOFF_MACRO_NOT_FOUND
                Return "ERR. " & RASBase.ToString & "+56"
            Case RasError.ERROR_FILE_COULD_NOT_BE_OPENED
                Return "ERR. " & RASBase.ToString & "+57"
            Case RasError.ERROR_DEVICENAME_TOO_LONG
                Return "ERR. " & RASBase.ToString & "+58"
            Case RasError.ERROR_DEVICENAME_NOT_FOUND
                Return "ERR. " & RASBase.ToString & "+59"
            Case RasError.ERROR_NO_RESPONSES
                Return "ERR. " & RASBase.ToString & "+60"
            Case RasError.ERROR_NO_COMMAND_FOUND
                Return "ERR. " & RASBase.ToString & "+61"
            Case RasError.ERROR_WRONG_KEY_SPECIFIED
                Return "ERR. " & RASBase.ToString & "+62"
            Case RasError.ERROR_UNKNOWN_DEVICE_TYPE
                Return "ERR. " & RASBase.ToString & "+63"
            Case RasError.ERROR_ALLOCATING_MEMORY
                Return "ERR. " & RASBase.ToString & "+64"
            Case RasError.ERROR_PORT_NOT_CONFIGURED
                Return "ERR. " & RASBase.ToString & "+65"
            Case RasError.ERROR_DEVICE_NOT_READY
                Return "ERR. " & RASBase.ToString & "+66"
            Case RasError.ERROR_READING_INI_FILE
                Return "ERR. " & RASBase.ToString & "+67"
            Case RasError.ERROR_NO_ConnECTION
                Return "ERR. " & RASBase.ToString & "+68"
            Case RasError.ERROR_BAD_USAGE_IN_INI_FILE
                Return "ERR. " & RASBase.ToString & "+69"
            Case RasError.ERROR_READING_SECTIONNAME
                Return "ERR. " & RASBase.ToString & "+70"
            Case RasError.ERROR_READING_DEVICETYPE
                Return "ERR. " & RASBase.ToString & "+71"
            Case RasError.ERROR_READING_DEVICENAME
                Return "ERR. " & RASBase.ToString & "+72"
            Case RasError.ERROR_READING_USAGE
                Return "ERR. " & RASBase.ToString & "+73"
            Case RasError.ERROR_READING_MAXConnECTBPS
                Return "ERR. " & RASBase.ToString & "+74"
            Case RasError.ERROR_READING_MAXCARRIERBPS
                Return "ERR. " & RASBase.ToString & "+75"
            Case RasError.ERROR_LINE_BUSY
                Return "ERR. " & RASBase.ToString & "+76"
            Case RasError.ERROR_VOICE_ANSWER
                Return "ERR. " & RASBase.ToString & "+77"
            Case RasError.ERROR_NO_ANSWER
                Return "ERR. " & RASBase.ToString & "+78"
            Case RasError.ERROR_NO_CARRIER
                Return "ERR. " & RASBase.ToString & "+79"
            Case RasError.ERROR_NO_DIALTONE
                Return "ERR. " & RASBase.ToString & "+80"
            Case RasError.ERROR_IN_COMMAND
                Return "ERR. " & RASBase.ToString & "+81"
            Case RasError.ERROR_WRITING_SECTIONNAME
                Return "ERR. " & RASBase.ToString & "+82"
            Case RasError.ERROR_WRITING_DEVICETYPE
                Return "ERR. " & RASBase.ToString & "+83"
            Case RasError.ERROR_WRITING_DEVICENAME
                Return "ERR. " & RASBase.ToString & "+84"
            Case RasError.ERROR_WRITING_MAXConnECTBPS
                Return "ERR. " & RASBase.ToString & "+85"
            Case RasError.ERROR_WRITING_MAXCARRIERBPS
                Return "ERR. " & RASBase.ToString & "+86"
            Case RasError.ERROR_WRITING_USAGE
                Return "ERR. " & RASBase.ToString & "+87"
            Case RasError.ERROR_WRITING_DEFAULTOFF
                Return "ERR. " & RASBase.ToString & "+88"
            Case RasError.ERROR_READING_DEFAULTOFF
                Return "ERR. " & RASBase.ToString & "+89"
            Case RasError.ERROR_EMPTY_INI_FILE
                Return "ERR. " & RASBase.ToString & "+90"
            Case RasError.ERROR_AUTHENTICATION_FAILURE
                Return "ERR. " & RASBase.ToString & "+91"
            Case RasError.ERROR_PORT_OR_DEVICE
                Return "ERR. " & RASBase.ToString & "+92"
            Case RasError.ERROR_NOT_BINARY_MACRO
                Return "ERR. " & RASBase.ToString & "+93"
            Case RasError.ERROR_DCB_NOT_FOUND
                Return "ERR. " & RASBase.ToString & "+94"
            Case RasError.ERROR_STATE_MACHINES_NOT_STARTED
                Return "ERR. " & RASBase.ToString & "+95"
            Case RasError.ERROR_STATE_MACHINES_ALREADY_STARTED
                Return "ERR. " & RASBase.ToString & "+96"
            Case RasError.ERROR_PARTIAL_RESPONSE_LOOPING
                Return "ERR. " & RASBase.ToString & "+97"
            Case RasError.ERROR_UNKNOWN_RESPONSE_KEY
                Return "ERR. " & RASBase.ToString & "+98"
            Case RasError.ERROR_RECV_BUF_FULL
                Return "ERR. " & RASBase.ToString & "+99"
            Case RasError.ERROR_CMD_TOO_LONG
                Return "ERR. " & RASBase.ToString & "+100"
            Case RasError.ERROR_UNSUPPORTED_BPS
                Return "ERR. " & RASBase.ToString & "+101"
            Case RasError.ERROR_UNEXPECTED_RESPONSE
                Return "ERR. " & RASBase.ToString & "+102"
            Case RasError.ERROR_INTERACTIVE_MODE
                Return "ERR. " & RASBase.ToString & "+103"
            Case RasError.ERROR_BAD_CALLBACK_NUMBER
                Return "ERR. " & RASBase.ToString & "+104"
            Case RasError.ERROR_INVALID_AUTH_STATE
                Return "ERR. " & RASBase.ToString & "+105"
            Case RasError.ERROR_WRITING_INITBPS
                Return "ERR. " & RASBase.ToString & "+106"
            Case RasError.ERROR_INVALID_WIN_HANDLE
                Return "ERR. " & RASBase.ToString & "+107"
            Case RasError.ERROR_NO_PASSWORD
                Return "ERR. " & RASBase.ToString & "+108"
            Case RasError.ERROR_NO_USERNAME
                Return "ERR. " & RASBase.ToString & "+109"
            Case RasError.ERROR_CANNOT_START_STATE_MACHINE
                Return "ERR. " & RASBase.ToString & "+110"
            Case RasError.ERROR_GETTING_COMMSTATE
                Return "ERR. " & RASBase.ToString & "+111"
            Case RasError.ERROR_SETTING_COMMSTATE
                Return "ERR. " & RASBase.ToString & "+112"
            Case RasError.ERROR_COMM_FUNCTION
                Return "ERR. " & RASBase.ToString & "+113"
            Case RasError.ERROR_CONFIGURATION_PROBLEM
                Return "ERR. " & RASBase.ToString & "+114"
            Case RasError.ERROR_X25_DIAGNOSTIC
                Return "ERR. " & RASBase.ToString & "+115"
            Case RasError.ERROR_TOO_MANY_LINE_ERRORS
                Return "ERR. " & RASBase.ToString & "+116"
            Case RasError.ERROR_OVERRUN
                Return "ERR. " & RASBase.ToString & "+117"
            Case RasError.ERROR_ACCT_EXPIRED
                Return "ERR. " & RASBase.ToString & "+118"
            Case RasError.ERROR_CHANGING_PASSWORD
                Return "ERR. " & RASBase.ToString & "+119"
            Case RasError.ERROR_NO_ACTIVE_ISDN_LINES
                Return "ERR. " & RASBase.ToString & "+120"
            Case RasError.ERROR_NO_ISDN_CHANNELS_AVAILABLE
                Return "ERR. " & RASBase.ToString & "+121"
            Case Else
                Return "ERR. Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Wraps RasHangUp: True only for a 0 return, and False for any other code or for an exception
    ''' from the call. Unlike the status readers, it swallows the exception without a message.
    ''' </summary>
    Friend Function HangUp(ByVal hRasConn As IntPtr) As Boolean

        Try
            Dim retval As Integer = RasHangUp(hRasConn)

            If retval = 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Hangs up every connection RasEnumConnections lists and returns True if at least one HangUp
    ''' succeeded. It returns False when none are listed, none hang up, or an exception occurs.
    ''' </summary>
    Friend Function StopAllConnections() As Boolean

        Dim bRet As Boolean

        Dim ptrMem As IntPtr = IntPtr.Zero
        Dim data_Byte() As Byte
        Dim dwSizeStruct As Int32
        Dim dwNumStructs As Int32
        Dim dwNumConns As Int32
        Dim dwConnections As Int32
        Dim dwRet As Int32

        Try

            bRet = False

            ' Records are RasConnSize (52) bytes, and the first try allows 5 of them, 260 bytes.
            dwSizeStruct = RasConnSize
            dwNumStructs = 5

            ptrMem = Marshal.AllocHGlobal(dwSizeStruct * dwNumStructs)

            ' Only the first record's dwSize is set, byte by byte from BitConverter in the
            ' platform's byte order; the rest of the buffer is left as allocated.
            data_Byte = System.BitConverter.GetBytes(dwSizeStruct)
            For i As Int32 = 0 To data_Byte.GetUpperBound(0)
                System.Runtime.InteropServices.Marshal.WriteByte(ptrMem, i, data_Byte(i))
            Next

            ' dwNumConns goes in as lpcb, so it carries the buffer size in bytes, not a count;
            ' dwConnections receives the count.
            dwNumConns = dwSizeStruct * dwNumStructs

            dwConnections = 0

            dwRet = CInt(RasEnumConnections(ptrMem, dwNumConns, dwConnections))

            ' 603 is RasError.ERROR_BUFFER_TOO_SMALL. With a positive count, the buffer is regrown
            ' to exactly that many records and the call is repeated once; 7 connections, for
            ' example, give 364 bytes. If the second call also fails, dwRet stays nonzero and
            ' nothing is hung up.
            If dwRet = 603 And dwConnections > 0 Then

                ' The old buffer is freed and ptrMem zeroed before the new allocation, so if that
                ' allocation throws, the Finally does not free the old buffer a second time.
                Marshal.FreeHGlobal(ptrMem)
                ptrMem = IntPtr.Zero
                dwNumStructs = dwConnections

                ptrMem = Marshal.AllocHGlobal(dwSizeStruct * dwNumStructs)

                ' The new buffer needs its own dwSize in the first record, written from the same
                ' bytes.
                For i As Int32 = 0 To data_Byte.GetUpperBound(0)
                    System.Runtime.InteropServices.Marshal.WriteByte(ptrMem, i, data_Byte(i))
                Next

                dwNumConns = dwSizeStruct * dwNumStructs

                dwConnections = 0

                dwRet = CInt(RasEnumConnections(ptrMem, dwNumConns, dwConnections))

            End If


            ' Records are walked only after a 0 result; dwConnections then says how many are
            ' filled.
            If dwRet = 0 Then

                Dim RasConn As RasConn
                Dim hRasConn As IntPtr
                Dim RasEntryName As String

                Dim P As IntPtr = ptrMem
                For i As Int32 = 0 To dwConnections - 1

                    ' Each record is read as RasConn for its handle; P then moves past the dwSize
                    ' and handle fields to the entry name.
                    RasConn = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(P, GetType(RasConn)), RasConn)

                    hRasConn = RasConn.hRasConn
                    ' 4 + SizeOf(IntPtr) bytes, 8 with 4-byte pointers, puts P at the entry name.
                    P = New IntPtr(P.ToInt32 + System.Runtime.InteropServices.Marshal.SizeOf(New Int32) + System.Runtime.InteropServices.Marshal.SizeOf(New IntPtr))

                    RasEntryName = System.Runtime.InteropServices.Marshal.PtrToStringUni(P, RAS_MaxEntryName)
                    RasEntryName = RasEntryName.TrimEnd(New Char() {ChrW(0)})
                    ' A zero handle is skipped. Any successful hang-up sets bRet, and a failed one
                    ' neither clears it nor stops the loop.
                    If Not hRasConn.Equals(IntPtr.Zero) Then
                        If HangUp(hRasConn) Then bRet = True
                    End If

                    ' From the name, P advances 22 chars, 44 bytes, so each record spans 8 + 44 =
                    ' 52 bytes, matching RasConnSize. The step is skipped after the last record.
                    If i < dwConnections - 1 Then
                        P = New IntPtr(P.ToInt32 + (System.Runtime.InteropServices.Marshal.SystemDefaultCharSize * 22))
                    End If

                Next

            End If

        Catch ex As Exception
            ' An exception at any point, even after some connections were already hung up, makes
            ' the result False.
            bRet = False
            MessageBox.Show("StopAllConnections. Errore:" & ex.Message)
        Finally
            ' Frees whichever buffer is current at that point, the first one or its replacement.
            Marshal.FreeHGlobal(ptrMem)
            ptrMem = IntPtr.Zero
        End Try

        Return bRet

    End Function

#End Region

End Module
