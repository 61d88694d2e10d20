''' <summary>
''' A numeric keypad that edits a copy of a target TextBox's text in txtValore and writes it back
''' only on OK. Digit and comma keys, and picture boxes pb1 to pb3, insert at the current selection,
''' and the back key drops the last character. Every text change goes through
''' Utility.DecimalTextBox_TextChanged with the NumInteri and NumDecimali limits. CasellaTesto must
''' be assigned before OK is pressed. Both limits should be set before it, because assigning it can
''' raise TextChanged.
''' </summary>
Public Class LANTAVIATastierino
    Private mCasellaTesto As TextBox
    Private mNumInteri, mNumDecimali As Int16

    Public Property NumDecimali() As Int16
        Get
            Return Me.mNumDecimali
        End Get
        Set(ByVal value As Int16)
            Me.mNumDecimali = value
        End Set
    End Property

    Public Property NumInteri() As Int16
        Get
            Return Me.mNumInteri
        End Get
        Set(ByVal value As Int16)
            Me.mNumInteri = value
        End Set
    End Property

    Public Property CasellaTesto() As TextBox
        Get
            Return Me.mCasellaTesto
        End Get
        Set(ByVal value As TextBox)
            Me.mCasellaTesto = value
            ' Assigning Text here can raise txtValore_TextChanged with whatever limits are
            ' current. SelectAll makes the first key press replace the copied value instead of
            ' appending to it.
            Me.txtValore.Text = value.Text
            Me.txtValore.SelectAll()
        End Set
    End Property


    Private Sub btnTasto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTasto9.Click, btnTasto8.Click, btnTasto7.Click, btnTasto6.Click, btnTasto5.Click, btnTasto4.Click, btnTasto3.Click, btnTasto2.Click, btnTasto1.Click, btnTasto0.Click, btnTastoVirgola.Click
        Dim mBottone As Button = sender
        ' SelectedText replaces the selection, or inserts at the caret when nothing is selected,
        ' using the button caption as the character.
        Me.txtValore.SelectedText = mBottone.Text
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' This uses mCasellaTesto directly, so CasellaTesto must have been set beforehand. The
        ' keypad is hidden, not closed, so it can be reused.
        Me.mCasellaTesto.Text = Me.txtValore.Text
        Me.Visible = False
    End Sub

    Private Sub btnEsc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEsc.Click
        Me.Visible = False
    End Sub

    Private Sub txtValore_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtValore.TextChanged
        ' The current integer and decimal digit limits are passed on each change, including
        ' changes made by keys, Backspace and CasellaTesto.
        Utility.DecimalTextBox_TextChanged(Me.txtValore, Me.mNumInteri, Me.mNumDecimali)
    End Sub

    Private Sub btnTastoIndietro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTastoIndietro.Click
        If Me.txtValore.Text.Length > 0 Then
            ' This always removes the last character, wherever the caret is: "12,5" becomes "12,".
            ' The caret is then moved back to the end.
            Me.txtValore.Text = Me.txtValore.Text.Substring(0, Me.txtValore.TextLength - 1)
            Me.txtValore.SelectionStart = Me.txtValore.TextLength
        End If
    End Sub


    Private Sub pb1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pb1.Click, pb2.Click, pb3.Click
        Dim mSender As System.Windows.Forms.PictureBox
        mSender = CType(sender, System.Windows.Forms.PictureBox)
        ' The inserted text comes from the picture box Tag, not from its image.
        Me.txtValore.SelectedText = mSender.Tag.ToString
    End Sub


    Public Sub New()
        MyBase.New()

        Me.InitializeComponent()

        ' For keys 1 to 3, if the matching image exists under gAppPath\immagini, its picture box
        ' is shown in place of the button. Otherwise the plain button stays visible.
        Dim mFile As String = Main.gAppPath & "\immagini\1N.png"
        If System.IO.File.Exists(mFile) = True Then
            Me.pb1.Image = New Bitmap(mFile)
            Me.pb1.Visible = True
            Me.btnTasto1.Visible = False
        Else
            Me.pb1.Visible = False
            Me.btnTasto1.Visible = True
        End If
        mFile = Main.gAppPath & "\immagini\2N.png"
        If System.IO.File.Exists(mFile) = True Then
            Me.pb2.Image = New Bitmap(mFile)
            Me.pb2.Visible = True
            Me.btnTasto2.Visible = False
        Else
            Me.pb2.Visible = False
            Me.btnTasto2.Visible = True
        End If
        mFile = Main.gAppPath & "\immagini\3N.png"
        If System.IO.File.Exists(mFile) = True Then
            Me.pb3.Image = New Bitmap(mFile)
            Me.pb3.Visible = True
            Me.btnTasto3.Visible = False
        Else
            Me.pb3.Visible = False
            Me.btnTasto3.Visible = True
        End If
    End Sub

End Class
