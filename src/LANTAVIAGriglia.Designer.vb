<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LANTAVIAGriglia
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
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
        Me.dgTabella = New System.Windows.Forms.DataGrid()
        Me.btnScegli = New System.Windows.Forms.Button()
        Me.btnAvanti = New System.Windows.Forms.Button()
        Me.btnIndietro = New System.Windows.Forms.Button()
        Me.pbSu = New System.Windows.Forms.PictureBox()
        Me.pbGiu = New System.Windows.Forms.PictureBox()
        Me.SuspendLayout()
        '
        'dgTabella
        '
        Me.dgTabella.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgTabella.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.dgTabella.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.dgTabella.Location = New System.Drawing.Point(0, 0)
        Me.dgTabella.Name = "dgTabella"
        Me.dgTabella.RowHeadersVisible = False
        Me.dgTabella.Size = New System.Drawing.Size(240, 114)
        Me.dgTabella.TabIndex = 0
        '
        'btnScegli
        '
        Me.btnScegli.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnScegli.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnScegli.Location = New System.Drawing.Point(83, 115)
        Me.btnScegli.Name = "btnScegli"
        Me.btnScegli.Size = New System.Drawing.Size(75, 35)
        Me.btnScegli.TabIndex = 1
        Me.btnScegli.Text = "Scegli"
        '
        'btnAvanti
        '
        Me.btnAvanti.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAvanti.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnAvanti.Location = New System.Drawing.Point(165, 115)
        Me.btnAvanti.Name = "btnAvanti"
        Me.btnAvanti.Size = New System.Drawing.Size(75, 35)
        Me.btnAvanti.TabIndex = 2
        Me.btnAvanti.Text = "Avanti"
        '
        'btnIndietro
        '
        Me.btnIndietro.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnIndietro.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnIndietro.Location = New System.Drawing.Point(0, 115)
        Me.btnIndietro.Name = "btnIndietro"
        Me.btnIndietro.Size = New System.Drawing.Size(75, 35)
        Me.btnIndietro.TabIndex = 3
        Me.btnIndietro.Text = "Indietro"
        '
        'pbSu
        '
        Me.pbSu.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pbSu.BackColor = System.Drawing.Color.Ivory
        Me.pbSu.Location = New System.Drawing.Point(21, 115)
        Me.pbSu.Name = "pbSu"
        Me.pbSu.Size = New System.Drawing.Size(35, 35)
        Me.pbSu.Visible = False
        '
        'pbGiu
        '
        Me.pbGiu.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbGiu.BackColor = System.Drawing.Color.Ivory
        Me.pbGiu.Location = New System.Drawing.Point(186, 115)
        Me.pbGiu.Name = "pbGiu"
        Me.pbGiu.Size = New System.Drawing.Size(35, 35)
        Me.pbGiu.Visible = False
        '
        'LANTAVIAGriglia
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.Controls.Add(Me.btnIndietro)
        Me.Controls.Add(Me.btnAvanti)
        Me.Controls.Add(Me.btnScegli)
        Me.Controls.Add(Me.dgTabella)
        Me.Controls.Add(Me.pbGiu)
        Me.Controls.Add(Me.pbSu)
        Me.Name = "LANTAVIAGriglia"
        Me.Size = New System.Drawing.Size(240, 150)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgTabella As System.Windows.Forms.DataGrid
    Friend WithEvents btnScegli As System.Windows.Forms.Button
    Friend WithEvents btnAvanti As System.Windows.Forms.Button
    Friend WithEvents btnIndietro As System.Windows.Forms.Button
    Friend WithEvents pbSu As System.Windows.Forms.PictureBox
    Friend WithEvents pbGiu As System.Windows.Forms.PictureBox

End Class
