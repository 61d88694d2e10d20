' Holds a read-only record of one article lot and a plain structure of row totals, both nested
' inside the form. ArticoliLotti takes all four values in its constructor and exposes them only
' through read-only properties, plus a display string. strTotaliRiga has no behaviour: it groups
' two parallel sets of four Decimal totals, one set prefixed V_ and one prefixed O_.
Option Strict Off
Option Explicit On

Imports System.Data.SqlServerCe
Imports InTheHand.Net
Imports InTheHand.Net.Sockets

Partial Public Class frmQtaArticolo
	Inherits System.Windows.Forms.Form
	
	
    Partial Private Class ArticoliLotti

        ''' <summary>
        ''' Every value is fixed here, because the properties have no setters, so a different lot or
        ''' quantity needs a new instance.
        ''' </summary>
        Public Sub New(ByVal dArticolo As Integer, ByVal dLotto As String, ByVal dDisponibilita As Decimal, ByVal pNuovoLotto As Boolean)
            mArticolo = dArticolo
            mLotto = dLotto
            mDisponibilita = dDisponibilita
            mNuovoLotto = pNuovoLotto
        End Sub

        Public ReadOnly Property lArticolo() As Integer
            Get
                lArticolo = mArticolo
            End Get
        End Property

        Public ReadOnly Property lLotto() As String
            Get
                lLotto = mLotto
            End Get
        End Property

        Public ReadOnly Property lDisponibilita() As Decimal
            Get
                lDisponibilita = mDisponibilita
            End Get
        End Property

        Public ReadOnly Property lNuovoLotto() As Boolean
            Get
                lNuovoLotto = mNuovoLotto
            End Get
        End Property

        ''' <summary>
        ''' Builds the text shown for the lot: the quantity is appended only when it is positive,
        ''' e.g. lot " A12 " with 5 gives "A12 / 5", while 0 or a negative quantity gives just
        ''' "A12". Trim is called on the lot, so a Nothing lot raises NullReferenceException.
        ''' </summary>
        Public ReadOnly Property Descrizione() As String
            Get
                If mDisponibilita > 0 Then
                    Descrizione = mLotto.Trim & " / " & mDisponibilita.ToString
                Else
                    Descrizione = mLotto.Trim
                End If
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Each field defaults to 0 in a new instance; nothing here keeps the V_ and O_ groups
    ''' consistent with each other.
    ''' </summary>
    Private Structure strTotaliRiga
        Public V_Qta As Decimal
        Public V_ImportoNonIvato As Decimal
        Public V_ImponibileIVA As Decimal
        Public V_ImportoIvato As Decimal
        Public O_Qta As Decimal
        Public O_ImportoNonIvato As Decimal
        Public O_ImponibileIVA As Decimal
        Public O_ImportoIvato As Decimal
    End Structure

End Class
