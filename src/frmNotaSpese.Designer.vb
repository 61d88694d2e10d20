<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNotaSpese
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CM = New System.Windows.Forms.ContextMenu
        Me.MI1 = New System.Windows.Forms.MenuItem
        Me.MI2 = New System.Windows.Forms.MenuItem
        Me.cmdConferma = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.lEuro1 = New System.Windows.Forms.Label
        Me.txtVoce1 = New System.Windows.Forms.TextBox
        Me.lbVoce1 = New System.Windows.Forms.Label
        Me.txtVoce2 = New System.Windows.Forms.TextBox
        Me.txtVoce3 = New System.Windows.Forms.TextBox
        Me.txtVoce4 = New System.Windows.Forms.TextBox
        Me.txtVoce5 = New System.Windows.Forms.TextBox
        Me.txtVoce6 = New System.Windows.Forms.TextBox
        Me.lEuro2 = New System.Windows.Forms.Label
        Me.lEuro6 = New System.Windows.Forms.Label
        Me.lEuro5 = New System.Windows.Forms.Label
        Me.lEuro4 = New System.Windows.Forms.Label
        Me.lEuro3 = New System.Windows.Forms.Label
        Me.lbVoce2 = New System.Windows.Forms.Label
        Me.lbVoce3 = New System.Windows.Forms.Label
        Me.lbVoce4 = New System.Windows.Forms.Label
        Me.lbVoce5 = New System.Windows.Forms.Label
        Me.lbVoce6 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtTotIncasso = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtTotSpese = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.LantaviaTitolo1 = New LANTAVIATitolo
        Me.LantaviaTastierino1 = New LANTAVIATastierino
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
        'cmdConferma
        '
        Me.cmdConferma.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdConferma.Location = New System.Drawing.Point(3, 195)
        Me.cmdConferma.Name = "cmdConferma"
        Me.cmdConferma.Size = New System.Drawing.Size(106, 25)
        Me.cmdConferma.TabIndex = 7
        Me.cmdConferma.Text = "Conferma"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdCancel.Location = New System.Drawing.Point(135, 195)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(106, 25)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "Annulla"
        '
        'lEuro1
        '
        Me.lEuro1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lEuro1.Location = New System.Drawing.Point(227, 31)
        Me.lEuro1.Name = "lEuro1"
        Me.lEuro1.Size = New System.Drawing.Size(11, 16)
        Me.lEuro1.Text = "€"
        '
        'txtVoce1
        '
        Me.txtVoce1.Location = New System.Drawing.Point(174, 30)
        Me.txtVoce1.MaxLength = 8
        Me.txtVoce1.Name = "txtVoce1"
        Me.txtVoce1.Size = New System.Drawing.Size(52, 21)
        Me.txtVoce1.TabIndex = 1
        Me.txtVoce1.Text = "0,00"
        '
        'lbVoce1
        '
        Me.lbVoce1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lbVoce1.Location = New System.Drawing.Point(3, 32)
        Me.lbVoce1.Name = "lbVoce1"
        Me.lbVoce1.Size = New System.Drawing.Size(165, 16)
        Me.lbVoce1.Text = "voce1"
        '
        'txtVoce2
        '
        Me.txtVoce2.Location = New System.Drawing.Point(174, 53)
        Me.txtVoce2.MaxLength = 8
        Me.txtVoce2.Name = "txtVoce2"
        Me.txtVoce2.Size = New System.Drawing.Size(52, 21)
        Me.txtVoce2.TabIndex = 2
        Me.txtVoce2.Text = "0,00"
        '
        'txtVoce3
        '
        Me.txtVoce3.Location = New System.Drawing.Point(174, 76)
        Me.txtVoce3.MaxLength = 8
        Me.txtVoce3.Name = "txtVoce3"
        Me.txtVoce3.Size = New System.Drawing.Size(52, 21)
        Me.txtVoce3.TabIndex = 3
        Me.txtVoce3.Text = "0,00"
        '
        'txtVoce4
        '
        Me.txtVoce4.Location = New System.Drawing.Point(174, 99)
        Me.txtVoce4.MaxLength = 8
        Me.txtVoce4.Name = "txtVoce4"
        Me.txtVoce4.Size = New System.Drawing.Size(52, 21)
        Me.txtVoce4.TabIndex = 4
        Me.txtVoce4.Text = "0,00"
        '
        'txtVoce5
        '
        Me.txtVoce5.Location = New System.Drawing.Point(174, 122)
        Me.txtVoce5.MaxLength = 8
        Me.txtVoce5.Name = "txtVoce5"
        Me.txtVoce5.Size = New System.Drawing.Size(52, 21)
        Me.txtVoce5.TabIndex = 5
        Me.txtVoce5.Text = "0,00"
        '
        'txtVoce6
        '
        Me.txtVoce6.Location = New System.Drawing.Point(174, 145)
        Me.txtVoce6.MaxLength = 8
        Me.txtVoce6.Name = "txtVoce6"
        Me.txtVoce6.Size = New System.Drawing.Size(52, 21)
        Me.txtVoce6.TabIndex = 6
        Me.txtVoce6.Text = "0,00"
        '
        'lEuro2
        '
        Me.lEuro2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lEuro2.Location = New System.Drawing.Point(228, 53)
        Me.lEuro2.Name = "lEuro2"
        Me.lEuro2.Size = New System.Drawing.Size(11, 16)
        Me.lEuro2.Text = "€"
        '
        'lEuro6
        '
        Me.lEuro6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lEuro6.Location = New System.Drawing.Point(228, 145)
        Me.lEuro6.Name = "lEuro6"
        Me.lEuro6.Size = New System.Drawing.Size(11, 16)
        Me.lEuro6.Text = "€"
        '
        'lEuro5
        '
        Me.lEuro5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lEuro5.Location = New System.Drawing.Point(227, 122)
        Me.lEuro5.Name = "lEuro5"
        Me.lEuro5.Size = New System.Drawing.Size(11, 16)
        Me.lEuro5.Text = "€"
        '
        'lEuro4
        '
        Me.lEuro4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lEuro4.Location = New System.Drawing.Point(227, 99)
        Me.lEuro4.Name = "lEuro4"
        Me.lEuro4.Size = New System.Drawing.Size(11, 16)
        Me.lEuro4.Text = "€"
        '
        'lEuro3
        '
        Me.lEuro3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lEuro3.Location = New System.Drawing.Point(227, 76)
        Me.lEuro3.Name = "lEuro3"
        Me.lEuro3.Size = New System.Drawing.Size(11, 16)
        Me.lEuro3.Text = "€"
        '
        'lbVoce2
        '
        Me.lbVoce2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lbVoce2.Location = New System.Drawing.Point(3, 53)
        Me.lbVoce2.Name = "lbVoce2"
        Me.lbVoce2.Size = New System.Drawing.Size(165, 16)
        Me.lbVoce2.Text = "voce2"
        '
        'lbVoce3
        '
        Me.lbVoce3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lbVoce3.Location = New System.Drawing.Point(3, 76)
        Me.lbVoce3.Name = "lbVoce3"
        Me.lbVoce3.Size = New System.Drawing.Size(165, 16)
        Me.lbVoce3.Text = "voce3"
        '
        'lbVoce4
        '
        Me.lbVoce4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lbVoce4.Location = New System.Drawing.Point(3, 99)
        Me.lbVoce4.Name = "lbVoce4"
        Me.lbVoce4.Size = New System.Drawing.Size(165, 16)
        Me.lbVoce4.Text = "voce4"
        '
        'lbVoce5
        '
        Me.lbVoce5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lbVoce5.Location = New System.Drawing.Point(3, 122)
        Me.lbVoce5.Name = "lbVoce5"
        Me.lbVoce5.Size = New System.Drawing.Size(165, 16)
        Me.lbVoce5.Text = "voce5"
        '
        'lbVoce6
        '
        Me.lbVoce6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lbVoce6.Location = New System.Drawing.Point(3, 145)
        Me.lbVoce6.Name = "lbVoce6"
        Me.lbVoce6.Size = New System.Drawing.Size(165, 16)
        Me.lbVoce6.Text = "voce6"
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label11.Location = New System.Drawing.Point(3, 169)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(55, 18)
        Me.Label11.Text = "Incasso"
        '
        'txtTotIncasso
        '
        Me.txtTotIncasso.Location = New System.Drawing.Point(53, 168)
        Me.txtTotIncasso.MaxLength = 8
        Me.txtTotIncasso.Name = "txtTotIncasso"
        Me.txtTotIncasso.Size = New System.Drawing.Size(54, 21)
        Me.txtTotIncasso.TabIndex = 37
        Me.txtTotIncasso.Text = "0,00"
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label12.Location = New System.Drawing.Point(118, 169)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(50, 18)
        Me.Label12.Text = "Spese"
        '
        'txtTotSpese
        '
        Me.txtTotSpese.Location = New System.Drawing.Point(174, 168)
        Me.txtTotSpese.MaxLength = 8
        Me.txtTotSpese.Name = "txtTotSpese"
        Me.txtTotSpese.Size = New System.Drawing.Size(52, 21)
        Me.txtTotSpese.TabIndex = 40
        Me.txtTotSpese.Text = "0,00"
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label13.Location = New System.Drawing.Point(228, 171)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(11, 16)
        Me.Label13.Text = "€"
        '
        'LantaviaTitolo1
        '
        Me.LantaviaTitolo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LantaviaTitolo1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular)
        Me.LantaviaTitolo1.Location = New System.Drawing.Point(0, 0)
        Me.LantaviaTitolo1.Name = "LantaviaTitolo1"
        Me.LantaviaTitolo1.Size = New System.Drawing.Size(240, 20)
        Me.LantaviaTitolo1.TabIndex = 55
        Me.LantaviaTitolo1.Titolo = "Nota spese"
        '
        'LantaviaTastierino1
        '
        Me.LantaviaTastierino1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular)
        Me.LantaviaTastierino1.Location = New System.Drawing.Point(3, 164)
        Me.LantaviaTastierino1.Name = "LantaviaTastierino1"
        Me.LantaviaTastierino1.Size = New System.Drawing.Size(150, 150)
        Me.LantaviaTastierino1.TabIndex = 71
        Me.LantaviaTastierino1.Visible = False
        '
        'frmNotaSpese
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.Ivory
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.LantaviaTastierino1)
        Me.Controls.Add(Me.LantaviaTitolo1)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.txtTotSpese)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.txtTotIncasso)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.lbVoce6)
        Me.Controls.Add(Me.lbVoce5)
        Me.Controls.Add(Me.lbVoce4)
        Me.Controls.Add(Me.lbVoce3)
        Me.Controls.Add(Me.lbVoce2)
        Me.Controls.Add(Me.lEuro3)
        Me.Controls.Add(Me.lEuro4)
        Me.Controls.Add(Me.lEuro5)
        Me.Controls.Add(Me.lEuro6)
        Me.Controls.Add(Me.lEuro2)
        Me.Controls.Add(Me.txtVoce6)
        Me.Controls.Add(Me.txtVoce5)
        Me.Controls.Add(Me.txtVoce4)
        Me.Controls.Add(Me.txtVoce3)
        Me.Controls.Add(Me.txtVoce2)
        Me.Controls.Add(Me.lbVoce1)
        Me.Controls.Add(Me.lEuro1)
        Me.Controls.Add(Me.txtVoce1)
        Me.Controls.Add(Me.cmdConferma)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNotaSpese"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CM As System.Windows.Forms.ContextMenu
    Friend WithEvents MI1 As System.Windows.Forms.MenuItem
    Friend WithEvents MI2 As System.Windows.Forms.MenuItem
    Friend WithEvents cmdConferma As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lEuro1 As System.Windows.Forms.Label
    Friend WithEvents txtVoce1 As System.Windows.Forms.TextBox
    Friend WithEvents lbVoce1 As System.Windows.Forms.Label
    Friend WithEvents txtVoce2 As System.Windows.Forms.TextBox
    Friend WithEvents txtVoce3 As System.Windows.Forms.TextBox
    Friend WithEvents txtVoce4 As System.Windows.Forms.TextBox
    Friend WithEvents txtVoce5 As System.Windows.Forms.TextBox
    Friend WithEvents txtVoce6 As System.Windows.Forms.TextBox
    Friend WithEvents lEuro2 As System.Windows.Forms.Label
    Friend WithEvents lEuro6 As System.Windows.Forms.Label
    Friend WithEvents lEuro5 As System.Windows.Forms.Label
    Friend WithEvents lEuro4 As System.Windows.Forms.Label
    Friend WithEvents lEuro3 As System.Windows.Forms.Label
    Friend WithEvents lbVoce2 As System.Windows.Forms.Label
    Friend WithEvents lbVoce3 As System.Windows.Forms.Label
    Friend WithEvents lbVoce4 As System.Windows.Forms.Label
    Friend WithEvents lbVoce5 As System.Windows.Forms.Label
    Friend WithEvents lbVoce6 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtTotIncasso As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtTotSpese As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents LantaviaTitolo1 As LANTAVIATitolo
    Friend WithEvents LantaviaTastierino1 As LANTAVIATastierino
End Class
