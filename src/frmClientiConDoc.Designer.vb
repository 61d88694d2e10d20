Partial Class frmClientiConDoc
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents LantaviaPulsantiera1 As LANTAVIAPulsantiera
    Friend WithEvents LantaviaTitolo1 As LANTAVIATitolo
    Friend WithEvents lTotPezzi As System.Windows.Forms.Label
    Friend WithEvents lTotPezziVal As System.Windows.Forms.Label
    Friend WithEvents dgClientiConDoc As System.Windows.Forms.DataGrid
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.dgClientiConDoc = New System.Windows.Forms.DataGrid
        Me.lTotPezzi = New System.Windows.Forms.Label
        Me.lTotPezziVal = New System.Windows.Forms.Label
        Me.LantaviaPulsantiera1 = New LANTAVIAPulsantiera
        Me.LantaviaTitolo1 = New LANTAVIATitolo
        Me.SuspendLayout()
        '
        'dgClientiConDoc
        '
        Me.dgClientiConDoc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgClientiConDoc.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.dgClientiConDoc.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.dgClientiConDoc.Location = New System.Drawing.Point(0, 69)
        Me.dgClientiConDoc.Name = "dgClientiConDoc"
        Me.dgClientiConDoc.Size = New System.Drawing.Size(240, 227)
        Me.dgClientiConDoc.TabIndex = 2
        '
        'lTotPezzi
        '
        Me.lTotPezzi.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.lTotPezzi.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lTotPezzi.ForeColor = System.Drawing.Color.Black
        Me.lTotPezzi.Location = New System.Drawing.Point(2, 300)
        Me.lTotPezzi.Name = "lTotPezzi"
        Me.lTotPezzi.Size = New System.Drawing.Size(158, 20)
        Me.lTotPezzi.Text = "Quantità venduta:"
        '
        'lTotPezziVal
        '
        Me.lTotPezziVal.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.lTotPezziVal.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lTotPezziVal.ForeColor = System.Drawing.Color.Black
        Me.lTotPezziVal.Location = New System.Drawing.Point(160, 300)
        Me.lTotPezziVal.Name = "lTotPezziVal"
        Me.lTotPezziVal.Size = New System.Drawing.Size(75, 20)
        Me.lTotPezziVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LantaviaPulsantiera1
        '
        Me.LantaviaPulsantiera1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaPulsantiera1.Location = New System.Drawing.Point(0, 20)
        Me.LantaviaPulsantiera1.Name = "LantaviaPulsantiera1"
        Me.LantaviaPulsantiera1.Size = New System.Drawing.Size(240, 48)
        Me.LantaviaPulsantiera1.TabIndex = 24
        '
        'LantaviaTitolo1
        '
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.TabIndex = 28
        Me.LantaviaTitolo1.Titolo = "Clienti con documenti"
        '
        'frmClientiConDoc
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.LantaviaPulsantiera1)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.lTotPezziVal)
        Me.Controls.Add(Me.lTotPezzi)
        Me.Controls.Add(Me.dgClientiConDoc)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmClientiConDoc"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

End Class
