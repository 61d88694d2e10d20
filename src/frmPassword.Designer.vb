<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPassword
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPassword))
        Me.panelPW = New System.Windows.Forms.Panel
        Me.btnPassword = New System.Windows.Forms.Button
        Me.lbRichiestaPassword = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.cPW = New System.Windows.Forms.TextBox
        Me.LantaviaTitolo1 = New Dorvalin.LANTAVIATitolo
        Me.panelPW.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelPW
        '
        Me.panelPW.BackColor = System.Drawing.Color.Ivory
        Me.panelPW.Controls.Add(Me.btnPassword)
        Me.panelPW.Controls.Add(Me.lbRichiestaPassword)
        Me.panelPW.Controls.Add(Me.PictureBox1)
        Me.panelPW.Controls.Add(Me.cPW)
        Me.panelPW.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelPW.Location = New System.Drawing.Point(0, 20)
        Me.panelPW.Name = "panelPW"
        Me.panelPW.Size = New System.Drawing.Size(240, 300)
        '
        'btnPassword
        '
        Me.btnPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPassword.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnPassword.Location = New System.Drawing.Point(118, 91)
        Me.btnPassword.Name = "btnPassword"
        Me.btnPassword.Size = New System.Drawing.Size(114, 40)
        Me.btnPassword.TabIndex = 3
        Me.btnPassword.Text = "Conferma"
        '
        'lbRichiestaPassword
        '
        Me.lbRichiestaPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbRichiestaPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.lbRichiestaPassword.Location = New System.Drawing.Point(112, 16)
        Me.lbRichiestaPassword.Name = "lbRichiestaPassword"
        Me.lbRichiestaPassword.Size = New System.Drawing.Size(120, 42)
        Me.lbRichiestaPassword.Text = "Inserire password..."
        Me.lbRichiestaPassword.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(18, 16)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(88, 88)
        '
        'cPW
        '
        Me.cPW.AcceptsReturn = true
        Me.cPW.AcceptsTab = true
        Me.cPW.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cPW.Location = New System.Drawing.Point(118, 61)
        Me.cPW.Name = "cPW"
        Me.cPW.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.cPW.Size = New System.Drawing.Size(114, 21)
        Me.cPW.TabIndex = 2
        '
        'LantaviaTitolo1
        '
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.TabIndex = 28
        Me.LantaviaTitolo1.Titolo = "Richiesta password"
        '
        'frmPassword
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96!, 96!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = true
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = false
        Me.Controls.Add(Me.panelPW)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = true
        Me.Location = New System.Drawing.Point(0, 0)
        Me.MinimizeBox = false
        Me.Name = "frmPassword"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.panelPW.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents panelPW As System.Windows.Forms.Panel
    Friend WithEvents btnPassword As System.Windows.Forms.Button
    Friend WithEvents lbRichiestaPassword As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents cPW As System.Windows.Forms.TextBox
    Friend WithEvents LantaviaTitolo1 As Dorvalin.LANTAVIATitolo
End Class
