Partial Class frmClienti
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnCerca As System.Windows.Forms.Button
    Friend WithEvents LantaviaPulsantiera1 As LANTAVIAPulsantiera
    Friend WithEvents LantaviaTitolo1 As LANTAVIATitolo
    Friend WithEvents dgClienti As System.Windows.Forms.DataGrid
    Friend WithEvents cTimer As System.Windows.Forms.Timer
    Friend WithEvents CM As System.Windows.Forms.ContextMenu
    Friend WithEvents MI1 As System.Windows.Forms.MenuItem
    Friend WithEvents cRicerca As System.Windows.Forms.TextBox
    Friend WithEvents LUlterioreDes As System.Windows.Forms.Label
    Friend WithEvents MenuSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSep2 As System.Windows.Forms.MenuItem
    Friend WithEvents MI2 As System.Windows.Forms.MenuItem
    Friend WithEvents MI3 As System.Windows.Forms.MenuItem
    Friend WithEvents MI4 As System.Windows.Forms.MenuItem
    Friend WithEvents MI5 As System.Windows.Forms.MenuItem
    Friend WithEvents MI7 As System.Windows.Forms.MenuItem
    Friend WithEvents MI8 As System.Windows.Forms.MenuItem
    Friend WithEvents MI9 As System.Windows.Forms.MenuItem
    Friend WithEvents MI6 As System.Windows.Forms.MenuItem
    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.CM = New System.Windows.Forms.ContextMenu
        Me.MI1 = New System.Windows.Forms.MenuItem
        Me.MI2 = New System.Windows.Forms.MenuItem
        Me.MenuSep1 = New System.Windows.Forms.MenuItem
        Me.MI3 = New System.Windows.Forms.MenuItem
        Me.MI4 = New System.Windows.Forms.MenuItem
        Me.MI5 = New System.Windows.Forms.MenuItem
        Me.MI6 = New System.Windows.Forms.MenuItem
        Me.MI7 = New System.Windows.Forms.MenuItem
        Me.MenuSep2 = New System.Windows.Forms.MenuItem
        Me.MI8 = New System.Windows.Forms.MenuItem
        Me.MI9 = New System.Windows.Forms.MenuItem
        Me.cRicerca = New System.Windows.Forms.TextBox
        Me.dgClienti = New System.Windows.Forms.DataGrid
        Me.cTimer = New System.Windows.Forms.Timer
        Me.LUlterioreDes = New System.Windows.Forms.Label
        Me.btnCerca = New System.Windows.Forms.Button
        Me.LantaviaTitolo1 = New Dorvalin.LANTAVIATitolo
        Me.LantaviaPulsantiera1 = New Dorvalin.LANTAVIAPulsantiera
        Me.SuspendLayout()
        '
        'CM
        '
        Me.CM.MenuItems.Add(Me.MI1)
        Me.CM.MenuItems.Add(Me.MI2)
        Me.CM.MenuItems.Add(Me.MenuSep1)
        Me.CM.MenuItems.Add(Me.MI3)
        Me.CM.MenuItems.Add(Me.MI4)
        Me.CM.MenuItems.Add(Me.MI5)
        Me.CM.MenuItems.Add(Me.MI6)
        Me.CM.MenuItems.Add(Me.MI7)
        Me.CM.MenuItems.Add(Me.MenuSep2)
        Me.CM.MenuItems.Add(Me.MI8)
        Me.CM.MenuItems.Add(Me.MI9)
        '
        'MI1
        '
        Me.MI1.Text = "Gestione Documenti"
        '
        'MI2
        '
        Me.MI2.Text = "Sospesi"
        '
        'MenuSep1
        '
        Me.MenuSep1.Text = "-"
        '
        'MI3
        '
        Me.MI3.Text = "Nuovo Cliente"
        '
        'MI4
        '
        Me.MI4.Text = "Modifica Cliente"
        '
        'MI5
        '
        Me.MI5.Text = "Elimina Nuovo Cliente"
        '
        'MI6
        '
        Me.MI6.Text = "Messaggi"
        '
        'MI7
        '
        Me.MI7.Text = "Assegni emessi"
        '
        'MenuSep2
        '
        Me.MenuSep2.Text = "-"
        '
        'MI8
        '
        Me.MI8.Text = "Abilita/Disab. Ricerca Codice"
        '
        'MI9
        '
        Me.MI9.Text = "Esci"
        '
        'cRicerca
        '
        Me.cRicerca.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cRicerca.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.cRicerca.Location = New System.Drawing.Point(0, 73)
        Me.cRicerca.Name = "cRicerca"
        Me.cRicerca.Size = New System.Drawing.Size(169, 35)
        Me.cRicerca.TabIndex = 2
        '
        'dgClienti
        '
        Me.dgClienti.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgClienti.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.dgClienti.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dgClienti.Location = New System.Drawing.Point(0, 113)
        Me.dgClienti.Name = "dgClienti"
        Me.dgClienti.Size = New System.Drawing.Size(240, 179)
        Me.dgClienti.TabIndex = 3
        '
        'cTimer
        '
        Me.cTimer.Interval = 500
        '
        'LUlterioreDes
        '
        Me.LUlterioreDes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LUlterioreDes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LUlterioreDes.Location = New System.Drawing.Point(2, 295)
        Me.LUlterioreDes.Name = "LUlterioreDes"
        Me.LUlterioreDes.Size = New System.Drawing.Size(236, 25)
        Me.LUlterioreDes.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnCerca
        '
        Me.btnCerca.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCerca.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnCerca.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnCerca.Location = New System.Drawing.Point(177, 73)
        Me.btnCerca.Name = "btnCerca"
        Me.btnCerca.Size = New System.Drawing.Size(61, 34)
        Me.btnCerca.TabIndex = 5
        Me.btnCerca.Text = "Cerca"
        '
        'LantaviaTitolo1
        '
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular)
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.StatoTastiera = " "
        Me.LantaviaTitolo1.TabIndex = 13
        Me.LantaviaTitolo1.Titolo = "Clienti"
        '
        'LantaviaPulsantiera1
        '
        Me.LantaviaPulsantiera1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaPulsantiera1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular)
        Me.LantaviaPulsantiera1.Location = New System.Drawing.Point(0, 20)
        Me.LantaviaPulsantiera1.Name = "LantaviaPulsantiera1"
        Me.LantaviaPulsantiera1.Size = New System.Drawing.Size(240, 48)
        Me.LantaviaPulsantiera1.TabIndex = 10
        '
        'frmClienti
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.LantaviaPulsantiera1)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.btnCerca)
        Me.Controls.Add(Me.LUlterioreDes)
        Me.Controls.Add(Me.cRicerca)
        Me.Controls.Add(Me.dgClienti)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmClienti"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
End Class
