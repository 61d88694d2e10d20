' Wraps native FTP calls from ModuloFTP in an object that holds one session handle and one
' connection handle. Each public method (Login, ChDir, Dir, Delete, Put, Get, Quit) hands off to
' an internal FTP* routine. That routine checks the connection with FTPIConnected, resets the
' thread's last error with FTPClearError, makes one native call, and on failure calls FTPGetError,
' which fills intErrorValue and strErrorText for the thrown message. Login must succeed before the
' file and directory calls, because they need a nonzero connection handle; Quit, or a later Login,
' closes the session. The handles, the error fields and the myFileData buffer are per-instance
' state, so every call on one instance shares them.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic

Partial Public Class cFTP

''' <summary>
''' Session handle from InternetOpen. Zero means no session is open; FTPDisconnect closes it and
''' then resets it to zero along with the connection handle.
''' </summary>
Dim hInternetSession As IntPtr
''' <summary>
''' Connection handle from InternetConnect, passed to every directory and file call; FTPIConnected
''' throws while it is still zero.
''' </summary>
Dim hInternetConnection As IntPtr
''' <summary>
''' Find handle shared by FTPElencoFile and FTPFTPFirstFile while they walk the server's entries.
''' </summary>
Dim hInternetFindFile As IntPtr
''' <summary>
''' Last error code read by FTPGetError, where 0 means no error; callers compare it against 127, 18
''' and 2 to decide whether a failure is thrown or ignored.
''' </summary>
Dim intErrorValue As UInteger
''' <summary>
''' Text chosen by FTPGetError for intErrorValue, appended to every exception message built in this
''' class.
''' </summary>
Dim strErrorText As String
''' <summary>
''' Single record buffer reused by every find call; each FtpFindFirstFile or InternetFindNextFile
''' overwrites its fileName.
''' </summary>
Dim myFileData As cFileDataFTP
''' <summary>
''' When True, each catch block writes the exception message to the console before rethrowing, and
''' the ignored delete error is logged too.
''' </summary>
Dim bolDebug As Boolean

'Host remoto a usar
Private mRemoteHost As String

'Puerto de control por defecto a usar
Private mRemotePort As UInteger

'Tiempo de timeout de las operaciones. Por defecto, el reservado por Windows
Private mTimeout As Integer

'Tipo de transferencia
Private mTransferType As UInteger

'Tipo de transferencia
Property TransferType() As UInteger
    Get
        Return mTransferType
    End Get
    Set(ByVal value As UInteger)
        ' The value is passed unchanged as the transfer flags to both FtpGetFile and FtpPutFile,
        ' so it affects downloads and uploads alike.
        mTransferType = value
    End Set
End Property

'Valori iniziali: nessun handle aperto, porta 21, timeout di Windows, trasferimento binario.
Sub New()
    ' All three handles start at zero, which FTPIConnected, FTPIConnect and FTPDisconnect read as
    ' "not open".
    hInternetSession = IntPtr.Zero
    hInternetConnection = IntPtr.Zero
    hInternetFindFile = IntPtr.Zero
    ' Default control port, overwritten by the three-argument constructors.
    mRemotePort = 21
    mTimeout = 0
    mTransferType = FTP_TRANSFER_TYPE_BINARY
    ' The buffer must exist before the first FtpFindFirstFile call fills it.
    myFileData = New cFileDataFTP
End Sub

'Constructor por defecto. Puerto de control 21, timeout 0.
Sub New(ByVal RemoteHost As String)
    ' Chains through the string three-argument constructor with port 21 and timeout 0; calling
    ' ToString on a Nothing host raises NullReferenceException here.
    Me.New(RemoteHost.ToString, 21, 0)
End Sub

'Constructor con IP
Sub New(ByVal RemoteHost As System.Net.IPAddress, ByVal ControlPort As Integer, ByVal Timeout As Integer)
    ' The address is turned into its text form, so the host is stored and later passed to
    ' InternetConnect as a string.
    Me.New(RemoteHost.ToString, ControlPort, Timeout)
End Sub

'Constructor con Host
Sub New(ByVal RemoteHost As String, ByVal ControlPort As Integer, ByVal Timeout As Integer)
    ' Runs the parameterless constructor first so handles, transfer type and buffer are
    ' initialised before host, port and timeout are overridden.
    Me.New()
    Me.mRemoteHost = RemoteHost
    ' Convert.ToUInt32 throws OverflowException for a negative port such as -1, so an invalid port
    ' fails when the object is built, not at connect time.
    Me.mRemotePort = Convert.ToUInt32(ControlPort)
    Me.mTimeout = Timeout
End Sub


''' <summary>
''' Conexión al servidor FTP
''' </summary>
Public Sub Login(ByVal UtenteFTP As String, ByVal PasswordFTP As String)
    ' Disconnects first so a repeated Login releases the previous session handle before a new one
    ' is opened, then opens the session and connects to the stored host and port with the given
    ' credentials.
    Try
        Me.FTPDisconnect()
        Me.FTPIOpen()
        Me.FTPIConnect(Me.mRemoteHost, UtenteFTP, PasswordFTP)
    Catch ex As Exception
        Throw ex
    End Try
End Sub

''' <summary>
''' Imposta il path corrente sull'FTP
''' </summary>
''' <param name="Cartella">Nome della cartella da settare come corrente</param>
Public Sub ChDir(ByVal Cartella As String)
    Try
        Me.FTPChangeDir(Cartella)
    Catch ex As Exception
        Throw ex
    End Try
End Sub

''' <summary>
''' Restituisce il contenuto della cartella indicata
''' </summary>
Public Function Dir(ByVal Cartella As String) As String()
    ' Caller-side list that FTPElencoFile appends to; if the server reports no matching entries
    ' (error 18), the array returned is empty.
    Dim ritorno As New List(Of String)
    Try
        ' Cartella is passed unchanged as the search string for FtpFindFirstFile.
        Me.FTPElencoFile(Cartella, ritorno)
        Return ritorno.ToArray
    Catch ex As Exception
        Throw ex
    End Try

End Function

''' <summary>
''' Elimina il file
''' </summary>
''' <param name="FileDaEliminare">File da eliminare sul server</param>
Public Sub Delete(ByVal FileDaEliminare As String)
    Try
        Me.FTPCancellaFile(FileDaEliminare)
    Catch ex As Exception
        Throw ex
    End Try
End Sub

''' <summary>
''' Invio di un file al server FTP
''' </summary>
''' <param name="NomeCompletoFileLocale">File locale da inviare</param>
''' <param name="FileRemoto">File remoto in cui salvare il file locale</param>
Public Sub Put(ByVal NomeCompletoFileLocale As String, ByVal FileRemoto As String)
    ' Convenience overload that passes False for AppendFile.
    Put(NomeCompletoFileLocale, FileRemoto, False)
End Sub

''' <summary>
''' Invio di un file al server FTP
''' </summary>
''' <param name="NomeCompletoFileLocale">File locale da inviare</param>
''' <param name="FileRemoto">File remoto in cui salvare il file locale</param>
Public Sub Put(ByVal NomeCompletoFileLocale As String, ByVal FileRemoto As String, ByVal AppendFile As Boolean)
    Try
        ' The upload uses the current TransferType for its flags.
        Me.FTPInviaFile(NomeCompletoFileLocale, FileRemoto)
    Catch ex As Exception
        Throw ex
    End Try
End Sub

''' <summary>
''' Ricezione di un file dal server FTP
''' </summary>
''' <param name="FileRemoto">File da scaricare</param>
''' <param name="NomeCompletoFileLocale">File locale in cui salvare il file remoto</param>
Public Sub [Get](ByVal NomeCompletoFileLocale As String, ByVal FileRemoto As String)
    Try
        ' The argument order is swapped here: this public method takes the local path first, while
        ' FTPRiceviFile takes the remote file first.
        Me.FTPRiceviFile(FileRemoto, NomeCompletoFileLocale)
    Catch ex As Exception
        Throw ex
    End Try
End Sub

''' <summary>
''' Spegne l'FTP in modo corretto
''' </summary>
Public Sub Quit()
    Try
        ' With no open session FTPDisconnect does nothing, so Quit can be called repeatedly or
        ' before Login.
        Me.FTPDisconnect()
    Catch ex As Exception
        Throw ex
    End Try
End Sub

''' <summary>
''' Creates the session handle that FTPIConnect needs; it is called from Login and, lazily, from
''' FTPIConnect when no session exists.
''' </summary>
Sub FTPIOpen()
    ' Declaring Local Variables
    Dim proxyName As String = ""
    Dim proxyBypass As String = ""

    Try
        FTPClearError()
        ' Uses the agent string "FTPTest" and empty proxy name and bypass lists; the numeric
        ' arguments go to ModuloFTP.InternetOpen unchanged.
        hInternetSession = ModuloFTP.InternetOpen("FTPTest", 1, proxyName, proxyBypass, 0)
        If hInternetSession = IntPtr.Zero Then
            If FTPGetError() Then
                ' A zero handle is thrown only when a last error is set and it is not 127; with
                ' error 127 or no last error the method returns quietly and hInternetSession stays
                ' zero.
                If intErrorValue <> 127 Then
                    Throw New Exception("FTPIOpen failed, error value: " & intErrorValue.ToString & " - " & strErrorText)
                End If
            End If
        End If
    Catch exc As Exception
        If bolDebug Then Console.WriteLine(exc.Message)
        Throw exc
    End Try
End Sub

''' <summary>
''' Returns True only when a connection handle exists and the connected-state query reports success
''' with nonzero flags. Throws rather than returning False when no handle exists or when the query
''' fails with a last error set.
''' </summary>
Function FTPIConnected() As Boolean
    ' Declaring Internal Varables
    Dim bolFTPIConnected As Boolean = False

    Try
        ' Make sure we have a session
        If hInternetConnection <> IntPtr.Zero Then
            Dim intConnectionStatus As UInteger = 0
            ' OK we have an object, let's check its status.
            FTPClearError()
            ' The query is not given hInternetConnection, so its answer does not depend on which
            ' connection this object holds; only the nonzero-handle test above ties it to this
            ' instance.
            If ModuloFTP.InternetGetConnectedState(intConnectionStatus, 0) Then
                ' Any nonzero flag value counts as connected, for example flags of 1 give True.
                If CLng(intConnectionStatus) > 0 Then
                    bolFTPIConnected = True
                Else
                    ' Zero flags with no last error fall through without throwing, so the function
                    ' returns False and the caller raises its own "Please connect" exception.
                    If FTPGetError() Then
                        Throw New Exception("FTPIConnected failed, error value: " & intErrorValue.ToString & " - " & strErrorText)
                    End If
                End If
            Else
                If FTPGetError() Then
                    Throw New Exception("FTPIConnected failed, error value: " & intErrorValue.ToString & " - " & strErrorText)
                End If
            End If
        Else
            ' No Internet Session yet
            Throw New Exception("FTPIConnected failed need to establish an Internet session first!")
        End If

    Catch excInternetConnected As Exception
        If bolDebug Then Console.WriteLine(excInternetConnected.Message)
        Throw excInternetConnected
    End Try

    Return bolFTPIConnected
End Function

Sub FTPIConnect()
    Try
        Dim strHostURL As String = "203.0.113.10"
        Dim strUser As String = "<ftp-user>"
        Dim strPW As String = "<ftp-password>"

        ' Delegates to the three-argument overload with the host and credentials fixed in this
        ' method, still using mRemotePort as the port.
        FTPIConnect(strHostURL, strUser, strPW)
    Catch exc As Exception
        If bolDebug Then Console.WriteLine(exc.Message)
        Throw exc
    End Try
End Sub

''' <summary>
''' Connects to the given host on mRemotePort, opening a session first when none exists.
''' </summary>
Sub FTPIConnect(ByVal strHostURL As String, ByVal strUser As String, ByVal strPW As String)
    ' Make sure we have a session
    If hInternetSession = IntPtr.Zero Then
        ' Opens a session lazily. If FTPIOpen returns without a handle (error 127 or no last
        ' error), InternetConnect below receives a zero session handle.
        FTPIOpen()
    End If

    Try
        FTPClearError()

        ' The port comes from mRemotePort; the remaining numeric arguments go to
        ' ModuloFTP.InternetConnect unchanged.
        hInternetConnection = ModuloFTP.InternetConnect(hInternetSession, strHostURL, mRemotePort, strUser, strPW, 1, 0, 0)
        ' A zero handle with no last error returns without throwing, leaving hInternetConnection
        ' zero so the next operation throws from FTPIConnected.
        If hInternetConnection = IntPtr.Zero Then
            If FTPGetError() Then
                Throw New Exception("FTPIConnect failed, error value: " & intErrorValue.ToString & " - " & strErrorText)
            End If
        End If
    Catch exc As Exception
        If bolDebug Then Console.WriteLine(exc.Message)
        Throw exc
    End Try
End Sub

''' <summary>
''' Changes the server's current directory on the existing connection; later relative paths in find,
''' get, put and delete are resolved by the server against it.
''' </summary>
Sub FTPChangeDir(ByVal strDir As String)
    Try
        ' Check to make sure that we are connected
        If Not FTPIConnected() Then
            Throw New Exception("Please connect to FTP host first!")
        End If

        ' Clear out the VB Error Object and any API errors.
        FTPClearError()

        ' A False result with no last error returns silently; only a nonzero last error becomes an
        ' exception.
        If Not ModuloFTP.FtpSetCurrentDirectory(hInternetConnection, strDir) Then
            If FTPGetError() Then
                Throw New Exception("FTPFTPChangeDir failed, error value: " & intErrorValue.ToString & " - " & strErrorText)
            End If
        End If

    Catch exc As Exception
        If bolDebug Then Console.WriteLine(exc.Message)
        Throw exc
    End Try
End Sub

''' <summary>
''' Appends every entry name matched by strPath to the caller's list Elenco, which is not cleared
''' first, so repeated calls accumulate names.
''' </summary>
Function FTPElencoFile(ByVal strPath As String, ByVal Elenco As List(Of String)) As Boolean
    Try
        ' Check to make sure that we are connected
        If Not FTPIConnected() Then
            Throw New Exception("Please connect to FTP host first!")
        End If

        ' Clear out the VB Error Object and any API errors.
        FTPClearError()
        ' Fills myFileData with the first matching entry and returns a find handle, or zero when
        ' nothing matches or the call fails.
        hInternetFindFile = ModuloFTP.FtpFindFirstFile(hInternetConnection, strPath, myFileData, 0, 0)
        If hInternetFindFile <> IntPtr.Zero Then
            ' The Do...Loop While form adds the entry already loaded by FtpFindFirstFile before
            ' asking for the next one, so the first match is not skipped; the loop ends when
            ' InternetFindNextFile returns False.
            Do
                Elenco.Add(myFileData.fileName)
            Loop While ModuloFTP.InternetFindNextFile(hInternetFindFile, myFileData)
            ' The find handle is closed after the walk; a close failure with a last error is
            ' thrown with a disconnect-style message.
            If Not ModuloFTP.InternetCloseHandle(hInternetFindFile) Then
                If FTPGetError() Then
                    Throw New Exception("FTPFTPDisconnect failed, error value: " & intErrorValue.ToString & " - " & strErrorText)
                End If
            End If
        Else
            ' API failed on FTPFtpFindFirstFile (probably due to file not found)
            If FTPGetError() AndAlso intErrorValue <> 18 Then
                ' Error 18, "There are no more files" in FTPGetError, means an empty match here,
                ' so the list is left unchanged and no exception is raised.
                Throw New Exception("FTPFTPFirstFile failed, error value: " & intErrorValue.ToString & " - " & strErrorText)
            End If
        End If
    Catch excFTPFirstFile As Exception
        If bolDebug Then Console.WriteLine(excFTPFirstFile.Message)
        Throw excFTPFirstFile
    End Try
End Function

''' <summary>
''' This returns only the first matching name. The find handle from this lookup is closed
''' before returning.
''' </summary>
Function FTPFTPFirstFile(ByVal strPath As String) As String
    ' Defaulted the function to a blank string
    Dim strReturn As String = ""

    ' Any failure below is rethrown after optional console logging, so the caller gets an
    ' exception instead of the blank default.
    Try
        ' Check to make sure that we are connected
        If Not FTPIConnected() Then
            Throw New Exception("Please connect to FTP host first!")
        End If

        ' Clear out the VB Error Object and any API errors.
        FTPClearError()

        ' Fills myFileData with the first entry matching strPath; only that single entry is read.
        hInternetFindFile = ModuloFTP.FtpFindFirstFile(hInternetConnection, strPath, myFileData, 0, 0)
        If hInternetFindFile = IntPtr.Zero Then
            ' API failed on FTPFtpFindFirstFile (probably due to file not found)
            If FTPGetError() Then
                ' A zero handle with a last error set, including 18, is always thrown here, unlike
                ' FTPElencoFile, which treats 18 as an empty result.
                Throw New Exception("FTPFTPFirstFile failed, error value: " & intErrorValue.ToString & " - " & strErrorText)
            End If
        Else
            If FTPGetError() Then
                Throw New Exception("FTPFTPFirstFile failed, error value: " & intErrorValue.ToString & " - " & strErrorText)
            End If
        End If
        ' The name is taken from the shared buffer that the find call above filled.
        strReturn = myFileData.fileName
        If hInternetFindFile <> IntPtr.Zero Then
            ModuloFTP.InternetCloseHandle(hInternetFindFile)
            ' The field is reset after closing so the closed handle value is not left in
            ' hInternetFindFile.
            hInternetFindFile = IntPtr.Zero
        End If
    Catch excFTPFirstFile As Exception
        If bolDebug Then Console.WriteLine(excFTPFirstFile.Message)
        Throw excFTPFirstFile
    End Try

    Return strReturn
End Function

''' <summary>
''' Downloads strRemoteFile over the current connection into strLocalFile.
''' </summary>
Sub FTPRiceviFile(ByVal strRemoteFile As String, ByVal strLocalFile As String)
    Try
        ' Check to make sure that we are connected
        If Not FTPIConnected() Then
            Throw New Exception("Please connect to FTP host first!")
        End If

        ' Clear out the VB Error Object and any API errors.
        FTPClearError()

        ' The Boolean argument False and the zero flag and context arguments go to
        ' ModuloFTP.FtpGetFile unchanged; mTransferType supplies the transfer flags.
        If Not ModuloFTP.FtpGetFile(hInternetConnection, strRemoteFile, strLocalFile, False, 0, mTransferType, 0) Then
            If FTPGetError() Then
                Throw New Exception("FTPFTPGet failed, error value: " & intErrorValue.ToString & " - " & strErrorText)
            End If
        End If
    Catch excFTPGet As Exception
        If bolDebug Then Console.WriteLine(excFTPGet.Message)
        Throw excFTPGet
    End Try
End Sub

''' <summary>
''' Uploads strLocalFile over the current connection to strRemoteFile.
''' </summary>
Sub FTPInviaFile(ByVal strLocalFile As String, ByVal strRemoteFile As String)
    Try
        ' Check to make sure that we are connected
        If Not FTPIConnected() Then
            Throw New Exception("Please connect to FTP host first!")
        End If

        ' Clear out the VB Error Object and any API errors.
        FTPClearError()

        ' mTransferType supplies the transfer flags; a False result with no last error returns
        ' without an exception.
        If Not ModuloFTP.FtpPutFile(hInternetConnection, strLocalFile, strRemoteFile, mTransferType, 0) Then
            If FTPGetError() Then
                Throw New Exception("FTPFTPPut failed, error value: " & intErrorValue.ToString & " - " & strErrorText)
            End If
        End If

    Catch excFTPPut As Exception
        If bolDebug Then Console.WriteLine(excFTPPut.Message)
        Throw excFTPPut
    End Try
End Sub

''' <summary>
''' Deletes strFileName on the server over the current connection.
''' </summary>
Sub FTPCancellaFile(ByVal strFileName As String)
    Try
        ' Check to make sure that we are connected
        If Not FTPIConnected() Then
            Throw New Exception("Please connect to FTP host first!")
        End If

        ' Clear out the VB Error Object and any API errors.
        FTPClearError()

        If Not ModuloFTP.FtpDeleteFile(hInternetConnection, strFileName) Then
            If FTPGetError() Then
                ' A failed delete whose last error is 2, "The system cannot find the file
                ' specified" in FTPGetError, is not thrown; it is only written to the console when
                ' bolDebug is set, so the caller sees no error.
                If intErrorValue = 2 Then
                    If bolDebug Then Console.WriteLine("FTPFTPDeleteFile succeeded, but returned an error code 2 - ignored!")
                Else
                    Throw New Exception("FTPFTPDeleteFile failed, error value: " & intErrorValue.ToString & " - " & strErrorText)
                End If
            End If
        End If
    Catch excFtpDeleteFile As Exception
        If bolDebug Then Console.WriteLine(excFtpDeleteFile.Message)
        Throw excFtpDeleteFile
    End Try
End Sub

''' <summary>
''' Closes the session handle when one is open and does nothing otherwise; Login and Quit both rely
''' on it.
''' </summary>
Sub FTPDisconnect()
    If hInternetSession <> IntPtr.Zero Then
        Try
            ' Clear out the VB Error Object and any API errors.
            FTPClearError()

            If Not ModuloFTP.InternetCloseHandle(hInternetSession) Then
                If FTPGetError() Then
                    Throw New Exception("FTPFTPDisconnect failed, error value: " & intErrorValue.ToString & " - " & strErrorText)
                End If
            End If
        Catch excFtpDisconnect As Exception
            If bolDebug Then Console.WriteLine(excFtpDisconnect.Message)
            Throw excFtpDisconnect
        End Try
        ' Both handles are reset only after the close succeeded, because a thrown close exits
        ' before this line; after a failed close the handles keep their values and a later call
        ' tries the close again.
        hInternetSession = IntPtr.Zero
        ' The connection handle is reset together with the session, so FTPIConnected then throws
        ' for every file or directory call until Login runs again.
        hInternetConnection = IntPtr.Zero
    End If
End Sub

''' <summary>
''' Resets the thread's last error to 0 before each native call, so a code left by an earlier call
''' is not read as the failure of the next one.
''' </summary>
Sub FTPClearError()
    ModuloFTP.SetLastError(0)
End Sub

''' <summary>
''' Reads the thread's last error into intErrorValue, sets the matching text in strErrorText, and
''' returns True for any nonzero code. It must be called right after the failing native call, before
''' another call changes the last error.
''' </summary>
Function FTPGetError() As Boolean
    intErrorValue = ModuloFTP.GetLastError()

    Select Case intErrorValue
        Case 0
            strErrorText = ""

            ' Windows Errors
        Case 127
            strErrorText = "The specified procedure could not be found."
        Case 2
            strErrorText = "The system cannot find the file specified."
        Case 18
            strErrorText = "There are no more files."
        Case 123
            strErrorText = "The filename, directory name, or volume label syntax is incorrect."

            ' WinInet Errors
        Case 12003
            ' Code 12003 means the server sent its own error text, which is read from the last
            ' response information in two passes.
            Try
                Dim strbWininetLastError As String = ""
                Dim dwExtLen As UInteger = 0
                ' The first call passes an empty buffer with length 0, so it only reports the text
                ' length the server response needs in dwExtLen.
                ModuloFTP.InternetGetLastResponseInfo(intErrorValue, strbWininetLastError, dwExtLen)
                If CLng(dwExtLen) > 0 Then
                    ' Enlarge the buffer to retrieve the extended error
                    ' and get it this time.
                    strbWininetLastError = strbWininetLastError & New String(" "c, CInt(dwExtLen))
                    ModuloFTP.InternetGetLastResponseInfo(intErrorValue, strbWininetLastError, dwExtLen)
                    ' If the second call reports a zero length, the text is treated as lost and a
                    ' generic message is used instead.
                    If CLng(dwExtLen) > 0 Then
                        strErrorText = "The server has returned an extended error: " & strbWininetLastError
                    Else
                        strErrorText = "The server has returned an extended error, but the text can not be recovered at all?!?."
                    End If
                Else
                    strErrorText = "The server has returned an extended error, but the text can not be recovered!?."
                End If
            Catch e As Exception
                If bolDebug Then Console.WriteLine(e.Message)
                ' A failure while reading the server text is rethrown from FTPGetError itself, so
                ' the caller's own exception is never built.
                Throw e
            End Try
        Case 12111
            strErrorText = "The FTP operation was not completed because the session was aborted."
        Case 12110
            strErrorText = "The requested operation cannot be made on the FTP session handle because an operation is already in progress."
        Case 12137
            strErrorText = "The requested attribute could not be located."
        Case 12132
            strErrorText = "An error was detected while receiving data from the Gopher server."
        Case 12133
            strErrorText = "The end of the data has been reached."
        Case 12135
            strErrorText = "The type of the locator is not correct for this operation."
        Case 12134
            strErrorText = "The supplied locator is not valid."
        Case 12131
            strErrorText = "The request must be made for a file locator."
        Case 12136
            strErrorText = "The requested operation can only be made against a Gopher+ server, or with a locator that specifies a Gopher+ operation."
        Case 12130
            strErrorText = "An error was detected while parsing data returned from the Gopher server."
        Case 12138
            strErrorText = "The locator type is unknown."
        Case 12151
            strErrorText = "The server did not return any headers."
        Case 12155
            strErrorText = "The header could not be added because it already exists."
        Case 12150
            strErrorText = "The requested header could not be located."
        Case 12153
            strErrorText = "The supplied header is invalid."
        Case 12154
            strErrorText = "The request made to HttpQueryInfo is invalid."
        Case 12156
            strErrorText = "The redirection failed because either the scheme changed (HTTP to FTP) or all attempts made to redirect failed."
        Case 12168
            strErrorText = "The redirection requires user confirmation."
        Case 12152
            strErrorText = "The server response could not be parsed."
        Case 12047
            strErrorText = "The application could not start an asynchronous thread."
        Case 12010
            strErrorText = "The length of an option supplied to InternetQueryOption or InternetSetOption is incorrect for the type of option specified."
        Case 12166
            strErrorText = "There was an error in the automatic proxy configuration script."
        Case 12022
            strErrorText = "A required registry value was located but is an incorrect type or has an invalid value."
        Case 12029
            strErrorText = "The attempt to connect to the server failed."
        Case 12042
            strErrorText = "The application is posting and attempting to change multiple lines of text on a server that is not secure."
        Case 12044
            strErrorText = "The server is requesting client authentication."
        Case 12046
            strErrorText = "Client authorization is not set up on this computer."
        Case 12030
            strErrorText = "The connection with the server has been terminated."
        Case 12031
            strErrorText = "The connection with the server has been reset."
        Case 12049
            strErrorText = "Another thread has a password dialog in progress."
        Case 12163
            strErrorText = "The Internet connection has been lost."
        Case 12171
            strErrorText = "The FTPction failed due to a security check."
        Case 12032
            strErrorText = "The Win32 Internet FTPction needs to redo the request."
        Case 12036
            strErrorText = "The request failed because the handle already exists."
        Case 12039
            strErrorText = "The application is moving from a non-SSL to an SSL connection because of a redirect."
        Case 12040
            strErrorText = "The application is moving from an SSL to an non-SSL connection because of a redirect."
        Case 12027
            strErrorText = "The format of the request is invalid."
        Case 12019
            strErrorText = "The requested operation cannot be carried out because the handle supplied is not in the correct state."
        Case 12018
            strErrorText = "The type of handle supplied is incorrect for this operation."
        Case 12014
            strErrorText = "The request to connect and log on to an FTP server could not be completed because the supplied password is incorrect."
        Case 12013
            strErrorText = "The request to connect and log on to an FTP server could not be completed because the supplied user name is incorrect."
        Case 12053
            strErrorText = "The request requires a CD-ROM to be inserted in the CD-ROM drive to locate the resource requested."
        Case 12004
            strErrorText = "An internal error has occurred."
        Case 12045
            strErrorText = "The FTPction is unfamiliar with the Certificate Authority that generated the server's certificate."
        Case 12016
            strErrorText = "The requested operation is invalid."
        Case 12009
            strErrorText = "A request to InternetQueryOption or InternetSetOption specified an invalid option value."
        Case 12033
            strErrorText = "The request to the proxy was invalid."
        Case 12005
            strErrorText = "The URL is invalid."
        Case 12028
            strErrorText = "The requested item could not be located."
        Case 12015
            strErrorText = "The request to connect and log on to an FTP server failed."
        Case 12041
            strErrorText = "The content is not entirely secure. Some of the content being viewed may have come from unsecured servers."
        Case 12007
            strErrorText = "The server name could not be resolved."
        Case 12034
            strErrorText = "A user interface or other blocking operation has been requested."
        Case 12025
            strErrorText = "An asynchronous request could not be made because a callback FTPction has not been set."
        Case 12024
            strErrorText = "An asynchronous request could not be made because a zero context value was supplied."
        Case 12023
            strErrorText = "Direct network access cannot be made at this time."
        Case 12020
            strErrorText = "The request cannot be made via a proxy."
        Case 12017
            strErrorText = "The operation was canceled, usually because the handle on which the request was operating was closed before the operation completed."
        Case 12011
            strErrorText = "The requested option cannot be set, only queried."
        Case 12001
            strErrorText = "No more handles could be generated at this time."
        Case 12043
            strErrorText = "The application is posting data to a sever that is not secure."
        Case 12008
            strErrorText = "The requested protocol could not be located."
        Case 12165
            strErrorText = "The designated proxy server cannot be reached."
        Case 12048
            strErrorText = "The FTPction could not handle the redirection, because the scheme changed (HTTP to FTP)."
        Case 12021
            strErrorText = "A required registry value could not be located."
        Case 12026
            strErrorText = "The required operation could not be completed because one or more requests are pending."
        Case 12038
            strErrorText = "SSL certificate common name (host name field) is incorrect. eg if you entered www.server.com and the common name on the certificate says www.different.com."
        Case 12037
            strErrorText = "SSL certificate date that was received from the server is bad. The certificate is expired."
        Case 12170
            strErrorText = "SSL certificate was revoked."
        Case 12169
            strErrorText = "SSL certificate is invalid."
        Case 12157
            strErrorText = "The application experienced an internal error loading the SSL libraries."
        Case 12164
            strErrorText = "The Web site or server indicated is unreachable."
        Case 12012
            strErrorText = "The Win32 Internet FTPction support is being shut down or unloaded."
        Case 12159
            strErrorText = "The required protocol stack is not loaded and the application cannot start WinSock."
        Case 12002
            strErrorText = "The request has timed out."
        Case 12158
            strErrorText = "The FTPction was unable to cache the file."
        Case 12167
            strErrorText = "The automatic proxy configuration script could not be downloaded. The INTERNET_FLAG_MUST_CACHE_REQUEST flag was set."
        Case 12006
            strErrorText = "The URL scheme could not be recognized, or is not supported."

        ' Codes not listed get their number in the text, for example 5 gives "Unknown error code:
        ' 5".
        Case Else
            ' Unknown Error Code Returned, set strErrorText to 
            ' Unknown error: & intErrorValue.ToString
            strErrorText = "Unknown error code: " & intErrorValue.ToString
    End Select

    ' Only 0 returns False; codes such as 2, 18 or 127 also return True, so callers compare
    ' intErrorValue themselves to ignore particular codes.
    If intErrorValue = 0 Then
        Return False
    Else
        Return True
    End If
End Function


End Class
