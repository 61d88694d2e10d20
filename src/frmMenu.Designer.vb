<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMenu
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
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbVoce5 = New System.Windows.Forms.Label
        Me.lbVoce4 = New System.Windows.Forms.Label
        Me.lbVoce3 = New System.Windows.Forms.Label
        Me.lbVoce2 = New System.Windows.Forms.Label
        Me.lbVoce1 = New System.Windows.Forms.Label
        Me.pbVoce5 = New System.Windows.Forms.PictureBox
        Me.pbVoce4 = New System.Windows.Forms.PictureBox
        Me.pbVoce3 = New System.Windows.Forms.PictureBox
        Me.pbVoce2 = New System.Windows.Forms.PictureBox
        Me.pbVoce1 = New System.Windows.Forms.PictureBox
        Me.btnVoce5 = New System.Windows.Forms.Button
        Me.btnVoce4 = New System.Windows.Forms.Button
        Me.btnVoce3 = New System.Windows.Forms.Button
        Me.btnVoce2 = New System.Windows.Forms.Button
        Me.btnVoce1 = New System.Windows.Forms.Button
        Me.panelInfoV = New System.Windows.Forms.Panel
        Me.pbReteV = New System.Windows.Forms.PictureBox
        Me.btnDataV = New System.Windows.Forms.Button
        Me.pbStampanteV = New System.Windows.Forms.PictureBox
        Me.lbAgenteV = New System.Windows.Forms.Label
        Me.lbStatoApplicazioneV = New System.Windows.Forms.Label
        Me.lbStampanteAttivaV = New System.Windows.Forms.Label
        Me.pbBatteriaV = New System.Windows.Forms.PictureBox
        Me.prgBatteriaV = New System.Windows.Forms.ProgressBar
        Me.CM = New System.Windows.Forms.ContextMenu
        Me.panelInfoO = New System.Windows.Forms.Panel
        Me.btnDataO = New System.Windows.Forms.Button
        Me.pbStampanteO = New System.Windows.Forms.PictureBox
        Me.lbAgenteO = New System.Windows.Forms.Label
        Me.lbStatoApplicazioneO = New System.Windows.Forms.Label
        Me.lbStampanteAttivaO = New System.Windows.Forms.Label
        Me.pbBatteriaO = New System.Windows.Forms.PictureBox
        Me.prgBatteriaO = New System.Windows.Forms.ProgressBar
        Me.panelElabora = New System.Windows.Forms.Panel
        Me.lMsg = New System.Windows.Forms.Label
        Me.TimerRefresh = New System.Windows.Forms.Timer
        Me.lbTitolo = New System.Windows.Forms.Label
        Me.panelInfoV.SuspendLayout()
        Me.panelInfoO.SuspendLayout()
        Me.panelElabora.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbVoce5
        '
        Me.lbVoce5.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.lbVoce5.Location = New System.Drawing.Point(3, 203)
        Me.lbVoce5.Name = "lbVoce5"
        Me.lbVoce5.Size = New System.Drawing.Size(15, 34)
        Me.lbVoce5.Text = "0"
        Me.lbVoce5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbVoce4
        '
        Me.lbVoce4.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.lbVoce4.Location = New System.Drawing.Point(3, 159)
        Me.lbVoce4.Name = "lbVoce4"
        Me.lbVoce4.Size = New System.Drawing.Size(15, 34)
        Me.lbVoce4.Text = "4"
        Me.lbVoce4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbVoce3
        '
        Me.lbVoce3.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.lbVoce3.Location = New System.Drawing.Point(3, 113)
        Me.lbVoce3.Name = "lbVoce3"
        Me.lbVoce3.Size = New System.Drawing.Size(15, 32)
        Me.lbVoce3.Text = "3"
        Me.lbVoce3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbVoce2
        '
        Me.lbVoce2.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.lbVoce2.Location = New System.Drawing.Point(3, 67)
        Me.lbVoce2.Name = "lbVoce2"
        Me.lbVoce2.Size = New System.Drawing.Size(15, 33)
        Me.lbVoce2.Text = "2"
        Me.lbVoce2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbVoce1
        '
        Me.lbVoce1.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.lbVoce1.Location = New System.Drawing.Point(3, 23)
        Me.lbVoce1.Name = "lbVoce1"
        Me.lbVoce1.Size = New System.Drawing.Size(15, 33)
        Me.lbVoce1.Text = "1"
        Me.lbVoce1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'pbVoce5
        '
        Me.pbVoce5.Location = New System.Drawing.Point(20, 204)
        Me.pbVoce5.Name = "pbVoce5"
        Me.pbVoce5.Size = New System.Drawing.Size(32, 32)
        '
        'pbVoce4
        '
        Me.pbVoce4.Location = New System.Drawing.Point(20, 160)
        Me.pbVoce4.Name = "pbVoce4"
        Me.pbVoce4.Size = New System.Drawing.Size(32, 32)
        '
        'pbVoce3
        '
        Me.pbVoce3.Location = New System.Drawing.Point(20, 115)
        Me.pbVoce3.Name = "pbVoce3"
        Me.pbVoce3.Size = New System.Drawing.Size(32, 32)
        '
        'pbVoce2
        '
        Me.pbVoce2.Location = New System.Drawing.Point(20, 70)
        Me.pbVoce2.Name = "pbVoce2"
        Me.pbVoce2.Size = New System.Drawing.Size(32, 32)
        '
        'pbVoce1
        '
        Me.pbVoce1.Location = New System.Drawing.Point(20, 25)
        Me.pbVoce1.Name = "pbVoce1"
        Me.pbVoce1.Size = New System.Drawing.Size(32, 32)
        '
        'btnVoce5
        '
        Me.btnVoce5.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnVoce5.Location = New System.Drawing.Point(58, 204)
        Me.btnVoce5.Name = "btnVoce5"
        Me.btnVoce5.Size = New System.Drawing.Size(180, 32)
        Me.btnVoce5.TabIndex = 21
        Me.btnVoce5.TabStop = False
        Me.btnVoce5.Text = "Button5"
        '
        'btnVoce4
        '
        Me.btnVoce4.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnVoce4.Location = New System.Drawing.Point(58, 160)
        Me.btnVoce4.Name = "btnVoce4"
        Me.btnVoce4.Size = New System.Drawing.Size(180, 32)
        Me.btnVoce4.TabIndex = 19
        Me.btnVoce4.TabStop = False
        Me.btnVoce4.Text = "Button4"
        '
        'btnVoce3
        '
        Me.btnVoce3.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnVoce3.Location = New System.Drawing.Point(58, 115)
        Me.btnVoce3.Name = "btnVoce3"
        Me.btnVoce3.Size = New System.Drawing.Size(180, 32)
        Me.btnVoce3.TabIndex = 17
        Me.btnVoce3.TabStop = False
        Me.btnVoce3.Text = "Button3"
        '
        'btnVoce2
        '
        Me.btnVoce2.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnVoce2.Location = New System.Drawing.Point(58, 70)
        Me.btnVoce2.Name = "btnVoce2"
        Me.btnVoce2.Size = New System.Drawing.Size(180, 32)
        Me.btnVoce2.TabIndex = 14
        Me.btnVoce2.TabStop = False
        Me.btnVoce2.Text = "Button2"
        '
        'btnVoce1
        '
        Me.btnVoce1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnVoce1.Location = New System.Drawing.Point(58, 25)
        Me.btnVoce1.Name = "btnVoce1"
        Me.btnVoce1.Size = New System.Drawing.Size(180, 32)
        Me.btnVoce1.TabIndex = 11
        Me.btnVoce1.TabStop = False
        Me.btnVoce1.Text = "Button1"
        '
        'panelInfoV
        '
        Me.panelInfoV.BackColor = System.Drawing.Color.Ivory
        Me.panelInfoV.Controls.Add(Me.pbReteV)
        Me.panelInfoV.Controls.Add(Me.btnDataV)
        Me.panelInfoV.Controls.Add(Me.pbStampanteV)
        Me.panelInfoV.Controls.Add(Me.lbAgenteV)
        Me.panelInfoV.Controls.Add(Me.lbStatoApplicazioneV)
        Me.panelInfoV.Controls.Add(Me.lbStampanteAttivaV)
        Me.panelInfoV.Controls.Add(Me.pbBatteriaV)
        Me.panelInfoV.Controls.Add(Me.prgBatteriaV)
        Me.panelInfoV.Location = New System.Drawing.Point(4, 242)
        Me.panelInfoV.Name = "panelInfoV"
        Me.panelInfoV.Size = New System.Drawing.Size(232, 69)
        '
        'pbReteV
        '
        Me.pbReteV.Location = New System.Drawing.Point(12, 28)
        Me.pbReteV.Name = "pbReteV"
        Me.pbReteV.Size = New System.Drawing.Size(16, 16)
        '
        'btnDataV
        '
        Me.btnDataV.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.btnDataV.Location = New System.Drawing.Point(4, 47)
        Me.btnDataV.Name = "btnDataV"
        Me.btnDataV.Size = New System.Drawing.Size(71, 20)
        Me.btnDataV.TabIndex = 6
        Me.btnDataV.TabStop = False
        Me.btnDataV.Text = "Data"
        '
        'pbStampanteV
        '
        Me.pbStampanteV.Location = New System.Drawing.Point(94, 8)
        Me.pbStampanteV.Name = "pbStampanteV"
        Me.pbStampanteV.Size = New System.Drawing.Size(16, 16)
        '
        'lbAgenteV
        '
        Me.lbAgenteV.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lbAgenteV.Location = New System.Drawing.Point(81, 49)
        Me.lbAgenteV.Name = "lbAgenteV"
        Me.lbAgenteV.Size = New System.Drawing.Size(149, 20)
        Me.lbAgenteV.Text = "Agente:"
        '
        'lbStatoApplicazioneV
        '
        Me.lbStatoApplicazioneV.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lbStatoApplicazioneV.Location = New System.Drawing.Point(34, 28)
        Me.lbStatoApplicazioneV.Name = "lbStatoApplicazioneV"
        Me.lbStatoApplicazioneV.Size = New System.Drawing.Size(195, 20)
        Me.lbStatoApplicazioneV.Text = "Stato applicazione:"
        '
        'lbStampanteAttivaV
        '
        Me.lbStampanteAttivaV.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lbStampanteAttivaV.Location = New System.Drawing.Point(110, 8)
        Me.lbStampanteAttivaV.Name = "lbStampanteAttivaV"
        Me.lbStampanteAttivaV.Size = New System.Drawing.Size(117, 20)
        Me.lbStampanteAttivaV.Text = "Stampante"
        '
        'pbBatteriaV
        '
        Me.pbBatteriaV.Location = New System.Drawing.Point(12, 8)
        Me.pbBatteriaV.Name = "pbBatteriaV"
        Me.pbBatteriaV.Size = New System.Drawing.Size(16, 16)
        '
        'prgBatteriaV
        '
        Me.prgBatteriaV.Location = New System.Drawing.Point(34, 8)
        Me.prgBatteriaV.Name = "prgBatteriaV"
        Me.prgBatteriaV.Size = New System.Drawing.Size(50, 16)
        '
        'panelInfoO
        '
        Me.panelInfoO.BackColor = System.Drawing.Color.Ivory
        Me.panelInfoO.Controls.Add(Me.btnDataO)
        Me.panelInfoO.Controls.Add(Me.pbStampanteO)
        Me.panelInfoO.Controls.Add(Me.lbAgenteO)
        Me.panelInfoO.Controls.Add(Me.lbStatoApplicazioneO)
        Me.panelInfoO.Controls.Add(Me.lbStampanteAttivaO)
        Me.panelInfoO.Controls.Add(Me.pbBatteriaO)
        Me.panelInfoO.Controls.Add(Me.prgBatteriaO)
        Me.panelInfoO.Location = New System.Drawing.Point(240, 23)
        Me.panelInfoO.Name = "panelInfoO"
        Me.panelInfoO.Size = New System.Drawing.Size(80, 193)
        '
        'btnDataO
        '
        Me.btnDataO.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.btnDataO.Location = New System.Drawing.Point(4, 59)
        Me.btnDataO.Name = "btnDataO"
        Me.btnDataO.Size = New System.Drawing.Size(72, 20)
        Me.btnDataO.TabIndex = 7
        Me.btnDataO.TabStop = False
        Me.btnDataO.Text = "Data"
        '
        'pbStampanteO
        '
        Me.pbStampanteO.Location = New System.Drawing.Point(4, 30)
        Me.pbStampanteO.Name = "pbStampanteO"
        Me.pbStampanteO.Size = New System.Drawing.Size(16, 16)
        '
        'lbAgenteO
        '
        Me.lbAgenteO.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lbAgenteO.Location = New System.Drawing.Point(1, 150)
        Me.lbAgenteO.Name = "lbAgenteO"
        Me.lbAgenteO.Size = New System.Drawing.Size(78, 44)
        Me.lbAgenteO.Text = "Agente:"
        '
        'lbStatoApplicazioneO
        '
        Me.lbStatoApplicazioneO.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lbStatoApplicazioneO.Location = New System.Drawing.Point(1, 83)
        Me.lbStatoApplicazioneO.Name = "lbStatoApplicazioneO"
        Me.lbStatoApplicazioneO.Size = New System.Drawing.Size(78, 63)
        Me.lbStatoApplicazioneO.Text = "Stato applicazione:"
        '
        'lbStampanteAttivaO
        '
        Me.lbStampanteAttivaO.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lbStampanteAttivaO.Location = New System.Drawing.Point(26, 30)
        Me.lbStampanteAttivaO.Name = "lbStampanteAttivaO"
        Me.lbStampanteAttivaO.Size = New System.Drawing.Size(51, 20)
        Me.lbStampanteAttivaO.Text = "Stampante"
        '
        'pbBatteriaO
        '
        Me.pbBatteriaO.Location = New System.Drawing.Point(4, 8)
        Me.pbBatteriaO.Name = "pbBatteriaO"
        Me.pbBatteriaO.Size = New System.Drawing.Size(16, 16)
        '
        'prgBatteriaO
        '
        Me.prgBatteriaO.Location = New System.Drawing.Point(26, 8)
        Me.prgBatteriaO.Name = "prgBatteriaO"
        Me.prgBatteriaO.Size = New System.Drawing.Size(50, 16)
        '
        'panelElabora
        '
        Me.panelElabora.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panelElabora.Controls.Add(Me.lMsg)
        Me.panelElabora.Location = New System.Drawing.Point(8, 66)
        Me.panelElabora.Name = "panelElabora"
        Me.panelElabora.Size = New System.Drawing.Size(0, 200)
        Me.panelElabora.Visible = False
        '
        'lMsg
        '
        Me.lMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold)
        Me.lMsg.Location = New System.Drawing.Point(12, 3)
        Me.lMsg.Name = "lMsg"
        Me.lMsg.Size = New System.Drawing.Size(200, 186)
        Me.lMsg.Text = "Elaborazione in corso..."
        Me.lMsg.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'TimerRefresh
        '
        Me.TimerRefresh.Interval = 30000
        '
        'lbTitolo
        '
        Me.lbTitolo.BackColor = System.Drawing.Color.LightBlue
        Me.lbTitolo.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbTitolo.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lbTitolo.ForeColor = System.Drawing.Color.Maroon
        Me.lbTitolo.Location = New System.Drawing.Point(0, 0)
        Me.lbTitolo.Name = "lbTitolo"
        Me.lbTitolo.Size = New System.Drawing.Size(240, 20)
        Me.lbTitolo.Text = "Dorvalin"
        Me.lbTitolo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.panelInfoO)
        Me.Controls.Add(Me.lbTitolo)
        Me.Controls.Add(Me.panelInfoV)
        Me.Controls.Add(Me.lbVoce5)
        Me.Controls.Add(Me.lbVoce4)
        Me.Controls.Add(Me.lbVoce3)
        Me.Controls.Add(Me.lbVoce2)
        Me.Controls.Add(Me.lbVoce1)
        Me.Controls.Add(Me.pbVoce5)
        Me.Controls.Add(Me.pbVoce4)
        Me.Controls.Add(Me.pbVoce3)
        Me.Controls.Add(Me.pbVoce2)
        Me.Controls.Add(Me.pbVoce1)
        Me.Controls.Add(Me.btnVoce5)
        Me.Controls.Add(Me.btnVoce4)
        Me.Controls.Add(Me.btnVoce3)
        Me.Controls.Add(Me.btnVoce2)
        Me.Controls.Add(Me.btnVoce1)
        Me.Controls.Add(Me.panelElabora)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.MinimizeBox = False
        Me.Name = "frmMenu"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.panelInfoV.ResumeLayout(False)
        Me.panelInfoO.ResumeLayout(False)
        Me.panelElabora.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lbVoce5 As System.Windows.Forms.Label
    Friend WithEvents lbVoce4 As System.Windows.Forms.Label
    Friend WithEvents lbVoce3 As System.Windows.Forms.Label
    Friend WithEvents lbVoce2 As System.Windows.Forms.Label
    Friend WithEvents lbVoce1 As System.Windows.Forms.Label
    Friend WithEvents pbVoce5 As System.Windows.Forms.PictureBox
    Friend WithEvents pbVoce4 As System.Windows.Forms.PictureBox
    Friend WithEvents pbVoce3 As System.Windows.Forms.PictureBox
    Friend WithEvents pbVoce2 As System.Windows.Forms.PictureBox
    Friend WithEvents pbVoce1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnVoce5 As System.Windows.Forms.Button
    Friend WithEvents btnVoce4 As System.Windows.Forms.Button
    Friend WithEvents btnVoce3 As System.Windows.Forms.Button
    Friend WithEvents btnVoce2 As System.Windows.Forms.Button
    Friend WithEvents btnVoce1 As System.Windows.Forms.Button
    Friend WithEvents panelInfoV As System.Windows.Forms.Panel
    Friend WithEvents pbBatteriaV As System.Windows.Forms.PictureBox
    Friend WithEvents prgBatteriaV As System.Windows.Forms.ProgressBar
    Friend WithEvents CM As System.Windows.Forms.ContextMenu
    Friend WithEvents lbAgenteV As System.Windows.Forms.Label
    Friend WithEvents lbStatoApplicazioneV As System.Windows.Forms.Label
    Friend WithEvents pbStampanteV As System.Windows.Forms.PictureBox
    Friend WithEvents panelInfoO As System.Windows.Forms.Panel
    Friend WithEvents pbStampanteO As System.Windows.Forms.PictureBox
    Friend WithEvents lbAgenteO As System.Windows.Forms.Label
    Friend WithEvents lbStatoApplicazioneO As System.Windows.Forms.Label
    Friend WithEvents lbStampanteAttivaO As System.Windows.Forms.Label
    Friend WithEvents pbBatteriaO As System.Windows.Forms.PictureBox
    Friend WithEvents prgBatteriaO As System.Windows.Forms.ProgressBar
    Friend WithEvents lbStampanteAttivaV As System.Windows.Forms.Label
    Friend WithEvents btnDataV As System.Windows.Forms.Button
    Friend WithEvents btnDataO As System.Windows.Forms.Button
    Friend WithEvents panelElabora As System.Windows.Forms.Panel
    Friend WithEvents lMsg As System.Windows.Forms.Label
    Friend WithEvents TimerRefresh As System.Windows.Forms.Timer
    Friend WithEvents lbTitolo As System.Windows.Forms.Label
    Friend WithEvents pbReteV As System.Windows.Forms.PictureBox
End Class
