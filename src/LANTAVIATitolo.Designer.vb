<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LANTAVIATitolo
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.lbTitolo = New System.Windows.Forms.Label
        Me.lbStatoTastiera = New System.Windows.Forms.Label
        Me.pbTastiera = New System.Windows.Forms.PictureBox
        Me.IP = New Microsoft.WindowsCE.Forms.InputPanel(Me.components)
        Me.SuspendLayout()
        '
        'lbTitolo
        '
        Me.lbTitolo.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbTitolo.BackColor = System.Drawing.Color.LightBlue
        Me.lbTitolo.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lbTitolo.ForeColor = System.Drawing.Color.Maroon
        Me.lbTitolo.Location = New System.Drawing.Point(0, 0)
        Me.lbTitolo.Name = "lbTitolo"
        Me.lbTitolo.Size = New System.Drawing.Size(240, 20)
        Me.lbTitolo.Text = "Titolo"
        Me.lbTitolo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbStatoTastiera
        '
        Me.lbStatoTastiera.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lbStatoTastiera.BackColor = System.Drawing.Color.LightBlue
        Me.lbStatoTastiera.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lbStatoTastiera.ForeColor = System.Drawing.Color.Maroon
        Me.lbStatoTastiera.Location = New System.Drawing.Point(200, 0)
        Me.lbStatoTastiera.Name = "lbStatoTastiera"
        Me.lbStatoTastiera.Size = New System.Drawing.Size(40, 20)
        Me.lbStatoTastiera.Text = "Tasti"
        Me.lbStatoTastiera.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pbTastiera
        '
        Me.pbTastiera.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.pbTastiera.Location = New System.Drawing.Point(0, 0)
        Me.pbTastiera.Name = "pbTastiera"
        Me.pbTastiera.Size = New System.Drawing.Size(32, 20)
        '
        'LANTAVIATitolo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.pbTastiera)
        Me.Controls.Add(Me.lbStatoTastiera)
        Me.Controls.Add(Me.lbTitolo)
        Me.Name = "LANTAVIATitolo"
        Me.Size = New System.Drawing.Size(240, 20)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lbTitolo As System.Windows.Forms.Label
    Friend WithEvents lbStatoTastiera As System.Windows.Forms.Label
    Friend WithEvents pbTastiera As System.Windows.Forms.PictureBox
    Friend WithEvents IP As Microsoft.WindowsCE.Forms.InputPanel

End Class
