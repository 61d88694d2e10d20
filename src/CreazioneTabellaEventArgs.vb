''' <summary>
''' Carries the name of the table just created by frmCreateDatabase.
''' </summary>
Public Class CreazioneTabellaEventArgs
    Inherits EventArgs

    Private mNomeTabella As String

    Public Sub New(ByVal NomeTabella As String)
        mNomeTabella = NomeTabella
    End Sub

    Public ReadOnly Property NomeTabella() As String
        Get
            Return mNomeTabella
        End Get
    End Property
End Class
