<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIncassi
    Inherits System.Windows.Forms.Form

    Friend WithEvents LantaviaPulsantiera1 As Dorvalin.LANTAVIAPulsantiera
    Friend WithEvents LantaviaTitolo1 As Dorvalin.LANTAVIATitolo

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lTotIncassi As System.Windows.Forms.Label
    Friend WithEvents dgIncassi As System.Windows.Forms.DataGrid

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents CM As System.Windows.Forms.ContextMenu
    Friend WithEvents MI1 As System.Windows.Forms.MenuItem
    Friend WithEvents MI2 As System.Windows.Forms.MenuItem
    Friend WithEvents MI3 As System.Windows.Forms.MenuItem
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dgIncassi = New System.Windows.Forms.DataGrid()
        Me.lTotIncassi = New System.Windows.Forms.Label()
        Me.CM = New System.Windows.Forms.ContextMenu()
        Me.MI1 = New System.Windows.Forms.MenuItem()
        Me.MI2 = New System.Windows.Forms.MenuItem()
        Me.MI3 = New System.Windows.Forms.MenuItem()
        Me.LantaviaPulsantiera1 = New Dorvalin.LANTAVIAPulsantiera()
        Me.LantaviaTitolo1 = New Dorvalin.LANTAVIATitolo()
        Me.SuspendLayout()
        'dgIncassi
        Me.dgIncassi.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgIncassi.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.dgIncassi.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.dgIncassi.Location = New System.Drawing.Point(0, 70)
        Me.dgIncassi.Name = "dgIncassi"
        Me.dgIncassi.Size = New System.Drawing.Size(240, 225)
        Me.dgIncassi.TabIndex = 1
        'lTotIncassi
        Me.lTotIncassi.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lTotIncassi.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lTotIncassi.ForeColor = System.Drawing.Color.Red
        Me.lTotIncassi.Location = New System.Drawing.Point(29, 300)
        Me.lTotIncassi.Name = "lTotIncassi"
        Me.lTotIncassi.Size = New System.Drawing.Size(204, 20)
        Me.lTotIncassi.Text = "Totale incassato 0,00 €"
        Me.lTotIncassi.TextAlign = System.Drawing.ContentAlignment.TopRight
        'CM
        Me.CM.MenuItems.Add(Me.MI1)
        Me.CM.MenuItems.Add(Me.MI2)
        Me.CM.MenuItems.Add(Me.MI3)
        'MI1
        Me.MI1.Text = ""
        'MI2
        Me.MI2.Text = ""
        'MI3
        Me.MI3.Text = ""
        'LantaviaPulsantiera1
        Me.LantaviaPulsantiera1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaPulsantiera1.Location = New System.Drawing.Point(0, 20)
        Me.LantaviaPulsantiera1.Name = "LantaviaPulsantiera1"
        Me.LantaviaPulsantiera1.Size = New System.Drawing.Size(240, 48)
        Me.LantaviaPulsantiera1.TabIndex = 24
        'LantaviaTitolo1
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.TabIndex = 27
        Me.LantaviaTitolo1.Titolo = "Incassato"
        'frmIncassi
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.LantaviaPulsantiera1)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.lTotIncassi)
        Me.Controls.Add(Me.dgIncassi)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmIncassi"
        Me.Text = "Incassi"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

End Class
