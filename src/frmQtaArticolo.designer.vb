Partial Class frmQtaArticolo
    Inherits System.Windows.Forms.Form

    Friend WithEvents lLotto As System.Windows.Forms.Label
    Friend WithEvents cLotto As System.Windows.Forms.TextBox
    Friend WithEvents lDisp2 As System.Windows.Forms.Label
    Friend WithEvents lQuantita2 As System.Windows.Forms.Label
    Friend WithEvents cQuantita2 As System.Windows.Forms.TextBox
    Friend WithEvents lQtaPrec As System.Windows.Forms.Label
    Friend WithEvents cUMPrec As System.Windows.Forms.Label
    Friend WithEvents cQtaPrec As System.Windows.Forms.TextBox
    Friend WithEvents cPrezzoUnitario As System.Windows.Forms.TextBox
    Friend WithEvents lPrezzoUnitario As System.Windows.Forms.Label
    Friend WithEvents lPromo As System.Windows.Forms.Label
    Friend WithEvents lPrezzoCLI As System.Windows.Forms.Label
    Friend WithEvents cPrezzoCLI As System.Windows.Forms.Label
    Friend WithEvents lValoreNetto As System.Windows.Forms.Label
    Friend WithEvents cValoreNetto As System.Windows.Forms.Label
    Friend WithEvents lValoreLordo As System.Windows.Forms.Label
    Friend WithEvents cValoreLordo As System.Windows.Forms.Label
    Friend WithEvents panelValori As System.Windows.Forms.Panel
    Friend WithEvents lblSegnoPiu As System.Windows.Forms.Label
    Friend WithEvents panelInfo As System.Windows.Forms.Panel
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents lblCausale As System.Windows.Forms.Label
End Class
