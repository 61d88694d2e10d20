Imports System
Imports System.Runtime.InteropServices

#Region "Reference"
'!
'@ References
'
'[1] LocalAlloc function
'    http://msdn.microsoft.com/library/en-us/dnarwmo5/html/nwcelocalalloc.asp
'[2] LocalFree function
'    http://msdn2.microsoft.com/en-us/library/aa449453.aspx
'[3] LocalReAlloc function
'    http://msdn2.microsoft.com/en-us/library/aa449458.aspx
'!
#End Region


''' <summary>
''' Thin wrappers over the coredll local heap functions. SetLastError lets Marshal.GetLastWin32Error
''' report the cause when LocalAlloc or LocalReAlloc returns IntPtr.Zero.
''' </summary>
Class Memory
    ''' <summary>
    ''' Fixed LMem flags.
    ''' </summary>
    Friend Const LMEM_FIXED As Integer = &H0

    ''' <summary>
    ''' Moveable LMem flags.
    ''' </summary>
    Friend Const LMEM_MOVEABLE As Integer = &H2

    ''' <summary>
    ''' Initializes memory contents to zero.
    ''' </summary>
    Friend Const LMEM_ZEROINIT As Integer = &H40

    ''' <summary>
    ''' Modifies flags.
    ''' </summary>
    Friend Const LMEM_MODIFY As Integer = &H80

    ''' <summary>
    ''' Equivalent to LHND.
    ''' </summary>
    Friend Const LPTR As Long = (LMEM_FIXED Or LMEM_ZEROINIT)

    <DllImport("coredll.dll", SetLastError:=True)> _
    Friend Shared Function LocalAlloc(ByVal uFlags As Integer, ByVal uBytes As Integer) As IntPtr
    End Function
    ''' <summary>
    ''' Returns IntPtr.Zero on success and the handle itself on failure.
    ''' </summary>
    <DllImport("coredll.dll", SetLastError:=True)> _
    Friend Shared Function LocalFree(ByVal hMem As IntPtr) As IntPtr
    End Function
    ''' <summary>
    ''' On failure this returns IntPtr.Zero and the original block stays valid, so keep the old
    ''' pointer until the result is checked.
    ''' </summary>
    <DllImport("coredll.dll", SetLastError:=True)> _
    Friend Shared Function LocalReAlloc(ByVal hMem As IntPtr, ByVal uBytes As Integer, ByVal fuFlags As Integer) As IntPtr
    End Function

End Class
