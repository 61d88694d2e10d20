Imports System.Data.SqlServerCe
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCassa
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'È possibile modificarla in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CM = New System.Windows.Forms.ContextMenu
        Me.MI1 = New System.Windows.Forms.MenuItem
        Me.MI2 = New System.Windows.Forms.MenuItem
        Me.nud500 = New System.Windows.Forms.NumericUpDown
        Me.cmdConferma = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.nud200 = New System.Windows.Forms.NumericUpDown
        Me.nud100 = New System.Windows.Forms.NumericUpDown
        Me.nud50 = New System.Windows.Forms.NumericUpDown
        Me.nud20 = New System.Windows.Forms.NumericUpDown
        Me.nud10 = New System.Windows.Forms.NumericUpDown
        Me.nud5 = New System.Windows.Forms.NumericUpDown
        Me.nud2 = New System.Windows.Forms.NumericUpDown
        Me.nud1 = New System.Windows.Forms.NumericUpDown
        Me.label0 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.cImporto = New System.Windows.Forms.TextBox
        Me.txtTotIncasso = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtSomma = New System.Windows.Forms.TextBox
        Me.LantaviaTastierino1 = New LANTAVIATastierino()
        Me.LantaviaTitolo1 = New LANTAVIATitolo()
        Me.SuspendLayout()
        '
        'CM
        '
        Me.CM.MenuItems.Add(Me.MI1)
        Me.CM.MenuItems.Add(Me.MI2)
        '
        'MI1
        '
        Me.MI1.Text = ""
        '
        'MI2
        '
        Me.MI2.Text = ""
        '
        'nud500
        '
        Me.nud500.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.nud500.Location = New System.Drawing.Point(50, 25)
        Me.nud500.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nud500.Name = "nud500"
        Me.nud500.Size = New System.Drawing.Size(62, 25)
        Me.nud500.TabIndex = 0
        '
        'cmdConferma
        '
        Me.cmdConferma.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdConferma.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.cmdConferma.Location = New System.Drawing.Point(9, 282)
        Me.cmdConferma.Name = "cmdConferma"
        Me.cmdConferma.Size = New System.Drawing.Size(106, 30)
        Me.cmdConferma.TabIndex = 10
        Me.cmdConferma.Text = "Conferma"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.cmdCancel.Location = New System.Drawing.Point(130, 282)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(106, 30)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "Annulla"
        '
        'nud200
        '
        Me.nud200.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.nud200.Location = New System.Drawing.Point(50, 54)
        Me.nud200.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nud200.Name = "nud200"
        Me.nud200.Size = New System.Drawing.Size(62, 25)
        Me.nud200.TabIndex = 1
        '
        'nud100
        '
        Me.nud100.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.nud100.Location = New System.Drawing.Point(50, 83)
        Me.nud100.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nud100.Name = "nud100"
        Me.nud100.Size = New System.Drawing.Size(62, 25)
        Me.nud100.TabIndex = 2
        '
        'nud50
        '
        Me.nud50.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.nud50.Location = New System.Drawing.Point(50, 112)
        Me.nud50.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nud50.Name = "nud50"
        Me.nud50.Size = New System.Drawing.Size(62, 25)
        Me.nud50.TabIndex = 3
        '
        'nud20
        '
        Me.nud20.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.nud20.Location = New System.Drawing.Point(50, 141)
        Me.nud20.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nud20.Name = "nud20"
        Me.nud20.Size = New System.Drawing.Size(62, 25)
        Me.nud20.TabIndex = 4
        '
        'nud10
        '
        Me.nud10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nud10.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.nud10.Location = New System.Drawing.Point(174, 25)
        Me.nud10.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nud10.Name = "nud10"
        Me.nud10.Size = New System.Drawing.Size(62, 25)
        Me.nud10.TabIndex = 5
        '
        'nud5
        '
        Me.nud5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nud5.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.nud5.Location = New System.Drawing.Point(174, 54)
        Me.nud5.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nud5.Name = "nud5"
        Me.nud5.Size = New System.Drawing.Size(62, 25)
        Me.nud5.TabIndex = 6
        '
        'nud2
        '
        Me.nud2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nud2.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.nud2.Location = New System.Drawing.Point(174, 83)
        Me.nud2.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nud2.Name = "nud2"
        Me.nud2.Size = New System.Drawing.Size(62, 25)
        Me.nud2.TabIndex = 7
        '
        'nud1
        '
        Me.nud1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nud1.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.nud1.Location = New System.Drawing.Point(174, 112)
        Me.nud1.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nud1.Name = "nud1"
        Me.nud1.Size = New System.Drawing.Size(62, 25)
        Me.nud1.TabIndex = 8
        '
        'label0
        '
        Me.label0.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.label0.Location = New System.Drawing.Point(-11, 29)
        Me.label0.Name = "label0"
        Me.label0.Size = New System.Drawing.Size(60, 25)
        Me.label0.Text = "500 €"
        Me.label0.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.Location = New System.Drawing.Point(-12, 57)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 25)
        Me.Label1.Text = "200 €"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Label2.Location = New System.Drawing.Point(-13, 86)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 25)
        Me.Label2.Text = "100 €"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Label3.Location = New System.Drawing.Point(-1, 115)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(50, 25)
        Me.Label3.Text = " 50 €"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Label4.Location = New System.Drawing.Point(0, 145)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(50, 25)
        Me.Label4.Text = " 20 €"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Label5.Location = New System.Drawing.Point(114, 29)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(54, 27)
        Me.Label5.Text = " 10 €"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Label6.Location = New System.Drawing.Point(123, 57)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(45, 28)
        Me.Label6.Text = "  5 €"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Label7.Location = New System.Drawing.Point(123, 86)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(45, 24)
        Me.Label7.Text = "  2 €"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Label8.Location = New System.Drawing.Point(123, 115)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(45, 25)
        Me.Label8.Text = "  1 €"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Label9.Location = New System.Drawing.Point(123, 146)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(70, 19)
        Me.Label9.Text = "Moneta €"
        '
        'cImporto
        '
        Me.cImporto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cImporto.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.cImporto.Location = New System.Drawing.Point(190, 144)
        Me.cImporto.MaxLength = 8
        Me.cImporto.Name = "cImporto"
        Me.cImporto.Size = New System.Drawing.Size(50, 24)
        Me.cImporto.TabIndex = 9
        Me.cImporto.Text = "0,00"
        '
        'txtTotIncasso
        '
        Me.txtTotIncasso.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.txtTotIncasso.Location = New System.Drawing.Point(47, 175)
        Me.txtTotIncasso.MaxLength = 8
        Me.txtTotIncasso.Name = "txtTotIncasso"
        Me.txtTotIncasso.ReadOnly = True
        Me.txtTotIncasso.Size = New System.Drawing.Size(71, 24)
        Me.txtTotIncasso.TabIndex = 80
        Me.txtTotIncasso.TabStop = False
        Me.txtTotIncasso.Text = "0,00"
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Label11.Location = New System.Drawing.Point(3, 179)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(50, 18)
        Me.Label11.Text = "Cont."
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Label10.Location = New System.Drawing.Point(119, 178)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(40, 26)
        Me.Label10.Text = "Tot."
        '
        'txtSomma
        '
        Me.txtSomma.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSomma.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.txtSomma.Location = New System.Drawing.Point(159, 175)
        Me.txtSomma.MaxLength = 8
        Me.txtSomma.Name = "txtSomma"
        Me.txtSomma.ReadOnly = True
        Me.txtSomma.Size = New System.Drawing.Size(81, 24)
        Me.txtSomma.TabIndex = 83
        Me.txtSomma.TabStop = False
        Me.txtSomma.Text = "0,00"
        '
        'LantaviaTastierino1
        '
        Me.LantaviaTastierino1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular)
        Me.LantaviaTastierino1.Location = New System.Drawing.Point(9, 86)
        Me.LantaviaTastierino1.Name = "LantaviaTastierino1"
        Me.LantaviaTastierino1.Size = New System.Drawing.Size(150, 150)
        Me.LantaviaTastierino1.TabIndex = 56
        Me.LantaviaTastierino1.Visible = False
        '
        'LantaviaTitolo1
        '
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular)
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.TabIndex = 69
        Me.LantaviaTitolo1.Titolo = "Distinta versamento"
        '
        'frmCassa
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.LantaviaTastierino1)
        Me.Controls.Add(Me.txtSomma)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.txtTotIncasso)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.cImporto)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.label0)
        Me.Controls.Add(Me.nud1)
        Me.Controls.Add(Me.nud2)
        Me.Controls.Add(Me.nud5)
        Me.Controls.Add(Me.nud10)
        Me.Controls.Add(Me.nud20)
        Me.Controls.Add(Me.nud50)
        Me.Controls.Add(Me.nud100)
        Me.Controls.Add(Me.nud200)
        Me.Controls.Add(Me.cmdConferma)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.nud500)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label5)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCassa"
        Me.Text = "Distinta Versamento"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CM As System.Windows.Forms.ContextMenu
    Friend WithEvents MI1 As System.Windows.Forms.MenuItem
    Friend WithEvents MI2 As System.Windows.Forms.MenuItem
    Friend WithEvents nud500 As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmdConferma As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents nud200 As System.Windows.Forms.NumericUpDown
    Friend WithEvents nud100 As System.Windows.Forms.NumericUpDown
    Friend WithEvents nud50 As System.Windows.Forms.NumericUpDown
    Friend WithEvents nud20 As System.Windows.Forms.NumericUpDown
    Friend WithEvents nud10 As System.Windows.Forms.NumericUpDown
    Friend WithEvents nud5 As System.Windows.Forms.NumericUpDown
    Friend WithEvents nud2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents nud1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents label0 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cImporto As System.Windows.Forms.TextBox
    Friend WithEvents txtTotIncasso As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents LantaviaTastierino1 As Dorvalin.LANTAVIATastierino
    Friend WithEvents LantaviaTitolo1 As Dorvalin.LANTAVIATitolo
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtSomma As System.Windows.Forms.TextBox

End Class
