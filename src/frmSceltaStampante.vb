''' <summary>
''' A dialog that shows a caller-supplied list of strings in a list box and returns the index the
''' user leaves highlighted. The caller sets ListaStampanti before showing the form and reads
''' StampanteSelezionata after it closes.
''' </summary>
Public Class frmSceltaStampante

    Private mListaStampanti As List(Of String)
    Private mStampanteSelezionata As Integer

    Public Property ListaStampanti() As List(Of String)
        Get
            Return mListaStampanti
        End Get
        Set(ByVal value As List(Of String))
            mListaStampanti = value
            For Each Stampante As String In mListaStampanti
                lbStampanti.Items.Add(Stampante)
            Next
            ' Preselects the first entry, so the result is 0 if the user changes nothing.
            lbStampanti.SelectedIndex = 0
            mStampanteSelezionata = 0
        End Set
    End Property

    Public Property StampanteSelezionata() As Integer
        Get
            Return mStampanteSelezionata
        End Get
        Set(ByVal value As Integer)
            ' Only stores the value and does not move the list box highlight.
            mStampanteSelezionata = value
        End Set
    End Property

    Private Sub frmSceltaStampante_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        cApp.InfoTastiera(LantaviaTitolo1)
        lbStampanti.Focus()
    End Sub

    Private Sub frmSceltaStampante_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        cApp.InfoTastiera(LantaviaTitolo1)

        If e.KeyCode = Keys.Escape Then
            ' Escape records the highlighted index just as OK does.
            mStampanteSelezionata = lbStampanti.SelectedIndex
            Me.Close()
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' SelectedIndex is -1 when no entry is highlighted.
        mStampanteSelezionata = lbStampanti.SelectedIndex
        Me.Close()
    End Sub

End Class
