Partial Class frmExport
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnEsci As System.Windows.Forms.Button
    Friend WithEvents LantaviaTitolo1 As Dorvalin.LANTAVIATitolo
    Friend WithEvents lbTX As System.Windows.Forms.Label
    Friend WithEvents cmbTX As System.Windows.Forms.ComboBox
    Friend WithEvents lbRX As System.Windows.Forms.Label
    Friend WithEvents cmbRX As System.Windows.Forms.ComboBox
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lCommento As System.Windows.Forms.Label
    Friend WithEvents cmdStart As System.Windows.Forms.Button
    Friend WithEvents cCommento As System.Windows.Forms.TextBox
    Friend WithEvents CM As System.Windows.Forms.ContextMenu
    Friend WithEvents MI1 As System.Windows.Forms.MenuItem
    Friend WithEvents MI2 As System.Windows.Forms.MenuItem
    Friend WithEvents TimerSTART As System.Windows.Forms.Timer
    Friend WithEvents PB As System.Windows.Forms.ProgressBar
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExport))
        Me.lCommento = New System.Windows.Forms.Label
        Me.cmdStart = New System.Windows.Forms.Button
        Me.cCommento = New System.Windows.Forms.TextBox
        Me.CM = New System.Windows.Forms.ContextMenu
        Me.MI1 = New System.Windows.Forms.MenuItem
        Me.MI2 = New System.Windows.Forms.MenuItem
        Me.TimerSTART = New System.Windows.Forms.Timer
        Me.PB = New System.Windows.Forms.ProgressBar
        Me.btnEsci = New System.Windows.Forms.Button
        Me.LantaviaTitolo1 = New Dorvalin.LANTAVIATitolo
        Me.lbTX = New System.Windows.Forms.Label
        Me.cmbTX = New System.Windows.Forms.ComboBox
        Me.lbRX = New System.Windows.Forms.Label
        Me.cmbRX = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'lCommento
        '
        resources.ApplyResources(Me.lCommento, "lCommento")
        Me.lCommento.Name = "lCommento"
        '
        'cmdStart
        '
        resources.ApplyResources(Me.cmdStart, "cmdStart")
        Me.cmdStart.Name = "cmdStart"
        '
        'cCommento
        '
        resources.ApplyResources(Me.cCommento, "cCommento")
        Me.cCommento.Name = "cCommento"
        '
        'CM
        '
        Me.CM.MenuItems.Add(Me.MI1)
        Me.CM.MenuItems.Add(Me.MI2)
        '
        'MI1
        '
        resources.ApplyResources(Me.MI1, "MI1")
        '
        'MI2
        '
        resources.ApplyResources(Me.MI2, "MI2")
        '
        'TimerSTART
        '
        Me.TimerSTART.Interval = 1000
        '
        'PB
        '
        resources.ApplyResources(Me.PB, "PB")
        Me.PB.Name = "PB"
        '
        'btnEsci
        '
        resources.ApplyResources(Me.btnEsci, "btnEsci")
        Me.btnEsci.Name = "btnEsci"
        '
        'LantaviaTitolo1
        '
        resources.ApplyResources(Me.LantaviaTitolo1, "LantaviaTitolo1")
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Titolo = "Esportazione dati"
        '
        'lbTX
        '
        resources.ApplyResources(Me.lbTX, "lbTX")
        Me.lbTX.Name = "lbTX"
        '
        'cmbTX
        '
        resources.ApplyResources(Me.cmbTX, "cmbTX")
        Me.cmbTX.Items.Add(resources.GetString("cmbTX.Items"))
        Me.cmbTX.Items.Add(resources.GetString("cmbTX.Items1"))
        Me.cmbTX.Items.Add(resources.GetString("cmbTX.Items2"))
        Me.cmbTX.Items.Add(resources.GetString("cmbTX.Items3"))
        Me.cmbTX.Items.Add(resources.GetString("cmbTX.Items4"))
        Me.cmbTX.Name = "cmbTX"
        '
        'lbRX
        '
        resources.ApplyResources(Me.lbRX, "lbRX")
        Me.lbRX.Name = "lbRX"
        '
        'cmbRX
        '
        resources.ApplyResources(Me.cmbRX, "cmbRX")
        Me.cmbRX.Items.Add(resources.GetString("cmbRX.Items"))
        Me.cmbRX.Items.Add(resources.GetString("cmbRX.Items1"))
        Me.cmbRX.Items.Add(resources.GetString("cmbRX.Items2"))
        Me.cmbRX.Items.Add(resources.GetString("cmbRX.Items3"))
        Me.cmbRX.Items.Add(resources.GetString("cmbRX.Items4"))
        Me.cmbRX.Name = "cmbRX"
        '
        'frmExport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        resources.ApplyResources(Me, "$this")
        Me.ControlBox = False
        Me.Controls.Add(Me.lbRX)
        Me.Controls.Add(Me.cmbRX)
        Me.Controls.Add(Me.lbTX)
        Me.Controls.Add(Me.cmbTX)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.btnEsci)
        Me.Controls.Add(Me.PB)
        Me.Controls.Add(Me.cmdStart)
        Me.Controls.Add(Me.lCommento)
        Me.Controls.Add(Me.cCommento)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExport"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

End Class
