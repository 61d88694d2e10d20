Partial Class frmTrasfer
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    ' NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    ' Può essere modificata utilizzando Progettazione Windows Form.  
    ' Non modificarla nell'editor del codice.
    Friend WithEvents LantaviaTitolo1 As LANTAVIATitolo
    Friend WithEvents PB As System.Windows.Forms.ProgressBar
    Friend WithEvents cTimer As System.Windows.Forms.Timer
    Friend WithEvents lstResult As System.Windows.Forms.ListBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.PB = New System.Windows.Forms.ProgressBar
        Me.cTimer = New System.Windows.Forms.Timer
        Me.lstResult = New System.Windows.Forms.ListBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.LantaviaTitolo1 = New LANTAVIATitolo
        Me.SuspendLayout()
        '
        'PB
        '
        Me.PB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PB.Location = New System.Drawing.Point(13, 283)
        Me.PB.Name = "PB"
        Me.PB.Size = New System.Drawing.Size(214, 24)
        '
        'cTimer
        '
        '
        'lstResult
        '
        Me.lstResult.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstResult.Location = New System.Drawing.Point(8, 30)
        Me.lstResult.Name = "lstResult"
        Me.lstResult.Size = New System.Drawing.Size(224, 198)
        Me.lstResult.TabIndex = 1
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnOK.Location = New System.Drawing.Point(13, 283)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(214, 33)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "Chiudi"
        '
        'LantaviaTitolo1
        '
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.TabIndex = 3
        Me.LantaviaTitolo1.Titolo = "Trasferimento dati"
        '
        'frmTrasfer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lstResult)
        Me.Controls.Add(Me.PB)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmTrasfer"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

End Class
