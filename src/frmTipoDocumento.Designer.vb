<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTipoDocumento
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form.
    'Si può modificare usando Progettazione Windows Form.
    'Non modificarla nell'editor del codice.
    Private components As System.ComponentModel.IContainer
    Friend WithEvents IM32 As System.Windows.Forms.ImageList
    Friend WithEvents IM22 As System.Windows.Forms.ImageList
    Friend WithEvents LantaviaPulsantiera1 As LANTAVIAPulsantiera
    Friend WithEvents LantaviaTitolo1 As LANTAVIATitolo
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents IM As System.Windows.Forms.ImageList
    Friend WithEvents lNuovoDocumento As System.Windows.Forms.Label
    Friend WithEvents cCodice As System.Windows.Forms.Label
    Friend WithEvents cRagioneSociale1 As System.Windows.Forms.Label
    Friend WithEvents cTipoDocumento As System.Windows.Forms.ComboBox
    Friend WithEvents dgDocumenti As System.Windows.Forms.DataGrid
    Friend WithEvents cmdNew As System.Windows.Forms.Button
    Friend WithEvents lRagioneSociale1 As System.Windows.Forms.Label
    Friend WithEvents lCodice As System.Windows.Forms.Label
    Friend WithEvents cTipoPag As System.Windows.Forms.Label
    Friend WithEvents lTipoPag As System.Windows.Forms.Label
    Friend WithEvents lMsg As System.Windows.Forms.Label
    Friend WithEvents lFixSospeso As System.Windows.Forms.Label
    Friend WithEvents lSospeso As System.Windows.Forms.Label
    Friend WithEvents CM As System.Windows.Forms.ContextMenu
    Friend WithEvents MI1 As System.Windows.Forms.MenuItem
    Friend WithEvents MI2 As System.Windows.Forms.MenuItem
    Friend WithEvents MI3 As System.Windows.Forms.MenuItem
    Friend WithEvents MI4 As System.Windows.Forms.MenuItem
    Friend WithEvents MI5 As System.Windows.Forms.MenuItem
    Friend WithEvents MI6 As System.Windows.Forms.MenuItem
    Friend WithEvents MI7 As System.Windows.Forms.MenuItem
    Friend WithEvents MI8 As System.Windows.Forms.MenuItem
    Friend WithEvents MI9 As System.Windows.Forms.MenuItem
    Friend WithEvents MI10 As System.Windows.Forms.MenuItem
    Friend WithEvents MI11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSep2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSep3 As System.Windows.Forms.MenuItem
    Friend WithEvents cUlterioreDes As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTipoDocumento))
        Me.lRagioneSociale1 = New System.Windows.Forms.Label
        Me.lCodice = New System.Windows.Forms.Label
        Me.IM = New System.Windows.Forms.ImageList
        Me.lNuovoDocumento = New System.Windows.Forms.Label
        Me.cCodice = New System.Windows.Forms.Label
        Me.cRagioneSociale1 = New System.Windows.Forms.Label
        Me.cTipoDocumento = New System.Windows.Forms.ComboBox
        Me.dgDocumenti = New System.Windows.Forms.DataGrid
        Me.cmdNew = New System.Windows.Forms.Button
        Me.cTipoPag = New System.Windows.Forms.Label
        Me.lTipoPag = New System.Windows.Forms.Label
        Me.lMsg = New System.Windows.Forms.Label
        Me.lFixSospeso = New System.Windows.Forms.Label
        Me.lSospeso = New System.Windows.Forms.Label
        Me.CM = New System.Windows.Forms.ContextMenu
        Me.MI1 = New System.Windows.Forms.MenuItem
        Me.MI2 = New System.Windows.Forms.MenuItem
        Me.MI3 = New System.Windows.Forms.MenuItem
        Me.MI4 = New System.Windows.Forms.MenuItem
        Me.MI5 = New System.Windows.Forms.MenuItem
        Me.MenuSep1 = New System.Windows.Forms.MenuItem
        Me.MI6 = New System.Windows.Forms.MenuItem
        Me.MenuSep2 = New System.Windows.Forms.MenuItem
        Me.MI7 = New System.Windows.Forms.MenuItem
        Me.MI8 = New System.Windows.Forms.MenuItem
        Me.MI9 = New System.Windows.Forms.MenuItem
        Me.MenuSep3 = New System.Windows.Forms.MenuItem
        Me.MI10 = New System.Windows.Forms.MenuItem
        Me.MI11 = New System.Windows.Forms.MenuItem
        Me.cUlterioreDes = New System.Windows.Forms.Label
        Me.IM32 = New System.Windows.Forms.ImageList
        Me.IM22 = New System.Windows.Forms.ImageList
        Me.LantaviaPulsantiera1 = New LANTAVIAPulsantiera
        Me.LantaviaTitolo1 = New LANTAVIATitolo
        Me.SuspendLayout()
        '
        'lRagioneSociale1
        '
        Me.lRagioneSociale1.Location = New System.Drawing.Point(2, 92)
        Me.lRagioneSociale1.Name = "lRagioneSociale1"
        Me.lRagioneSociale1.Size = New System.Drawing.Size(54, 16)
        Me.lRagioneSociale1.Text = "R.Soc."
        '
        'lCodice
        '
        Me.lCodice.Location = New System.Drawing.Point(3, 72)
        Me.lCodice.Name = "lCodice"
        Me.lCodice.Size = New System.Drawing.Size(54, 16)
        Me.lCodice.Text = "Codice"
        '
        'IM
        '
        Me.IM.Images.Clear()
        Me.IM.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.IM.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.IM.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        Me.IM.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.IM.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
        Me.IM.Images.Add(CType(resources.GetObject("resource5"), System.Drawing.Image))
        '
        'lNuovoDocumento
        '
        Me.lNuovoDocumento.Location = New System.Drawing.Point(2, 187)
        Me.lNuovoDocumento.Name = "lNuovoDocumento"
        Me.lNuovoDocumento.Size = New System.Drawing.Size(30, 16)
        Me.lNuovoDocumento.Text = "Doc."
        '
        'cCodice
        '
        Me.cCodice.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cCodice.Location = New System.Drawing.Point(59, 72)
        Me.cCodice.Name = "cCodice"
        Me.cCodice.Size = New System.Drawing.Size(178, 16)
        '
        'cRagioneSociale1
        '
        Me.cRagioneSociale1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cRagioneSociale1.Location = New System.Drawing.Point(60, 92)
        Me.cRagioneSociale1.Name = "cRagioneSociale1"
        Me.cRagioneSociale1.Size = New System.Drawing.Size(178, 41)
        '
        'cTipoDocumento
        '
        Me.cTipoDocumento.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cTipoDocumento.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cTipoDocumento.Location = New System.Drawing.Point(31, 185)
        Me.cTipoDocumento.Name = "cTipoDocumento"
        Me.cTipoDocumento.Size = New System.Drawing.Size(140, 20)
        Me.cTipoDocumento.TabIndex = 11
        '
        'dgDocumenti
        '
        Me.dgDocumenti.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgDocumenti.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.dgDocumenti.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.dgDocumenti.Location = New System.Drawing.Point(0, 209)
        Me.dgDocumenti.Name = "dgDocumenti"
        Me.dgDocumenti.Size = New System.Drawing.Size(240, 112)
        Me.dgDocumenti.TabIndex = 10
        '
        'cmdNew
        '
        Me.cmdNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNew.Location = New System.Drawing.Point(174, 164)
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.Size = New System.Drawing.Size(64, 42)
        Me.cmdNew.TabIndex = 9
        Me.cmdNew.Text = "Nuovo"
        '
        'cTipoPag
        '
        Me.cTipoPag.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cTipoPag.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cTipoPag.Location = New System.Drawing.Point(31, 164)
        Me.cTipoPag.Name = "cTipoPag"
        Me.cTipoPag.Size = New System.Drawing.Size(140, 16)
        '
        'lTipoPag
        '
        Me.lTipoPag.Location = New System.Drawing.Point(2, 164)
        Me.lTipoPag.Name = "lTipoPag"
        Me.lTipoPag.Size = New System.Drawing.Size(30, 16)
        Me.lTipoPag.Text = "Pag."
        '
        'lMsg
        '
        Me.lMsg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold)
        Me.lMsg.Location = New System.Drawing.Point(23, 85)
        Me.lMsg.Name = "lMsg"
        Me.lMsg.Size = New System.Drawing.Size(200, 48)
        Me.lMsg.Text = "Caricamento in corso..."
        Me.lMsg.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lFixSospeso
        '
        Me.lFixSospeso.Location = New System.Drawing.Point(2, 144)
        Me.lFixSospeso.Name = "lFixSospeso"
        Me.lFixSospeso.Size = New System.Drawing.Size(58, 16)
        Me.lFixSospeso.Text = "Sospeso"
        '
        'lSospeso
        '
        Me.lSospeso.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lSospeso.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        Me.lSospeso.Location = New System.Drawing.Point(60, 144)
        Me.lSospeso.Name = "lSospeso"
        Me.lSospeso.Size = New System.Drawing.Size(178, 16)
        '
        'CM
        '
        Me.CM.MenuItems.Add(Me.MI1)
        Me.CM.MenuItems.Add(Me.MI2)
        Me.CM.MenuItems.Add(Me.MI3)
        Me.CM.MenuItems.Add(Me.MI4)
        Me.CM.MenuItems.Add(Me.MI5)
        Me.CM.MenuItems.Add(Me.MenuSep1)
        Me.CM.MenuItems.Add(Me.MI6)
        Me.CM.MenuItems.Add(Me.MenuSep2)
        Me.CM.MenuItems.Add(Me.MI7)
        Me.CM.MenuItems.Add(Me.MI8)
        Me.CM.MenuItems.Add(Me.MI9)
        Me.CM.MenuItems.Add(Me.MenuSep3)
        Me.CM.MenuItems.Add(Me.MI10)
        Me.CM.MenuItems.Add(Me.MI11)
        '
        'MI1
        '
        Me.MI1.Text = "Doc1"
        '
        'MI2
        '
        Me.MI2.Text = "Doc2"
        '
        'MI3
        '
        Me.MI3.Text = "Doc3"
        '
        'MI4
        '
        Me.MI4.Text = "Doc4"
        '
        'MI5
        '
        Me.MI5.Text = "Doc5"
        '
        'MenuSep1
        '
        Me.MenuSep1.Text = "-"
        '
        'MI6
        '
        Me.MI6.Text = "Sospesi"
        '
        'MenuSep2
        '
        Me.MenuSep2.Text = "-"
        '
        'MI7
        '
        Me.MI7.Text = "Modifica Documento"
        '
        'MI8
        '
        Me.MI8.Text = "Elimina Documento"
        '
        'MI9
        '
        Me.MI9.Text = "Totali"
        '
        'MenuSep3
        '
        Me.MenuSep3.Text = "-"
        '
        'MI10
        '
        Me.MI10.Text = "Stampa"
        '
        'MI11
        '
        Me.MI11.Text = "Esci"
        '
        'cUlterioreDes
        '
        Me.cUlterioreDes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cUlterioreDes.Location = New System.Drawing.Point(60, 75)
        Me.cUlterioreDes.Name = "cUlterioreDes"
        Me.cUlterioreDes.Size = New System.Drawing.Size(178, 16)
        '
        'IM32
        '
        Me.IM32.ImageSize = New System.Drawing.Size(32, 32)
        Me.IM32.Images.Clear()
        Me.IM32.Images.Add(CType(resources.GetObject("resource6"), System.Drawing.Image))
        Me.IM32.Images.Add(CType(resources.GetObject("resource7"), System.Drawing.Image))
        Me.IM32.Images.Add(CType(resources.GetObject("resource8"), System.Drawing.Image))
        Me.IM32.Images.Add(CType(resources.GetObject("resource9"), System.Drawing.Image))
        Me.IM32.Images.Add(CType(resources.GetObject("resource10"), System.Drawing.Image))
        Me.IM32.Images.Add(CType(resources.GetObject("resource11"), System.Drawing.Image))
        '
        'IM22
        '
        Me.IM22.ImageSize = New System.Drawing.Size(22, 22)
        Me.IM22.Images.Clear()
        Me.IM22.Images.Add(CType(resources.GetObject("resource12"), System.Drawing.Image))
        Me.IM22.Images.Add(CType(resources.GetObject("resource13"), System.Drawing.Image))
        Me.IM22.Images.Add(CType(resources.GetObject("resource14"), System.Drawing.Image))
        Me.IM22.Images.Add(CType(resources.GetObject("resource15"), System.Drawing.Image))
        Me.IM22.Images.Add(CType(resources.GetObject("resource16"), System.Drawing.Image))
        Me.IM22.Images.Add(CType(resources.GetObject("resource17"), System.Drawing.Image))
        '
        'LantaviaPulsantiera1
        '
        Me.LantaviaPulsantiera1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaPulsantiera1.Location = New System.Drawing.Point(0, 20)
        Me.LantaviaPulsantiera1.Name = "LantaviaPulsantiera1"
        Me.LantaviaPulsantiera1.Size = New System.Drawing.Size(240, 48)
        Me.LantaviaPulsantiera1.TabIndex = 30
        '
        'LantaviaTitolo1
        '
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.TabIndex = 43
        Me.LantaviaTitolo1.Titolo = "Documenti"
        '
        'frmTipoDocumento
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.LantaviaPulsantiera1)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.cCodice)
        Me.Controls.Add(Me.lCodice)
        Me.Controls.Add(Me.cUlterioreDes)
        Me.Controls.Add(Me.lSospeso)
        Me.Controls.Add(Me.lFixSospeso)
        Me.Controls.Add(Me.lTipoPag)
        Me.Controls.Add(Me.cTipoPag)
        Me.Controls.Add(Me.lRagioneSociale1)
        Me.Controls.Add(Me.cRagioneSociale1)
        Me.Controls.Add(Me.cmdNew)
        Me.Controls.Add(Me.dgDocumenti)
        Me.Controls.Add(Me.cTipoDocumento)
        Me.Controls.Add(Me.lNuovoDocumento)
        Me.Controls.Add(Me.lMsg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmTipoDocumento"
        Me.Text = "Documenti"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

End Class
