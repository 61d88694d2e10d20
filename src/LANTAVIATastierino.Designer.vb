<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LANTAVIATastierino
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.btnTasto1 = New System.Windows.Forms.Button
        Me.btnTasto2 = New System.Windows.Forms.Button
        Me.btnTasto3 = New System.Windows.Forms.Button
        Me.btnTasto6 = New System.Windows.Forms.Button
        Me.btnTasto5 = New System.Windows.Forms.Button
        Me.btnTasto4 = New System.Windows.Forms.Button
        Me.btnTasto9 = New System.Windows.Forms.Button
        Me.btnTasto8 = New System.Windows.Forms.Button
        Me.btnTasto7 = New System.Windows.Forms.Button
        Me.btnTastoIndietro = New System.Windows.Forms.Button
        Me.btnTasto0 = New System.Windows.Forms.Button
        Me.btnTastoVirgola = New System.Windows.Forms.Button
        Me.txtValore = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnEsc = New System.Windows.Forms.Button
        Me.pb1 = New System.Windows.Forms.PictureBox
        Me.pb2 = New System.Windows.Forms.PictureBox
        Me.pb3 = New System.Windows.Forms.PictureBox
        Me.pb4 = New System.Windows.Forms.PictureBox
        Me.pb5 = New System.Windows.Forms.PictureBox
        Me.pb6 = New System.Windows.Forms.PictureBox
        Me.pb7 = New System.Windows.Forms.PictureBox
        Me.pb8 = New System.Windows.Forms.PictureBox
        Me.pb9 = New System.Windows.Forms.PictureBox
        Me.pbBACK = New System.Windows.Forms.PictureBox
        Me.pb0 = New System.Windows.Forms.PictureBox
        Me.pbVirgola = New System.Windows.Forms.PictureBox
        Me.pbAnnulla = New System.Windows.Forms.PictureBox
        Me.pbOK = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'btnTasto1
        '
        Me.btnTasto1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnTasto1.Location = New System.Drawing.Point(4, 31)
        Me.btnTasto1.Name = "btnTasto1"
        Me.btnTasto1.Size = New System.Drawing.Size(37, 32)
        Me.btnTasto1.TabIndex = 0
        Me.btnTasto1.TabStop = False
        Me.btnTasto1.Text = "1"
        Me.btnTasto1.Visible = False
        '
        'btnTasto2
        '
        Me.btnTasto2.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnTasto2.Location = New System.Drawing.Point(47, 31)
        Me.btnTasto2.Name = "btnTasto2"
        Me.btnTasto2.Size = New System.Drawing.Size(37, 32)
        Me.btnTasto2.TabIndex = 1
        Me.btnTasto2.TabStop = False
        Me.btnTasto2.Text = "2"
        '
        'btnTasto3
        '
        Me.btnTasto3.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnTasto3.Location = New System.Drawing.Point(89, 31)
        Me.btnTasto3.Name = "btnTasto3"
        Me.btnTasto3.Size = New System.Drawing.Size(37, 32)
        Me.btnTasto3.TabIndex = 2
        Me.btnTasto3.TabStop = False
        Me.btnTasto3.Text = "3"
        '
        'btnTasto6
        '
        Me.btnTasto6.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnTasto6.Location = New System.Drawing.Point(89, 66)
        Me.btnTasto6.Name = "btnTasto6"
        Me.btnTasto6.Size = New System.Drawing.Size(37, 32)
        Me.btnTasto6.TabIndex = 5
        Me.btnTasto6.TabStop = False
        Me.btnTasto6.Text = "6"
        '
        'btnTasto5
        '
        Me.btnTasto5.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnTasto5.Location = New System.Drawing.Point(47, 66)
        Me.btnTasto5.Name = "btnTasto5"
        Me.btnTasto5.Size = New System.Drawing.Size(37, 32)
        Me.btnTasto5.TabIndex = 4
        Me.btnTasto5.TabStop = False
        Me.btnTasto5.Text = "5"
        '
        'btnTasto4
        '
        Me.btnTasto4.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnTasto4.Location = New System.Drawing.Point(4, 66)
        Me.btnTasto4.Name = "btnTasto4"
        Me.btnTasto4.Size = New System.Drawing.Size(37, 32)
        Me.btnTasto4.TabIndex = 3
        Me.btnTasto4.TabStop = False
        Me.btnTasto4.Text = "4"
        '
        'btnTasto9
        '
        Me.btnTasto9.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnTasto9.Location = New System.Drawing.Point(89, 102)
        Me.btnTasto9.Name = "btnTasto9"
        Me.btnTasto9.Size = New System.Drawing.Size(37, 32)
        Me.btnTasto9.TabIndex = 8
        Me.btnTasto9.TabStop = False
        Me.btnTasto9.Text = "9"
        '
        'btnTasto8
        '
        Me.btnTasto8.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnTasto8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnTasto8.Location = New System.Drawing.Point(47, 102)
        Me.btnTasto8.Name = "btnTasto8"
        Me.btnTasto8.Size = New System.Drawing.Size(37, 32)
        Me.btnTasto8.TabIndex = 7
        Me.btnTasto8.TabStop = False
        Me.btnTasto8.Text = "8"
        '
        'btnTasto7
        '
        Me.btnTasto7.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnTasto7.Location = New System.Drawing.Point(4, 102)
        Me.btnTasto7.Name = "btnTasto7"
        Me.btnTasto7.Size = New System.Drawing.Size(37, 32)
        Me.btnTasto7.TabIndex = 6
        Me.btnTasto7.TabStop = False
        Me.btnTasto7.Text = "7"
        '
        'btnTastoIndietro
        '
        Me.btnTastoIndietro.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnTastoIndietro.Location = New System.Drawing.Point(4, 138)
        Me.btnTastoIndietro.Name = "btnTastoIndietro"
        Me.btnTastoIndietro.Size = New System.Drawing.Size(37, 32)
        Me.btnTastoIndietro.TabIndex = 11
        Me.btnTastoIndietro.TabStop = False
        Me.btnTastoIndietro.Text = "<--"
        '
        'btnTasto0
        '
        Me.btnTasto0.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnTasto0.Location = New System.Drawing.Point(47, 138)
        Me.btnTasto0.Name = "btnTasto0"
        Me.btnTasto0.Size = New System.Drawing.Size(37, 32)
        Me.btnTasto0.TabIndex = 10
        Me.btnTasto0.TabStop = False
        Me.btnTasto0.Text = "0"
        '
        'btnTastoVirgola
        '
        Me.btnTastoVirgola.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnTastoVirgola.Location = New System.Drawing.Point(89, 138)
        Me.btnTastoVirgola.Name = "btnTastoVirgola"
        Me.btnTastoVirgola.Size = New System.Drawing.Size(37, 32)
        Me.btnTastoVirgola.TabIndex = 9
        Me.btnTastoVirgola.TabStop = False
        Me.btnTastoVirgola.Text = ","
        '
        'txtValore
        '
        Me.txtValore.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtValore.Location = New System.Drawing.Point(38, 4)
        Me.txtValore.Name = "txtValore"
        Me.txtValore.Size = New System.Drawing.Size(51, 26)
        Me.txtValore.TabIndex = 0
        '
        'btnOK
        '
        Me.btnOK.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnOK.Location = New System.Drawing.Point(87, 5)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(37, 22)
        Me.btnOK.TabIndex = 13
        Me.btnOK.TabStop = False
        Me.btnOK.Text = "OK"
        '
        'btnEsc
        '
        Me.btnEsc.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnEsc.Location = New System.Drawing.Point(0, 5)
        Me.btnEsc.Name = "btnEsc"
        Me.btnEsc.Size = New System.Drawing.Size(37, 22)
        Me.btnEsc.TabIndex = 14
        Me.btnEsc.TabStop = False
        Me.btnEsc.Text = "An"
        '
        'pb1
        '
        Me.pb1.Location = New System.Drawing.Point(4, 30)
        Me.pb1.Name = "pb1"
        Me.pb1.Size = New System.Drawing.Size(37, 33)
        Me.pb1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pb1.Tag = "1"
        Me.pb1.Visible = False
        '
        'pb2
        '
        Me.pb2.Location = New System.Drawing.Point(47, 30)
        Me.pb2.Name = "pb2"
        Me.pb2.Size = New System.Drawing.Size(37, 33)
        Me.pb2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pb2.Tag = "2"
        Me.pb2.Visible = False
        '
        'pb3
        '
        Me.pb3.Location = New System.Drawing.Point(89, 31)
        Me.pb3.Name = "pb3"
        Me.pb3.Size = New System.Drawing.Size(37, 33)
        Me.pb3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pb3.Tag = "3"
        Me.pb3.Visible = False
        '
        'pb4
        '
        Me.pb4.Location = New System.Drawing.Point(4, 66)
        Me.pb4.Name = "pb4"
        Me.pb4.Size = New System.Drawing.Size(37, 33)
        Me.pb4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pb4.Tag = "4"
        Me.pb4.Visible = False
        '
        'pb5
        '
        Me.pb5.Location = New System.Drawing.Point(47, 66)
        Me.pb5.Name = "pb5"
        Me.pb5.Size = New System.Drawing.Size(37, 33)
        Me.pb5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pb5.Tag = "5"
        Me.pb5.Visible = False
        '
        'pb6
        '
        Me.pb6.Location = New System.Drawing.Point(89, 66)
        Me.pb6.Name = "pb6"
        Me.pb6.Size = New System.Drawing.Size(37, 33)
        Me.pb6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pb6.Tag = "6"
        Me.pb6.Visible = False
        '
        'pb7
        '
        Me.pb7.Location = New System.Drawing.Point(4, 101)
        Me.pb7.Name = "pb7"
        Me.pb7.Size = New System.Drawing.Size(37, 33)
        Me.pb7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pb7.Tag = "7"
        Me.pb7.Visible = False
        '
        'pb8
        '
        Me.pb8.Location = New System.Drawing.Point(47, 101)
        Me.pb8.Name = "pb8"
        Me.pb8.Size = New System.Drawing.Size(37, 33)
        Me.pb8.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pb8.Tag = "8"
        Me.pb8.Visible = False
        '
        'pb9
        '
        Me.pb9.Location = New System.Drawing.Point(89, 101)
        Me.pb9.Name = "pb9"
        Me.pb9.Size = New System.Drawing.Size(37, 33)
        Me.pb9.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pb9.Tag = "9"
        Me.pb9.Visible = False
        '
        'pbBACK
        '
        Me.pbBACK.Location = New System.Drawing.Point(4, 137)
        Me.pbBACK.Name = "pbBACK"
        Me.pbBACK.Size = New System.Drawing.Size(37, 33)
        Me.pbBACK.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbBACK.Tag = "BACK"
        Me.pbBACK.Visible = False
        '
        'pb0
        '
        Me.pb0.Location = New System.Drawing.Point(47, 137)
        Me.pb0.Name = "pb0"
        Me.pb0.Size = New System.Drawing.Size(37, 33)
        Me.pb0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pb0.Tag = "0"
        Me.pb0.Visible = False
        '
        'pbVirgola
        '
        Me.pbVirgola.Location = New System.Drawing.Point(89, 137)
        Me.pbVirgola.Name = "pbVirgola"
        Me.pbVirgola.Size = New System.Drawing.Size(37, 33)
        Me.pbVirgola.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbVirgola.Tag = ","
        Me.pbVirgola.Visible = False
        '
        'pbAnnulla
        '
        Me.pbAnnulla.Location = New System.Drawing.Point(0, 5)
        Me.pbAnnulla.Name = "pbAnnulla"
        Me.pbAnnulla.Size = New System.Drawing.Size(37, 22)
        Me.pbAnnulla.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbAnnulla.Tag = "ANN"
        Me.pbAnnulla.Visible = False
        '
        'pbOK
        '
        Me.pbOK.Location = New System.Drawing.Point(89, 5)
        Me.pbOK.Name = "pbOK"
        Me.pbOK.Size = New System.Drawing.Size(37, 22)
        Me.pbOK.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbOK.Tag = "OK"
        Me.pbOK.Visible = False
        '
        'LANTAVIATastierino
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.pbOK)
        Me.Controls.Add(Me.pbAnnulla)
        Me.Controls.Add(Me.pbVirgola)
        Me.Controls.Add(Me.pb0)
        Me.Controls.Add(Me.pbBACK)
        Me.Controls.Add(Me.pb9)
        Me.Controls.Add(Me.pb8)
        Me.Controls.Add(Me.pb7)
        Me.Controls.Add(Me.pb6)
        Me.Controls.Add(Me.pb5)
        Me.Controls.Add(Me.pb4)
        Me.Controls.Add(Me.pb3)
        Me.Controls.Add(Me.pb2)
        Me.Controls.Add(Me.pb1)
        Me.Controls.Add(Me.btnEsc)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtValore)
        Me.Controls.Add(Me.btnTastoIndietro)
        Me.Controls.Add(Me.btnTasto0)
        Me.Controls.Add(Me.btnTastoVirgola)
        Me.Controls.Add(Me.btnTasto9)
        Me.Controls.Add(Me.btnTasto8)
        Me.Controls.Add(Me.btnTasto7)
        Me.Controls.Add(Me.btnTasto6)
        Me.Controls.Add(Me.btnTasto5)
        Me.Controls.Add(Me.btnTasto4)
        Me.Controls.Add(Me.btnTasto3)
        Me.Controls.Add(Me.btnTasto2)
        Me.Controls.Add(Me.btnTasto1)
        Me.Name = "LANTAVIATastierino"
        Me.Size = New System.Drawing.Size(129, 172)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnTasto1 As System.Windows.Forms.Button
    Friend WithEvents btnTasto2 As System.Windows.Forms.Button
    Friend WithEvents btnTasto3 As System.Windows.Forms.Button
    Friend WithEvents btnTasto6 As System.Windows.Forms.Button
    Friend WithEvents btnTasto5 As System.Windows.Forms.Button
    Friend WithEvents btnTasto4 As System.Windows.Forms.Button
    Friend WithEvents btnTasto9 As System.Windows.Forms.Button
    Friend WithEvents btnTasto8 As System.Windows.Forms.Button
    Friend WithEvents btnTasto7 As System.Windows.Forms.Button
    Friend WithEvents btnTastoIndietro As System.Windows.Forms.Button
    Friend WithEvents btnTasto0 As System.Windows.Forms.Button
    Friend WithEvents btnTastoVirgola As System.Windows.Forms.Button
    Friend WithEvents txtValore As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnEsc As System.Windows.Forms.Button
    Friend WithEvents pb1 As System.Windows.Forms.PictureBox
    Friend WithEvents pb2 As System.Windows.Forms.PictureBox
    Friend WithEvents pb3 As System.Windows.Forms.PictureBox
    Friend WithEvents pb4 As System.Windows.Forms.PictureBox
    Friend WithEvents pb5 As System.Windows.Forms.PictureBox
    Friend WithEvents pb6 As System.Windows.Forms.PictureBox
    Friend WithEvents pb7 As System.Windows.Forms.PictureBox
    Friend WithEvents pb8 As System.Windows.Forms.PictureBox
    Friend WithEvents pb9 As System.Windows.Forms.PictureBox
    Friend WithEvents pbBACK As System.Windows.Forms.PictureBox
    Friend WithEvents pb0 As System.Windows.Forms.PictureBox
    Friend WithEvents pbVirgola As System.Windows.Forms.PictureBox
    Friend WithEvents pbAnnulla As System.Windows.Forms.PictureBox
    Friend WithEvents pbOK As System.Windows.Forms.PictureBox

End Class
