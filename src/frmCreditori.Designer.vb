Partial Class frmCreditori
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnCerca As System.Windows.Forms.Button
    Friend WithEvents LantaviaPulsantiera1 As Dorvalin.LANTAVIAPulsantiera
    Friend WithEvents LantaviaTitolo1 As Dorvalin.LANTAVIATitolo

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents dgSospesiTot As System.Windows.Forms.DataGrid

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.
    'Non modificarla nella finestra di modifica del codice.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.dgSospesiTot = New System.Windows.Forms.DataGrid()
        Me.cRicerca = New System.Windows.Forms.TextBox()
        Me.cTimer = New System.Windows.Forms.Timer()
        Me.CM = New System.Windows.Forms.ContextMenu()
        Me.MI1 = New System.Windows.Forms.MenuItem()
        Me.MI2 = New System.Windows.Forms.MenuItem()
        Me.MI3 = New System.Windows.Forms.MenuItem()
        Me.MenuSep1 = New System.Windows.Forms.MenuItem()
        Me.MI4 = New System.Windows.Forms.MenuItem()
        Me.MI5 = New System.Windows.Forms.MenuItem()
        Me.LUlterioreDes = New System.Windows.Forms.Label()
        Me.btnCerca = New System.Windows.Forms.Button()
        Me.LantaviaPulsantiera1 = New Dorvalin.LANTAVIAPulsantiera()
        Me.LantaviaTitolo1 = New Dorvalin.LANTAVIATitolo()
        Me.SuspendLayout()
        '
        'dgSospesiTot
        '
        Me.dgSospesiTot.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgSospesiTot.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.dgSospesiTot.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.dgSospesiTot.HeaderBackColor = System.Drawing.Color.Yellow
        Me.dgSospesiTot.Location = New System.Drawing.Point(0, 109)
        Me.dgSospesiTot.Name = "dgSospesiTot"
        Me.dgSospesiTot.Size = New System.Drawing.Size(240, 185)
        Me.dgSospesiTot.TabIndex = 3
        '
        'cRicerca
        '
        Me.cRicerca.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cRicerca.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.cRicerca.Location = New System.Drawing.Point(0, 69)
        Me.cRicerca.Name = "cRicerca"
        Me.cRicerca.Size = New System.Drawing.Size(173, 35)
        Me.cRicerca.TabIndex = 2
        '
        'cTimer
        '
        Me.cTimer.Interval = 500
        '
        'CM
        '
        Me.CM.MenuItems.Add(Me.MI1)
        Me.CM.MenuItems.Add(Me.MI2)
        Me.CM.MenuItems.Add(Me.MI3)
        Me.CM.MenuItems.Add(Me.MenuSep1)
        Me.CM.MenuItems.Add(Me.MI4)
        Me.CM.MenuItems.Add(Me.MI5)
        '
        'MI1
        '
        Me.MI1.Text = "Incassa"
        '
        'MI2
        '
        Me.MI2.Text = "Scrivi Messaggio"
        '
        'MI3
        '
        Me.MI3.Text = "Solo sospesi scaduti"
        '
        'MenuSep1
        '
        Me.MenuSep1.Text = "-"
        '
        'MI4
        '
        Me.MI4.Text = "Abilita/Disab. Ricerca Codice"
        '
        'MI5
        '
        Me.MI5.Text = "Esci"
        '
        'LUlterioreDes
        '
        Me.LUlterioreDes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LUlterioreDes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LUlterioreDes.Location = New System.Drawing.Point(2, 296)
        Me.LUlterioreDes.Name = "LUlterioreDes"
        Me.LUlterioreDes.Size = New System.Drawing.Size(236, 18)
        '
        'btnCerca
        '
        Me.btnCerca.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCerca.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnCerca.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnCerca.Location = New System.Drawing.Point(178, 69)
        Me.btnCerca.Name = "btnCerca"
        Me.btnCerca.Size = New System.Drawing.Size(61, 35)
        Me.btnCerca.TabIndex = 6
        Me.btnCerca.Text = "Cerca"
        '
        'LantaviaPulsantiera1
        '
        Me.LantaviaPulsantiera1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaPulsantiera1.Location = New System.Drawing.Point(0, 20)
        Me.LantaviaPulsantiera1.Name = "LantaviaPulsantiera1"
        Me.LantaviaPulsantiera1.Size = New System.Drawing.Size(240, 48)
        Me.LantaviaPulsantiera1.TabIndex = 24
        '
        'LantaviaTitolo1
        '
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.TabIndex = 27
        Me.LantaviaTitolo1.Titolo = "Tutti i sospesi"
        '
        'frmCreditori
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
        Me.Controls.Add(Me.dgSospesiTot)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmCreditori"
        Me.Text = "Tutti i sospesi"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cRicerca As System.Windows.Forms.TextBox
    Friend WithEvents cTimer As System.Windows.Forms.Timer

    Friend WithEvents CM As System.Windows.Forms.ContextMenu
    Friend WithEvents MI1 As System.Windows.Forms.MenuItem
    Friend WithEvents MI2 As System.Windows.Forms.MenuItem
    Friend WithEvents MI3 As System.Windows.Forms.MenuItem
    Friend WithEvents MI5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents MI4 As System.Windows.Forms.MenuItem
    Friend WithEvents LUlterioreDes As System.Windows.Forms.Label
End Class
