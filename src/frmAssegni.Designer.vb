Partial Class frmAssegni
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lTotAssegni As System.Windows.Forms.Label
    Friend WithEvents dgAssegni As System.Windows.Forms.DataGrid
    Friend WithEvents cRagioneSociale1 As System.Windows.Forms.Label
    Friend WithEvents lRagioneSociale1 As System.Windows.Forms.Label
    Friend WithEvents lTotIncasso As System.Windows.Forms.Label
    Friend WithEvents cTotIncasso As System.Windows.Forms.Label
    Friend WithEvents IM32 As System.Windows.Forms.ImageList
    Friend WithEvents IM22 As System.Windows.Forms.ImageList
    Friend WithEvents LantaviaPulsantiera1 As LANTAVIAPulsantiera
    Friend WithEvents LantaviaTitolo1 As LANTAVIATitolo
    Friend WithEvents IM As System.Windows.Forms.ImageList
    Friend WithEvents CM As System.Windows.Forms.ContextMenu
    Friend WithEvents MI1 As System.Windows.Forms.MenuItem
    Friend WithEvents MI2 As System.Windows.Forms.MenuItem
    Friend WithEvents MI3 As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAssegni))
        Me.lTotAssegni = New System.Windows.Forms.Label
        Me.dgAssegni = New System.Windows.Forms.DataGrid
        Me.IM = New System.Windows.Forms.ImageList
        Me.cRagioneSociale1 = New System.Windows.Forms.Label
        Me.lRagioneSociale1 = New System.Windows.Forms.Label
        Me.lTotIncasso = New System.Windows.Forms.Label
        Me.cTotIncasso = New System.Windows.Forms.Label
        Me.CM = New System.Windows.Forms.ContextMenu
        Me.MI1 = New System.Windows.Forms.MenuItem
        Me.MI2 = New System.Windows.Forms.MenuItem
        Me.MI3 = New System.Windows.Forms.MenuItem
        Me.IM32 = New System.Windows.Forms.ImageList
        Me.IM22 = New System.Windows.Forms.ImageList
        Me.LantaviaPulsantiera1 = New LANTAVIAPulsantiera
        Me.LantaviaTitolo1 = New LANTAVIATitolo
        Me.SuspendLayout()
        'lTotAssegni
        Me.lTotAssegni.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lTotAssegni.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lTotAssegni.ForeColor = System.Drawing.Color.Red
        Me.lTotAssegni.Location = New System.Drawing.Point(0, 299)
        Me.lTotAssegni.Name = "lTotAssegni"
        Me.lTotAssegni.Size = New System.Drawing.Size(240, 20)
        Me.lTotAssegni.Text = "Totale assegni 0,00 €"
        Me.lTotAssegni.TextAlign = System.Drawing.ContentAlignment.TopRight
        'dgAssegni
        Me.dgAssegni.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgAssegni.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.dgAssegni.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.dgAssegni.Location = New System.Drawing.Point(0, 144)
        Me.dgAssegni.Name = "dgAssegni"
        Me.dgAssegni.Size = New System.Drawing.Size(240, 152)
        Me.dgAssegni.TabIndex = 5
        'IM
        Me.IM.Images.Clear()
        Me.IM.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.IM.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.IM.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        'cRagioneSociale1
        Me.cRagioneSociale1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cRagioneSociale1.Location = New System.Drawing.Point(74, 81)
        Me.cRagioneSociale1.Name = "cRagioneSociale1"
        Me.cRagioneSociale1.Size = New System.Drawing.Size(166, 34)
        'lRagioneSociale1
        Me.lRagioneSociale1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lRagioneSociale1.Location = New System.Drawing.Point(4, 81)
        Me.lRagioneSociale1.Name = "lRagioneSociale1"
        Me.lRagioneSociale1.Size = New System.Drawing.Size(66, 16)
        Me.lRagioneSociale1.Text = "R.Sociale"
        'lTotIncasso
        Me.lTotIncasso.Location = New System.Drawing.Point(4, 123)
        Me.lTotIncasso.Name = "lTotIncasso"
        Me.lTotIncasso.Size = New System.Drawing.Size(94, 16)
        Me.lTotIncasso.Text = "Tot.Incassato"
        'cTotIncasso
        Me.cTotIncasso.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cTotIncasso.ForeColor = System.Drawing.Color.Maroon
        Me.cTotIncasso.Location = New System.Drawing.Point(94, 123)
        Me.cTotIncasso.Name = "cTotIncasso"
        Me.cTotIncasso.Size = New System.Drawing.Size(150, 17)
        'CM
        Me.CM.MenuItems.Add(Me.MI1)
        Me.CM.MenuItems.Add(Me.MI2)
        Me.CM.MenuItems.Add(Me.MI3)
        'MI1
        Me.MI1.Text = ""
        'MI2
        Me.MI2.Text = ""
        'MI3
        Me.MI3.Text = ""
        'IM32
        Me.IM32.ImageSize = New System.Drawing.Size(32, 32)
        Me.IM32.Images.Clear()
        Me.IM32.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.IM32.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
        Me.IM32.Images.Add(CType(resources.GetObject("resource5"), System.Drawing.Image))
        'IM22
        Me.IM22.ImageSize = New System.Drawing.Size(22, 22)
        Me.IM22.Images.Clear()
        Me.IM22.Images.Add(CType(resources.GetObject("resource6"), System.Drawing.Image))
        Me.IM22.Images.Add(CType(resources.GetObject("resource7"), System.Drawing.Image))
        Me.IM22.Images.Add(CType(resources.GetObject("resource8"), System.Drawing.Image))
        'LantaviaPulsantiera1
        Me.LantaviaPulsantiera1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaPulsantiera1.Location = New System.Drawing.Point(0, 20)
        Me.LantaviaPulsantiera1.Name = "LantaviaPulsantiera1"
        Me.LantaviaPulsantiera1.Size = New System.Drawing.Size(240, 48)
        Me.LantaviaPulsantiera1.TabIndex = 26
        'LantaviaTitolo1
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.TabIndex = 33
        Me.LantaviaTitolo1.Titolo = "Elenco assegni"
        'frmAssegni
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.LantaviaPulsantiera1)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.cTotIncasso)
        Me.Controls.Add(Me.lTotIncasso)
        Me.Controls.Add(Me.cRagioneSociale1)
        Me.Controls.Add(Me.lRagioneSociale1)
        Me.Controls.Add(Me.lTotAssegni)
        Me.Controls.Add(Me.dgAssegni)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmAssegni"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

End Class
