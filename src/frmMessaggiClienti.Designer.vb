<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMessaggiClienti
    Inherits System.Windows.Forms.Form

    Friend WithEvents lLocalita As System.Windows.Forms.Label
    Friend WithEvents lIndirizzo As System.Windows.Forms.Label
    Friend WithEvents lRagioneSociale1 As System.Windows.Forms.Label
    Friend WithEvents lCodice As System.Windows.Forms.Label
    Friend WithEvents IM As System.Windows.Forms.ImageList
    Friend WithEvents CM As System.Windows.Forms.ContextMenu
    Friend WithEvents MI1 As System.Windows.Forms.MenuItem
    Friend WithEvents MI2 As System.Windows.Forms.MenuItem
    Friend WithEvents MI3 As System.Windows.Forms.MenuItem

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    Private components As System.ComponentModel.IContainer
    Friend WithEvents IM32 As System.Windows.Forms.ImageList
    Friend WithEvents IM22 As System.Windows.Forms.ImageList
    Friend WithEvents LantaviaPulsantiera1 As Dorvalin.LANTAVIAPulsantiera
    Friend WithEvents LantaviaTitolo1 As Dorvalin.LANTAVIATitolo
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMessaggiClienti))
        Me.lLocalita = New System.Windows.Forms.Label()
        Me.lIndirizzo = New System.Windows.Forms.Label()
        Me.lRagioneSociale1 = New System.Windows.Forms.Label()
        Me.lCodice = New System.Windows.Forms.Label()
        Me.cMessCliente = New System.Windows.Forms.TextBox()
        Me.IM = New System.Windows.Forms.ImageList()
        Me.cCodice = New System.Windows.Forms.Label()
        Me.cRagioneSociale1 = New System.Windows.Forms.Label()
        Me.cIndirizzo = New System.Windows.Forms.Label()
        Me.cLocalita = New System.Windows.Forms.Label()
        Me.cProvincia = New System.Windows.Forms.Label()
        Me.IM32 = New System.Windows.Forms.ImageList()
        Me.IM22 = New System.Windows.Forms.ImageList()
        Me.LantaviaPulsantiera1 = New Dorvalin.LANTAVIAPulsantiera()
        Me.LantaviaTitolo1 = New Dorvalin.LANTAVIATitolo()
        Me.SuspendLayout()
        '
        'lLocalita
        '
        Me.lLocalita.Location = New System.Drawing.Point(0, 168)
        Me.lLocalita.Name = "lLocalita"
        Me.lLocalita.Size = New System.Drawing.Size(61, 18)
        Me.lLocalita.Text = "Località"
        '
        'lIndirizzo
        '
        Me.lIndirizzo.Location = New System.Drawing.Point(0, 126)
        Me.lIndirizzo.Name = "lIndirizzo"
        Me.lIndirizzo.Size = New System.Drawing.Size(61, 18)
        Me.lIndirizzo.Text = "Indirizzo"
        '
        'lRagioneSociale1
        '
        Me.lRagioneSociale1.Location = New System.Drawing.Point(0, 90)
        Me.lRagioneSociale1.Name = "lRagioneSociale1"
        Me.lRagioneSociale1.Size = New System.Drawing.Size(61, 18)
        Me.lRagioneSociale1.Text = "R.Sociale"
        '
        'lCodice
        '
        Me.lCodice.Location = New System.Drawing.Point(0, 72)
        Me.lCodice.Name = "lCodice"
        Me.lCodice.Size = New System.Drawing.Size(50, 18)
        Me.lCodice.Text = "Codice"
        '
        'cMessCliente
        '
        Me.cMessCliente.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cMessCliente.Location = New System.Drawing.Point(8, 207)
        Me.cMessCliente.MaxLength = 2060
        Me.cMessCliente.Multiline = True
        Me.cMessCliente.Name = "cMessCliente"
        Me.cMessCliente.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.cMessCliente.Size = New System.Drawing.Size(224, 109)
        Me.cMessCliente.TabIndex = 5
        '
        'IM
        '
        Me.IM.Images.Clear()
        Me.IM.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.IM.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.IM.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        '
        'cCodice
        '
        Me.cCodice.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cCodice.Location = New System.Drawing.Point(56, 72)
        Me.cCodice.Name = "cCodice"
        Me.cCodice.Size = New System.Drawing.Size(176, 18)
        '
        'cRagioneSociale1
        '
        Me.cRagioneSociale1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cRagioneSociale1.Location = New System.Drawing.Point(56, 90)
        Me.cRagioneSociale1.Name = "cRagioneSociale1"
        Me.cRagioneSociale1.Size = New System.Drawing.Size(176, 36)
        '
        'cIndirizzo
        '
        Me.cIndirizzo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cIndirizzo.Location = New System.Drawing.Point(56, 126)
        Me.cIndirizzo.Name = "cIndirizzo"
        Me.cIndirizzo.Size = New System.Drawing.Size(176, 36)
        '
        'cLocalita
        '
        Me.cLocalita.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cLocalita.Location = New System.Drawing.Point(56, 168)
        Me.cLocalita.Name = "cLocalita"
        Me.cLocalita.Size = New System.Drawing.Size(176, 36)
        '
        'cProvincia
        '
        Me.cProvincia.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cProvincia.Location = New System.Drawing.Point(192, 90)
        Me.cProvincia.Name = "cProvincia"
        Me.cProvincia.Size = New System.Drawing.Size(40, 24)
        '
        'IM32
        '
        Me.IM32.ImageSize = New System.Drawing.Size(32, 32)
        Me.IM32.Images.Clear()
        Me.IM32.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.IM32.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
        Me.IM32.Images.Add(CType(resources.GetObject("resource5"), System.Drawing.Image))
        '
        'IM22
        '
        Me.IM22.ImageSize = New System.Drawing.Size(22, 22)
        Me.IM22.Images.Clear()
        Me.IM22.Images.Add(CType(resources.GetObject("resource6"), System.Drawing.Image))
        Me.IM22.Images.Add(CType(resources.GetObject("resource7"), System.Drawing.Image))
        Me.IM22.Images.Add(CType(resources.GetObject("resource8"), System.Drawing.Image))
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
        Me.LantaviaTitolo1.TabIndex = 35
        Me.LantaviaTitolo1.Titolo = "Riguardo al cliente..."
        '
        'frmMessaggiClienti
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.LantaviaPulsantiera1)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.cProvincia)
        Me.Controls.Add(Me.cLocalita)
        Me.Controls.Add(Me.cIndirizzo)
        Me.Controls.Add(Me.cRagioneSociale1)
        Me.Controls.Add(Me.cCodice)
        Me.Controls.Add(Me.cMessCliente)
        Me.Controls.Add(Me.lLocalita)
        Me.Controls.Add(Me.lIndirizzo)
        Me.Controls.Add(Me.lRagioneSociale1)
        Me.Controls.Add(Me.lCodice)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmMessaggiClienti"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cMessCliente As System.Windows.Forms.TextBox
    Friend WithEvents cCodice As System.Windows.Forms.Label
    Friend WithEvents cRagioneSociale1 As System.Windows.Forms.Label
    Friend WithEvents cIndirizzo As System.Windows.Forms.Label
    Friend WithEvents cLocalita As System.Windows.Forms.Label
    Friend WithEvents cProvincia As System.Windows.Forms.Label
End Class
