''' <summary>
''' Text box that, while it has focus and the global gScanner flag is set, opens a scanner and turns
''' each completed read into field values. GotFocus clears the previous results and opens the port.
''' The OnDone handler maps the scanner's symbology letter to a type name. DecodificaBarcode then
''' fills Codice, Peso, Lotto, DataScadenza, Fardello and Linea, either by fixed positions or
''' through the nested GS1-128 parser, and moves focus to the next control. LostFocus closes and
''' disposes the scanner, and BarcodeLetto starts True on each read and goes back to False when a
''' code cannot be handled.
''' </summary>
Public Class LANTAVIATextBoxBC
    Inherits System.Windows.Forms.TextBox
    Private mCodice As String
    Public Property Codice() As String
        Get
            Return mCodice
        End Get
        Set(ByVal Value As String)
            mCodice = Value
        End Set
    End Property

    Private mPeso As Decimal
    Public Property Peso() As Decimal
        Get
            Return mPeso
        End Get
        Set(ByVal Value As Decimal)
            mPeso = Value
        End Set
    End Property

    Private mLotto As String
    Public Property Lotto() As String
        Get
            Return mLotto
        End Get
        Set(ByVal Value As String)
            mLotto = Value
        End Set
    End Property

    Private mDataScadenza As String
    Public Property DataScadenza() As String
        Get
            Return mDataScadenza
        End Get
        Set(ByVal Value As String)
            mDataScadenza = Value
        End Set
    End Property

    Private mFardello As String
    Public Property Fardello() As String
        Get
            Return mFardello
        End Get
        Set(ByVal Value As String)
            mFardello = Value
        End Set
    End Property

    Private mLinea As String
    Public Property Linea() As String
        Get
            Return mLinea
        End Get
        Set(ByVal Value As String)
            mLinea = Value
        End Set
    End Property

    ''' <summary>
    ''' Set True when a read completes and back to False when DecodificaBarcode shows a message for
    ''' a code it cannot handle.
    ''' </summary>
    Private mBarcodeLetto As Boolean
    Public Property BarcodeLetto() As Boolean
        Get
            Return mBarcodeLetto
        End Get
        Set(ByVal Value As Boolean)
            mBarcodeLetto = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the value "Articolo" is tested: a COD128 read shorter than 14 characters goes to Codice
    ''' then, and to Lotto otherwise.
    ''' </summary>
    Private mTipoCampo As String = ""
    Public Property TipoCampo() As String
        Get
            Return mTipoCampo
        End Get
        Set(ByVal Value As String)
            mTipoCampo = Value
        End Set
    End Property

    ''' <summary>
    ''' A new instance is created on each GotFocus and disposed on LostFocus; WithEvents wires
    ''' scan_OnDone to whichever instance the field holds.
    ''' </summary>
    Private WithEvents scan As DNWA.BHTCL.Scanner

    Private Sub cTextBoxBC_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        If gScanner Then
            ' Clearing every result before the port opens keeps values from an earlier read from
            ' showing through when the next read fills only some of them, as the COD128 and COD39
            ' branches do.
            mBarcodeLetto = False
            mCodice = ""
            mFardello = ""
            mLotto = ""
            mLinea = ""
            mDataScadenza = ""
            mPeso = 0
            ' Any failure while creating or opening the scanner is swallowed, so the text is still
            ' selected.
            Try
                scan = New DNWA.BHTCL.Scanner
                scan.PortOpen = True
            Catch ex As Exception
                ' PortOpen già settata
            End Try
            ' Selecting all text lets the next read or typed entry replace the old contents.
            MyBase.SelectAll()
        End If
    End Sub

    Private Sub LANTAVIATextBoxBC_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If gScanner Then
        End If
    End Sub

    Private Sub LANTAVIATextBoxBC_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If gScanner Then
        End If
    End Sub

    Private Sub cTextBoxBC_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        If gScanner Then
            ' scan stays Nothing until the first GotFocus with gScanner set; the disposed instance
            ' stays referenced until the next GotFocus replaces it.
            If Not scan Is Nothing Then
                Try
                    scan.PortOpen = False
                    scan.Dispose()
                Catch ex As Exception
                    ' PortOpen già settata
                End Try
            End If
        End If
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Parses a GS1-128 element string when constructed with one. Each recognised application
    ''' identifier at the head of the remaining text is consumed and stored. Dates default to
    ''' 01/01/1900 and numbers to 0, so callers tell an absent field by Year = 1900 or zero, and
    ''' Errore holds a message when a fixed-length identifier is too short.
    ''' </summary>
    Private Class GSI128
        Public SSCC As String = ""
        Public Prodotto As String = ""
        Public Variante As String
        Public Lotto As String = ""
        Public Matricola As String = ""
        ''' <summary>
        ''' Day and month are both 01, so the sentinel parses to the same date whether the culture
        ''' reads day or month first.
        ''' </summary>
        Public DataProduzione As Date = Date.Parse("01/01/1900")
        Public DataConfezionamento As Date = Date.Parse("01/01/1900")
        Public DataScadenza As Date = Date.Parse("01/01/1900")
        Public DataValidita As Date = Date.Parse("01/01/1900")
        Public QuantitaVariabile As Decimal = 0
        Public PesoNetto As Decimal = 0
        Public PesoLordo As Decimal = 0
        Public LunghezzaMetri As Decimal = 0
        Public Superficie As Decimal = 0
        Public Volume As Decimal = 0
        Public UnitaCommerciali As Integer = 0
        Private mBarcode As String = ""
        Private mBarcodeOriginale As String = ""
        Public Errore As String = ""

        Public Sub New()
            'Costruttore
        End Sub

        ''' <summary>
        ''' Decoding runs here, so every field is final once New returns; the parameterless
        ''' constructor leaves all defaults.
        ''' </summary>
        Public Sub New(ByVal pBarcode As String)
            mBarcode = pBarcode
            mBarcodeOriginale = pBarcode
            DecodificaGSI128()
        End Sub

        ''' <summary>
        ''' Works on mBarcode in place: a matched identifier and its data are removed and the method
        ''' calls itself to read what follows. Because mBarcode is a field, after a recursive call
        ''' returns this frame goes on testing the later identifiers against whatever text is left.
        ''' Example: "0104012345678901" &amp; "15251231" gives Prodotto = "4012345678901", then the
        ''' 8 remaining characters give DataScadenza from "31/12/25".
        ''' </summary>
        Private Sub DecodificaGSI128()
            ' A leading group separator character, Chr(29), is dropped so the string starts at the
            ' first identifier.
            If mBarcode.StartsWith(Chr(29)) Then
                mBarcode = mBarcode.Remove(0, 1)
            End If
            ' SSCC (Serial Shipping Container Code)
            If mBarcode.StartsWith("00") Then
                ' SSCC takes the 18 characters after 00, and the whole 20-character element is
                ' removed.
                If mBarcode.Length >= 20 Then
                    SSCC = mBarcode.Substring(2, 18)
                    mBarcode = mBarcode.Remove(0, 20)
                    DecodificaGSI128()
                Else
                    Errore = "Prefisso 00 non seguito da 18 caratteri"
                    Exit Sub
                End If
            End If
            ' GTIN/Trade Item Number
            If mBarcode.StartsWith("01") Then
                If mBarcode.Length >= 16 Then
                    ' The 14-digit field starts at index 2; Substring(3, 13) keeps its last 13
                    ' digits, and Remove drops all 16 characters.
                    Prodotto = mBarcode.Substring(3, 13)
                    mBarcode = mBarcode.Remove(0, 16)
                    DecodificaGSI128()
                Else
                    Errore = "Prefisso 01 non seguito da 14 caratteri"
                    Exit Sub
                End If
            End If
            ' CONTENT
            If mBarcode.StartsWith("02") Then
                If mBarcode.Length >= 16 Then
                    ' Identifier 02 is stored in the same Prodotto field as 01, so when both
                    ' appear the later one is kept.
                    Prodotto = mBarcode.Substring(3, 13)
                    mBarcode = mBarcode.Remove(0, 16)
                    DecodificaGSI128()
                Else
                    Errore = "Prefisso 02 non seguito da 14 caratteri"
                    Exit Sub
                End If
            End If
            ' VARIANT
            If mBarcode.StartsWith("20") Then
                If mBarcode.Length >= 4 Then
                    Variante = mBarcode.Substring(2, 2)
                    mBarcode = mBarcode.Remove(0, 4)
                    DecodificaGSI128()
                Else
                    Errore = "Prefisso 20 non seguito da 2 caratteri"
                    Exit Sub
                End If
            End If
            ' Data Produzione
            If mBarcode.StartsWith("11") Then
                If mBarcode.Length >= 8 Then
                    ' The six digits are YYMMDD; they are reordered into a day/month/year string
                    ' and parsed with the current culture, e.g. "11240315" gives "15/03/24".
                    DataProduzione = Date.Parse(mBarcode.Substring(6, 2) & "/" & mBarcode.Substring(4, 2) & "/" & mBarcode.Substring(2, 2))
                    mBarcode = mBarcode.Remove(0, 8)
                    DecodificaGSI128()
                Else
                    Errore = "Prefisso 11 non seguito da 6 caratteri"
                    Exit Sub
                End If
            End If
            ' Data Confezionamento
            If mBarcode.StartsWith("13") Then
                If mBarcode.Length >= 8 Then
                    DataConfezionamento = Date.Parse(mBarcode.Substring(6, 2) & "/" & mBarcode.Substring(4, 2) & "/" & mBarcode.Substring(2, 2))
                    mBarcode = mBarcode.Remove(0, 8)
                    DecodificaGSI128()
                Else
                    Errore = "Prefisso 13 non seguito da 6 caratteri"
                    Exit Sub
                End If
            End If
            ' Data scadenza
            If mBarcode.StartsWith("15") Then
                ' When the expiry is all that is left, mBarcode is neither shortened nor decoded
                ' further.
                If mBarcode.Length = 8 Then
                    'Controllo della data, diversa da formato standard "00/00/15" MM/DD/YY
                    DataScadenza = Date.Parse(mBarcode.Substring(6, 2) & "/" & mBarcode.Substring(4, 2) & "/" & mBarcode.Substring(2, 2))
                ElseIf mBarcode.Length >= 8 Then
                    ' With more data after the date, the eight characters are removed and decoding
                    ' continues.
                    DataScadenza = Date.Parse(mBarcode.Substring(6, 2) & "/" & mBarcode.Substring(4, 2) & "/" & mBarcode.Substring(2, 2))
                    mBarcode = mBarcode.Remove(0, 8)
                    DecodificaGSI128()
                Else
                    Errore = "Prefisso 15 non seguito da 6 caratteri"
                    Exit Sub
                End If
            End If
            ' Data di Validità
            If mBarcode.StartsWith("17") Then
                If mBarcode.Length >= 8 Then
                    ' Identifier 17 goes to DataValidita; the EAN128 branch of DecodificaBarcode
                    ' uses it when no identifier 15 was read.
                    DataValidita = Date.Parse(mBarcode.Substring(6, 2) & "/" & mBarcode.Substring(4, 2) & "/" & mBarcode.Substring(2, 2))
                    mBarcode = mBarcode.Remove(0, 8)
                    DecodificaGSI128()
                Else
                    Errore = "Prefisso 17 non seguito da 6 caratteri"
                    Exit Sub
                End If
            End If
            'Peso Netto Chilogrammi
            If mBarcode.StartsWith("310") Then
                Dim StrInt As String = ""
                Dim Div As Integer = 0
                If mBarcode.Length >= 10 Then
                    ' The fourth digit gives the number of decimals: "3102001250" gives Div = 100
                    ' and PesoNetto = 1250 / 100 = 12.5.
                    Div = Convert.ToInt32(System.Math.Pow(10, Convert.ToDouble(mBarcode.Substring(3, 1))))
                    StrInt = mBarcode.Substring(4, 6)
                    PesoNetto = Convert.ToDecimal(StrInt) / Div
                    mBarcode = mBarcode.Remove(0, 10)
                    DecodificaGSI128()
                Else
                    Errore = "Prefisso 310 non seguito da 6 caratteri"
                    Exit Sub
                End If
            End If
            'Lunghezza metri
            If mBarcode.StartsWith("311") Then
                Dim StrInt As String = ""
                Dim Div As Integer = 0
                If mBarcode.Length >= 10 Then
                    ' Same decimal rule as 310x, stored in LunghezzaMetri.
                    Div = Convert.ToInt32(System.Math.Pow(10, Convert.ToDouble(mBarcode.Substring(3, 1))))
                    StrInt = mBarcode.Substring(4, 6)
                    LunghezzaMetri = Convert.ToDecimal(StrInt) / Div
                    mBarcode = mBarcode.Remove(0, 10)
                    DecodificaGSI128()
                Else
                    Errore = "Prefisso 311 non seguito da 6 caratteri"
                    Exit Sub
                End If
            End If
            'Superficie Quadrata
            If mBarcode.StartsWith("314") Then
                Dim StrInt As String = ""
                Dim Div As Integer = 0
                If mBarcode.Length >= 10 Then
                    ' Same decimal rule as 310x, stored in Superficie.
                    Div = Convert.ToInt32(System.Math.Pow(10, Convert.ToDouble(mBarcode.Substring(3, 1))))
                    StrInt = mBarcode.Substring(4, 6)
                    Superficie = Convert.ToDecimal(StrInt) / Div
                    mBarcode = mBarcode.Remove(0, 10)
                    DecodificaGSI128()
                Else
                    Errore = "Prefisso 314 non seguito da 6 caratteri"
                    Exit Sub
                End If
            End If
            'Volume
            If mBarcode.StartsWith("315") Then
                Dim StrInt As String = ""
                Dim Div As Integer = 0
                If mBarcode.Length >= 10 Then
                    ' Same decimal rule as 310x, stored in Volume.
                    Div = Convert.ToInt32(System.Math.Pow(10, Convert.ToDouble(mBarcode.Substring(3, 1))))
                    StrInt = mBarcode.Substring(4, 6)
                    Volume = Convert.ToDecimal(StrInt) / Div
                    mBarcode = mBarcode.Remove(0, 10)
                    DecodificaGSI128()
                Else
                    Errore = "Prefisso 315 non seguito da 6 caratteri"
                    Exit Sub
                End If
            End If
            'Peso Lordo Chilogrammi
            If mBarcode.StartsWith("330") Then
                ' The gross weight is kept apart in PesoLordo; it stands for the net weight
                ' only when no 310x was read.
                Dim StrInt As String = ""
                Dim Div As Integer = 0
                If mBarcode.Length >= 10 Then
                    Div = Convert.ToInt32(System.Math.Pow(10, Convert.ToDouble(mBarcode.Substring(3, 1))))
                    StrInt = mBarcode.Substring(4, 6)
                    PesoLordo = Convert.ToDecimal(StrInt) / Div
                    If PesoNetto = 0 Then PesoNetto = PesoLordo
                    mBarcode = mBarcode.Remove(0, 10)
                    DecodificaGSI128()
                Else
                    Errore = "Prefisso 330 non seguito da 6 caratteri"
                    Exit Sub
                End If
            End If
            ' Numero LOTTO
            If mBarcode.StartsWith("10") Then
                If mBarcode.Length >= 2 Then
                    Dim BarcodeChr As Char() = mBarcode.ToCharArray()
                    ' Variable-length fields end at the next group separator; without one the
                    ' field runs to the end of the string. Example: "10ABC" & Chr(29) & "21X"
                    ' gives GS = 5 and Lotto = "ABC", and Remove(0, 6) leaves "21X" for the next
                    ' call.
                    Dim GS As Integer = Array.IndexOf(BarcodeChr, Chr(29), 0, BarcodeChr.Length)
                    If GS > -1 Then
                        Lotto = mBarcode.Substring(2, GS - 2)
                        mBarcode = mBarcode.Remove(0, GS + 1)
                        DecodificaGSI128()
                    ElseIf mBarcode.Length = 15 Then
                        Lotto = mBarcode.Substring(2, 8)
                        mBarcode = ""
                    Else
                        Lotto = mBarcode.Substring(2)
                        mBarcode = ""
                    End If
                Else
                    Errore = "Prefisso 10 non seguito da caratteri corretti"
                    Exit Sub
                End If
            End If
            ' Numero di serie Prodotto
            If mBarcode.StartsWith("21") Then
                If mBarcode.Length >= 2 Then
                    Dim BarcodeChr As Char() = mBarcode.ToCharArray()
                    Dim GS As Integer = Array.IndexOf(BarcodeChr, Chr(29), 0, BarcodeChr.Length)
                    If GS > -1 Then
                        Matricola = mBarcode.Substring(2, GS - 2)
                        mBarcode = mBarcode.Remove(0, GS + 1)
                        DecodificaGSI128()
                    Else
                        Matricola = mBarcode.Substring(2)
                        mBarcode = ""
                    End If
                Else
                    Errore = "Prefisso 21 non seguito da caratteri corretti"
                    Exit Sub
                End If
            End If
            'Quantità Variabile Prodotta
            If mBarcode.StartsWith("30") Then
                If mBarcode.Length >= 2 Then
                    Dim BarcodeChr As Char() = mBarcode.ToCharArray()
                    Dim GS As Integer = Array.IndexOf(BarcodeChr, Chr(29), 0, BarcodeChr.Length)
                    If GS > -1 Then
                        ' The quantity is read as an Int32 and stored in a Decimal; non-digit text
                        ' makes Convert.ToInt32 throw, and nothing in this class catches it.
                        QuantitaVariabile = Convert.ToInt32(mBarcode.Substring(2, GS - 2))
                        mBarcode = mBarcode.Remove(0, GS + 1)
                        DecodificaGSI128()
                    Else
                        QuantitaVariabile = Convert.ToInt32(mBarcode.Substring(2))
                        mBarcode = ""
                    End If
                Else
                    Errore = "Prefisso 30 non seguito da caratteri corretti"
                    Exit Sub
                End If
            End If

            ' Unità commerciali contenute
            If mBarcode.StartsWith("37") Then
                If mBarcode.Length >= 2 Then
                    Dim BarcodeChr As Char() = mBarcode.ToCharArray()
                    Dim GS As Integer = Array.IndexOf(BarcodeChr, Chr(29), 0, BarcodeChr.Length)
                    If GS > -1 Then
                        UnitaCommerciali = Convert.ToInt32(mBarcode.Substring(2, GS - 2))
                        mBarcode = mBarcode.Remove(0, GS + 1)
                        DecodificaGSI128()
                    Else
                        UnitaCommerciali = Convert.ToInt32(mBarcode.Substring(2))
                        mBarcode = ""
                    End If
                Else
                    Errore = "Prefisso 37 non seguito da caratteri corretti"
                End If
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Fills the control's fields from one read. The layout is chosen by the type name and, within
    ''' COD128, COD39 and EAN128, by length, and fields a branch does not set keep the values
    ''' GotFocus cleared. Whatever branch runs, including one that shows a message, focus moves on
    ''' to the next control at the end.
    ''' </summary>
    Private Sub DecodificaBarcode(ByVal Lettura As String, ByVal TipoBarcode As String)
        ' Forzatura informativa tipo barcode
        Select Case TipoBarcode
            Case "EAN13"
                ' EAN-13 codes starting with 2 carry a weight: digits 1-6 are the code and digits
                ' 7-11 the weight in thousandths. For example, "2123456012345" gives Codice
                ' "123456" and Peso 1234 / 1000 = 1.234, and only the code is shown in Text.
                If Lettura.StartsWith("2") Then
                    mCodice = Lettura.Substring(1, 6)
                    mPeso = CDec(Lettura.Substring(7, 5)) / 1000
                    Me.Text = mCodice
                Else
                    mCodice = Lettura
                    mPeso = 0
                    Me.Text = Lettura
                End If
                mLotto = ""
                mDataScadenza = ""
            Case "EAN8"
                mCodice = Lettura
                mPeso = 0
                Me.Text = Lettura
                mLotto = ""
                mDataScadenza = ""
            Case "COD128"
                ' Lettura Batch Aggregazione
                If Lettura.Length < 14 Then
                    If mTipoCampo = "Articolo" Then
                        mCodice = Lettura
                    Else
                        mCodice = ""
                        mLotto = Lettura
                    End If
                    ' Lettura GS1-128
                ElseIf Lettura.Length = 14 Then
                    ' A 14-character code is parsed as GS1, but only its lot and expiry are
                    ' copied; Codice and Peso keep their cleared values.
                    Dim GSI128 As New GSI128(Lettura)
                    ' Errore > "" holds for any non-empty message; Exit Select skips the copying
                    ' but not the focus move after the Select.
                    If GSI128.Errore > "" Then
                        MessageBox.Show("Tipo di barcode non gestito: " & TipoBarcode & " Caratteri: " & Lettura.Length & " " & GSI128.Errore, "Attenzione")
                        mBarcodeLetto = False
                        Exit Select
                    End If
                    mLotto = GSI128.Lotto
                    If GSI128.DataScadenza.Year <> 1900 Then
                        mDataScadenza = GSI128.DataScadenza.ToShortDateString
                    End If
                    ' Lettura Fardello
                ElseIf Lettura.Length = 20 Then
                    mCodice = Lettura.Substring(0, 6)        'Codice prodotto
                    mFardello = Lettura.Substring(10, 5)     'Numero seriale
                    mLinea = Lettura.Substring(15, 1)        'Numero linea
                    mLotto = Lettura.Substring(16, 4)        'Numero del Giorno in cui è avvenuto il lotto
                    ' Lettura GS1-128
                ElseIf Lettura.Length > 20 Then
                    Dim GSI128 As New GSI128(Lettura)
                    If GSI128.Errore > "" Then
                        MessageBox.Show("Tipo di barcode non gestito: " & TipoBarcode & " Caratteri: " & Lettura.Length & " " & GSI128.Errore, "Attenzione")
                        mBarcodeLetto = False
                        Exit Select
                    End If
                    mCodice = GSI128.Prodotto
                    mLotto = GSI128.Lotto
                    If GSI128.DataScadenza.Year <> 1900 Then
                        mDataScadenza = GSI128.DataScadenza.ToShortDateString
                    End If
                    ' PesoNetto already holds the gross weight when the code carried only 330x.
                    mPeso = GSI128.PesoNetto
                Else
                    ' Lengths 15 to 19 end up here.
                    MessageBox.Show("Tipo di barcode non gestito: " & TipoBarcode & " Caratteri: " & Lettura.Length, "Attenzione")
                    mBarcodeLetto = False
                End If
            Case "COD39"
                ' A 28-character code is cut by fixed positions: weight digits 18-22 are divided
                ' by ten to the power of digit 23, so "01250" with "2" gives 12.5. A 14-character
                ' code gives the 13 characters after the first. Any other length leaves every
                ' field as cleared and shows no message.
                If Lettura.Length = 28 Then
                    mCodice = Lettura.Substring(1, 4)       'Codice prodotto
                    mFardello = Lettura.Substring(14, 4)    'Numero seriale
                    mLotto = Lettura.Substring(8, 6)        'Numero del Giorno in cui è avvenuto il lotto
                    mPeso = Convert.ToDecimal(Lettura.Substring(18, 5)) 'Peso netto articolo
                    mPeso = mPeso / Convert.ToInt32(Math.Pow(10, Convert.ToInt16(Lettura.Substring(23, 1)))) 'Posizione decimali
                ElseIf Lettura.Length = 14 Then
                    mCodice = Lettura.Substring(1, 13)       'Codice prodotto
                End If
            Case "EAN128"
                ' A 13-character read is taken as a plain code; anything else goes through the GS1
                ' parser, where an identifier-15 expiry is preferred over identifier 17.
                If Lettura.Length = 13 Then
                    mCodice = Lettura
                    mPeso = 0
                    Me.Text = Lettura
                Else
                    Dim GSI128 As New GSI128(Lettura)
                    If GSI128.Errore > "" Then
                        MessageBox.Show("Tipo di barcode non gestito: " & TipoBarcode & " Caratteri: " & Lettura.Length & " " & GSI128.Errore, "Attenzione")
                        mBarcodeLetto = False
                        Exit Select
                    End If
                    mCodice = GSI128.Prodotto
                    mLotto = GSI128.Lotto
                    If GSI128.DataScadenza.Year <> 1900 Then
                        mDataScadenza = GSI128.DataScadenza.ToShortDateString
                    ElseIf GSI128.DataValidita.Year <> 1900 Then
                        mDataScadenza = GSI128.DataValidita.ToShortDateString
                    End If
                    mPeso = GSI128.PesoNetto
                End If
            Case Else
                MessageBox.Show("Tipo di barcode non gestito: " & TipoBarcode, "Attenzione")
                mBarcodeLetto = False
        End Select
        ' Moving focus forward also raises LostFocus, which closes and disposes the scanner;
        ' Me.Parent must be set, as it is used without a check.
        Me.Parent.SelectNextControl(Me, True, True, True, True)
    End Sub

    Private Sub scan_OnDone(ByVal sender As Object, ByVal e As System.EventArgs) Handles scan.OnDone
        Dim LetturaBarcode As String
        Dim TipoBarcode As String = ""

        ' Set before decoding so DecodificaBarcode can turn it back to False when it rejects the
        ' read.
        mBarcodeLetto = True
        LetturaBarcode = scan.Input(-1)
        ' An unmapped letter leaves TipoBarcode empty, which DecodificaBarcode reports through its
        ' Case Else message.
        Select Case scan.LastType
            Case "A"c
                TipoBarcode = "EAN13"
            Case "B"c
                TipoBarcode = "EAN8"
            Case "K"c
                TipoBarcode = "COD128"
            Case "I"c
                TipoBarcode = "COD39"
            Case "W"c
                TipoBarcode = "EAN128"
        End Select
        DecodificaBarcode(LetturaBarcode, TipoBarcode)
    End Sub

End Class
