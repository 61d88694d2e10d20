' Handles quantity entry for an article on a form: it copies an article under a new number, looks
' up an existing document row when the lot changes, matches a scanned barcode to the current
' article, and validates the typed quantities. The form fields are the shared state: pArticolo,
' pCodArticolo, pGestioneLotto, pQta, pCausaleRiga and pDocumentoRiga, together with the global
' dataset gDS and the connection gConn. CheckLotto fills cQtaPrec and cQuantita. ChkQta later adds
' those two boxes together and hands the total to CheckGiacenza, so the lot lookup has to run
' before validation for the previous quantity to be counted.
#Region "Imports"

Imports System.Data.SqlServerCe
Imports System.Globalization

#End Region

Partial Public Class frmQtaArticolo
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#Region "Dichiarazioni"

#End Region


#End Region

#Region "Proprieta'"

#End Region

#Region "Metodi"

#Region " InserisciNuovoArticolo"

    ''' <summary>
    ''' Gives the copy the number MAX(Articolo) + 1 and clones the Articoli row identified by the
    ''' Articolo field. It then adds a zeroed Progressivi row for the lot in cbLotti and clones the
    ''' Listini and Sconti rows of the source article. Each statement has its own Try, so a failing
    ''' step shows its message and the following steps still run. The function returns the new
    ''' number, or 0 when the MAX query itself failed.
    ''' </summary>
    Private Function InserisciNuovoArticolo() As Integer
        Dim lRst As SqlCeCommand
        Dim NewArticolo As Integer = 0

        ' One command object is reused for every statement below and disposed only at the end.
        lRst = New SqlCeCommand

        Dim sql As String = "SELECT MAX(Articolo) AS Progessivo FROM Articoli"
        lRst.Connection = gConn
        lRst.CommandText = sql

        Try
            Dim dim_iniziale As Object = lRst.ExecuteScalar()
            Dim line As Object = dim_iniziale
            ' MAX over an empty table returns DBNull, which IsNumeric rejects, so the first
            ' article gets 1. If the current maximum is 41, the copy gets 42.
            If IsNumeric(line) Then
                NewArticolo = CInt(line) + 1
            Else
                NewArticolo = 1
            End If
        Catch lException As Exception
            MessageBox.Show(lException.Message)
            NewArticolo = 0
        End Try

        ' INSERT ... SELECT copies every listed column from the source row and replaces only the
        ' key with NewArticolo. Both numbers are concatenated straight into the SQL text.
        sql = "INSERT INTO Articoli " & _
                "(Articolo, Annullato, Codice, Descrizione, TipoArticolo, CategoriaArticolo1,CategoriaArticolo2,CategoriaArticolo3,CategoriaArticolo4,ClasseScontoArticolo, UnitaMisura, NumDecimali, UnitaMisura2, NumDecimali2, QtaProposta, PezziPesoConfezione, UnitaConversione, AliquotaIVA, CodiceIVA, " & _
                "GestioneLotto, Messaggio, Barcode, PrezzoLordo, PrezzoNetto, PrezzoPubblico, PrezzoUVE, CampagnaSconto, CausaleSconto1, " & _
                "PercSconto1, CausaleSconto2, PercSconto2, CausaleSconto3, PercSconto3, PrezzoUFF1, PrezzoUFF2, PrezzoUFF3, PrezzoUFF4, PrezzoUFF5, " & _
                "GruppoSconti, CodiceFornitore, Peso, CausaliPermesse) " & _
                " SELECT " & NewArticolo & ", Annullato, Codice, Descrizione, TipoArticolo, CategoriaArticolo1,CategoriaArticolo2,CategoriaArticolo3,CategoriaArticolo4,ClasseScontoArticolo, UnitaMisura, NumDecimali, UnitaMisura2, NumDecimali2, QtaProposta, PezziPesoConfezione, UnitaConversione, AliquotaIVA, CodiceIVA, " & _
                "GestioneLotto, Messaggio, Barcode, PrezzoLordo, PrezzoNetto, PrezzoPubblico, PrezzoUVE, CampagnaSconto, CausaleSconto1, " & _
                "PercSconto1, CausaleSconto2, PercSconto2, CausaleSconto3, PercSconto3, PrezzoUFF1, PrezzoUFF2, PrezzoUFF3, PrezzoUFF4, PrezzoUFF5, " & _
                "GruppoSconti, CodiceFornitore, Peso, CausaliPermesse " & _
                "FROM Articoli " & _
                "WHERE Articolo=" & Articolo

        lRst.CommandText = sql

        Try
            lRst.ExecuteNonQuery()
        Catch lException As Exception
            MessageBox.Show(lException.Message)
        End Try

        ' The lot is bound as a parameter, and all nine quantity counters of the new progressive
        ' start at zero.
        sql = "INSERT INTO Progressivi " & _
                "(Articolo, Lotto, QtaIniziale, QtaDisponibile, QtaCarico, QtaRiordino, CaricatoProgressivo, QtaMovMercePositiva, QtaMovMerceNegativa, QtaInventarioPositiva, QtaInventarioNegativa) " & _
                "VALUES (" & _
                NewArticolo & ", @Lotto, 0, 0, 0, 0, 0, 0, 0, 0, 0)"

        lRst.CommandText = sql
        lRst.Parameters.Clear()
        lRst.Parameters.AddWithValue("@Lotto", cbLotti.Text)

        Try
            lRst.ExecuteNonQuery()
        Catch lException As Exception
            MessageBox.Show(lException.Message)
        End Try

        ' Clearing here leaves no stale @Lotto parameter on the shared command for the remaining
        ' statements, which have no placeholders.
        lRst.Parameters.Clear()

        sql = "INSERT INTO Listini " & _
                    "(Listino, Descrizione, Annullato, Articolo, PrezzoNetto, CausaleSconto1, CausaleSconto2, " & _
                    "CausaleSconto3, PercSconto1, PercSconto2, PercSconto3, DataInizioTesta, DataFineTesta, " & _
                    "DataInizioRiga, ListinoVincolante, FlagPrezzoNetto) " & _
                    "SELECT Listino, Descrizione, Annullato, " & NewArticolo & ", PrezzoNetto, CausaleSconto1, CausaleSconto2, " & _
                    "CausaleSconto3, PercSconto1, PercSconto2, PercSconto3, DataInizioTesta, DataFineTesta, " & _
                    "DataInizioRiga, ListinoVincolante, FlagPrezzoNetto " & _
                    "FROM Listini " & _
                    "WHERE Articolo = " & Articolo

        lRst.CommandText = sql

        Try
            lRst.ExecuteNonQuery()
        Catch lException As Exception
            MessageBox.Show(lException.Message)
        End Try

        ' Discounts are keyed by IdArticolo rather than Articolo, so the copy replaces that column
        ' with the new number.
        sql = "INSERT INTO Sconti " & _
                    "(Annullato, IdCliente, IdArticolo, ClasseScontoCliente, ClasseScontoArticolo, Promozione, DaQuantita, AQuantita, PercSconto1, PercSconto2, " & _
                    "PercSconto3, PercSconto4, PercSconto5, PercSconto6, ScontoValore) " & _
                    "SELECT Annullato, IdCliente, " & NewArticolo & ", ClasseScontoCliente, ClasseScontoArticolo, Promozione, DaQuantita, AQuantita, PercSconto1, PercSconto2, " & _
                    "PercSconto3, PercSconto4, PercSconto5, PercSconto6, ScontoValore " & _
                    "FROM Sconti " & _
                    "WHERE IdArticolo = " & Articolo

        lRst.CommandText = sql

        Try
            lRst.ExecuteNonQuery()
        Catch lException As Exception
            MessageBox.Show(lException.Message)
        End Try

        lRst.Dispose()

        Return NewArticolo

    End Function

#End Region

#Region " CloseMe"

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        CloseMe(True)

    End Sub

#End Region

#Region " cLotto_TextChanged"

    Private Sub cLotto_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cLotto.TextChanged

        ' The lookup is skipped while the form is loading or when the text came from the scanner.
        If pInLoad Or pFromScanner Then Return

        CheckLotto()

    End Sub

#End Region

#Region " CheckLotto"

    ''' <summary>
    ''' Runs only when lots are managed (pGestioneLotto = 1) and the form was opened from a document
    ''' (pTipoDocumento not empty). It searches the in-memory DocumentiRighe for a row with the same
    ''' document, article, lot and row type. From that result it sets pDocumentoRiga, the previous
    ''' and proposed quantities, and the availability label.
    ''' </summary>
    Private Sub CheckLotto(Optional ByVal QtaProposta As Decimal = 0)

        If pGestioneLotto <> 1 Then Return

        If pTipoDocumento <> "" Then

            'Ho lanciato la maschera da un documento e controllo se gia' esiste la riga con
            'lo stesso articolo/lotto
            Dim lDV As DataView, lQta As Decimal
            Dim lFilter As String
            lDV = New DataView(gDS.Tables("DocumentiRighe"))

            ' Single quotes in the lot are doubled so that a lot containing an apostrophe does not
            ' break the RowFilter expression.
            lFilter = "DocumentoTesta = " & pNumDoc & " AND Articolo = " & pArticolo & " AND Lotto = '" & cLotto.Text.Trim.Replace("'", "''") & "' AND TipoRiga = '" & pCausaleRiga & "'"
            ' For rows of the gCausaleRiga(2) type the match also depends on TipoOmaggio: '2' when
            ' the article type is "O", otherwise '1'.
            If pCausaleRiga = gCausaleRiga(2).TipoRiga Then

                If pTipoArticolo = "O" Then
                    lFilter &= " AND TipoOmaggio = '2'"
                Else
                    lFilter &= " AND TipoOmaggio = '1'"
                End If

            End If

            lDV.RowFilter = lFilter

            ' When several rows match, the last one in the view is used. Its quantity is made
            ' positive, so a stored -5 becomes 5.
            If lDV.Count > 0 Then

                'Esiste gia' un riga con stesso lotto
                'Setto la quantita' zero (disponibilita')
                pDocumentoRiga = Convert.ToInt32(lDV(lDV.Count - 1)("DocumentoRiga"))

                lQta = ChkNull(lDV(lDV.Count - 1)("Quantita1"), 0D)
                If lQta < 0 Then lQta = -1 * lQta

                ' The proposed quantity falls back in order: the argument, then pQta, then
                ' gQtaDefault, then whatever is already typed in cQuantita.
                If QtaProposta = 0 Then
                    If pQta = 0 Then
                        QtaProposta = gQtaDefault
                        If QtaProposta = 0 Then QtaProposta = strToDecimal(cQuantita.Text)
                    Else
                        QtaProposta = pQta
                    End If
                End If

            Else

                ' -1 marks that no row exists for this lot. lQta then follows the same fallback
                ' chain unless a quantity was passed in.
                pDocumentoRiga = -1

                If QtaProposta = 0 Then
                    If pQta = 0 Then
                        lQta = gQtaDefault
                        If lQta = 0 Then lQta = strToDecimal(cQuantita.Text)
                    Else
                        lQta = pQta
                    End If
                Else
                    lQta = QtaProposta
                End If

            End If

            ' The existing quantity is shown separately only for a found row that is not being
            ' edited, in ADD mode or in UPDATE mode with pQta > 0. Example: existing 5 and
            ' proposed 2 show cQtaPrec = 5 and cQuantita = 2, which ChkQta totals to 7.
            If pDocumentoRiga > 0 And Not pModificaRiga And _
                ((gQtaInsMode = gQtaInsModeType.UPDATE And pQta > 0) Or gQtaInsMode = gQtaInsModeType.ADD) Then
                cQtaPrec.Text = FormatQta(lQta)
                cUMPrec.Text = cUnitaMisura.Text
                lQtaPrec.Visible = True
                cQtaPrec.Visible = True
                cUMPrec.Visible = True
                cQuantita.Text = FormatQta(QtaProposta)
            Else
                ' Clearing cQtaPrec keeps ChkQta from adding a previous quantity left over from
                ' another lot.
                cQtaPrec.Text = ""
                cUMPrec.Text = ""
                lQtaPrec.Visible = False
                cQtaPrec.Visible = False
                cUMPrec.Visible = False
                cQuantita.Text = FormatQta(lQta)
            End If
            ' Puts the caret at the end of the quantity so the user can keep typing.
            cQuantita.SelectionStart = cQuantita.TextLength

            ' Availability is recomputed after the quantity is set, and lDisp then shows
            ' pMaxQuantita in the form's quantity format.
            CalcolaDisponibilita()

            lDisp.Text = pMaxQuantita.ToString(pFmtQta)

            Refresh_labelCausale()

        End If

    End Sub

#End Region

#Region " Ctrl_Articolo"

    ''' <summary>
    ''' Returns True only if the barcode resolves to an ARTICOLI row whose Codice, trimmed, equals
    ''' pCodArticolo. The Barcodes table is tried first, when it exists and has rows. The article's
    ''' own Barcode column is the fallback.
    ''' </summary>
    Private Function Ctrl_Articolo(ByVal Barcode As String) As Boolean

        Cursor.Current = Cursors.WaitCursor

        Dim lRet As Boolean = False
        Dim lDV As DataView

        lDV = New DataView(gDS.Tables("ARTICOLI"))

        ' Cerco prima nel file dei Barcodes, se c'è
        If Not gDS.Tables("Barcodes") Is Nothing Then

            If gDS.Tables("Barcodes").Rows.Count > 0 Then

                Dim lDVBarcode As DataView
                Dim lSQL As String

                lDVBarcode = New DataView(gDS.Tables("Barcodes"))

                lSQL = "Barcode = '" & Barcode.Replace("'", "''") & "'"
                lDVBarcode.RowFilter = lSQL

                Application.DoEvents()

                ' Only a unique barcode match is accepted. Zero or several matches fall through to
                ' the search in ARTICOLI.
                If lDVBarcode.Count = 1 Then

                    lSQL = "Articolo = '" & Convert.ToString(lDVBarcode(0)("Articolo")) & "'"
                    lDV.RowFilter = lSQL

                    Application.DoEvents()

                    lDV.Sort = "Descrizione"

                    lRet = True

                End If

                lDVBarcode.Dispose()

            End If

        End If

        ' Se non l'ho trovato ripeto la ricerca nel file Articoli
        If Not lRet Then

            lDV.RowFilter = "Barcode = '" & Barcode.Replace("'", "''") & "'"
            lDV.Sort = "Descrizione"

        End If

        ' Until now lRet only recorded whether the Barcodes lookup succeeded. It is reset so the
        ' result depends solely on the code comparison below.
        lRet = False

        If lDV.Count > 0 Then
            Dim I As Integer
            ' The loop stops at the first row whose trimmed code matches the current article.
            For I = 0 To lDV.Count - 1
                If Trim(ChkNull(lDV(I)("Codice"), "")) = pCodArticolo.Trim Then
                    lRet = True
                    Exit For
                End If
            Next
        End If

        lDV.Dispose()

        Cursor.Current = Cursors.Default

        Return lRet

    End Function

#End Region

#Region "  ChkQta"

    ''' <summary>
    ''' Validates the total quantity, meaning the typed quantity plus any previous quantity shown by
    ''' CheckLotto, and then the second unit when it is managed. Every rejection refocuses the
    ''' offending box and returns False, and most of them reset the value. When all checks pass, the
    ''' result comes from CheckGiacenza.
    ''' </summary>
    Private Function ChkQta() As Boolean

        Dim lQta As Decimal, lQtaPrec As Decimal, lQtaArt As Decimal
        Dim Resto As Decimal, ContValue As String

        lQta = strToDecimal(cQuantita.Text) + strToDecimal(Me.cQtaPrec.Text)
        lQtaArt = strToDecimal(cQuantita2.Text)

        ' A zero total is only confirmable, with No as the default, when the document type is
        ' gTipoDocumento(13). Any other document rejects it and restores gQtaDefault.
        If lQta = 0 Then                                             ' Qta mancante o uguale a zero
            If Not (pClDocumento Is Nothing) AndAlso pClDocumento.pTipoDocumento = gTipoDocumento(13).Sigla Then    'Se è DDT non fa vedere il messaggio

                'Solo se il documento è DDT
                If MessageBox.Show("Confermi DISPONIBILITA' NULLA?", "Controllo Quantità", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                    cQuantita.SelectAll()
                    cQuantita.Focus()
                    Return False
                End If

            Else
                MsgBox("La quantità deve essere diversa da 0!", MsgBoxStyle.Exclamation, "Attenzione")
                cQuantita.Text = FormatQta(gQtaDefault)
                cQuantita.SelectAll()
                cQuantita.Focus()
                Return False
            End If
        ElseIf lQta < 0 Then                                        ' Qta negativa
            ' Negative totals are allowed only for the gCausaleRiga(6) and gCausaleRiga(5) row
            ' types. They skip the numeric, decimal and size checks below.
            If pCausaleRiga = gCausaleRiga(6).TipoRiga Or pCausaleRiga = gCausaleRiga(5).TipoRiga Then
            Else
                MsgBox("La quantità non può essere negativa!", MsgBoxStyle.Exclamation, "Attenzione")
                cQuantita.Text = FormatQta(gQtaDefault)
                cQuantita.SelectAll()
                cQuantita.Focus()
                Return False
            End If
        Else

            If Not IsNumeric(cQuantita.Text) Then                       ' Valore non numerico
                MsgBox("La quantità deve contenere un valore numerico!", _
                           MsgBoxStyle.Exclamation, "Attenzione")
                cQuantita.Text = FormatQta(gQtaDefault)
                cQuantita.SelectAll()
                cQuantita.Focus()
                Return False
            End If

            ' Decimals are detected by looking for the current culture's decimal separator when
            ' the article allows zero decimals.
            If pNumDecimali = 0 And cQuantita.Text.IndexOf(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator) >= 0 Then                       ' Valore decimale non consentito
                MsgBox("La quantità deve contenere valori interi!", _
                           MsgBoxStyle.Exclamation, "Attenzione")
                cQuantita.Text = FormatQta(gQtaDefault)
                cQuantita.SelectAll()
                cQuantita.Focus()
                Return False
            End If

            ' Quantities above 999 need an explicit confirmation, and No is the default button.
            If Convert.ToDecimal(cQuantita.Text) > 999 Then

                If MessageBox.Show("Confermi quantità '" & cQuantita.Text & "'?", "Controllo Quantità", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                    cQuantita.SelectAll()
                    cQuantita.Focus()
                    Return False
                End If

            End If

        End If

        ' The total must be a multiple of pUnitaConversione. For example, 10 with unit 4 leaves 2,
        ' shown as "2.00", and is rejected, while 12 leaves 0 and passes. A negative total such as
        ' -10 leaves -2, which is not greater than 0, so it passes.
        If pUnitaConversione > 0 Then
            Resto = lQta Mod pUnitaConversione
        Else
            Resto = 0
        End If

        ' Rounding to two decimals lets remainders below 0.005 count as zero.
        ContValue = Resto.ToString("###0.00")

        If pUnitaConversione > 0 AndAlso (CSng(ContValue) > 0) Then
            MsgBox("La quantità deve essere un multiplo di " & pUnitaConversione.ToString("##.00") & "!", MsgBoxStyle.Exclamation, "Attenzione")
            cQuantita.Text = FormatQta(gQtaDefault)
            cQuantita.SelectAll()
            cQuantita.Focus()
            Return False
        End If

        ' The second unit repeats the same checks on cQuantita2, but zero is tested before the
        ' numeric check, and the box is reset to 0 rather than to gQtaDefault.
        If pGestioneUM2 Then

            If lQtaArt = 0 Then
                MsgBox("La seconda quantità deve essere diversa da 0!", MsgBoxStyle.Exclamation, "Attenzione")
                cQuantita2.SelectAll()
                cQuantita2.Focus()
                Return False
            End If

            If Not IsNumeric(cQuantita2.Text) Then                       ' Valore non numerico
                MsgBox("La seconda quantità deve contenere un valore numerico!", MsgBoxStyle.Exclamation, "Attenzione")
                cQuantita2.Text = FormatQta(0)
                cQuantita2.SelectAll()
                cQuantita2.Focus()
                Return False
            End If

            If pNumDecimali2 = 0 And cQuantita2.Text.IndexOf(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator) >= 0 Then                       ' Valore decimale non consentito
                MsgBox("La seconda quantità deve contenere valori interi!", MsgBoxStyle.Exclamation, "Attenzione")
                cQuantita2.Text = FormatQta(0)
                cQuantita2.SelectAll()
                cQuantita2.Focus()
                Return False
            End If

            If Convert.ToDecimal(cQuantita2.Text) > 999 Then

                If MessageBox.Show("Confermi quantità '" & cQuantita2.Text & "'?", "Controllo II Quantità", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                    cQuantita2.SelectAll()
                    cQuantita2.Focus()
                    Return False
                End If

            End If

        End If

        ' An X-for-Y promotional article cannot be entered as a gift row of type gCausaleRiga(2).
        If pXperY And pCausaleRiga = gCausaleRiga(2).TipoRiga Then
            MessageBox.Show("Impossibile omaggiare Articolo in Promozione '" & PS.CampagnaSconto.PrendiX & " per " & PS.CampagnaSconto.PaghiY & "'", "Controllo Articolo", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End If

        ' Stock is checked against the combined total, not just the newly typed amount.
        Return CheckGiacenza(lQta)

    End Function
#End Region

#End Region

End Class
