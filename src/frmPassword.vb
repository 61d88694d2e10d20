' Shows a password prompt whose typed text and prompt label are read and set through
' PasswordDigitata and EtichettaPassword. Escape empties the text before closing, while Enter or
' the button closes with the text kept. Focus changes on the field call AttivaTastiera on
' LantaviaTitolo1, and Enter while pbTastiera is visible goes to that control instead of
' confirming.
Option Strict On

Imports System.Windows.Forms

Public Class frmPassword

    Public Property PasswordDigitata() As String
        Get
            Return cPW.Text
        End Get
        Set(ByVal value As String)
            cPW.Text = value
        End Set
    End Property

    Public Property EtichettaPassword() As String
        Get
            Return lbRichiestaPassword.Text
        End Get
        Set(ByVal value As String)
            lbRichiestaPassword.Text = value
        End Set
    End Property

    Private Sub cPW_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cPW.GotFocus
        ' When Main.gTastiera is True nothing happens here; otherwise AttivaTastiera is called
        ' only if TastieraAttiva is False.
        If Main.gTastiera = False Then
            If LantaviaTitolo1.TastieraAttiva = False Then LantaviaTitolo1.AttivaTastiera()
            Application.DoEvents()
        End If

    End Sub

    Private Sub cPW_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cPW.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                AnnullaPannelloPassword()

            Case Keys.Enter
                ' Se e' visibile la tastiera, e' Ambiguo che cosa voglio fare
                If LantaviaTitolo1.pbTastiera.Visible = False Then
                    ConfermaPannelloPassword()
                Else
                    ' Marking Enter handled keeps the form open while pbTastiera is visible.
                    e.Handled = True
                    If LantaviaTitolo1.TastieraAttiva = True Then LantaviaTitolo1.AttivaTastiera()

                End If

        End Select
    End Sub

    Private Sub AnnullaPannelloPassword()
        ' Both exits just close the form, so the cleared text is what tells the caller the prompt
        ' was cancelled.
        cPW.Text = ""

        Me.Close()
    End Sub

    Private Sub ConfermaPannelloPassword()
        Me.Close()
    End Sub

    Private Sub btnPassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPassword.Click
        ConfermaPannelloPassword()
    End Sub

    Private Sub frmPassword_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Runs on every activation, not only the first.
        Main.cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    Private Sub frmPassword_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Up Then

        End If

        If e.KeyCode = Keys.Down Then

        End If

        If e.KeyCode = Keys.Left Then

        End If

        If e.KeyCode = Keys.Right Then

        End If

        If e.KeyCode = Keys.Enter Then

        End If
    End Sub

    Private Sub cPW_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cPW.LostFocus

        ' Called only while TastieraAttiva is True, the opposite guard to the GotFocus handler.
        If LantaviaTitolo1.TastieraAttiva = True Then LantaviaTitolo1.AttivaTastiera()

    End Sub
End Class
