''' <summary>
''' Standard menu item extended with a string-typed Tag property backed by its own field.
''' </summary>
Public Class LANTAVIAMenuItem
    Inherits System.Windows.Forms.MenuItem
    Private mTag As String

    Public Property Tag() As String
        Get
            Return mTag
        End Get
        Set(ByVal value As String)
            mTag = value
        End Set
    End Property

End Class
