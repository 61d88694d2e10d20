Partial Class frmCatArt1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents LantaviaPulsantiera1 As Dorvalin.LANTAVIAPulsantiera
    Friend WithEvents LantaviaTitolo1 As Dorvalin.LANTAVIATitolo
    '****************************
    '*** Codice gestione GRID ***
    '****************************
    Friend WithEvents dgCatArt1 As System.Windows.Forms.DataGrid

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.IP = New Microsoft.WindowsCE.Forms.InputPanel(Me.components)
        Me.dgCatArt1 = New System.Windows.Forms.DataGrid
        Me.LantaviaPulsantiera1 = New Dorvalin.LANTAVIAPulsantiera
        Me.LantaviaTitolo1 = New Dorvalin.LANTAVIATitolo
        Me.SuspendLayout()
        '
        'dgCatArt1
        '
        Me.dgCatArt1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgCatArt1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.dgCatArt1.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.dgCatArt1.Location = New System.Drawing.Point(0, 71)
        Me.dgCatArt1.Name = "dgCatArt1"
        Me.dgCatArt1.Size = New System.Drawing.Size(240, 245)
        Me.dgCatArt1.TabIndex = 1
        '
        'LantaviaPulsantiera1
        '
        Me.LantaviaPulsantiera1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaPulsantiera1.Location = New System.Drawing.Point(0, 20)
        Me.LantaviaPulsantiera1.Name = "LantaviaPulsantiera1"
        Me.LantaviaPulsantiera1.Size = New System.Drawing.Size(240, 48)
        Me.LantaviaPulsantiera1.TabIndex = 18
        '
        'LantaviaTitolo1
        '
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.TabIndex = 20
        Me.LantaviaTitolo1.Titolo = "Categorie articoli"
        '
        'frmCatArt1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.LantaviaPulsantiera1)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.dgCatArt1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCatArt1"
        Me.Text = "Categorie Articolo"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents IP As Microsoft.WindowsCE.Forms.InputPanel

    Friend WithEvents CM As System.Windows.Forms.ContextMenu
    Friend WithEvents MI1 As System.Windows.Forms.MenuItem
    Friend WithEvents MI2 As System.Windows.Forms.MenuItem
    Friend WithEvents MI3 As System.Windows.Forms.MenuItem
End Class
