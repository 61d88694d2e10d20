' Loads an article from the local SQL CE Articoli table into the quantity form, then sets its
' quantity formats, base price, customer price and up to three discounts, and shows the row's type
' in a label. GetDatiArticoli reads the row and clears every price field. It then calls the
' modDocumenti pricing routines and ImpostaPrezziScontiArt, which copies values from PS and
' applies campaign rules. CalcTot runs on the entered quantity: it calls UpdatePrezziScontiArt to
' switch minimum-quantity campaigns on or off, writes the price and discount boxes, splits X-for-Y
' promotions into paid and free pieces and fills pTotaliRiga. All methods share the form's p
' fields, so CalcTot works on whatever GetDatiArticoli last loaded.
Imports InTheHand.Net
Imports InTheHand.Net.Sockets
Imports System.Data.SqlServerCe
Imports DNWA.BHT700CL

Partial Public Class frmQtaArticolo : Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region


    ''' <summary>
    ''' Reads the row for pArticolo and sets the form's article fields, unit labels, formats and
    ''' prices; when no row matches, every field is cleared, so later steps see an empty article
    ''' rather than the previous one.
    ''' </summary>
    Private Sub GetDatiArticoli()
        Dim cmd As SqlCeCommand
        Dim dr As SqlCeDataReader
        Try
            Dim SQL As String = _
                "SELECT TipoArticolo, PezziPesoConfezione, UnitaConversione, AliquotaIVA, " & _
                "Barcode, CampagnaSconto, UnitaMisura, NumDecimali, UnitaMisura2, NumDecimali2, PrezzoNetto, PrezzoUFF1, GestioneLotto, GruppoSconti, CodiceFornitore " & _
                "FROM Articoli " & _
                "WHERE Articolo = @Articolo"

            cmd = New SqlCeCommand(SQL, Main.gConn)
            cmd.CommandType = System.Data.CommandType.Text
            cmd.Parameters.Add("@Articolo", SqlDbType.Int).Value = pArticolo
            dr = cmd.ExecuteReader
            If dr.Read Then
                pCodiceFornitore = Convert.ToString(dr.Item("CodiceFornitore"))

                pTipoArticolo = Convert.ToString(dr.Item("TipoArticolo"))
                pPezziPesoConfezione = RoundCent(Convert.ToDecimal(dr.Item("PezziPesoConfezione")), 2)

                ' Only some columns go through ChkNull; the others are converted directly, so a
                ' DBNull in one of those makes Convert throw and the Catch shows the message,
                ' leaving the fields read so far set.
                pUnitaConversione = RoundCent(Convert.ToDecimal(ChkNull(dr.Item("UnitaConversione"), 0)), 2)

                pAliquotaIVA = RoundCent(Convert.ToDecimal(dr.Item("AliquotaIVA")), 2)
                pBarcode = Convert.ToString(dr.Item("Barcode"))
                pNumDecimali = Convert.ToInt16(dr.Item("NumDecimali"))
                pNumDecimali2 = Convert.ToInt16(dr.Item("NumDecimali2"))

                cUnitaMisura.Text = Convert.ToString(dr.Item("UnitaMisura"))
                cUnitaMisura2.Text = Trim(ChkNull(dr.Item("UnitaMisura2"), ""))

                ' The base price column depends on gTipoRecord: "1" takes PrezzoNetto, anything
                ' else PrezzoUFF1.
                If Main.gTipoRecord = "1" Then
                    pPrezzoBase = RoundCent(Convert.ToDecimal(ChkNull(dr.Item("PrezzoNetto"), 0)), 2)
                Else
                    pPrezzoBase = RoundCent(Convert.ToDecimal(ChkNull(dr.Item("PrezzoUFF1"), 0)), 2)
                End If

                pGestioneLotto = Convert.ToInt16(dr.Item("GestioneLotto"))
                pGruppoSconti = ChkNull(dr.Item("GruppoSconti"), "")
            Else
                pCodiceFornitore = ""

                pTipoArticolo = ""
                pPezziPesoConfezione = 0
                pUnitaConversione = 0
                pAliquotaIVA = 0
                pBarcode = ""
                pNumDecimali = 0
                pNumDecimali2 = 0
                cUnitaMisura.Text = ""
                cUnitaMisura2.Text = ""
                pPrezzoBase = 0
                pGestioneLotto = 0
                pGruppoSconti = ""

            End If
            ' The second unit is handled only when its label is non-empty, and CalcTot reads
            ' cQuantita2 only when this is True.
            pGestioneUM2 = Not (Me.cUnitaMisura2.Text = "")

            ' With decimals, one integer digit is given up; for pNumDecimali = 3, "0".PadRight(3,
            ' "0") gives "000" and the pattern becomes "#,##0.000", while for 1 PadRight leaves
            ' "0" and gives "#,##0.0".
            If pNumDecimali = 0 Then
                pNumInteri = 5
                pFmtQta = "##,##0"
            Else
                pNumInteri = 4
                pFmtQta = "#,##0." & "0".PadRight(pNumDecimali, "0")
            End If
            If pNumDecimali2 = 0 Then
                pNumInteri2 = 5
                pFmtQta2 = "##,##0"
            Else
                pNumInteri2 = 4
                pFmtQta2 = "#,##0." & "0".PadRight(pNumDecimali2, "0")
            End If


            ' Only a new row (pDocumentoRiga <= 0) of a type "O" article is forced to the
            ' gCausaleRiga(2) type, the one Refresh_labelCausale labels "Omaggio"; an existing row
            ' keeps its stored type.
            If pDocumentoRiga <= 0 And pTipoArticolo = "O" Then
                pCausaleRiga = Main.gCausaleRiga(2).TipoRiga
            End If

            ' Clearing before the pricing branch matters because that branch is skipped for some
            ' rows and articles, and the old article's price and discounts would otherwise remain.
            pPrezzoUFF = 0.0
            pPrezzoCLI = 0.0
            pCampagnaSconto = ""
            pCausaleSconto1 = ""
            pCausaleSconto2 = ""
            pCausaleSconto3 = ""
            pPercSconto1 = 0.0
            pPercSconto2 = 0.0
            pPercSconto3 = 0.0
            pTipoSconto1 = ""
            pTipoSconto2 = ""
            pTipoSconto3 = ""
            pPrezzoUnitario = 0.0

            ' Rows of the gCausaleRiga(3) type and type "O" articles get no pricing, so their unit
            ' price stays 0.
            If pCausaleRiga <> Main.gCausaleRiga(3).TipoRiga Then
                If pTipoArticolo <> "O" Then
                    ' With gNuoviSconti "S" pricing goes by customer and article; otherwise
                    ' PrezzoScontoArticolo_TR2 is called by article and discount group, but only
                    ' when gTipoRecord is not "1".
                    If gNuoviSconti = "S" Then
                        modDocumenti.PrezzoScontoArticolo_Nuovo(pCliente, pArticolo)
                    Else
                        If Main.gTipoRecord = "1" Then
                        Else
                            modDocumenti.PrezzoScontoArticolo_TR2(pArticolo, pGruppoSconti)
                        End If
                    End If

                    ImpostaPrezziScontiArt()
                    ' Assigns the PrezzoBase member, not the pPrezzoBase field, using the unit
                    ' price just worked out.
                    PrezzoBase = pPrezzoUnitario
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("GetDatiArticoli. Errore: " & ex.Message)
        Finally
            ' The reader is closed only if ExecuteReader returned one, since an exception may come
            ' before it.
            If Not dr Is Nothing Then
                dr.Close()
            End If
            cmd.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Copies the price, the three discount reasons, percentages and types from PS, keeps
    ''' pPrezzoBase as pPrezzoUFF, and resets the X-for-Y flag and promo label before deciding
    ''' whether a campaign applies; campaign rules run only when gNuoviSconti is "N" and
    ''' pApplicaCampagneSconti is set.
    ''' </summary>
    Private Sub ImpostaPrezziScontiArt()

        pPrezzoUFF = pPrezzoBase
        pPrezzoCLI = PS.Prezzo
        pCausaleSconto1 = PS.CausaleSconto1
        pCausaleSconto2 = PS.CausaleSconto2
        pCausaleSconto3 = PS.CausaleSconto3
        pPercSconto1 = PS.Sconto1
        pPercSconto2 = PS.Sconto2
        pPercSconto3 = PS.Sconto3
        pTipoSconto1 = PS.TipoSconto1
        pTipoSconto2 = PS.TipoSconto2
        pTipoSconto3 = PS.TipoSconto3
        pXperY = False
        lPromo.Text = ""
        lPromo.Visible = False

        If gNuoviSconti = "N" Then

            If pApplicaCampagneSconti Then

                ' A campaign applies only when its ID is non-zero, the customer is not new or new
                ' customers get promos, and the row is not of the gCausaleRiga(2) type or promos
                ' on those rows are allowed.
                If PS.CampagnaSconto.ID <> 0 Then

                    If (Not gCliente.Nuovo) Or (gCliente.Nuovo And gPromoClienteNUOVO) Then

                        If (Not pCausaleRiga = Main.gCausaleRiga(2).TipoRiga) Or (pCausaleRiga = Main.gCausaleRiga(2).TipoRiga And gPromoOmaggi) Then

                            pCampagnaSconto = PS.CampagnaSconto.Codice
                            If Main.gTipoRecord = "1" Then
                            Else

                                ' Outside gTipoRecord "1", a campaign with both PrendiX and PaghiY
                                ' above 0 becomes X-for-Y: pXperY makes CalcTot split the
                                ' quantity, and the label reads for example "3 per 2"; prices and
                                ' discounts are left as loaded.
                                If PS.CampagnaSconto.PrendiX > 0 And PS.CampagnaSconto.PaghiY > 0 Then
                                    pXperY = True
                                    lPromo.Text = PS.CampagnaSconto.PrendiX & " per " & PS.CampagnaSconto.PaghiY
                                    lPromo.Visible = True
                                Else

                                    ' A campaign with no minimum quantity is applied here at once;
                                    ' with a minimum only the label is shown, and
                                    ' UpdatePrezziScontiArt applies it later when CalcTot sees
                                    ' enough quantity.
                                    If PS.CampagnaSconto.QtaMinima = 0 Then
                                        ' The campaign price replaces the customer price only when
                                        ' it is positive and lower, so a campaign can never raise
                                        ' the price.
                                        If (PS.CampagnaSconto.Prezzo > 0 And PS.CampagnaSconto.Prezzo < PS.Prezzo) Then
                                            pPrezzoCLI = PS.CampagnaSconto.Prezzo
                                        End If

                                        ' The campaign's two discounts go into slots 1 and 2 only
                                        ' when gScontiPosVar is set and slot 1 is empty; otherwise
                                        ' they go into slots 2 and 3 and slot 1 is kept, e.g.
                                        ' loaded 5% plus campaign 10% and 3% gives 5, 10, 3.
                                        If gScontiPosVar = True Then
                                            If pPercSconto1 = 0.0 Then
                                                pCausaleSconto1 = PS.CampagnaSconto.CausaleSconto1
                                                pCausaleSconto2 = PS.CampagnaSconto.CausaleSconto2
                                                pPercSconto1 = PS.CampagnaSconto.Sconto1
                                                pPercSconto2 = PS.CampagnaSconto.Sconto2
                                                pTipoSconto1 = PS.CampagnaSconto.TipoSconto1
                                                pTipoSconto2 = PS.CampagnaSconto.TipoSconto2
                                            Else
                                                pCausaleSconto2 = PS.CampagnaSconto.CausaleSconto1
                                                pCausaleSconto3 = PS.CampagnaSconto.CausaleSconto2
                                                pPercSconto2 = PS.CampagnaSconto.Sconto1
                                                pPercSconto3 = PS.CampagnaSconto.Sconto2
                                                pTipoSconto2 = PS.CampagnaSconto.TipoSconto1
                                                pTipoSconto3 = PS.CampagnaSconto.TipoSconto2
                                            End If
                                        Else
                                            pCausaleSconto2 = PS.CampagnaSconto.CausaleSconto1
                                            pCausaleSconto3 = PS.CampagnaSconto.CausaleSconto2
                                            pPercSconto2 = PS.CampagnaSconto.Sconto1
                                            pPercSconto3 = PS.CampagnaSconto.Sconto2
                                            pTipoSconto2 = PS.CampagnaSconto.TipoSconto1
                                            pTipoSconto3 = PS.CampagnaSconto.TipoSconto2
                                        End If

                                    Else
                                        lPromo.Text = "PROMO Qta >= " & PS.CampagnaSconto.QtaMinima
                                        lPromo.Visible = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If


                ' When no discount survives, the header discount pScontoTesta fills slot 1 so the
                ' row still carries it.
                If pPercSconto1 = 0.0 And pPercSconto2 = 0.0 And pPercSconto3 = 0.0 Then
                    pCausaleSconto1 = ""
                    pPercSconto1 = pScontoTesta
                    pTipoSconto1 = "4"     'era sub-formula e deve rimanere così per il calcolo degli sconti sul netto, vedere Calcolo_TotaliRiga !!!
                End If

                ' With two or more discounts enabled, this overrides everything set above, using
                ' CampagnaSconto.Sconto2 whether or not the campaign checks passed: pScontoTesta 2
                ' and Sconto2 4 give 2, 4, 0; pScontoTesta 0 gives 4, 0, 0; slots 1 and 2 get type
                ' "2" either way.
                If gNumScontiAbilitati >= 2 Then
                    If pScontoTesta <> 0.0 Then
                        pPercSconto1 = pScontoTesta
                        pPercSconto2 = PS.CampagnaSconto.Sconto2
                        pPercSconto3 = 0.0
                        pTipoSconto1 = "2"
                        pTipoSconto2 = "2"
                    Else
                        pPercSconto1 = PS.CampagnaSconto.Sconto2
                        pPercSconto2 = 0.0
                        pTipoSconto1 = "2"
                        pTipoSconto2 = "2"
                        pPercSconto3 = 0.0
                    End If
                End If

            End If
        End If

        ' Runs after all campaign logic, so these two row types end with no discounts whatever was
        ' set above; the price itself is kept.
        If pCausaleRiga = Main.gCausaleRiga(3).TipoRiga Or pCausaleRiga = Main.gCausaleRiga(2).TipoRiga Then
            'Se è una riga OMAGGIO azzeriamo gli sconti
            pPercSconto1 = 0.0
            pPercSconto2 = 0.0
            pPercSconto3 = 0.0
        End If
        ' The unit price is taken only here, after any campaign price has replaced pPrezzoCLI.
        pPrezzoUnitario = pPrezzoCLI
    End Sub
    ''' <summary>
    ''' Called by CalcTot on each recalculation with the current quantity; it acts only for
    ''' campaigns with a minimum quantity and uses the same customer and row-type checks as
    ''' ImpostaPrezziScontiArt, but not the gNuoviSconti or gTipoRecord checks.
    ''' </summary>
    Private Sub UpdatePrezziScontiArt(ByVal QtaAttuale As Decimal)

        If pApplicaCampagneSconti Then

            If PS.CampagnaSconto.ID <> 0 And PS.CampagnaSconto.QtaMinima > 0 Then

                If (Not gCliente.Nuovo) Or (gCliente.Nuovo And gPromoClienteNUOVO) Then

                    If (Not pCausaleRiga = gCausaleRiga(2).TipoRiga) Or (pCausaleRiga = gCausaleRiga(2).TipoRiga And gPromoOmaggi) Then

                        ' With QtaMinima 10, a quantity of 12 turns the campaign on, and dropping
                        ' back to 8 takes the else branch and restores the loaded values.
                        If QtaAttuale >= PS.CampagnaSconto.QtaMinima Then
                            If (PS.CampagnaSconto.Prezzo > 0 And PS.CampagnaSconto.Prezzo < PS.Prezzo) Then
                                pPrezzoCLI = PS.CampagnaSconto.Prezzo
                            End If
                            ' Values the operator has changed by hand are not replaced by the
                            ' campaign's code and discounts.
                            If Not (pPrezzoModificato Or pScontoModificato) Then
                                pCampagnaSconto = PS.CampagnaSconto.Codice
                                ' Same slot rule as in ImpostaPrezziScontiArt: slots 1 and 2 only
                                ' with gScontiPosVar and an empty slot 1, else slots 2 and 3.
                                If gScontiPosVar = True Then
                                    If pPercSconto1 = 0.0 Then
                                        pCausaleSconto1 = PS.CampagnaSconto.CausaleSconto1
                                        pCausaleSconto2 = PS.CampagnaSconto.CausaleSconto2
                                        pPercSconto1 = PS.CampagnaSconto.Sconto1
                                        pPercSconto2 = PS.CampagnaSconto.Sconto2
                                        pTipoSconto1 = PS.CampagnaSconto.TipoSconto1
                                        pTipoSconto2 = PS.CampagnaSconto.TipoSconto2
                                    Else
                                        pCausaleSconto2 = PS.CampagnaSconto.CausaleSconto1
                                        pCausaleSconto3 = PS.CampagnaSconto.CausaleSconto2
                                        pPercSconto2 = PS.CampagnaSconto.Sconto1
                                        pPercSconto3 = PS.CampagnaSconto.Sconto2
                                        pTipoSconto2 = PS.CampagnaSconto.TipoSconto1
                                        pTipoSconto3 = PS.CampagnaSconto.TipoSconto2
                                    End If
                                Else
                                    pCausaleSconto2 = PS.CampagnaSconto.CausaleSconto1
                                    pCausaleSconto3 = PS.CampagnaSconto.CausaleSconto2
                                    pPercSconto2 = PS.CampagnaSconto.Sconto1
                                    pPercSconto3 = PS.CampagnaSconto.Sconto2
                                    pTipoSconto2 = PS.CampagnaSconto.TipoSconto1
                                    pTipoSconto3 = PS.CampagnaSconto.TipoSconto2
                                End If
                            End If

                        Else
                            ' Below the threshold, the customer price always returns to the
                            ' loaded value, and the three percentages do unless the operator has
                            ' changed a discount. Reasons and types are restored, and the
                            ' campaign's code dropped, only if the operator has not changed price
                            ' or discount.
                            pPrezzoCLI = PS.Prezzo
                            If Not pScontoModificato Then
                                pPercSconto1 = PS.Sconto1
                                pPercSconto2 = PS.Sconto2
                                pPercSconto3 = PS.Sconto3
                            End If
                            If Not (pPrezzoModificato Or pScontoModificato) Then
                                pCampagnaSconto = ""
                                pCausaleSconto1 = PS.CausaleSconto1
                                pCausaleSconto2 = PS.CausaleSconto2
                                pCausaleSconto3 = PS.CausaleSconto3
                                pPercSconto1 = PS.Sconto1
                                pPercSconto2 = PS.Sconto2
                                pPercSconto3 = PS.Sconto3
                                pTipoSconto1 = PS.TipoSconto1
                                pTipoSconto2 = PS.TipoSconto2
                                pTipoSconto3 = PS.TipoSconto3
                            End If
                        End If

                        ' Whichever branch ran, hand-changed rows keep their current unit price;
                        ' otherwise the header-discount fallback applies and the unit price
                        ' follows pPrezzoCLI.
                        If Not (pPrezzoModificato Or pScontoModificato) Then
                            If pPercSconto1 = 0.0 And pPercSconto2 = 0.0 And pPercSconto3 = 0.0 Then
                                pCausaleSconto1 = ""
                                pPercSconto1 = Me.pScontoTesta
                                pTipoSconto1 = "4" 'era sub-formula e deve rimanere così per il calcolo degli sconti sul netto, vedere Calcolo_TotaliRiga !!!
                            End If
                            pPrezzoUnitario = pPrezzoCLI
                        End If
                    End If

                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Hides the label when there is no document type; otherwise shows it with a text and colour
    ''' chosen by which gCausaleRiga entry matches pCausaleRiga, checked in Case order so the first
    ''' matching index wins.
    ''' </summary>
    Private Sub Refresh_labelCausale()

        If pTipoDocumento = "" Then  'scelta quantità articolo fuori da documento
            lblCausale.Text = ""
            lblCausale.BackColor = System.Drawing.SystemColors.Window
            lblCausale.Visible = False

        Else
            ' With no document object the label keeps its previous text and colour but is still
            ' made visible below.
            If Not pClDocumento Is Nothing Then
                Select Case pCausaleRiga
                    Case gCausaleRiga(1).TipoRiga
                        lblCausale.Text = "Vendita"
                        lblCausale.BackColor = System.Drawing.SystemColors.Window

                    Case gCausaleRiga(2).TipoRiga
                        lblCausale.Text = "Omaggio"
                        lblCausale.BackColor = System.Drawing.Color.Yellow

                    Case gCausaleRiga(3).TipoRiga
                        lblCausale.Text = "Sconto Merce"
                        lblCausale.BackColor = System.Drawing.Color.Yellow

                    Case gCausaleRiga(6).TipoRiga
                        lblCausale.Text = "Reso vendib."
                        lblCausale.BackColor = System.Drawing.Color.GreenYellow

                    Case gCausaleRiga(5).TipoRiga
                        lblCausale.Text = "Reso non vend."
                        lblCausale.BackColor = System.Drawing.Color.Green

                    Case gCausaleRiga(4).TipoRiga
                        lblCausale.Text = "Reso Vend."
                        lblCausale.BackColor = System.Drawing.Color.Yellow

                    Case gCausaleRiga(10).TipoRiga
                        lblCausale.Text = "vend. neutra"
                        lblCausale.BackColor = System.Drawing.Color.GhostWhite

                    ' Entries 7 and 8 change their text when the document has pRabboccoCamion set;
                    ' the colour does not change.
                    Case gCausaleRiga(7).TipoRiga
                        If pClDocumento.pRabboccoCamion Then
                            lblCausale.Text = "Riordino"
                        Else
                            lblCausale.Text = "Carico"
                        End If
                        lblCausale.BackColor = System.Drawing.SystemColors.Window

                    Case gCausaleRiga(8).TipoRiga
                        If pClDocumento.pRabboccoCamion Then
                            lblCausale.Text = "Reso a Mag."
                        Else
                            lblCausale.Text = "Scarico"
                        End If
                        lblCausale.BackColor = System.Drawing.Color.Yellow

                    Case gCausaleRiga(9).TipoRiga
                        lblCausale.Text = "Rettifica"
                        lblCausale.BackColor = System.Drawing.Color.Yellow

                    Case Else
                        lblCausale.Text = ""
                        lblCausale.BackColor = System.Drawing.SystemColors.Window
                End Select
            End If
            lblCausale.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Clears both the paid (V_) and free (O_) totals so a free quantity from an earlier X-for-Y
    ''' calculation cannot remain when the next one has none.
    ''' </summary>
    Private Sub AzzeraTotaliRiga()
        pTotaliRiga.V_Qta = 0
        pTotaliRiga.V_ImportoNonIvato = 0
        pTotaliRiga.V_ImponibileIVA = 0
        pTotaliRiga.V_ImportoIvato = 0
        pTotaliRiga.O_Qta = 0
        pTotaliRiga.O_ImportoNonIvato = 0
        pTotaliRiga.O_ImponibileIVA = 0
        pTotaliRiga.O_ImportoIvato = 0
    End Sub
    ''' <summary>
    ''' Works out the quantity, refreshes campaign pricing for it, writes the price and discount
    ''' boxes, splits X-for-Y quantities and shows net and gross totals of paid plus free parts.
    ''' </summary>
    Private Sub CalcTot()
        AzzeraTotaliRiga()

        Dim ClienteEsenteIVA As Boolean

        ' The second-unit quantity is used when managed and non-zero; otherwise the first-unit
        ' quantity plus cQtaPrec, e.g. 4 and 2 give 6.
        Dim Qta2 As Decimal = 0
        If pGestioneUM2 Then
            Qta2 = strToDecimal(Me.cQuantita2.Text)
        End If

        If Qta2 = 0 Then
            Qta2 = strToDecimal(Me.cQuantita.Text) + strToDecimal(Me.cQtaPrec.Text)
        End If

        Call UpdatePrezziScontiArt(Qta2)

        Me.cAliquotaIVA.Text = Format(Me.pAliquotaIVA, "#0").PadLeft(3)
        ' pScriveCalcTot is True only while the boxes below are written, and set back to False
        ' once they are done.
        pScriveCalcTot = True
        Me.cPercSconto1.Text = Format(Me.pPercSconto1, "##0.00").PadLeft(7)
        Me.cPercSconto2.Text = Format(Me.pPercSconto2, "##0.00").PadLeft(7)
        Me.cPercSconto3.Text = Format(Me.pPercSconto3, "##0.00").PadLeft(7)

        ' With gListinoBase = 1 the customer price box shows pPrezzoBase instead of pPrezzoCLI;
        ' gNumDecimaliPrezzo picks three or two decimals.
        If gNumDecimaliPrezzo = 3 Then
            If gListinoBase = 1 Then
                Me.cPrezzoCLI.Text = Format(Me.pPrezzoBase, "##0.000").PadLeft(7)
            Else
                Me.cPrezzoCLI.Text = Format(Me.pPrezzoCLI, "##0.000").PadLeft(7)
            End If

        Else
            If gListinoBase = 1 Then
                Me.cPrezzoCLI.Text = Format(Me.pPrezzoBase, "##0.00").PadLeft(7)
            Else
                Me.cPrezzoCLI.Text = Format(Me.pPrezzoCLI, "##0.00").PadLeft(7)
            End If
        End If
        If gNumDecimaliPrezzo = 3 Then
            Me.cPrezzoUnitario.Text = Format(Me.pPrezzoUnitario, "##0.000").PadLeft(9)
        Else
            Me.cPrezzoUnitario.Text = Format(Me.pPrezzoUnitario, "##0.00").PadLeft(9)
        End If
        pScriveCalcTot = False
        ' Exemption stays False unless a customer is selected (CliID > 0) and marked exempt.
        If gCliente.CliID > 0 Then
            If gCliente.EsenteIVA Then
                ClienteEsenteIVA = True
            Else
                ClienteEsenteIVA = False
            End If
        End If

        Dim i As Integer

        Dim TipoCausale As String = pCausaleRiga

        ' Zeroing comes after the boxes were written, so for this row type they show the loaded
        ' price and discounts while the totals use 0.
        If pCausaleRiga = Main.gCausaleRiga(3).TipoRiga Then
            pPercSconto1 = 0
            pPercSconto2 = 0
            pPercSconto3 = 0
            pPrezzoUnitario = 0
            pPrezzoCLI = 0
        End If

        ' For PrendiX 3, PaghiY 2 and quantity 7: 7 \ 3 = 2 full sets give 4 paid, 7 Mod 3 adds 1
        ' loose piece, so 5 are paid and 2 are free; the division uses CInt of the quantity while
        ' Mod uses the decimal value.
        If pXperY Then
            'calcolo dei pezzi pagati per le promo complete
            i = CInt((CInt(Qta2) \ PS.CampagnaSconto.PrendiX) * PS.CampagnaSconto.PaghiY)

            'calcolo il numero eventuale di pezzi staccati
            i = CInt(i + (Qta2 Mod PS.CampagnaSconto.PrendiX))
            pTotaliRiga.V_Qta = i
            pTotaliRiga.O_Qta = Qta2 - i  'la differenza va in omaggio
        Else
            pTotaliRiga.V_Qta = Qta2
        End If

        ' The paid quantity is valued with the row's own type and the current unit price and
        ' discounts; the gross amount then comes from the net and taxable amounts with the VAT
        ' rate.
        Call Calcola_TotaliRiga(pTipoArticolo, TipoCausale, ClienteEsenteIVA, _
            pPrezzoUnitario, pTotaliRiga.V_Qta, pPercSconto1, pPercSconto2, pPercSconto3, pTipoValorizzazione, _
            0, pTotaliRiga.V_ImportoNonIvato, pTotaliRiga.V_ImponibileIVA, 0, 0, 0)

        pTotaliRiga.V_ImportoIvato = Calcola_ImportoIvato(pTotaliRiga.V_ImportoNonIvato, _
                                                pTotaliRiga.V_ImponibileIVA, pAliquotaIVA, _
                                                pGestioneIVA)

        ' Free pieces are valued again as a gCausaleRiga(2) row with the same unit price and
        ' discounts, so their amounts follow that type's rules.
        If pTotaliRiga.O_Qta > 0 Then
            'QUI CALCOLO IL TOTALE DELLE RIGHE OMAGGIO
            Call Calcola_TotaliRiga(pTipoArticolo, gCausaleRiga(2).TipoRiga, ClienteEsenteIVA, _
                pPrezzoUnitario, pTotaliRiga.O_Qta, pPercSconto1, pPercSconto2, pPercSconto3, pTipoValorizzazione, 0, _
                pTotaliRiga.O_ImportoNonIvato, pTotaliRiga.O_ImponibileIVA, 0, 0, 0)
            pTotaliRiga.O_ImportoIvato = Calcola_ImportoIvato(pTotaliRiga.O_ImportoNonIvato, _
            pTotaliRiga.O_ImponibileIVA, pAliquotaIVA, pGestioneIVA)
        End If
        ' The shown net and gross values are the sums of the paid and free parts.
        Me.cValoreNetto.Text = Format(pTotaliRiga.V_ImportoNonIvato + pTotaliRiga.O_ImportoNonIvato, "##0.00").PadLeft(14)
        Me.cValoreLordo.Text = Format(pTotaliRiga.V_ImportoIvato + pTotaliRiga.O_ImportoIvato, "##0.00").PadLeft(14)
    End Sub
End Class
