''' <summary>
''' Title bar control that shows a title and a keyboard-state text and holds a keyboard toggle.
''' Clicking pbTastiera or calling AttivaTastiera flips IP.Enabled and records the new state in
''' mTastieraAttiva, which TastieraAttiva exposes read-only. Setting Titolo also passes this control
''' to cApp.InfoTastiera.
''' </summary>
Public Class LANTAVIATitolo

    Public ReadOnly Property TastieraAttiva() As Boolean
        Get
            Return mTastieraAttiva
        End Get
    End Property
    Private mTastieraAttiva As Boolean

    Public Property Titolo() As String
        Get
            Return Me.lbTitolo.Text
        End Get
        Set(ByVal Value As String)
            Me.lbTitolo.Text = Value
            cApp.InfoTastiera(Me)
        End Set
    End Property

    Public Property StatoTastiera() As String
        Get
            Return Me.lbStatoTastiera.Text
        End Get
        Set(ByVal Value As String)
            Me.lbStatoTastiera.Text = Value
        End Set
    End Property

    Public Property TastieraVisibile() As Boolean
        Get
            Return Me.pbTastiera.Visible
        End Get
        Set(ByVal Value As Boolean)
            Me.pbTastiera.Visible = Value
            ' BringToFront keeps the picture above sibling controls whenever the property is set.
            Me.pbTastiera.BringToFront()
        End Set
    End Property

    Private Sub pbTastiera_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbTastiera.Click
        AttivaTastiera()
    End Sub

    Public Sub AttivaTastiera()
        IP.Enabled = Not (IP.Enabled)
        mTastieraAttiva = IP.Enabled
    End Sub

End Class
