<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LANTAVIAPulsantiera
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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
        Me.pbSinistra = New System.Windows.Forms.PictureBox
        Me.pbDestra = New System.Windows.Forms.PictureBox
        Me.pnPulsanti = New System.Windows.Forms.Panel
        Me.btnDieci = New System.Windows.Forms.Button
        Me.btnSei = New System.Windows.Forms.Button
        Me.btnNove = New System.Windows.Forms.Button
        Me.btnOtto = New System.Windows.Forms.Button
        Me.btnSette = New System.Windows.Forms.Button
        Me.btnCinque = New System.Windows.Forms.Button
        Me.btnQuattro = New System.Windows.Forms.Button
        Me.btnUno = New System.Windows.Forms.Button
        Me.btnTre = New System.Windows.Forms.Button
        Me.btnDue = New System.Windows.Forms.Button
        Me.pbAlto = New System.Windows.Forms.PictureBox
        Me.pbBasso = New System.Windows.Forms.PictureBox
        Me.pnPulsanti.SuspendLayout()
        Me.SuspendLayout()
        '
        'pbSinistra
        '
        Me.pbSinistra.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pbSinistra.Location = New System.Drawing.Point(3, 4)
        Me.pbSinistra.Name = "pbSinistra"
        Me.pbSinistra.Size = New System.Drawing.Size(20, 40)
        '
        'pbDestra
        '
        Me.pbDestra.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbDestra.Location = New System.Drawing.Point(216, 4)
        Me.pbDestra.Name = "pbDestra"
        Me.pbDestra.Size = New System.Drawing.Size(20, 40)
        '
        'pnPulsanti
        '
        Me.pnPulsanti.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnPulsanti.BackColor = System.Drawing.Color.Transparent
        Me.pnPulsanti.Controls.Add(Me.btnDieci)
        Me.pnPulsanti.Controls.Add(Me.btnSei)
        Me.pnPulsanti.Controls.Add(Me.btnNove)
        Me.pnPulsanti.Controls.Add(Me.btnOtto)
        Me.pnPulsanti.Controls.Add(Me.btnSette)
        Me.pnPulsanti.Controls.Add(Me.btnCinque)
        Me.pnPulsanti.Controls.Add(Me.btnQuattro)
        Me.pnPulsanti.Controls.Add(Me.btnUno)
        Me.pnPulsanti.Controls.Add(Me.btnTre)
        Me.pnPulsanti.Controls.Add(Me.btnDue)
        Me.pnPulsanti.Location = New System.Drawing.Point(25, 0)
        Me.pnPulsanti.Name = "pnPulsanti"
        Me.pnPulsanti.Size = New System.Drawing.Size(190, 48)
        '
        'btnDieci
        '
        Me.btnDieci.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDieci.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnDieci.Location = New System.Drawing.Point(165, -2)
        Me.btnDieci.Name = "btnDieci"
        Me.btnDieci.Size = New System.Drawing.Size(60, 40)
        Me.btnDieci.TabIndex = 10
        Me.btnDieci.TabStop = False
        Me.btnDieci.Text = "10"
        '
        'btnSei
        '
        Me.btnSei.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSei.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnSei.Location = New System.Drawing.Point(-30, 0)
        Me.btnSei.Name = "btnSei"
        Me.btnSei.Size = New System.Drawing.Size(60, 40)
        Me.btnSei.TabIndex = 6
        Me.btnSei.TabStop = False
        Me.btnSei.Text = "6"
        '
        'btnNove
        '
        Me.btnNove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNove.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnNove.Location = New System.Drawing.Point(139, 26)
        Me.btnNove.Name = "btnNove"
        Me.btnNove.Size = New System.Drawing.Size(60, 40)
        Me.btnNove.TabIndex = 9
        Me.btnNove.TabStop = False
        Me.btnNove.Text = "9"
        '
        'btnOtto
        '
        Me.btnOtto.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOtto.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnOtto.Location = New System.Drawing.Point(69, 28)
        Me.btnOtto.Name = "btnOtto"
        Me.btnOtto.Size = New System.Drawing.Size(60, 40)
        Me.btnOtto.TabIndex = 8
        Me.btnOtto.TabStop = False
        Me.btnOtto.Text = "8"
        '
        'btnSette
        '
        Me.btnSette.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSette.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnSette.Location = New System.Drawing.Point(-6, 28)
        Me.btnSette.Name = "btnSette"
        Me.btnSette.Size = New System.Drawing.Size(60, 40)
        Me.btnSette.TabIndex = 7
        Me.btnSette.TabStop = False
        Me.btnSette.Text = "7"
        '
        'btnCinque
        '
        Me.btnCinque.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCinque.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnCinque.Location = New System.Drawing.Point(104, 22)
        Me.btnCinque.Name = "btnCinque"
        Me.btnCinque.Size = New System.Drawing.Size(60, 40)
        Me.btnCinque.TabIndex = 6
        Me.btnCinque.TabStop = False
        Me.btnCinque.Text = "5"
        '
        'btnQuattro
        '
        Me.btnQuattro.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnQuattro.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnQuattro.Location = New System.Drawing.Point(34, 23)
        Me.btnQuattro.Name = "btnQuattro"
        Me.btnQuattro.Size = New System.Drawing.Size(60, 40)
        Me.btnQuattro.TabIndex = 6
        Me.btnQuattro.TabStop = False
        Me.btnQuattro.Text = "4"
        '
        'btnUno
        '
        Me.btnUno.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUno.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnUno.Location = New System.Drawing.Point(2, 4)
        Me.btnUno.Name = "btnUno"
        Me.btnUno.Size = New System.Drawing.Size(60, 40)
        Me.btnUno.TabIndex = 2
        Me.btnUno.TabStop = False
        Me.btnUno.Text = "1"
        '
        'btnTre
        '
        Me.btnTre.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnTre.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnTre.Location = New System.Drawing.Point(128, 4)
        Me.btnTre.Name = "btnTre"
        Me.btnTre.Size = New System.Drawing.Size(60, 40)
        Me.btnTre.TabIndex = 5
        Me.btnTre.TabStop = False
        Me.btnTre.Text = "3"
        '
        'btnDue
        '
        Me.btnDue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDue.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnDue.Location = New System.Drawing.Point(65, 4)
        Me.btnDue.Name = "btnDue"
        Me.btnDue.Size = New System.Drawing.Size(60, 40)
        Me.btnDue.TabIndex = 4
        Me.btnDue.TabStop = False
        Me.btnDue.Text = "2"
        '
        'pbAlto
        '
        Me.pbAlto.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pbAlto.Location = New System.Drawing.Point(110, 4)
        Me.pbAlto.Name = "pbAlto"
        Me.pbAlto.Size = New System.Drawing.Size(40, 20)
        '
        'pbBasso
        '
        Me.pbBasso.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pbBasso.Location = New System.Drawing.Point(85, 26)
        Me.pbBasso.Name = "pbBasso"
        Me.pbBasso.Size = New System.Drawing.Size(40, 20)
        '
        'LANTAVIAPulsantiera
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.pbAlto)
        Me.Controls.Add(Me.pbSinistra)
        Me.Controls.Add(Me.pbDestra)
        Me.Controls.Add(Me.pbBasso)
        Me.Controls.Add(Me.pnPulsanti)
        Me.Name = "LANTAVIAPulsantiera"
        Me.Size = New System.Drawing.Size(240, 48)
        Me.pnPulsanti.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pbSinistra As System.Windows.Forms.PictureBox
    Friend WithEvents pbDestra As System.Windows.Forms.PictureBox
    Friend WithEvents pnPulsanti As System.Windows.Forms.Panel
    Friend WithEvents btnCinque As System.Windows.Forms.Button
    Friend WithEvents btnQuattro As System.Windows.Forms.Button
    Friend WithEvents btnUno As System.Windows.Forms.Button
    Friend WithEvents btnTre As System.Windows.Forms.Button
    Friend WithEvents btnDue As System.Windows.Forms.Button
    Friend WithEvents btnDieci As System.Windows.Forms.Button
    Friend WithEvents btnNove As System.Windows.Forms.Button
    Friend WithEvents btnOtto As System.Windows.Forms.Button
    Friend WithEvents btnSette As System.Windows.Forms.Button
    Friend WithEvents btnSei As System.Windows.Forms.Button
    Friend WithEvents pbAlto As System.Windows.Forms.PictureBox
    Friend WithEvents pbBasso As System.Windows.Forms.PictureBox

End Class
