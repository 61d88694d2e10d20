<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDettaglioArticolo
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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
    'Può essere modificata a l'uso di Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cDesArticolo = New System.Windows.Forms.Label
        Me.cCodArticolo = New System.Windows.Forms.Label
        Me.lArticolo = New System.Windows.Forms.Label
        Me.LantaviaTitolo1 = New Dorvalin.LANTAVIATitolo
        Me.LantaviaGriglia1 = New Dorvalin.LANTAVIAGriglia
        Me.SuspendLayout()
        '
        'cDesArticolo
        '
        Me.cDesArticolo.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.cDesArticolo.ForeColor = System.Drawing.Color.Black
        Me.cDesArticolo.Location = New System.Drawing.Point(3, 52)
        Me.cDesArticolo.Name = "cDesArticolo"
        Me.cDesArticolo.Size = New System.Drawing.Size(236, 32)
        '
        'cCodArticolo
        '
        Me.cCodArticolo.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.cCodArticolo.Location = New System.Drawing.Point(62, 22)
        Me.cCodArticolo.Name = "cCodArticolo"
        Me.cCodArticolo.Size = New System.Drawing.Size(85, 22)
        '
        'lArticolo
        '
        Me.lArticolo.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.lArticolo.Location = New System.Drawing.Point(3, 22)
        Me.lArticolo.Name = "lArticolo"
        Me.lArticolo.Size = New System.Drawing.Size(59, 22)
        Me.lArticolo.Text = "Articolo"
        '
        'LantaviaTitolo1
        '
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.TabIndex = 70
        Me.LantaviaTitolo1.Titolo = "Quantità articolo"
        '
        'LantaviaGriglia1
        '
        Me.LantaviaGriglia1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LantaviaGriglia1.Location = New System.Drawing.Point(0, 84)
        Me.LantaviaGriglia1.Name = "LantaviaGriglia1"
        Me.LantaviaGriglia1.Size = New System.Drawing.Size(240, 233)
        Me.LantaviaGriglia1.TabIndex = 79
        '
        'frmDettaglioArticolo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.Controls.Add(Me.LantaviaGriglia1)
        Me.Controls.Add(Me.cDesArticolo)
        Me.Controls.Add(Me.cCodArticolo)
        Me.Controls.Add(Me.lArticolo)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmDettaglioArticolo"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LantaviaTitolo1 As Dorvalin.LANTAVIATitolo
    Friend WithEvents cDesArticolo As System.Windows.Forms.Label
    Friend WithEvents cCodArticolo As System.Windows.Forms.Label
    Friend WithEvents lArticolo As System.Windows.Forms.Label
    Friend WithEvents LantaviaGriglia1 As Dorvalin.LANTAVIAGriglia
End Class
