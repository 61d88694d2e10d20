''' <summary>
''' Declares Windows CE native functions from coredll and aygshell, with constants for window
''' ordering, full-screen shell flags and window messages, and provides a single-instance check.
''' IsInstanceRunning creates a named mutex and then reads the last Win32 error to tell a new name
''' from an existing one.
''' </summary>
Module FullScreen

    Public Const NATIVE_ERROR_ALREADY_EXISTS As Int32 = 183

    Public Const WM_CLOSE As Int32 = &H10
    Private Const WM_QUIT As Int32 = &H12


    ''' <summary>
    ''' SetLastError:=True is what lets IsInstanceRunning read the error CreateMutex sets, including
    ''' the already-exists code.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("coredll.dll", SetLastError:=True)> _
    Public Function CreateMutex(ByVal lpMutexAttributes As IntPtr, _
                                ByVal InitialOwner As Boolean, _
                                ByVal MutexName As String) As IntPtr
    End Function
    <System.Runtime.InteropServices.DllImport("coredll.dll", SetLastError:=True)> _
    Public Function ReleaseMutex(ByVal hMutex As IntPtr) As Boolean
    End Function
    Friend Declare Function GetCapture Lib "Coredll" Alias "GetCapture" () As System.IntPtr


    ''' <summary>
    ''' Returns True when a mutex with this name already exists and False when this call created it.
    ''' A zero handle means creation failed and throws ApplicationException with the error code in
    ''' hex.
    ''' </summary>
    Public Function IsInstanceRunning(ByVal NomeApplicazione As String) As Boolean
        Dim Handle As IntPtr = CreateMutex(IntPtr.Zero, True, NomeApplicazione)
        If Handle = IntPtr.Zero Then
            Throw New ApplicationException("Errore durante la creazione dell'oggetto mutex: " _
                & Runtime.InteropServices.Marshal.GetLastWin32Error().ToString("X"))
        End If
        ' CreateMutex returns a usable handle in both cases, so only the error code separates
        ' them. It is read right after the call, before another native call can overwrite it.
        If Runtime.InteropServices.Marshal.GetLastWin32Error() = NATIVE_ERROR_ALREADY_EXISTS Then
            Return True
        Else
            Return False
        End If
    End Function

    Friend Const SW_HIDE As Integer = 0
    Friend Const SW_SHOWNORMAL As Integer = 1
    Friend Const HWND_TOP As Integer = 0
    ''' <summary>
    ''' These values are passed as the hWndInsertAfter argument of SetWindowPos, which takes an
    ''' Int32 here.
    ''' </summary>
    Friend Const HWND_TOPMOST As Integer = -1
    Friend Const HWND_NOTOPMOST As Integer = -2
    Friend Const HWND_BOTTOM As Integer = 1
    ''' <summary>
    ''' SHFS values are single bits that can be ORed, e.g. &amp;H2 Or &amp;H20 = &amp;H22 hides both
    ''' the taskbar and the start icon.
    ''' </summary>
    Friend Const SHFS_SHOWTASKBAR As Integer = &H1
    Friend Const SHFS_HIDETASKBAR As Integer = &H2
    Friend Const SHFS_SHOWSIPBUTTON As Integer = &H4
    Friend Const SHFS_HIDESIPBUTTON As Integer = &H8
    Friend Const SHFS_SHOWSTARTICON As Integer = &H10
    Friend Const SHFS_HIDESTARTICON As Integer = &H20

    <System.Runtime.InteropServices.DllImport("coredll.dll")> _
    Friend Function FindWindow(ByVal lpClassName() As Char, ByVal lpWindowName() As Char) As IntPtr
    End Function
    <System.Runtime.InteropServices.DllImport("coredll.dll")> _
    Friend Function ShowWindow(ByVal hWnd As IntPtr, ByVal cmdShow As Int32) As Boolean
    End Function
    Friend Declare Function SHFullScreen Lib "aygshell.dll" (ByVal hWnd As IntPtr, ByVal state As Int32) As Boolean
    Friend Declare Function SetWindowPos Lib "coredll.dll" (ByVal hWnd As IntPtr, ByVal hWndInsertAfter As Int32, ByVal x As Int32, ByVal y As Int32, ByVal cx As Int32, ByVal cy As Int32, ByVal flags As Int32) As Boolean

    Friend Declare Function SetForegroundWindow Lib "Coredll" Alias "SetForegroundWindow" _
                        (ByVal hwnd As IntPtr) As Boolean

    <System.Runtime.InteropServices.DllImport("coredll.dll", SetLastError:=True)> _
    Public Function PostMessage(ByVal hwnd As IntPtr, ByVal wMsg As Integer, _
                                 ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    End Function


    Friend Sub InitializeFullScreen(ByVal hwnd As IntPtr)
    End Sub

    Friend Sub MakeFullScreen(ByVal hwnd As IntPtr)
    End Sub

End Module
