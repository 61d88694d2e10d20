Partial Class frmCatArt2
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'icone rispetto DPI
    Friend WithEvents IM32 As System.Windows.Forms.ImageList
    Friend WithEvents IM22 As System.Windows.Forms.ImageList
    Friend WithEvents dgCatArt2 As System.Windows.Forms.DataGrid
    Friend WithEvents IP As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents cmdExit As System.Windows.Forms.ToolBarButton
    Friend WithEvents IM As System.Windows.Forms.ImageList
    Friend WithEvents TB As System.Windows.Forms.ToolBar
    Friend WithEvents lTitle As System.Windows.Forms.Label

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla all'interno dell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCatArt2))
        Me.cmdExit = New System.Windows.Forms.ToolBarButton
        Me.IM = New System.Windows.Forms.ImageList
        Me.TB = New System.Windows.Forms.ToolBar
        Me.lTitle = New System.Windows.Forms.Label
        Me.dgCatArt2 = New System.Windows.Forms.DataGrid
        Me.IP = New Microsoft.WindowsCE.Forms.InputPanel(Me.components)
        Me.IM32 = New System.Windows.Forms.ImageList
        Me.IM22 = New System.Windows.Forms.ImageList
        Me.SuspendLayout()
        '
        'cmdExit
        '
        Me.cmdExit.ImageIndex = 0
        '
        'IM
        '
        Me.IM.Images.Clear()
        Me.IM.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        '
        'TB
        '
        Me.TB.Buttons.Add(Me.cmdExit)
        Me.TB.ImageList = Me.IM
        Me.TB.Name = "TB"
        '
        'lTitle
        '
        Me.lTitle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lTitle.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lTitle.ForeColor = System.Drawing.Color.Maroon
        Me.lTitle.Location = New System.Drawing.Point(3, 3)
        Me.lTitle.Name = "lTitle"
        Me.lTitle.Size = New System.Drawing.Size(237, 22)
        Me.lTitle.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'dgCatArt2
        '
        Me.dgCatArt2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.dgCatArt2.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.dgCatArt2.Location = New System.Drawing.Point(0, 29)
        Me.dgCatArt2.Name = "dgCatArt2"
        Me.dgCatArt2.Size = New System.Drawing.Size(240, 237)
        Me.dgCatArt2.TabIndex = 1
        '
        'IM32
        '
        Me.IM32.ImageSize = New System.Drawing.Size(32, 32)
        Me.IM32.Images.Clear()
        Me.IM32.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        '
        'IM22
        '
        Me.IM22.ImageSize = New System.Drawing.Size(22, 22)
        Me.IM22.Images.Clear()
        Me.IM22.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        '
        'frmCatArt2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.ControlBox = False
        Me.Controls.Add(Me.lTitle)
        Me.Controls.Add(Me.dgCatArt2)
        Me.Controls.Add(Me.TB)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCatArt2"
        Me.Text = "SottoCategorie Articolo"
        Me.ResumeLayout(False)

    End Sub

End Class
