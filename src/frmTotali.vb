' Shows one customer's details and purchase totals in a read-only form. The caller sets Cliente,
' NumDoc and TotDoc, then calls LoadMe. LoadMe reads the customer row from the SQL CE connection
' gConn. It then sums the other document headers held in the shared DataSet gDS, keeping returns
' apart from everything else. The form closes from the exit button, or from Escape or Enter when
' gTastiera is set.
Imports System.Data.SqlServerCe

Public Class frmTotali

#Region " Windows Form Designer generated code "

    'Richiesto da Progettazione Windows Form
    'Non modificare la procedura qui sotto con l'Editor di codice

    Friend Sub New()
        MyBase.New()

        'TOGLIE LO SFONDO ROSA DEI CONTROLLI DISABILITATI
        'NET DOES NOT SUPPORT DISABLEDCOLOR SO WE HAVE TO
        'CHANGE THE COLOR OF ALL DISABLE CONTROL
        'ITSELF...SIC.
        InitializeComponent()
        ' This must run after InitializeComponent, because the text boxes are only created there.
        Me.cCodice.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cRagioneSociale1.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cIndirizzo.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cLocalita.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cProvincia.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)

    End Sub

#End Region

    ''' <summary>
    ''' Inputs to LoadMe: the customer key used in the query, the document to leave out of the
    ''' totals, and that document's own total, where 0 means there is none.
    ''' </summary>
    Private pCliente As Integer
    Private pNumDoc As Integer
    Private pTotDoc As Double

    Friend Property Cliente() As Integer
        Get
            Cliente = pCliente
        End Get

        Set(ByVal Value As Integer)
            pCliente = Value
        End Set
    End Property

    Friend Property NumDoc() As Integer
        Get
            NumDoc = pNumDoc
        End Get

        Set(ByVal Value As Integer)
            pNumDoc = Value
        End Set
    End Property

    Friend Property TotDoc() As Double
        Get
            TotDoc = pTotDoc
        End Get

        Set(ByVal Value As Double)
            pTotDoc = Value
        End Set
    End Property

    Private Sub frmTotali_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    Private Sub frmTotali_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' DoEvents lets pending messages run before the instance is published in formTotali.
        cApp.PosizionaControlliCE(Me, "", False)
        Application.DoEvents()
        formTotali = Me
    End Sub

    ''' <summary>
    ''' Must be called after the three properties are set, since it only reads the backing fields.
    ''' The form stays disabled while the query and the summing run.
    ''' </summary>
    Friend Sub LoadMe()
        Dim tmpCmd As SqlCeCommand
        Dim tmpRDR As SqlCeDataReader
        tmpCmd = gConn.CreateCommand
        Me.Enabled = False
        Application.DoEvents()
        tmpCmd.CommandText = "SELECT Codice, RagioneSociale1, Indirizzo, Localita, Comune, " & _
                             "Provincia, SaldoContabile, FatturatoAnnoPrec, FatturatoAnnoCorr, " & _
                             "QtaAnnoPrec, QtaAnnoCorr " & _
                             "FROM Clienti, ClientiAltro " & _
                             "WHERE Clienti.Cliente = ClientiAltro.Cliente " & _
                             "AND Clienti.Cliente = " & pCliente
        tmpCmd.CommandType = CommandType.Text
        tmpRDR = tmpCmd.ExecuteReader

        ' Only the first row returned is used. If no row matches the customer, or the ClientiAltro
        ' row is missing, every field is blanked so nothing from an earlier customer is left on
        ' screen.
        If tmpRDR.Read Then
            cCodice.Text = ChkNull(tmpRDR.Item("Codice"), "")
            cRagioneSociale1.Text = ChkNull(tmpRDR.Item("RagioneSociale1"), "")
            cIndirizzo.Text = ChkNull(tmpRDR.Item("Indirizzo"), "")
            cLocalita.Text = ChkNull(tmpRDR.Item("Localita"), "")
            cProvincia.Text = ChkNull(tmpRDR.Item("Provincia"), "")
            cSaldo.Text = ChkNull(tmpRDR.Item("SaldoContabile"), "")
            cQAC.Text = ChkNull(tmpRDR.Item("QtaAnnoCorr"), "")
            cQAP.Text = ChkNull(tmpRDR.Item("QtaAnnoPrec"), "")
            cFAC.Text = ChkNull(tmpRDR.Item("FatturatoAnnoCorr"), "")
            cFAP.Text = ChkNull(tmpRDR.Item("FatturatoAnnoPrec"), "")
        Else
            cCodice.Text = ""
            cRagioneSociale1.Text = ""
            cIndirizzo.Text = ""
            cLocalita.Text = ""
            cProvincia.Text = ""
            cSaldo.Text = ""
            cQAC.Text = ""
            cQAP.Text = ""
            cFAC.Text = ""
            cFAP.Text = ""
        End If

        tmpRDR.Close()
        tmpCmd.Dispose()

        ' A zero total hides the current-document fields, and the purchase label then covers all
        ' documents. For example, TotDoc = 150 shows 150 as currency and relabels the sum as other
        ' documents.
        If pTotDoc = 0 Then
            lTotDocumento.Visible = False
            cTotDocumento.Visible = False
            cTotDocumento.Text = ""
            lTotAcquistato.Text = "Valore Documenti"
        Else
            lTotDocumento.Visible = True
            cTotDocumento.Visible = True
            cTotDocumento.Text = pTotDoc.ToString("C")
            lTotAcquistato.Text = "Valore Altri Documenti"
        End If

        Dim j As Integer
        Dim TotaleParziale As Decimal = 0
        Dim TotaleResiParziale As Decimal = 0
        ' Worked example: document 5 is NumDoc and is skipped, document 6 of type F totals 100,
        ' and document 7 of type "R " totals 20. This gives a purchased total of 100 and a returns
        ' total of 20, because TipoDocumento is trimmed before the comparison.
        For j = 0 To gDS.Tables("DocumentiTeste").Rows.Count - 1
            ' A row whose key, type or total cannot be converted, such as a DBNull, raises an
            ' exception that is swallowed here. That row then adds nothing.
            Try
                If Convert.ToInt32(gDS.Tables("DocumentiTeste").Rows(j)("DocumentoTesta")) <> pNumDoc Then
                    If Trim(Convert.ToString(gDS.Tables("DocumentiTeste").Rows(j)("TipoDocumento"))) = ("R") Then
                        TotaleResiParziale = TotaleResiParziale + Convert.ToDecimal(gDS.Tables("DocumentiTeste").Rows(j)("TotaleLordoDocumento"))
                    Else
                        TotaleParziale = TotaleParziale + Convert.ToDecimal(gDS.Tables("DocumentiTeste").Rows(j)("TotaleLordoDocumento"))
                    End If

                End If
            Catch
            End Try
        Next

        ' The "C" format uses the current culture's currency symbol and decimals.
        cTotAcquistato.Text = TotaleParziale.ToString("C")
        cTotResi.Text = TotaleResiParziale.ToString("C")

        Me.Enabled = True

    End Sub

    Private Sub CloseMe()
        Me.Close()
    End Sub

    Private Sub frmTotali_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        TastoPremuto(e)
    End Sub

    ''' <summary>
    ''' Does nothing unless gTastiera is set. Asc yields character codes 27 and 13, which are equal
    ''' to Keys.Escape and Keys.Enter, so both keys close the form.
    ''' </summary>
    Private Sub TastoPremuto(ByRef e As System.Windows.Forms.KeyPressEventArgs)
        If gTastiera = False Then Exit Sub
        Select Case Asc(e.KeyChar)
            Case Is = Keys.Escape
                e.Handled = True
                Me.Close()
            Case Is = Keys.Enter
                e.Handled = True
                CloseMe()
        End Select
    End Sub

    Private Sub cmdEsci_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEsci.Click
        CloseMe()
    End Sub

    ''' <summary>
    ''' Every key press refreshes the keyboard information, just as the Activated handler does.
    ''' </summary>
    Private Sub frmTotali_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        cApp.InfoTastiera(LantaviaTitolo1)
    End Sub
End Class
