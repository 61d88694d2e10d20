' Holds the state and controls of a Windows Forms dialog for one document line: an item's
' quantity, lot, prices, up to three discounts and VAT rate. The private fields keep the document,
' customer, item, pricing and quantity-format values that the rest of the class reads and writes.
' The constructor builds the designer controls, makes the window full screen through FullScreen,
' and adjusts colours and captions from the global settings gPersonalizzazione and gListinoBase.
' The controls and Lotti are declared here.
Imports System.Data.SqlServerCe
Imports System.ComponentModel

Partial Public Class frmQtaArticolo
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "
    ' gestione del full screen 
    Friend hWndQtaArticolo As IntPtr

    Private pFormCalled As Boolean
    Private pTipoDocumento As String
    Private pNumDoc As Integer
    Private pCliente As Integer
    Private pDocumentoRiga As Integer
    ''' <summary>
    ''' A Char, so it holds exactly one character, unlike the String causal and type fields below.
    ''' </summary>
    Private pCausaleRiga As Char
    Private pArticolo As Integer
    Private pCodArticolo As String
    Private pDesArticolo As String
    Private pLotto As String
    Private pQta As Decimal
    Private pModificaRiga As Boolean
    Private pCampagnaOmaggio As String
    Private pClDocumento As clDocumento
    Private pTipoValorizzazione As String
    Private pGestioneIVA As Boolean
    Private pApplicaCampagneSconti As Boolean
    Private pListino As String
    Private pScontoTesta As Decimal
    ''' <summary>
    ''' Decimal fields start at zero, so this limit stays zero until a value is assigned.
    ''' </summary>
    Private pMaxQuantita As Decimal
    Private pSottoGiacSegnalato As Boolean
    Private pGestioneLotto As Short
    Private pTipoArticolo As String
    Private pPrezzoBase As Decimal
    Private pPrezzoUFF As Decimal
    Private pPrezzoCLI As Decimal
    Private pCampagnaSconto As String
    Private pCausaleSconto1 As String
    Private pCausaleSconto2 As String
    Private pCausaleSconto3 As String
    ''' <summary>
    ''' Each of the three discount slots keeps a causal, a percentage and a type in matching fields,
    ''' numbered 1 to 3 like the cPercSconto text boxes.
    ''' </summary>
    Private pPercSconto1 As Decimal
    Private pPercSconto2 As Decimal
    Private pPercSconto3 As Decimal
    Private pTipoSconto1 As String
    Private pTipoSconto2 As String
    Private pTipoSconto3 As String
    Private pXperY As Boolean
    Private pPrezzoUnitario As Decimal
    Private pPrezzoModificato As Boolean
    Private pScontoModificato As Boolean
    ' True while CalcTot writes the price and discounts: no value typed by the agent.
    Private pScriveCalcTot As Boolean
    Private pAliquotaIVA As Decimal
    Private pPezziPesoConfezione As Decimal
    Private pUnitaConversione As Decimal
    Private pGruppoSconti As String
    ''' <summary>
    ''' Integer and decimal digit counts come in two pairs, one per unit of measure, alongside the
    ''' format strings pFmtQta and pFmtQta2.
    ''' </summary>
    Private pNumInteri As Short
    Private pNumDecimali As Short
    Private pNumInteri2 As Short
    Private pNumDecimali2 As Short
    Private pFmtQta As String
    Private pFmtQta2 As String
    Private pGestioneUM2 As Boolean
    Private pTipoOmaggio As String
    Private pQtaMinCampagnaOmaggio As Decimal
    ''' <summary>
    ''' A separate field from pPrezzoBase, explicitly set to zero.
    ''' </summary>
    Private PrezzoBase As Decimal = 0
    Private pFromScanner As Boolean
    Private pBC As Utility.structureBC
    Private pBarcode As String
    Private pCodiceFornitore As String
    Private pInLoad As Boolean


    Friend Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Capture is turned on only around the FullScreen.GetCapture call and turned off right
        ' after, so the form does not keep holding the mouse once the handle is stored.
        Capture = True
        hWndQtaArticolo = FullScreen.GetCapture()
        Capture = False
        ' Runs after the handle is stored, because InitializeFullScreen takes hWndQtaArticolo as
        ' its argument.
        FullScreen.InitializeFullScreen(hWndQtaArticolo)

        ' The RGB values 255, 255, 192 give the description label a pale yellow background.
        cDesArticolo.BackColor = System.Drawing.Color.FromArgb(255, 255, _
                                 192)
        lPromo.BackColor = System.Drawing.Color.Magenta
        ' Both comparisons are always evaluated because Or does not short-circuit. For these two
        ' values the VAT label, percent sign and field are hidden together. The Else sets them
        ' visible explicitly, so they are shown for every other value.
        If gPersonalizzazione = "VELLAVIA" Or gPersonalizzazione = "BELVOLIA" Then
            lAliquotaIVA.Visible = False
            lPercIVA.Visible = False
            cAliquotaIVA.Visible = False
        Else
            lAliquotaIVA.Visible = True
            lPercIVA.Visible = True
            cAliquotaIVA.Visible = True
        End If
        ' When gListinoBase is 1 the customer-price caption is replaced. Any other value leaves
        ' the caption set by InitializeComponent.
        If gListinoBase = 1 Then
            lPrezzoCLI.Text = "P.base"
        End If
        'Add any initialization after the InitializeComponent() call


    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only passes the call on to the base Form; this override disposes nothing of its own.
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lEuroNetto As System.Windows.Forms.Label
    Friend WithEvents lEuroLordo As System.windows.Forms.Label
    Friend WithEvents LantaviaTastierino1 As DORVALIN.LANTAVIATastierino
    Friend WithEvents LantaviaTitolo1 As DORVALIN.LANTAVIATitolo
    Friend WithEvents cmdDettaglio As System.Windows.Forms.Button
    ''' <summary>
    ''' A list of ArticoliLotti declared beside the cbLotti combo box.
    ''' </summary>
    Private Lotti As List(Of ArticoliLotti)
    Friend WithEvents cbLotti As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' A strTotaliRiga value kept as form state with the other private fields.
    ''' </summary>
    Private pTotaliRiga As strTotaliRiga
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdConferma As System.Windows.Forms.Button
    Friend WithEvents cQuantita As System.Windows.Forms.TextBox
    Friend WithEvents lQuantita As System.Windows.Forms.Label
    Friend WithEvents lAliquotaIVA As System.Windows.Forms.Label
    Friend WithEvents lArticolo As System.Windows.Forms.Label
    Friend WithEvents lDisponibili As System.Windows.Forms.Label
    Friend WithEvents lDisp As System.Windows.Forms.Label
    Friend WithEvents lPercSconto1 As System.Windows.Forms.Label
    Friend WithEvents lPercSconto2 As System.Windows.Forms.Label
    Friend WithEvents lPercSconto3 As System.Windows.Forms.Label
    Friend WithEvents cCodArticolo As System.Windows.Forms.Label
    Friend WithEvents cDesArticolo As System.Windows.Forms.Label
    Friend WithEvents cAliquotaIVA As System.Windows.Forms.Label
    ''' <summary>
    ''' Unlike the other c controls, which are labels, the three discount percentages are text
    ''' boxes, so they can be edited.
    ''' </summary>
    Friend WithEvents cPercSconto1 As System.Windows.Forms.TextBox
    Friend WithEvents cPercSconto2 As System.Windows.Forms.TextBox
    Friend WithEvents cPercSconto3 As System.Windows.Forms.TextBox
    Friend WithEvents cUnitaMisura As System.Windows.Forms.Label
    Friend WithEvents cUnitaMisura2 As System.Windows.Forms.Label
    Friend WithEvents lPercIVA As System.Windows.Forms.Label
    Friend WithEvents lPercSc2 As System.Windows.Forms.Label
    Friend WithEvents lPercSc3 As System.Windows.Forms.Label
    Friend WithEvents lPercSc1 As System.Windows.Forms.Label
#End Region
End Class
