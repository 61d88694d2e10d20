<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmMultiUso
    Inherits System.Windows.Forms.Form

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CM = New System.Windows.Forms.ContextMenu
        Me.MI1 = New System.Windows.Forms.MenuItem
        Me.MI2 = New System.Windows.Forms.MenuItem
        Me.MI3 = New System.Windows.Forms.MenuItem
        Me.MI4 = New System.Windows.Forms.MenuItem
        Me.MI5 = New System.Windows.Forms.MenuItem
        Me.lvMultiUso = New System.Windows.Forms.ListView
        Me.lMsg = New System.Windows.Forms.Label
        Me.lblFixDS = New System.Windows.Forms.Label
        Me.lblFixDUD = New System.Windows.Forms.Label
        Me.lblFixDD = New System.Windows.Forms.Label
        Me.lDataSede = New System.Windows.Forms.Label
        Me.lDataUD = New System.Windows.Forms.Label
        Me.DTPicker = New System.Windows.Forms.DateTimePicker
        Me.LantaviaPulsantiera1 = New Dorvalin.LANTAVIAPulsantiera
        Me.pnDate = New System.Windows.Forms.Panel
        Me.LantaviaTitolo1 = New Dorvalin.LANTAVIATitolo
        Me.pnDate.SuspendLayout()
        Me.SuspendLayout()
        '
        'CM
        '
        Me.CM.MenuItems.Add(Me.MI1)
        Me.CM.MenuItems.Add(Me.MI2)
        Me.CM.MenuItems.Add(Me.MI3)
        Me.CM.MenuItems.Add(Me.MI4)
        Me.CM.MenuItems.Add(Me.MI5)
        '
        'MI1
        '
        Me.MI1.Text = ""
        '
        'MI2
        '
        Me.MI2.Text = ""
        '
        'MI3
        '
        Me.MI3.Text = ""
        '
        'MI4
        '
        Me.MI4.Text = ""
        '
        'MI5
        '
        Me.MI5.Text = ""
        '
        'lvMultiUso
        '
        Me.lvMultiUso.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvMultiUso.CheckBoxes = True
        Me.lvMultiUso.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.lvMultiUso.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvMultiUso.Location = New System.Drawing.Point(0, 74)
        Me.lvMultiUso.Name = "lvMultiUso"
        Me.lvMultiUso.Size = New System.Drawing.Size(240, 148)
        Me.lvMultiUso.TabIndex = 7
        Me.lvMultiUso.View = System.Windows.Forms.View.Details
        '
        'lMsg
        '
        Me.lMsg.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold)
        Me.lMsg.ForeColor = System.Drawing.Color.Maroon
        Me.lMsg.Location = New System.Drawing.Point(11, 197)
        Me.lMsg.Name = "lMsg"
        Me.lMsg.Size = New System.Drawing.Size(220, 68)
        Me.lMsg.Text = "Stampa in corso... Attendere, prego"
        Me.lMsg.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lMsg.Visible = False
        '
        'lblFixDS
        '
        Me.lblFixDS.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblFixDS.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblFixDS.Location = New System.Drawing.Point(3, 3)
        Me.lblFixDS.Name = "lblFixDS"
        Me.lblFixDS.Size = New System.Drawing.Size(70, 18)
        Me.lblFixDS.Text = "Data Sede"
        '
        'lblFixDUD
        '
        Me.lblFixDUD.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblFixDUD.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblFixDUD.Location = New System.Drawing.Point(3, 28)
        Me.lblFixDUD.Name = "lblFixDUD"
        Me.lblFixDUD.Size = New System.Drawing.Size(100, 18)
        Me.lblFixDUD.Text = "Ultimo Doc."
        '
        'lblFixDD
        '
        Me.lblFixDD.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblFixDD.Font = New System.Drawing.Font("Tahoma", 8.75!, System.Drawing.FontStyle.Bold)
        Me.lblFixDD.Location = New System.Drawing.Point(3, 55)
        Me.lblFixDD.Name = "lblFixDD"
        Me.lblFixDD.Size = New System.Drawing.Size(100, 18)
        Me.lblFixDD.Text = "Data Terminale"
        '
        'lDataSede
        '
        Me.lDataSede.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lDataSede.Location = New System.Drawing.Point(105, 3)
        Me.lDataSede.Name = "lDataSede"
        Me.lDataSede.Size = New System.Drawing.Size(128, 16)
        Me.lDataSede.Text = "23/12/2006"
        '
        'lDataUD
        '
        Me.lDataUD.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lDataUD.Location = New System.Drawing.Point(105, 28)
        Me.lDataUD.Name = "lDataUD"
        Me.lDataUD.Size = New System.Drawing.Size(128, 16)
        Me.lDataUD.Text = "23/12/2006"
        '
        'DTPicker
        '
        Me.DTPicker.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DTPicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DTPicker.Location = New System.Drawing.Point(105, 55)
        Me.DTPicker.Name = "DTPicker"
        Me.DTPicker.Size = New System.Drawing.Size(128, 22)
        Me.DTPicker.TabIndex = 10
        '
        'LantaviaPulsantiera1
        '
        Me.LantaviaPulsantiera1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaPulsantiera1.Location = New System.Drawing.Point(0, 20)
        Me.LantaviaPulsantiera1.Name = "LantaviaPulsantiera1"
        Me.LantaviaPulsantiera1.Size = New System.Drawing.Size(240, 48)
        Me.LantaviaPulsantiera1.TabIndex = 23
        '
        'pnDate
        '
        Me.pnDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnDate.BackColor = System.Drawing.Color.Transparent
        Me.pnDate.Controls.Add(Me.lDataUD)
        Me.pnDate.Controls.Add(Me.lDataSede)
        Me.pnDate.Controls.Add(Me.lblFixDD)
        Me.pnDate.Controls.Add(Me.DTPicker)
        Me.pnDate.Controls.Add(Me.lblFixDUD)
        Me.pnDate.Controls.Add(Me.lblFixDS)
        Me.pnDate.Location = New System.Drawing.Point(3, 232)
        Me.pnDate.Name = "pnDate"
        Me.pnDate.Size = New System.Drawing.Size(238, 88)
        '
        'LantaviaTitolo1
        '
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.TabIndex = 26
        Me.LantaviaTitolo1.Titolo = "Titolo"
        '
        'frmMultiUso
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnDate)
        Me.Controls.Add(Me.LantaviaPulsantiera1)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.lvMultiUso)
        Me.Controls.Add(Me.lMsg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMultiUso"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.pnDate.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DTPicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents LantaviaPulsantiera1 As Dorvalin.LANTAVIAPulsantiera
    Friend WithEvents pnDate As System.Windows.Forms.Panel
    Friend WithEvents LantaviaTitolo1 As Dorvalin.LANTAVIATitolo
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents CM As System.Windows.Forms.ContextMenu
    Friend WithEvents lvMultiUso As System.Windows.Forms.ListView
    Friend WithEvents lMsg As System.Windows.Forms.Label
    Friend WithEvents MI2 As System.Windows.Forms.MenuItem
    Friend WithEvents MI3 As System.Windows.Forms.MenuItem
    Friend WithEvents MI4 As System.Windows.Forms.MenuItem
    Friend WithEvents MI1 As System.Windows.Forms.MenuItem
    Friend WithEvents MI5 As System.Windows.Forms.MenuItem
    Friend WithEvents lblFixDS As System.Windows.Forms.Label
    Friend WithEvents lblFixDUD As System.Windows.Forms.Label
    Friend WithEvents lblFixDD As System.Windows.Forms.Label
    Friend WithEvents lDataSede As System.Windows.Forms.Label
    Friend WithEvents lDataUD As System.Windows.Forms.Label
End Class
