' Stands in for Denso's DNWA.BHTCL (the BHT handheld's class library): the barcode Scanner, with
' only the members Dorvalin uses. The scanner is a device that is absent here: the port opens and
' closes, but no barcode is ever read, so OnDone is never raised and Input returns nothing.
Namespace DNWA.BHTCL

    Public Class Scanner
        Implements IDisposable

        Private mPortOpen As Boolean

        ''' <summary>Raised when a barcode has been read.</summary>
        Public Event OnDone(ByVal sender As Object, ByVal e As EventArgs)

        Public Sub New()
        End Sub

        Public Property PortOpen() As Boolean
            Get
                Return mPortOpen
            End Get
            Set(ByVal value As Boolean)
                mPortOpen = value
            End Set
        End Property

        ''' <summary>The characters read so far (count -1: all of them); none are ever read.</summary>
        Public Function Input(ByVal count As Integer) As String
            Return ""
        End Function

        ''' <summary>The symbology of the last read, as a code letter; nothing has been read.</summary>
        Public ReadOnly Property LastType() As Char
            Get
                Return ChrW(0)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            mPortOpen = False
        End Sub
    End Class

End Namespace
