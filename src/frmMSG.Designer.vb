Partial Class frmMSG
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lTitolo As System.Windows.Forms.Label
    Friend WithEvents cmbNoReview As System.Windows.Forms.CheckBox
    Friend WithEvents lblMessaggio As System.Windows.Forms.Label
    Friend WithEvents cmdSI As System.Windows.Forms.Button
    Friend WithEvents cmdNO As System.Windows.Forms.Button
    Friend WithEvents CmdOk As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmbNoReview = New System.Windows.Forms.CheckBox
        Me.lTitolo = New System.Windows.Forms.Label
        Me.lblMessaggio = New System.Windows.Forms.Label
        Me.cmdSI = New System.Windows.Forms.Button
        Me.cmdNO = New System.Windows.Forms.Button
        Me.CmdOk = New System.Windows.Forms.Button
        Me.TimerSTART = New System.Windows.Forms.Timer
        Me.CM = New System.Windows.Forms.ContextMenu
        Me.MI1 = New System.Windows.Forms.MenuItem
        Me.MI2 = New System.Windows.Forms.MenuItem
        Me.LantaviaTitolo1 = New Global.Dorvalin.LANTAVIATitolo
        Me.SuspendLayout()
        '
        'cmbNoReview
        '
        Me.cmbNoReview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbNoReview.Location = New System.Drawing.Point(16, 247)
        Me.cmbNoReview.Name = "cmbNoReview"
        Me.cmbNoReview.Size = New System.Drawing.Size(214, 16)
        Me.cmbNoReview.TabIndex = 4
        Me.cmbNoReview.Text = "Non visualizzare più in seguito"
        '
        'lTitolo
        '
        Me.lTitolo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lTitolo.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold)
        Me.lTitolo.Location = New System.Drawing.Point(23, 25)
        Me.lTitolo.Name = "lTitolo"
        Me.lTitolo.Size = New System.Drawing.Size(200, 56)
        Me.lTitolo.Text = "Titolo del messaggio"
        Me.lTitolo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblMessaggio
        '
        Me.lblMessaggio.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMessaggio.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblMessaggio.Location = New System.Drawing.Point(16, 89)
        Me.lblMessaggio.Name = "lblMessaggio"
        Me.lblMessaggio.Size = New System.Drawing.Size(214, 150)
        Me.lblMessaggio.Text = "Testo del messaggio"
        Me.lblMessaggio.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cmdSI
        '
        Me.cmdSI.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSI.Location = New System.Drawing.Point(16, 289)
        Me.cmdSI.Name = "cmdSI"
        Me.cmdSI.Size = New System.Drawing.Size(76, 24)
        Me.cmdSI.TabIndex = 1
        Me.cmdSI.Text = "1-Sì"
        '
        'cmdNO
        '
        Me.cmdNO.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNO.Location = New System.Drawing.Point(154, 289)
        Me.cmdNO.Name = "cmdNO"
        Me.cmdNO.Size = New System.Drawing.Size(76, 24)
        Me.cmdNO.TabIndex = 0
        Me.cmdNO.Text = "2-No"
        '
        'CmdOk
        '
        Me.CmdOk.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.CmdOk.Location = New System.Drawing.Point(85, 289)
        Me.CmdOk.Name = "CmdOk"
        Me.CmdOk.Size = New System.Drawing.Size(76, 24)
        Me.CmdOk.TabIndex = 5
        Me.CmdOk.Text = "Ok"
        '
        'TimerSTART
        '
        '
        'CM
        '
        Me.CM.MenuItems.Add(Me.MI1)
        Me.CM.MenuItems.Add(Me.MI2)
        '
        'MI1
        '
        Me.MI1.Text = "Si             "
        '
        'MI2
        '
        Me.MI2.Text = "No             "
        '
        'LantaviaTitolo1
        '
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.TabIndex = 6
        Me.LantaviaTitolo1.Titolo = "Dorvalin"
        '
        'frmMSG
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.cmdNO)
        Me.Controls.Add(Me.cmdSI)
        Me.Controls.Add(Me.lblMessaggio)
        Me.Controls.Add(Me.lTitolo)
        Me.Controls.Add(Me.cmbNoReview)
        Me.Controls.Add(Me.CmdOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmMSG"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TimerSTART As System.Windows.Forms.Timer
    Friend WithEvents CM As System.Windows.Forms.ContextMenu
    Friend WithEvents MI1 As System.Windows.Forms.MenuItem
    Friend WithEvents MI2 As System.Windows.Forms.MenuItem
    Friend WithEvents LantaviaTitolo1 As LANTAVIATitolo


End Class
