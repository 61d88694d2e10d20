Partial Class frmRicArticoli
    Inherits System.Windows.Forms.Form

    'Form sovrascrive il metodo Dispose della classe base perché serve a pulire l'elenco dei componenti.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnCerca As System.Windows.Forms.Button
    Friend WithEvents lbCausale As System.Windows.Forms.Label
    Friend WithEvents LantaviaPulsantiera1 As Dorvalin.LANTAVIAPulsantiera
    Friend WithEvents LantaviaTitolo1 As Dorvalin.LANTAVIATitolo
    Friend WithEvents LantaviaTastierino1 As Dorvalin.LANTAVIATastierino
    Friend WithEvents cRicerca As Dorvalin.LANTAVIATextBoxBC
    Friend WithEvents cRicercaLotto As Dorvalin.LANTAVIATextBoxBC
    Friend WithEvents MI5 As System.Windows.Forms.MenuItem
    Friend WithEvents dgArticoli As System.Windows.Forms.DataGrid
    Friend WithEvents CM As System.Windows.Forms.ContextMenu
    Friend WithEvents MI1 As System.Windows.Forms.MenuItem
    Friend WithEvents MI2 As System.Windows.Forms.MenuItem
    Friend WithEvents MI3 As System.Windows.Forms.MenuItem
    Friend WithEvents MI4 As System.Windows.Forms.MenuItem
    Friend WithEvents MI6 As System.Windows.Forms.MenuItem
    Friend WithEvents MI_RV As System.Windows.Forms.MenuItem
    Friend WithEvents MI_RNV As System.Windows.Forms.MenuItem
    Friend WithEvents MI_SC As System.Windows.Forms.MenuItem
    Friend WithEvents MISep As System.Windows.Forms.MenuItem

    ' NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    ' Può essere modificata in Progettazione Windows Form. 
    ' Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.dgArticoli = New System.Windows.Forms.DataGrid
        Me.CM = New System.Windows.Forms.ContextMenu
        Me.MI1 = New System.Windows.Forms.MenuItem
        Me.MI2 = New System.Windows.Forms.MenuItem
        Me.MI3 = New System.Windows.Forms.MenuItem
        Me.MI_RV = New System.Windows.Forms.MenuItem
        Me.MI_RNV = New System.Windows.Forms.MenuItem
        Me.MI_SC = New System.Windows.Forms.MenuItem
        Me.MISep = New System.Windows.Forms.MenuItem
        Me.MI4 = New System.Windows.Forms.MenuItem
        Me.MI5 = New System.Windows.Forms.MenuItem
        Me.MI6 = New System.Windows.Forms.MenuItem
        Me.btnCerca = New System.Windows.Forms.Button
        Me.lbCausale = New System.Windows.Forms.Label
        Me.LantaviaPulsantiera1 = New Dorvalin.LANTAVIAPulsantiera
        Me.LantaviaTitolo1 = New Dorvalin.LANTAVIATitolo
        Me.LantaviaTastierino1 = New Dorvalin.LANTAVIATastierino
        Me.cRicerca = New Dorvalin.LANTAVIATextBoxBC
        Me.cRicercaLotto = New Dorvalin.LANTAVIATextBoxBC
        Me.SuspendLayout()
        '
        'dgArticoli
        '
        Me.dgArticoli.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgArticoli.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.dgArticoli.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.dgArticoli.Location = New System.Drawing.Point(0, 132)
        Me.dgArticoli.Name = "dgArticoli"
        Me.dgArticoli.Size = New System.Drawing.Size(240, 186)
        Me.dgArticoli.TabIndex = 1
        '
        'CM
        '
        Me.CM.MenuItems.Add(Me.MI1)
        Me.CM.MenuItems.Add(Me.MI2)
        Me.CM.MenuItems.Add(Me.MI3)
        Me.CM.MenuItems.Add(Me.MI_RV)
        Me.CM.MenuItems.Add(Me.MI_RNV)
        Me.CM.MenuItems.Add(Me.MI_SC)
        Me.CM.MenuItems.Add(Me.MISep)
        Me.CM.MenuItems.Add(Me.MI4)
        Me.CM.MenuItems.Add(Me.MI5)
        Me.CM.MenuItems.Add(Me.MI6)
        '
        'MI1
        '
        Me.MI1.Text = "Seleziona"
        '
        'MI2
        '
        Me.MI2.Text = "Omaggio"
        '
        'MI3
        '
        Me.MI3.Text = "Reso a magazzino"
        '
        'MI_RV
        '
        Me.MI_RV.Text = "Reso vendibile"
        '
        'MI_RNV
        '
        Me.MI_RNV.Text = "Reso non vendibile"
        '
        'MI_SC
        '
        Me.MI_SC.Text = "Sconto Merce"
        '
        'MISep
        '
        Me.MISep.Text = "-"
        '
        'MI4
        '
        Me.MI4.Text = "Attiva/Disattiva ricerca codice"
        '
        'MI5
        '
        Me.MI5.Text = "Elenco completo articoli"
        '
        'MI6
        '
        Me.MI6.Text = "Esci"
        '
        'btnCerca
        '
        Me.btnCerca.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCerca.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnCerca.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnCerca.Location = New System.Drawing.Point(169, 71)
        Me.btnCerca.Name = "btnCerca"
        Me.btnCerca.Size = New System.Drawing.Size(70, 35)
        Me.btnCerca.TabIndex = 4
        Me.btnCerca.TabStop = False
        Me.btnCerca.Text = "Cerca"
        '
        'lbCausale
        '
        Me.lbCausale.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbCausale.BackColor = System.Drawing.Color.Ivory
        Me.lbCausale.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lbCausale.ForeColor = System.Drawing.Color.Maroon
        Me.lbCausale.Location = New System.Drawing.Point(4, 109)
        Me.lbCausale.Name = "lbCausale"
        Me.lbCausale.Size = New System.Drawing.Size(233, 20)
        Me.lbCausale.Text = "Vendita"
        Me.lbCausale.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LantaviaPulsantiera1
        '
        Me.LantaviaPulsantiera1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaPulsantiera1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular)
        Me.LantaviaPulsantiera1.Location = New System.Drawing.Point(0, 20)
        Me.LantaviaPulsantiera1.Name = "LantaviaPulsantiera1"
        Me.LantaviaPulsantiera1.Size = New System.Drawing.Size(240, 48)
        Me.LantaviaPulsantiera1.TabIndex = 20
        '
        'LantaviaTitolo1
        '
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular)
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.TabIndex = 23
        Me.LantaviaTitolo1.Titolo = "Articoli"
        '
        'LantaviaTastierino1
        '
        Me.LantaviaTastierino1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular)
        Me.LantaviaTastierino1.Location = New System.Drawing.Point(4, 167)
        Me.LantaviaTastierino1.Name = "LantaviaTastierino1"
        Me.LantaviaTastierino1.Size = New System.Drawing.Size(150, 150)
        Me.LantaviaTastierino1.TabIndex = 40
        Me.LantaviaTastierino1.Visible = False
        '
        'cRicerca
        '
        Me.cRicerca.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.cRicerca.Location = New System.Drawing.Point(2, 71)
        Me.cRicerca.Name = "cRicerca"
        Me.cRicerca.Size = New System.Drawing.Size(100, 20)
        Me.cRicerca.TabIndex = 42
        '
        'cRicercaLotto
        '
        Me.cRicercaLotto.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.cRicercaLotto.Location = New System.Drawing.Point(102, 71)
        Me.cRicercaLotto.Name = "cRicercaLotto"
        Me.cRicercaLotto.Size = New System.Drawing.Size(60, 20)
        Me.cRicercaLotto.TabIndex = 42
        '
        'frmRicArticoli
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.cRicerca)
        Me.Controls.Add(Me.LantaviaPulsantiera1)
        Me.Controls.Add(Me.LantaviaTastierino1)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.lbCausale)
        Me.Controls.Add(Me.btnCerca)
        Me.Controls.Add(Me.dgArticoli)
        Me.Controls.Add(Me.cRicercaLotto)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmRicArticoli"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

End Class
