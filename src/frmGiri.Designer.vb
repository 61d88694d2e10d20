Partial Class frmGiri
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents LantaviaPulsantiera1 As Dorvalin.LANTAVIAPulsantiera
    Friend WithEvents LantaviaTitolo1 As Dorvalin.LANTAVIATitolo
    Friend WithEvents dgGiri As System.Windows.Forms.DataGrid
    Friend WithEvents cGiorno As System.Windows.Forms.ComboBox
    Friend WithEvents lGiorno As System.Windows.Forms.Label
    Friend WithEvents PA1 As System.Windows.Forms.Panel
    Friend WithEvents rbTutti As System.Windows.Forms.RadioButton
    Friend WithEvents rbDaFare As System.Windows.Forms.RadioButton
    Friend WithEvents rbFatti As System.Windows.Forms.RadioButton
    Friend WithEvents CM As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MI1 As System.Windows.Forms.MenuItem
    Friend WithEvents MI4 As System.Windows.Forms.MenuItem
    Friend WithEvents MI3 As System.Windows.Forms.MenuItem
    Friend WithEvents MI2 As System.Windows.Forms.MenuItem
    Friend WithEvents MI5 As System.Windows.Forms.MenuItem
    Friend WithEvents MI6 As System.Windows.Forms.MenuItem
    Friend WithEvents MI7 As System.Windows.Forms.MenuItem
    Friend WithEvents MI8 As System.Windows.Forms.MenuItem
    Friend WithEvents MI9 As System.Windows.Forms.MenuItem
    Friend WithEvents MI10 As System.Windows.Forms.MenuItem
    Friend WithEvents MI11 As System.Windows.Forms.MenuItem
    Friend WithEvents LUlterioreDes As System.Windows.Forms.Label
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lGiorno = New System.Windows.Forms.Label
        Me.cGiorno = New System.Windows.Forms.ComboBox
        Me.PA1 = New System.Windows.Forms.Panel
        Me.rbFatti = New System.Windows.Forms.RadioButton
        Me.rbDaFare = New System.Windows.Forms.RadioButton
        Me.rbTutti = New System.Windows.Forms.RadioButton
        Me.dgGiri = New System.Windows.Forms.DataGrid
        Me.CM = New System.Windows.Forms.ContextMenu
        Me.MI1 = New System.Windows.Forms.MenuItem
        Me.MI2 = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.MI3 = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.MI4 = New System.Windows.Forms.MenuItem
        Me.MI5 = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.MI6 = New System.Windows.Forms.MenuItem
        Me.MI7 = New System.Windows.Forms.MenuItem
        Me.MI8 = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.MI9 = New System.Windows.Forms.MenuItem
        Me.MI10 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MI11 = New System.Windows.Forms.MenuItem
        Me.LUlterioreDes = New System.Windows.Forms.Label
        Me.LantaviaPulsantiera1 = New Dorvalin.LANTAVIAPulsantiera
        Me.LantaviaTitolo1 = New Dorvalin.LANTAVIATitolo
        Me.PA1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lGiorno
        '
        Me.lGiorno.Location = New System.Drawing.Point(4, 73)
        Me.lGiorno.Name = "lGiorno"
        Me.lGiorno.Size = New System.Drawing.Size(51, 20)
        Me.lGiorno.Text = "Giorno"
        '
        'cGiorno
        '
        Me.cGiorno.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cGiorno.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.cGiorno.Location = New System.Drawing.Point(52, 71)
        Me.cGiorno.Name = "cGiorno"
        Me.cGiorno.Size = New System.Drawing.Size(185, 25)
        Me.cGiorno.TabIndex = 5
        '
        'PA1
        '
        Me.PA1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PA1.Controls.Add(Me.rbFatti)
        Me.PA1.Controls.Add(Me.rbDaFare)
        Me.PA1.Controls.Add(Me.rbTutti)
        Me.PA1.Location = New System.Drawing.Point(7, 300)
        Me.PA1.Name = "PA1"
        Me.PA1.Size = New System.Drawing.Size(226, 20)
        '
        'rbFatti
        '
        Me.rbFatti.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbFatti.Location = New System.Drawing.Point(158, 0)
        Me.rbFatti.Name = "rbFatti"
        Me.rbFatti.Size = New System.Drawing.Size(60, 20)
        Me.rbFatti.TabIndex = 0
        Me.rbFatti.Text = "Fatti"
        '
        'rbDaFare
        '
        Me.rbDaFare.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.rbDaFare.Checked = True
        Me.rbDaFare.Location = New System.Drawing.Point(83, 0)
        Me.rbDaFare.Name = "rbDaFare"
        Me.rbDaFare.Size = New System.Drawing.Size(69, 20)
        Me.rbDaFare.TabIndex = 1
        Me.rbDaFare.Text = "Da fare"
        '
        'rbTutti
        '
        Me.rbTutti.Location = New System.Drawing.Point(8, 0)
        Me.rbTutti.Name = "rbTutti"
        Me.rbTutti.Size = New System.Drawing.Size(60, 20)
        Me.rbTutti.TabIndex = 2
        Me.rbTutti.Text = "Tutti"
        '
        'dgGiri
        '
        Me.dgGiri.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgGiri.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.dgGiri.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.dgGiri.Location = New System.Drawing.Point(0, 96)
        Me.dgGiri.Name = "dgGiri"
        Me.dgGiri.Size = New System.Drawing.Size(240, 182)
        Me.dgGiri.TabIndex = 3
        '
        'CM
        '
        Me.CM.MenuItems.Add(Me.MI1)
        Me.CM.MenuItems.Add(Me.MI2)
        Me.CM.MenuItems.Add(Me.MenuItem12)
        Me.CM.MenuItems.Add(Me.MI3)
        Me.CM.MenuItems.Add(Me.MenuItem13)
        Me.CM.MenuItems.Add(Me.MI4)
        Me.CM.MenuItems.Add(Me.MI5)
        Me.CM.MenuItems.Add(Me.MenuItem10)
        Me.CM.MenuItems.Add(Me.MI6)
        Me.CM.MenuItems.Add(Me.MI7)
        Me.CM.MenuItems.Add(Me.MI8)
        Me.CM.MenuItems.Add(Me.MenuItem11)
        Me.CM.MenuItems.Add(Me.MI9)
        Me.CM.MenuItems.Add(Me.MI10)
        Me.CM.MenuItems.Add(Me.MenuItem3)
        Me.CM.MenuItems.Add(Me.MI11)
        '
        'MI1
        '
        Me.MI1.Text = "Gestione Documenti"
        '
        'MI2
        '
        Me.MI2.Text = "Sospesi"
        '
        'MenuItem12
        '
        Me.MenuItem12.Text = "-"
        '
        'MI3
        '
        Me.MI3.Text = "Mancata Visita"
        '
        'MenuItem13
        '
        Me.MenuItem13.Text = "-"
        '
        'MI4
        '
        Me.MI4.Text = "Modifica Cliente"
        '
        'MI5
        '
        Me.MI5.Text = "Messaggi"
        '
        'MenuItem10
        '
        Me.MenuItem10.Text = "-"
        '
        'MI6
        '
        Me.MI6.Text = "Clienti Da Fare"
        '
        'MI7
        '
        Me.MI7.Text = "Clienti Fatti"
        '
        'MI8
        '
        Me.MI8.Text = "Clienti Tutti"
        '
        'MenuItem11
        '
        Me.MenuItem11.Text = "-"
        '
        'MI9
        '
        Me.MI9.Text = "Giorno Precedente"
        '
        'MI10
        '
        Me.MI10.Text = "Giorno Successivo"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "-"
        '
        'MI11
        '
        Me.MI11.Text = "Esci"
        '
        'LUlterioreDes
        '
        Me.LUlterioreDes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LUlterioreDes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LUlterioreDes.Location = New System.Drawing.Point(2, 280)
        Me.LUlterioreDes.Name = "LUlterioreDes"
        Me.LUlterioreDes.Size = New System.Drawing.Size(236, 18)
        '
        'LantaviaPulsantiera1
        '
        Me.LantaviaPulsantiera1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaPulsantiera1.Location = New System.Drawing.Point(0, 20)
        Me.LantaviaPulsantiera1.Name = "LantaviaPulsantiera1"
        Me.LantaviaPulsantiera1.Size = New System.Drawing.Size(240, 48)
        Me.LantaviaPulsantiera1.TabIndex = 22
        '
        'LantaviaTitolo1
        '
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.TabIndex = 27
        Me.LantaviaTitolo1.Titolo = "Giro visite"
        '
        'frmGiri
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.LantaviaPulsantiera1)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.LUlterioreDes)
        Me.Controls.Add(Me.dgGiri)
        Me.Controls.Add(Me.PA1)
        Me.Controls.Add(Me.cGiorno)
        Me.Controls.Add(Me.lGiorno)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGiri"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.PA1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
