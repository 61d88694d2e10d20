<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSplash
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSplash))
    Me.panelStart = New System.Windows.Forms.Panel
    Me.LantaviaTitolo1 = New Dorvalin.LANTAVIATitolo
    Me.pbCliente = New System.Windows.Forms.PictureBox
    Me.PictureBox1 = New System.Windows.Forms.PictureBox
    Me.lUser = New System.Windows.Forms.Label
    Me.lPassword = New System.Windows.Forms.Label
    Me.lAgente = New System.Windows.Forms.Label
    Me.cMinuti = New System.Windows.Forms.TextBox
    Me.cOra = New System.Windows.Forms.TextBox
    Me.DTPicker = New System.Windows.Forms.DateTimePicker
    Me.Label2 = New System.Windows.Forms.Label
    Me.Label1 = New System.Windows.Forms.Label
    Me.lDemo = New System.Windows.Forms.Label
    Me.lData = New System.Windows.Forms.Label
    Me.cAgenteS = New System.Windows.Forms.Label
    Me.cPassword = New System.Windows.Forms.TextBox
    Me.cUtente = New System.Windows.Forms.TextBox
    Me.cmdStart = New System.Windows.Forms.Button
    Me.lVersione = New System.Windows.Forms.Label
    Me.panelStart.SuspendLayout()
    Me.SuspendLayout()
    '
    'panelStart
    '
    Me.panelStart.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.panelStart.BackColor = System.Drawing.Color.Ivory
    Me.panelStart.Controls.Add(Me.LantaviaTitolo1)
    Me.panelStart.Controls.Add(Me.pbCliente)
    Me.panelStart.Controls.Add(Me.PictureBox1)
    Me.panelStart.Controls.Add(Me.lUser)
    Me.panelStart.Controls.Add(Me.lPassword)
    Me.panelStart.Controls.Add(Me.lAgente)
    Me.panelStart.Controls.Add(Me.cMinuti)
    Me.panelStart.Controls.Add(Me.cOra)
    Me.panelStart.Controls.Add(Me.DTPicker)
    Me.panelStart.Controls.Add(Me.Label2)
    Me.panelStart.Controls.Add(Me.Label1)
    Me.panelStart.Controls.Add(Me.lDemo)
    Me.panelStart.Controls.Add(Me.lData)
    Me.panelStart.Controls.Add(Me.cAgenteS)
    Me.panelStart.Controls.Add(Me.cPassword)
    Me.panelStart.Controls.Add(Me.cUtente)
    Me.panelStart.Controls.Add(Me.cmdStart)
    Me.panelStart.Controls.Add(Me.lVersione)
    Me.panelStart.Location = New System.Drawing.Point(0, 2)
    Me.panelStart.Name = "panelStart"
    Me.panelStart.Size = New System.Drawing.Size(240, 317)
    '
    'LantaviaTitolo1
    '
    Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
    Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
    Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
    Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
    Me.LantaviaTitolo1.TabIndex = 18
    Me.LantaviaTitolo1.Titolo = "Avvio applicazione"
    '
    'pbCliente
    '
    Me.pbCliente.Image = CType(resources.GetObject("pbCliente.Image"), System.Drawing.Image)
    Me.pbCliente.Location = New System.Drawing.Point(0, 21)
    Me.pbCliente.Name = "pbCliente"
    Me.pbCliente.Size = New System.Drawing.Size(109, 41)
    Me.pbCliente.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    '
    'PictureBox1
    '
    Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
    Me.PictureBox1.Location = New System.Drawing.Point(112, 25)
    Me.PictureBox1.Name = "PictureBox1"
    Me.PictureBox1.Size = New System.Drawing.Size(127, 30)
    Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    '
    'lUser
    '
    Me.lUser.Location = New System.Drawing.Point(6, 140)
    Me.lUser.Name = "lUser"
    Me.lUser.Size = New System.Drawing.Size(54, 18)
    Me.lUser.Text = "Utente"
    '
    'lPassword
    '
    Me.lPassword.Location = New System.Drawing.Point(6, 165)
    Me.lPassword.Name = "lPassword"
    Me.lPassword.Size = New System.Drawing.Size(82, 18)
    Me.lPassword.Text = "Password"
    '
    'lAgente
    '
    Me.lAgente.Location = New System.Drawing.Point(6, 110)
    Me.lAgente.Name = "lAgente"
    Me.lAgente.Size = New System.Drawing.Size(54, 18)
    Me.lAgente.Text = "Agente"
    '
    'cMinuti
    '
    Me.cMinuti.AcceptsReturn = True
    Me.cMinuti.AcceptsTab = True
    Me.cMinuti.Location = New System.Drawing.Point(204, 80)
    Me.cMinuti.MaxLength = 2
    Me.cMinuti.Name = "cMinuti"
    Me.cMinuti.Size = New System.Drawing.Size(23, 21)
    Me.cMinuti.TabIndex = 2
    '
    'cOra
    '
    Me.cOra.AcceptsReturn = True
    Me.cOra.AcceptsTab = True
    Me.cOra.Location = New System.Drawing.Point(173, 80)
    Me.cOra.MaxLength = 2
    Me.cOra.Name = "cOra"
    Me.cOra.Size = New System.Drawing.Size(23, 21)
    Me.cOra.TabIndex = 3
    '
    'DTPicker
    '
    Me.DTPicker.Format = System.Windows.Forms.DateTimePickerFormat.Short
    Me.DTPicker.Location = New System.Drawing.Point(58, 79)
    Me.DTPicker.Name = "DTPicker"
    Me.DTPicker.Size = New System.Drawing.Size(82, 22)
    Me.DTPicker.TabIndex = 0
    '
    'Label2
    '
    Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
    Me.Label2.Location = New System.Drawing.Point(190, 81)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(18, 18)
    Me.Label2.Text = ":"
    Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
    '
    'Label1
    '
    Me.Label1.Location = New System.Drawing.Point(146, 83)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(28, 18)
    Me.Label1.Text = "Ora"
    '
    'lDemo
    '
    Me.lDemo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lDemo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
    Me.lDemo.ForeColor = System.Drawing.Color.Red
    Me.lDemo.Location = New System.Drawing.Point(4, 188)
    Me.lDemo.Name = "lDemo"
    Me.lDemo.Size = New System.Drawing.Size(155, 31)
    Me.lDemo.Text = "VERSIONE DIMOSTRATIVA"
    Me.lDemo.TextAlign = System.Drawing.ContentAlignment.TopCenter
    Me.lDemo.Visible = False
    '
    'lData
    '
    Me.lData.Location = New System.Drawing.Point(6, 83)
    Me.lData.Name = "lData"
    Me.lData.Size = New System.Drawing.Size(69, 18)
    Me.lData.Text = "Data"
    '
    'cAgenteS
    '
    Me.cAgenteS.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cAgenteS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
    Me.cAgenteS.Location = New System.Drawing.Point(66, 108)
    Me.cAgenteS.Name = "cAgenteS"
    Me.cAgenteS.Size = New System.Drawing.Size(171, 28)
    '
    'cPassword
    '
    Me.cPassword.AcceptsReturn = True
    Me.cPassword.AcceptsTab = True
    Me.cPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cPassword.Location = New System.Drawing.Point(94, 162)
    Me.cPassword.Name = "cPassword"
    Me.cPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
    Me.cPassword.Size = New System.Drawing.Size(143, 21)
    Me.cPassword.TabIndex = 13
    '
    'cUtente
    '
    Me.cUtente.AcceptsReturn = True
    Me.cUtente.AcceptsTab = True
    Me.cUtente.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cUtente.Location = New System.Drawing.Point(94, 139)
    Me.cUtente.Name = "cUtente"
    Me.cUtente.Size = New System.Drawing.Size(143, 21)
    Me.cUtente.TabIndex = 15
    '
    'cmdStart
    '
    Me.cmdStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdStart.Location = New System.Drawing.Point(167, 188)
    Me.cmdStart.Name = "cmdStart"
    Me.cmdStart.Size = New System.Drawing.Size(70, 28)
    Me.cmdStart.TabIndex = 16
    Me.cmdStart.Text = "&Avvia"
    '
    'lVersione
    '
    Me.lVersione.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
    Me.lVersione.ForeColor = System.Drawing.Color.Maroon
    Me.lVersione.Location = New System.Drawing.Point(2, 62)
    Me.lVersione.Name = "lVersione"
    Me.lVersione.Size = New System.Drawing.Size(91, 17)
    Me.lVersione.Text = "Vers. X.X.X"
    '
    'frmSplash
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.AutoScroll = True
    Me.BackColor = System.Drawing.Color.Ivory
    Me.ClientSize = New System.Drawing.Size(240, 320)
    Me.ControlBox = False
    Me.Controls.Add(Me.panelStart)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
    Me.KeyPreview = True
    Me.Location = New System.Drawing.Point(0, 0)
    Me.MinimizeBox = False
    Me.Name = "frmSplash"
    Me.TopMost = True
    Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
    Me.panelStart.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents panelStart As System.Windows.Forms.Panel
  Friend WithEvents lUser As System.Windows.Forms.Label
  Friend WithEvents lPassword As System.Windows.Forms.Label
  Friend WithEvents lAgente As System.Windows.Forms.Label
  Friend WithEvents cMinuti As System.Windows.Forms.TextBox
  Friend WithEvents cOra As System.Windows.Forms.TextBox
  Friend WithEvents DTPicker As System.Windows.Forms.DateTimePicker
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents lDemo As System.Windows.Forms.Label
  Friend WithEvents lData As System.Windows.Forms.Label
  Friend WithEvents lVersione As System.Windows.Forms.Label
  Friend WithEvents cAgenteS As System.Windows.Forms.Label
  Friend WithEvents cPassword As System.Windows.Forms.TextBox
  Friend WithEvents cUtente As System.Windows.Forms.TextBox
  Friend WithEvents cmdStart As System.Windows.Forms.Button
  Friend WithEvents pbCliente As System.Windows.Forms.PictureBox
  Friend WithEvents LantaviaTitolo1 As Dorvalin.LANTAVIATitolo
  Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

End Class
