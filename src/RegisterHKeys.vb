' Registers and releases system-wide hot keys for a window, and routes the WM_HOTKEY messages they
' produce according to the form stored in Sender. Each hot key uses its own key code as its ID, so
' the ID that arrives in WParam identifies the key. Two ranges are used: IDs 193 to 197 with the
' Windows modifier, and ID 13 with no modifier. Hot keys are handled only when Sender has been
' set.
Imports System.Runtime.InteropServices
Imports Microsoft.WindowsCE.Forms

Module RegisterHKeys
    Friend Declare Sub keybd_event Lib "coredll.dll" Alias "keybd_event" (ByVal bVk As Byte, _
        ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)

    Friend Declare Function RegisterHotKey Lib "coredll.dll" Alias "RegisterHotKey" _
        (ByVal hWnd As IntPtr, ByVal id As Integer, ByVal Modifiers As KeyModifiers, ByVal key As Integer) As Boolean

    'Unregister a hot key with the specified hot key ID
    Friend Declare Function UnregisterHotKey Lib "coredll.dll" Alias "UnregisterHotKey" _
        (ByVal hwnd As IntPtr, ByVal id As Integer) As Boolean

    ''' <summary>
    ''' Imported by entry point name from coredll.dll; in this module every call uses the same
    ''' modifier and key pair as the RegisterHotKey or UnregisterHotKey call that follows it.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="UnregisterFunc1")> _
    Private Function UnregisterFunc1(ByVal modifiers As KeyModifiers, ByVal keyID As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Claims key codes 193 to 197 with the Windows modifier for hWnd, each under an ID equal to
    ''' its key code; UnRegisterRecordKey must receive the same handle to release them.
    ''' </summary>
    Friend Sub RegisterRecordKey(ByVal hWnd As IntPtr)
        UnregisterFunc1(KeyModifiers.Windows, 193)
        RegisterHotKey(hWnd, 193, KeyModifiers.Windows, 193) 'B1 '187 chat '193 NumPad1
        UnregisterFunc1(KeyModifiers.Windows, 194)
        RegisterHotKey(hWnd, 194, KeyModifiers.Windows, 194) 'B1 '187 chat '193 NumPad1
        UnregisterFunc1(KeyModifiers.Windows, 195)
        RegisterHotKey(hWnd, 195, KeyModifiers.Windows, 195) 'B1 '187 chat '193 NumPad1
        UnregisterFunc1(KeyModifiers.Windows, 196)
        RegisterHotKey(hWnd, 196, KeyModifiers.Windows, 196) 'B1 '187 chat '193 NumPad1
        UnregisterFunc1(KeyModifiers.Windows, 197)
        RegisterHotKey(hWnd, 197, KeyModifiers.Windows, 197) 'B1 '187 chat '193 NumPad1
    End Sub

    Friend Sub UnRegisterRecordKey(ByVal hWnd As IntPtr)
        UnregisterFunc1(KeyModifiers.Windows, 193)
        UnregisterHotKey(hWnd, 193)
        UnregisterFunc1(KeyModifiers.Windows, 194)
        UnregisterHotKey(hWnd, 194)
        UnregisterFunc1(KeyModifiers.Windows, 195)
        UnregisterHotKey(hWnd, 195)
        UnregisterFunc1(KeyModifiers.Windows, 196)
        UnregisterHotKey(hWnd, 196)
        UnregisterFunc1(KeyModifiers.Windows, 197)
        UnregisterHotKey(hWnd, 197)
    End Sub

    ''' <summary>
    ''' Registers key code 13 with no modifier under ID 13, so it is reported to hWnd as WM_HOTKEY
    ''' while registered.
    ''' </summary>
    Friend Sub RegisterRecordKey_ENT(ByVal hWnd As IntPtr)  '13
        UnregisterFunc1(KeyModifiers.None, 13)
        RegisterHotKey(hWnd, 13, KeyModifiers.None, 13)
    End Sub

    Friend Sub UnRegisterRecordKey_ENT(ByVal hWnd As IntPtr)
        UnregisterFunc1(KeyModifiers.None, 13)
        UnregisterHotKey(hWnd, 13)
    End Sub

End Module

Class myMessageWindow : Inherits MessageWindow
    Friend Const WM_SETTINGCHANGE As Long = &H1AL
    Friend Const HWND_BROADCAST As Long = &HFFFFL
    Friend Const WM_HOTKEY = &H312 'NL
    Friend Const WM_ENTER = &H312 'NL
    ''' <summary>
    ''' The object whose type decides where hot keys go; while it is Nothing, hot key messages are
    ''' passed on unhandled.
    ''' </summary>
    Private pSender As Object
    Friend Property Sender() As Object
        Get
            Return pSender
        End Get
        Set(ByVal value As Object)
            pSender = value
        End Set
    End Property
    Friend Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' For WM_HOTKEY, WParam carries the registered ID. An frmRicArticoli or frmQtaArticolo sender
    ''' gets it through ButtonPressed, and an frmMenu sender through EnterPressed. Every message
    ''' still reaches the base WndProc.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef msg As Message)
        Select Case msg.Msg
            Case WM_HOTKEY
                If pSender IsNot Nothing Then
                    If pSender.GetType.Equals(GetType(frmRicArticoli)) Or pSender.GetType.Equals((GetType(frmQtaArticolo))) Then
                        ButtonPressed(msg.WParam.ToInt32)
                    End If
                    If pSender.GetType.Equals(GetType(frmMenu)) Then
                        EnterPressed(msg.WParam.ToInt32)
                    End If
                End If
        End Select
        MyBase.WndProc(msg)
    End Sub
    ''' <summary>
    ''' Accepts only IDs 193 to 197, the range RegisterRecordKey uses, then checks which form type
    ''' Sender is and whether that form's shared instance in modForms is visible.
    ''' </summary>
    Friend Sub ButtonPressed(ByVal button As Integer)
        Dim fIsHotKey As Boolean = False
        Select Case button
            Case 193
                fIsHotKey = True
            Case 194
                fIsHotKey = True
            Case 195
                fIsHotKey = True
            Case 196
                fIsHotKey = True
            Case 197
                fIsHotKey = True
        End Select
        If fIsHotKey Then
            If pSender.GetType.Equals(GetType(frmRicArticoli)) And modForms.formRicArticoli.Visible Then

            ElseIf pSender.GetType.Equals(GetType(frmQtaArticolo)) And modForms.formQtaArticolo.Visible Then
            End If
        End If
    End Sub

    Friend Sub EnterPressed(ByVal button As Integer)
    End Sub
End Class
