' Declares the WinINet calls and Windows CE error functions an FTP client needs, plus the flag
' values passed to them. In the usual WinINet order, InternetOpen returns a session handle.
' InternetConnect on that handle with SERVICE_FTP returns a connection handle, and the Ftp* calls
' act on that connection. FtpFindFirstFile returns a search handle that InternetFindNextFile
' advances, and each call overwrites the same cFileDataFTP instance. Every handle is released with
' InternetCloseHandle.
Imports System.Runtime.InteropServices

Module ModuloFTP

    ''' <summary>
    ''' Access types for the ulAccessType argument of InternetOpen; DIRECT bypasses any proxy, while
    ''' PROXY uses the strProxy and strProxyBypass arguments.
    ''' </summary>
    Public Const OPEN_TYPE_PRECONFIG As UInteger = 0
    Public Const OPEN_TYPE_DIRECT As UInteger = 1
    Public Const OPEN_TYPE_GATEWAY As UInteger = 2
    Public Const OPEN_TYPE_PROXY As UInteger = 3
    ''' <summary>
    ''' Port values for the ulPort argument of InternetConnect; FTP connections use
    ''' DEFAULT_FTP_PORT.
    ''' </summary>
    Public Const INVALID_PORT_NUMBER As UInteger = 0
    Public Const DEFAULT_FTP_PORT As UInteger = 21
    Public Const DEFAULT_GOPHER_PORT As UInteger = 70
    Public Const DEFAULT_HTTP_PORT As UInteger = 80
    Public Const DEFAULT_HTTPS_PORT As UInteger = 443
    Public Const DEFAULT_SOCKS_PORT As UInteger = 1080
    ''' <summary>
    ''' Values for the ulService argument of InternetConnect.
    ''' </summary>
    Public Const SERVICE_FTP As UInteger = 1
    Public Const SERVICE_GOPHER As UInteger = 2
    Public Const SERVICE_HTTP As UInteger = 3
    ''' <summary>
    ''' These are bit flags rather than a sequence, because InternetGetConnectedState can set
    ''' several in ulFlags at once; test them with And, e.g. a result of 6 means both CONNECTION_LAN
    ''' and CONNECTION_PROXY.
    ''' </summary>
    Public Const CONNECTION_MODEM As UInteger = 1
    Public Const CONNECTION_LAN As UInteger = 2
    Public Const CONNECTION_PROXY As UInteger = 4
    Public Const CONNECTION_MODEM_BUSY As UInteger = 8
    ''' <summary>
    ''' Passed in the ulFlags argument of FtpGetFile and FtpPutFile; ASCII lets line endings be
    ''' translated, while BINARY copies the bytes unchanged.
    ''' </summary>
    Public Const FTP_TRANSFER_TYPE_ASCII As UInteger = 1
    Public Const FTP_TRANSFER_TYPE_BINARY As UInteger = 2

    ''' <summary>
    ''' Reads the server's last response text into strBuffer after an FTP call fails; ulBufferLength
    ''' goes in as the buffer size in characters and comes back as the length written, and ulError
    ''' receives the error code.
    ''' </summary>
    <DllImport("wininet.dll", EntryPoint:="InternetGetLastResponseInfo", CharSet:=CharSet.Auto)>
    Public Sub InternetGetLastResponseInfo(ByRef ulError As UInteger, <MarshalAs(UnmanagedType.LPTStr)> ByVal strBuffer As String, ByRef ulBufferLength As UInteger)
    End Sub

    <DllImport("wininet.dll", EntryPoint:="InternetOpen", CharSet:=CharSet.Auto)>
    Public Function InternetOpen(ByVal strAppName As String, ByVal ulAccessType As UInteger, ByVal strProxy As String, ByVal strProxyBypass As String, ByVal ulFlags As UInteger) As IntPtr
    End Function

    <DllImport("wininet.dll", EntryPoint:="InternetConnect", CharSet:=CharSet.Auto)>
    Public Function InternetConnect(ByVal ulSession As IntPtr, ByVal strServer As String, ByVal ulPort As UInteger, ByVal strUser As String, ByVal strPassword As String, ByVal ulService As UInteger, ByVal ulFlags As UInteger, ByVal ulContext As UInteger) As IntPtr
    End Function

    <DllImport("wininet.dll", EntryPoint:="InternetGetConnectedState", CharSet:=CharSet.Auto)>
    Public Function InternetGetConnectedState(ByRef ulFlags As UInteger, ByVal ulReserved As UInteger) As Boolean
    End Function

    <DllImport("wininet.dll", EntryPoint:="FtpSetCurrentDirectory", CharSet:=CharSet.Auto)>
    Public Function FtpSetCurrentDirectory(ByVal ulSession As IntPtr, ByVal strPath As String) As Boolean
    End Function

    ''' <summary>
    ''' strPath may hold a wildcard pattern; dirData receives the first matching entry, and the
    ''' returned search handle is IntPtr.Zero when nothing matches.
    ''' </summary>
    <DllImport("wininet.dll", EntryPoint:="FtpFindFirstFile", CharSet:=CharSet.Auto)>
    Public Function FtpFindFirstFile(ByVal ulSession As IntPtr, ByVal strPath As String, <[In](), Out()> ByVal dirData As cFileDataFTP, ByVal ulFlags As UInteger, ByVal ulContext As UInteger) As IntPtr
    End Function

    ''' <summary>
    ''' Returns False when no entries are left, which ends the enumeration loop; the search handle
    ''' still has to be closed afterwards.
    ''' </summary>
    <DllImport("wininet.dll", EntryPoint:="InternetFindNextFile", CharSet:=CharSet.Auto)>
    Public Function InternetFindNextFile(ByVal pEnum As IntPtr, <[In](), Out()> ByVal dirData As cFileDataFTP) As Boolean
    End Function

    ''' <summary>
    ''' With bolFailIfExist set to True, the download fails rather than overwrite an existing local
    ''' file.
    ''' </summary>
    <DllImport("wininet.dll", EntryPoint:="FtpGetFile", CharSet:=CharSet.Auto)>
    Public Function FtpGetFile(ByVal ulSession As IntPtr, ByVal strRemoteFile As String, ByVal strLocalFile As String, ByVal bolFailIfExist As Boolean, ByVal ulFlags As UInteger, ByVal ulInetFals As UInteger, ByVal ulContext As UInteger) As Boolean
    End Function

    <DllImport("wininet.dll", EntryPoint:="FtpPutFile", CharSet:=CharSet.Auto)>
    Public Function FtpPutFile(ByVal ulSession As IntPtr, ByVal strLocalFile As String, ByVal strRemoteFile As String, ByVal ulFlags As UInteger, ByVal ulContext As UInteger) As Boolean
    End Function

    <DllImport("wininet.dll", EntryPoint:="FtpDeleteFile", CharSet:=CharSet.Auto)>
    Public Function FtpDeleteFile(ByVal ulSession As IntPtr, ByVal strFileName As String) As Boolean
    End Function

    <DllImport("wininet.dll", EntryPoint:="InternetCloseHandle", CharSet:=CharSet.Auto)>
    Public Function InternetCloseHandle(ByVal ulSession As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Both functions are imported from coredll.dll, so they resolve only on Windows CE; they read
    ''' and set the thread's last error after a failed WinINet call.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="SetLastError", CharSet:=CharSet.Auto)>
    Public Function SetLastError(ByVal uiErrorCode As UInteger) As UInteger
    End Function

    <DllImport("coredll.dll", EntryPoint:="GetLastError", CharSet:=CharSet.Auto)>
    Public Function GetLastError() As UInteger
    End Function

End Module

''' <summary>
''' WIN32_FIND_DATA as Windows CE fills it in FtpFindFirstFile and InternetFindNextFile.
''' </summary>
<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
Public Class cFileDataFTP
    ''' <summary>
    ''' LayoutKind.Sequential maps these fields by position, so their order and types must match the
    ''' native structure exactly; the file size is nFileSizeHigh * 2^32 + nFileSizeLow, e.g. high 1
    ''' and low 5 give 4294967301.
    ''' </summary>
    Public dwFileAttributes As UInteger
    Public ftCreationTime As System.Runtime.InteropServices.ComTypes.FILETIME
    Public ftLastAccessTime As System.Runtime.InteropServices.ComTypes.FILETIME
    Public ftLastWriteTime As System.Runtime.InteropServices.ComTypes.FILETIME
    Public nFileSizeHigh As UInteger
    Public nFileSizeLow As UInteger
    Public dwOID As UInteger
    ''' <summary>
    ''' Marshaled as an inline buffer of 260 Unicode characters, so a name plus its terminator
    ''' cannot exceed that length.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public fileName As String
End Class
