' Stands in for Microsoft.WindowsCE.Forms (.NET Compact Framework): InputPanel, MessageWindow,
' Message, SystemSettings and WinCEPlatform, with only the members Dorvalin uses. There is no
' soft keyboard and no native message window here: InputPanel keeps its Enabled flag, and
' MessageWindow never receives messages (its hot keys are no-ops in the coredll stand-in).
Imports System.ComponentModel

Namespace Microsoft.WindowsCE.Forms

    ''' <summary>The soft input panel. Enabled is a plain stored flag.</summary>
    Public Class InputPanel
        Inherits Component

        Private mEnabled As Boolean

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Property Enabled() As Boolean
            Get
                Return mEnabled
            End Get
            Set(ByVal value As Boolean)
                mEnabled = value
            End Set
        End Property
    End Class

    ''' <summary>A window message as handed to MessageWindow.WndProc.</summary>
    Public Structure Message
        Public HWnd As IntPtr
        Public Msg As Integer
        Public WParam As IntPtr
        Public LParam As IntPtr
        Public Result As IntPtr
    End Structure

    ''' <summary>
    ''' A window that only receives messages. Hwnd is a handle of its own, unique per instance; no
    ''' message is ever delivered, so WndProc is only called by a subclass.
    ''' </summary>
    Public Class MessageWindow

        Private Shared mUltimo As Integer
        Private ReadOnly mHwnd As IntPtr

        Public Sub New()
            mHwnd = New IntPtr(Threading.Interlocked.Increment(mUltimo))
        End Sub

        Public ReadOnly Property Hwnd() As IntPtr
            Get
                Return mHwnd
            End Get
        End Property

        Protected Overridable Sub WndProc(ByRef m As Message)
        End Sub
    End Class

    Public Enum WinCEPlatform
        WinCEGeneric
        PocketPC
    End Enum

    ''' <summary>The platform is never a Pocket PC here.</summary>
    Public NotInheritable Class SystemSettings
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Platform() As WinCEPlatform
            Get
                Return WinCEPlatform.WinCEGeneric
            End Get
        End Property
    End Class

End Namespace
