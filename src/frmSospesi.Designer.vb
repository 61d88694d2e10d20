Partial Class frmSospesi
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents dgSospesi As System.Windows.Forms.DataGrid
    Friend WithEvents lTotSospesi As System.Windows.Forms.Label
    Friend WithEvents cRagioneSociale1 As System.Windows.Forms.Label
    Friend WithEvents lRagioneSociale1 As System.Windows.Forms.Label
    Friend WithEvents lCodice As System.Windows.Forms.Label
    Friend WithEvents lTipoPag As System.Windows.Forms.Label
    Friend WithEvents cTipoPag As System.Windows.Forms.Label
    Friend WithEvents lMsg As System.Windows.Forms.Label
    Friend WithEvents cUlterioreDes As System.Windows.Forms.Label

    'Può essere modificato in Sub Progetta Win.Form.
    'Non modificarlo nel codice in questa sub .
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LantaviaPulsantiera1 As LANTAVIAPulsantiera
    Friend WithEvents cCodice As System.Windows.Forms.Label
    Friend WithEvents cFido As System.Windows.Forms.Label
    Friend WithEvents LantaviaTitolo1 As LANTAVIATitolo

    <Global.System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cCodice = New System.Windows.Forms.Label
        Me.cFido = New System.Windows.Forms.Label
        Me.lRagioneSociale1 = New System.Windows.Forms.Label
        Me.lCodice = New System.Windows.Forms.Label
        Me.dgSospesi = New System.Windows.Forms.DataGrid()
        Me.lTotSospesi = New System.Windows.Forms.Label
        Me.cRagioneSociale1 = New System.Windows.Forms.Label
        Me.lTipoPag = New System.Windows.Forms.Label
        Me.cTipoPag = New System.Windows.Forms.Label
        Me.lMsg = New System.Windows.Forms.Label
        Me.cUlterioreDes = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.LantaviaPulsantiera1 = New LANTAVIAPulsantiera
        Me.LantaviaTitolo1 = New LANTAVIATitolo
        Me.SuspendLayout()
        '
        'cCodice
        '
        Me.cCodice.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.cCodice.ForeColor = System.Drawing.Color.Maroon
        Me.cCodice.Location = New System.Drawing.Point(32, 73)
        Me.cCodice.Name = "cCodice"
        Me.cCodice.Size = New System.Drawing.Size(90, 18)
        '
        'cFido
        '
        Me.cFido.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.cFido.ForeColor = System.Drawing.Color.Maroon
        Me.cFido.Location = New System.Drawing.Point(164, 73)
        Me.cFido.Name = "cFido"
        Me.cFido.Size = New System.Drawing.Size(74, 18)
        Me.cFido.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lRagioneSociale1
        '
        Me.lRagioneSociale1.Location = New System.Drawing.Point(2, 91)
        Me.lRagioneSociale1.Name = "lRagioneSociale1"
        Me.lRagioneSociale1.Size = New System.Drawing.Size(54, 16)
        Me.lRagioneSociale1.Text = "R.Soc."
        '
        'lCodice
        '
        Me.lCodice.Location = New System.Drawing.Point(2, 73)
        Me.lCodice.Name = "lCodice"
        Me.lCodice.Size = New System.Drawing.Size(30, 16)
        Me.lCodice.Text = "Cod."
        '
        'dgSospesi
        '
        Me.dgSospesi.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)), System.Windows.Forms.AnchorStyles)
        Me.dgSospesi.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.dgSospesi.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.dgSospesi.HeaderBackColor = System.Drawing.Color.Yellow
        Me.dgSospesi.Location = New System.Drawing.Point(0, 166)
        Me.dgSospesi.Name = "dgSospesi"
        Me.dgSospesi.Size = New System.Drawing.Size(240, 130)
        Me.dgSospesi.TabIndex = 6
        '
        'lTotSospesi
        '
        Me.lTotSospesi.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lTotSospesi.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.lTotSospesi.ForeColor = System.Drawing.Color.Red
        Me.lTotSospesi.Location = New System.Drawing.Point(5, 298)
        Me.lTotSospesi.Name = "lTotSospesi"
        Me.lTotSospesi.Size = New System.Drawing.Size(230, 18)
        Me.lTotSospesi.Text = "Totale sospesi 0,00 €"
        Me.lTotSospesi.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cRagioneSociale1
        '
        Me.cRagioneSociale1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cRagioneSociale1.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.cRagioneSociale1.ForeColor = System.Drawing.Color.Maroon
        Me.cRagioneSociale1.Location = New System.Drawing.Point(60, 91)
        Me.cRagioneSociale1.Name = "cRagioneSociale1"
        Me.cRagioneSociale1.Size = New System.Drawing.Size(178, 34)
        '
        'lTipoPag
        '
        Me.lTipoPag.Location = New System.Drawing.Point(2, 146)
        Me.lTipoPag.Name = "lTipoPag"
        Me.lTipoPag.Size = New System.Drawing.Size(64, 20)
        Me.lTipoPag.Text = "Tipo Pag."
        '
        'cTipoPag
        '
        Me.cTipoPag.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cTipoPag.Font = New System.Drawing.Font("Tahoma", 9.5!, System.Drawing.FontStyle.Regular)
        Me.cTipoPag.ForeColor = System.Drawing.Color.Maroon
        Me.cTipoPag.Location = New System.Drawing.Point(60, 147)
        Me.cTipoPag.Name = "cTipoPag"
        Me.cTipoPag.Size = New System.Drawing.Size(178, 16)
        '
        'lMsg
        '
        Me.lMsg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold)
        Me.lMsg.ForeColor = System.Drawing.Color.Maroon
        Me.lMsg.Location = New System.Drawing.Point(23, 80)
        Me.lMsg.Name = "lMsg"
        Me.lMsg.Size = New System.Drawing.Size(200, 48)
        Me.lMsg.Text = "Elaborazione in corso..."
        Me.lMsg.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cUlterioreDes
        '
        Me.cUlterioreDes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cUlterioreDes.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.cUlterioreDes.ForeColor = System.Drawing.Color.Maroon
        Me.cUlterioreDes.Location = New System.Drawing.Point(60, 127)
        Me.cUlterioreDes.Name = "cUlterioreDes"
        Me.cUlterioreDes.Size = New System.Drawing.Size(177, 18)
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(126, 73)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 18)
        Me.Label1.Text = "Fido €"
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
        Me.LantaviaTitolo1.TabIndex = 37
        Me.LantaviaTitolo1.Titolo = "Sospesi cliente"
        '
        'frmSospesi
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.LantaviaPulsantiera1)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.cFido)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cUlterioreDes)
        Me.Controls.Add(Me.cTipoPag)
        Me.Controls.Add(Me.lTipoPag)
        Me.Controls.Add(Me.cRagioneSociale1)
        Me.Controls.Add(Me.cCodice)
        Me.Controls.Add(Me.lTotSospesi)
        Me.Controls.Add(Me.dgSospesi)
        Me.Controls.Add(Me.lRagioneSociale1)
        Me.Controls.Add(Me.lCodice)
        Me.Controls.Add(Me.lMsg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmSospesi"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

End Class
