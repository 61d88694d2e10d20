' Builds the text of four stock reports by filling the module-level header, body and footer
' strings (pTesta, pCorpo, pPiede) from the layout templates pLayoutTESTA, pLayoutCORPO and
' pLayoutPIEDE, replacing &-prefixed tokens with values. Each CompilaDati_ function runs its own
' SQL query through FillDataSet, renders one body line per article row, and adds up a quantity for
' the &TOTQTA footer token. The layout strings must be loaded before any of these functions is
' called. The result is left in the shared fields for the printing code. Each function returns
' True, or False after showing a message box when an exception occurs.
Imports InTheHand.Net.Sockets
Imports InTheHand.Net
Imports System.Data.SqlServerCe
Imports System.Drawing.Printing

Imports System.Text.RegularExpressions

Partial Module Stampe


    ' Variabili
    '

#Region "Compilazione dati..."

    ''' <summary>
    ''' Fills header, body and footer for the report titled "RIORDINO ARTICOLI", using Progressivi
    ''' rows summed per article joined to Articoli, and keeps only articles with a positive summed
    ''' QtaRiordino.
    ''' </summary>
    Private Function CompilaDati_RI() As Boolean
        ' Dati...
        Dim results As New DataSet
        Dim IndiceI As Integer
        Dim sSQL As String
        Dim xPedione As String
        Dim xSubPedino As String
        ' Running total of TotDisponibile over the printed rows, written into the footer's &TOTQTA
        ' token.
        Dim MyTOTQWM As Decimal
        Dim MyQtaStampa As Decimal
        Try
            CompilaDati_RI = True
            '' Compilo dati...
            sSQL = "SELECT A.articolo, A.Codice, A.Descrizione, A.UnitaMisura, A.NumDecimali, SUM(P.QtaDisponibile) AS TotDisponibile, " & _
                   "SUM(P.QtaRiordino) AS TotVenduto " & _
                   "FROM Progressivi as P INNER JOIN Articoli as A ON A.Articolo = P.Articolo " & _
                   "GROUP BY A.Articolo, A.Codice, A.Descrizione, A.UnitaMisura, A.NumDecimali "
            ' The filter applies to the per-article sum, so an article whose Progressivi rows hold
            ' 2 and -2 sums to 0 and is dropped.
            sSQL = sSQL & "HAVING SUM(P.QtaRiordino) > 0 "
            ' "4M" sorts by article code; any other value of gPersonalizzazione sorts by
            ' description.
            If gPersonalizzazione = "4M" Then
                sSQL = sSQL & "ORDER BY A.Codice"
            Else
                sSQL = sSQL & "ORDER BY A.Descrizione"
            End If
            ' The rest of the function looks the result up as table "Giacenze", so this table name
            ' and the lookups must stay in step.
            FillDataSet(results, sSQL, "Giacenze")
            '
            '' Compilazione TESTA...
            pTesta = pLayoutTESTA
            ' pTesta is rebuilt from pLayoutTESTA on every call, so tokens replaced for an earlier
            ' report never carry over; the date prints as day/month/four-digit year and the time
            ' on a 24-hour clock.
            pTesta = pTesta.Replace("&DATA", Now.ToString("dd/MM/yyyy"))
            pTesta = pTesta.Replace("&ORA", Now.ToString("HH:mm"))
            ' Any substitute agent code other than "000" puts the substitute's code and
            ' description in the header; otherwise the agent's own code and business name are
            ' used.
            If gCodAgenteSostitutivo <> "000" Then
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgenteSostitutivo.Trim, ""))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gDesAgenteSostitutivo.Trim, ""))

            Else
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgente.Trim, ""))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gAgenteRagSociale.Trim, ""))
            End If
            pTesta = pTesta.Replace("&TITLE", "R I O R D I N O   A R T I C O L I")
            '' Stampo "Numero righe..."
            If results.Tables.Contains("Giacenze") Then
                ' &NART gets the number of articles left after the HAVING filter; if the table is
                ' absent the token stays in the header unreplaced.
                pTesta = pTesta.Replace("&NART", results.Tables("Giacenze").Rows.Count.ToString)
            End If
            '
            '' Compilazione CORPO... 
            pCorpo = ""
            MyTOTQWM = 0

            ' With rows, one body line is built per article; with a missing or empty table, a
            ' single line is built with blanks and zeros, so the tokens it handles do not print as
            ' raw markers.
            If results.Tables.Contains("Giacenze") AndAlso results.Tables("Giacenze").Rows.Count > 0 Then
                For IndiceI = 0 To results.Tables("Giacenze").Rows.Count - 1
                    ' Sostituzione campi
                    xPedione = Trim(pLayoutCORPO)
                    '
                    xSubPedino = CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("Codice"), ""), "A", 12))
                    ' The same code is rendered twice, at width 12 for &ACOD and width 5 for &AC5,
                    ' so a layout can pick the column width it has room for.
                    xPedione = xPedione.Replace("&ACOD", xSubPedino)
                    xPedione = xPedione.Replace("&AC5", CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("Codice"), ""), "A", 5)))
                    xSubPedino = CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("Descrizione"), ""), "A", 35))
                    xPedione = xPedione.Replace("&ADES", xSubPedino)
                    ' PadRight first makes the string at least 30 characters long, so Substring
                    ' cannot run past the end; a 7-character description gets 23 trailing spaces,
                    ' and a longer one is cut at 30.
                    xPedione = xPedione.Replace("&AD30", xSubPedino.PadRight(30).Substring(0, 30))
                    xPedione = xPedione.Replace("&AD27", xSubPedino.PadRight(27).Substring(0, 27))
                    xPedione = xPedione.Replace("&AD20", xSubPedino.PadRight(20).Substring(0, 20))
                    xPedione = xPedione.Replace("&AD22", xSubPedino.PadRight(22).Substring(0, 22))
                    ' A NumDecimali of 0 (ChkNull is given 0 as fallback) selects the integer
                    ' pattern "####0"; any other value selects three decimals, so an article with
                    ' NumDecimali 2 still prints three.
                    If ChkNull(results.Tables("Giacenze").Rows(IndiceI)("NumDecimali"), 0) = 0 Then
                        xSubPedino = CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("TotDisponibile"), 0), "N", 7, "####0"))
                    Else
                        xSubPedino = CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("TotDisponibile"), 0), "N", 7, "###0.000"))
                    End If
                    ' Any dot in the formatted quantity becomes a comma, so a quantity rendered as
                    ' 12.500 prints as 12,500.
                    xPedione = xPedione.Replace("&AQT1", xSubPedino.Replace(".", ","))
                    ' The raw Decimal is added, not the formatted text, so rounding in the row
                    ' format does not affect the footer total.
                    MyTOTQWM = MyTOTQWM + ChkNull(results.Tables("Giacenze").Rows(IndiceI)("TotDisponibile"), 0)
                    xSubPedino = CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("UnitaMisura"), ""), "A", 2))
                    xPedione = xPedione.Replace("&AUM1", xSubPedino)
                    '' QTA VENDUTA...
                    If ChkNull(results.Tables("Giacenze").Rows(IndiceI)("NumDecimali"), 0) = 0 Then
                        ' The sold quantity follows the same decimal rule as the available
                        ' quantity above.
                        xSubPedino = CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("TotVenduto"), 0), "N", 7, "####0"))
                    Else
                        xSubPedino = CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("TotVenduto"), 0), "N", 7, "###0.000"))
                    End If
                    xPedione = xPedione.Replace("&AQVE", xSubPedino.Replace(".", ","))
                    '
                    pCorpo = pCorpo & xPedione.Trim & " " & vbCrLf
                Next
            Else
                ' Sostituzione campi
                xPedione = Trim(pLayoutCORPO)
                '
                xSubPedino = CStr(sWrite("", "A", 12))
                ' The placeholder line uses width 8 for zero quantities, where real rows use width
                ' 7.
                xPedione = xPedione.Replace("&ACOD", xSubPedino)
                xSubPedino = CStr(sWrite("", "A", 5))
                xPedione = xPedione.Replace("&AC5", xSubPedino)
                xSubPedino = CStr(sWrite("", "A", 35))
                xPedione = xPedione.Replace("&ADES", xSubPedino)
                xPedione = xPedione.Replace("&AD30", xSubPedino.PadRight(30).Substring(0, 30))
                ' With no article there is no NumDecimali, so the zeros always use the
                ' three-decimal pattern.
                xSubPedino = CStr(sWrite(0, "N", 8, "###0.000"))
                xPedione = xPedione.Replace("&AQT1", xSubPedino.Replace(".", ","))
                xSubPedino = CStr(sWrite(0, "N", 8, "###0.000"))
                xPedione = xPedione.Replace("&AQVE", xSubPedino.Replace(".", ","))
                '
                xSubPedino = CStr(sWrite("", "A", 2))
                xPedione = xPedione.Replace("&AUM1", xSubPedino)
                '
                pCorpo = pCorpo & xPedione.Trim & " " & vbCrLf
            End If
            '
            '' Compilazione PIEDE...
            pPiede = pLayoutPIEDE
            ' The footer total always uses three decimals at width 8, whatever each article's
            ' NumDecimali; unlike the row quantities, no dot-to-comma replacement is applied here.
            pPiede = pPiede.Replace("&TOTQTA", CStr(sWrite(MyTOTQWM, "N", 8, "###0.000")))
        Catch ex As Exception
            ' The strings built before the exception stay in pTesta, pCorpo and pPiede, so callers
            ' must check the return value before printing.
            CompilaDati_RI = False
            MessageBox.Show("CompilaDati_TOTRI. Errore: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Fills the report titled "GIACENZE ARTICOLI" with available, loaded, sold and two GetQtaReso
    ''' quantities per article; the row filter depends on gFiltraArtCarico.
    ''' </summary>
    Private Function CompilaDati_GA() As Boolean

        Dim results As New DataSet
        Dim IndiceI As Integer
        Dim QtaReso As Decimal
        Dim sSQL As String
        Dim xPedione As String
        Dim xSubPedino As String
        Dim MyTOTQWM As Decimal
        Try
            CompilaDati_GA = True
            '' Compilo dati...
            sSQL = "SELECT A.articolo, A.Codice, A.Descrizione, A.UnitaMisura, A.NumDecimali, SUM(P." & gNomeCampo_FiltroArtCaricatiStampeGiacenze & ") AS TotQtaIniziale, " & _
                   "SUM(P.QtaDisponibile) AS TotDisponibile, SUM(P.QtaRiordino) AS TotVenduto, SUM(P.QtaCarico) AS TotCarico " & _
                   "FROM Progressivi as P INNER JOIN Articoli as A ON A.Articolo = P.Articolo " & _
                   "GROUP BY A.Articolo, A.Codice, A.Descrizione, A.UnitaMisura, A.NumDecimali "
            ' When gFiltraArtCarico is set, only articles with a positive sum in the configured
            ' column are kept; otherwise any article whose available sum is not zero is kept,
            ' negatives included.
            If gFiltraArtCarico Then
                ' gNomeCampo_FiltroArtCaricatiStampeGiacenze is pasted into the SQL text as a
                ' column name, so it must name a column of Progressivi; the same column is also
                ' summed as TotQtaIniziale in the SELECT.
                sSQL = sSQL & "HAVING SUM(P." & gNomeCampo_FiltroArtCaricatiStampeGiacenze & ") > 0 "
            Else
                sSQL = sSQL & "HAVING SUM(P.QtaDisponibile) <> 0 "
            End If
            If gPersonalizzazione = "4M" Then
                sSQL = sSQL & "ORDER BY A.Codice"
            Else
                sSQL = sSQL & "ORDER BY A.Descrizione"
            End If
            ' The query result is stored as table "Giacenze", the name every later lookup in this
            ' function uses.
            FillDataSet(results, sSQL, "Giacenze")
            '
            '' Compilazione TESTA...
            pTesta = pLayoutTESTA
            pTesta = pTesta.Replace("&DATA", Now.ToString("dd/MM/yyyy"))
            pTesta = pTesta.Replace("&ORA", Now.ToString("HH:mm"))
            If gCodAgenteSostitutivo <> "000" Then
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgenteSostitutivo.Trim, ""))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gDesAgenteSostitutivo.Trim, ""))
            Else
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgente.Trim, ""))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gAgenteRagSociale.Trim, ""))
            End If
            ' Same header filling as the other reports; only this title differs.
            pTesta = pTesta.Replace("&TITLE", "G I A C E N Z E   A R T I C O L I")
            '' Stampo "Numero righe..."
            If results.Tables.Contains("Giacenze") Then
                pTesta = pTesta.Replace("&NART", results.Tables("Giacenze").Rows.Count.ToString)
            End If
            '
            '' Compilazione CORPO... 
            pCorpo = ""
            MyTOTQWM = 0

            ' Same split as in the other reports: one line per article, or a single placeholder
            ' line when there are no rows.
            If results.Tables.Contains("Giacenze") AndAlso results.Tables("Giacenze").Rows.Count > 0 Then
                For IndiceI = 0 To results.Tables("Giacenze").Rows.Count - 1
                    ' Sostituzione campi
                    xPedione = Trim(pLayoutCORPO)
                    '
                    xSubPedino = CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("Codice"), ""), "A", 12))
                    xPedione = xPedione.Replace("&ACOD", xSubPedino)
                    ' Width 4 for &AC4 and width 10 for &AC10 add two more code layouts on top of
                    ' the widths 12 and 5.
                    xPedione = xPedione.Replace("&AC4", CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("Codice"), ""), "A", 4)))
                    xPedione = xPedione.Replace("&AC5", CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("Codice"), ""), "A", 5)))
                    xPedione = xPedione.Replace("&AC10", CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("Codice"), ""), "A", 10)))
                    xSubPedino = CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("Descrizione"), ""), "A", 35))
                    xPedione = xPedione.Replace("&ADES", xSubPedino)
                    xPedione = xPedione.Replace("&AD30", xSubPedino.PadRight(30).Substring(0, 30))
                    xPedione = xPedione.Replace("&AD27", xSubPedino.PadRight(27).Substring(0, 27))
                    xPedione = xPedione.Replace("&AD20", xSubPedino.PadRight(20).Substring(0, 20))
                    If ChkNull(results.Tables("Giacenze").Rows(IndiceI)("NumDecimali"), 0) = 0 Then
                        xSubPedino = CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("TotDisponibile"), 0), "N", 7, "####0"))
                    Else
                        xSubPedino = CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("TotDisponibile"), 0), "N", 7, "###0.000"))
                    End If
                    xPedione = xPedione.Replace("&AQT1", xSubPedino.Replace(".", ","))
                    MyTOTQWM = MyTOTQWM + ChkNull(results.Tables("Giacenze").Rows(IndiceI)("TotDisponibile"), 0)
                    xSubPedino = CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("UnitaMisura"), ""), "A", 2))
                    xPedione = xPedione.Replace("&AUM1", xSubPedino)
                    '' QTA CARICATA...
                    If ChkNull(results.Tables("Giacenze").Rows(IndiceI)("NumDecimali"), 0) = 0 Then
                        xSubPedino = CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("TotCarico"), 0), "N", 7, "####0"))
                    Else
                        ' DataRow lookup falls back to case-insensitive matching when only one
                        ' column matches, so "Totcarico" resolves to the TotCarico column.
                        xSubPedino = CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("Totcarico"), 0), "N", 7, "###0.000"))
                    End If
                    xPedione = xPedione.Replace("&AQCA", xSubPedino.Replace(".", ","))
                    '' QTA VENDUTA...
                    If ChkNull(results.Tables("Giacenze").Rows(IndiceI)("NumDecimali"), 0) = 0 Then
                        xSubPedino = CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("TotVenduto"), 0), "N", 7, "####0"))
                    Else
                        xSubPedino = CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("TotVenduto"), 0), "N", 7, "###0.000"))
                    End If
                    xPedione = xPedione.Replace("&AQVE", xSubPedino.Replace(".", ","))
                    ''QtaReso
                    QtaReso = GetQtaReso(Convert.ToInt16(results.Tables("Giacenze").Rows(IndiceI)("Articolo")), 5)
                    ' The value GetQtaReso returned for argument 5 fills &AQRN with the same
                    ' integer or three-decimal rule.
                    If ChkNull(results.Tables("Giacenze").Rows(IndiceI)("NumDecimali"), 0) = 0 Then
                        xSubPedino = CStr(sWrite(QtaReso, "N", 7, "####0"))
                    Else
                        xSubPedino = CStr(sWrite(QtaReso, "N", 7, "###0.000"))
                    End If
                    xPedione = xPedione.Replace("&AQRN", xSubPedino.Replace(".", ","))
                    '' QtaResoVendibile
                    QtaReso = GetQtaReso(Convert.ToInt16(results.Tables("Giacenze").Rows(IndiceI)("Articolo")), 6)
                    If ChkNull(results.Tables("Giacenze").Rows(IndiceI)("NumDecimali"), 0) = 0 Then
                        xSubPedino = CStr(sWrite(QtaReso, "N", 7, "####0"))
                    Else
                        xSubPedino = CStr(sWrite(QtaReso, "N", 7, "###0.000"))
                    End If
                    xPedione = xPedione.Replace("&AQRV", xSubPedino.Replace(".", ","))
                    '
                    pCorpo = pCorpo & xPedione.Trim & " " & vbCrLf
                Next
            Else
                ' Sostituzione campi
                xPedione = Trim(pLayoutCORPO)
                '
                xSubPedino = CStr(sWrite("", "A", 12))
                xPedione = xPedione.Replace("&ACOD", xSubPedino)
                xSubPedino = CStr(sWrite("", "A", 35))
                xPedione = xPedione.Replace("&ADES", xSubPedino)
                xPedione = xPedione.Replace("&AD30", xSubPedino.PadRight(30).Substring(0, 30))
                ' All five quantity tokens get a zero at width 8 with three decimals, matching the
                ' tokens the row branch fills.
                xSubPedino = CStr(sWrite(0, "N", 8, "###0.000"))
                xPedione = xPedione.Replace("&AQT1", xSubPedino.Replace(".", ","))
                xSubPedino = CStr(sWrite(0, "N", 8, "###0.000"))
                xPedione = xPedione.Replace("&AQVE", xSubPedino.Replace(".", ","))
                xSubPedino = CStr(sWrite(0, "N", 8, "###0.000"))
                xPedione = xPedione.Replace("&AQCA", xSubPedino.Replace(".", ","))
                xSubPedino = CStr(sWrite(0, "N", 8, "###0.000"))
                xPedione = xPedione.Replace("&AQRV", xSubPedino.Replace(".", ","))
                xSubPedino = CStr(sWrite(0, "N", 8, "###0.000"))
                xPedione = xPedione.Replace("&AQRN", xSubPedino.Replace(".", ","))
                '
                xSubPedino = CStr(sWrite("", "A", 2))
                xPedione = xPedione.Replace("&AUM1", xSubPedino)
                '
                pCorpo = pCorpo & xPedione.Trim & " " & vbCrLf
            End If
            '
            '' Compilazione PIEDE...
            pPiede = pLayoutPIEDE
            ' The footer total is the sum of available quantities only; loaded, sold and
            ' GetQtaReso values are not totalled.
            pPiede = pPiede.Replace("&TOTQTA", CStr(sWrite(MyTOTQWM, "N", 8, "###0.000")))
            '
        Catch ex As Exception
            ' Partial header and body text may remain in the shared fields when this returns
            ' False.
            CompilaDati_GA = False
            MessageBox.Show("CompilaDati_GA. Errore: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Fills the report titled "GIACENZE NEGATIVE", listing only articles whose summed available
    ''' quantity is below zero.
    ''' </summary>
    Private Function CompilaDati_GAN() As Boolean
        ' Dati...
        Dim results As New DataSet
        Dim IndiceI As Integer
        Dim sSQL As String
        Dim xPedione As String
        Dim xSubPedino As String
        Dim MyTOTQWM As Decimal
        Dim MyQtaStampa As Decimal
        Try
            CompilaDati_GAN = True
            '' Compilo dati...
            sSQL = "SELECT A.articolo, A.Codice, A.Descrizione, A.UnitaMisura, A.NumDecimali, SUM(P." & gNomeCampo_FiltroArtCaricatiStampeGiacenze & ") AS TotQtaIniziale, " & _
                   "SUM(P.QtaDisponibile) AS TotDisponibile " & _
                   "FROM Progressivi as P INNER JOIN Articoli as A ON A.Articolo = P.Articolo " & _
                   "GROUP BY A.Articolo, A.Codice, A.Descrizione, A.UnitaMisura, A.NumDecimali "
            ' The test is on the sum, so an article with rows of 5 and -8 totals -3 and is listed,
            ' while rows of -2 and 2 total 0 and are not.
            sSQL = sSQL & "HAVING SUM(P.QtaDisponibile) < 0 "
            If gPersonalizzazione = "4M" Then
                sSQL = sSQL & "ORDER BY A.Codice"
            Else
                sSQL = sSQL & "ORDER BY A.Descrizione"
            End If
            ' Only TotDisponibile and the descriptive columns are read from this result.
            FillDataSet(results, sSQL, "Giacenze")
            '
            '' Compilazione TESTA...
            pTesta = pLayoutTESTA
            pTesta = pTesta.Replace("&DATA", Now.ToString("dd/MM/yyyy"))
            pTesta = pTesta.Replace("&ORA", Now.ToString("HH:mm"))
            If gCodAgenteSostitutivo <> "000" Then
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgenteSostitutivo.Trim, ""))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gDesAgenteSostitutivo.Trim, ""))

            Else
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgente.Trim, ""))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gAgenteRagSociale.Trim, ""))
            End If
            ' Title for this report; date, time and agent tokens are filled exactly as in the
            ' other reports.
            pTesta = pTesta.Replace("&TITLE", "G I A C E N Z E   N E G A T I V E")
            '' Stampo "Numero righe..."
            If results.Tables.Contains("Giacenze") Then
                ' The count printed is the number of articles with a negative total.
                pTesta = pTesta.Replace("&NART", results.Tables("Giacenze").Rows.Count.ToString)
            End If
            '
            '' Compilazione CORPO... 
            pCorpo = ""
            MyTOTQWM = 0

            If results.Tables.Contains("Giacenze") AndAlso results.Tables("Giacenze").Rows.Count > 0 Then
                For IndiceI = 0 To results.Tables("Giacenze").Rows.Count - 1
                    ' Sostituzione campi
                    xPedione = Trim(pLayoutCORPO)
                    '
                    xSubPedino = CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("Codice"), ""), "A", 12))
                    xPedione = xPedione.Replace("&ACOD", xSubPedino)
                    xPedione = xPedione.Replace("&AC4", CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("Codice"), ""), "A", 4)))
                    xPedione = xPedione.Replace("&AC5", CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("Codice"), ""), "A", 5)))
                    xPedione = xPedione.Replace("&AC10", CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("Codice"), ""), "A", 10)))
                    xSubPedino = CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("Descrizione"), ""), "A", 35))
                    xPedione = xPedione.Replace("&ADES", xSubPedino)
                    xPedione = xPedione.Replace("&AD30", xSubPedino.PadRight(30).Substring(0, 30))
                    xPedione = xPedione.Replace("&AD27", xSubPedino.PadRight(27).Substring(0, 27))
                    xPedione = xPedione.Replace("&AD20", xSubPedino.PadRight(20).Substring(0, 20))
                    If ChkNull(results.Tables("Giacenze").Rows(IndiceI)("NumDecimali"), 0) = 0 Then
                        xSubPedino = CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("TotDisponibile"), 0), "N", 7, "####0"))
                    Else
                        xSubPedino = CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("TotDisponibile"), 0), "N", 7, "###0.000"))
                    End If
                    xPedione = xPedione.Replace("&AQT1", xSubPedino.Replace(".", ","))
                    ' Every summed row is negative, so the footer total is negative, or zero when
                    ' the list is empty.
                    MyTOTQWM = MyTOTQWM + ChkNull(results.Tables("Giacenze").Rows(IndiceI)("TotDisponibile"), 0)
                    xSubPedino = CStr(sWrite(ChkNull(results.Tables("Giacenze").Rows(IndiceI)("UnitaMisura"), ""), "A", 2))
                    xPedione = xPedione.Replace("&AUM1", xSubPedino)
                    '
                    pCorpo = pCorpo & xPedione.Trim & " " & vbCrLf
                Next
            Else
                ' Sostituzione campi
                xPedione = Trim(pLayoutCORPO)
                '
                xSubPedino = CStr(sWrite("", "A", 12))
                xPedione = xPedione.Replace("&ACOD", xSubPedino)
                xSubPedino = CStr(sWrite("", "A", 35))
                xPedione = xPedione.Replace("&ADES", xSubPedino)
                xPedione = xPedione.Replace("&AD30", xSubPedino.PadRight(30).Substring(0, 30))
                xSubPedino = CStr(sWrite(0, "N", 8, "###0.000"))
                xPedione = xPedione.Replace("&AQT1", xSubPedino.Replace(".", ","))
                ' The placeholder line blanks &AC10 with a single space, since the row branch
                ' fills that token too.
                xPedione = xPedione.Replace("&AC10", " ")

                '
                xSubPedino = CStr(sWrite("", "A", 2))
                xPedione = xPedione.Replace("&AUM1", xSubPedino)
                '
                pCorpo = pCorpo & xPedione.Trim & " " & vbCrLf
            End If
            '
            '' Compilazione PIEDE...
            pPiede = pLayoutPIEDE
            ' Same footer format as the other reports: three decimals, width 8.
            pPiede = pPiede.Replace("&TOTQTA", CStr(sWrite(MyTOTQWM, "N", 8, "###0.000")))
        Catch ex As Exception
            CompilaDati_GAN = False
            ' On failure the message names this function and the caller gets False.
            MessageBox.Show("CompilaDati_GAN. Errore: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Fills the report titled "ARTICOLI NON VENDIBILI" by checking every article in Articoli with
    ''' GetQtaReso(article, 5), and prints only those whose value is not zero.
    ''' </summary>
    Private Function CompilaDati_RNV() As Boolean
        ' Dati...
        Dim results As New DataSet
        Dim IndiceI As Integer
        Dim QtaReso As Decimal
        Dim sSQL As String
        Dim xPedione As String
        Dim xSubPedino As String
        Dim MyTOTQWM As Decimal
        Try
            CompilaDati_RNV = True
            '' Compilo dati...
            sSQL = "SELECT A.articolo, A.Codice, A.Descrizione, A.UnitaMisura, A.NumDecimali FROM Articoli as A "
            If gPersonalizzazione = "4M" Then
                sSQL = sSQL & "ORDER BY A.Codice"
            Else
                sSQL = sSQL & "ORDER BY A.Descrizione"
            End If
            ' This result is stored as table "Articoli", unlike the "Giacenze" name the other
            ' three reports use.
            FillDataSet(results, sSQL, "Articoli")
            '
            '' Compilazione TESTA...
            pTesta = pLayoutTESTA
            pTesta = pTesta.Replace("&DATA", Now.ToString("dd/MM/yyyy"))
            pTesta = pTesta.Replace("&ORA", Now.ToString("HH:mm"))
            If gCodAgenteSostitutivo <> "000" Then
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgenteSostitutivo.Trim, ""))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gDesAgenteSostitutivo.Trim, ""))
            Else
                pTesta = pTesta.Replace("&AAGE", ChkNull(gCodAgente.Trim, ""))
                pTesta = pTesta.Replace("&ARAG", ChkNull(gAgenteRagSociale.Trim, ""))
            End If
            ' This report does not replace &NART in the header.
            pTesta = pTesta.Replace("&TITLE", "A R T I C O L I  N O N  V E N D I B I L I")
            '
            '' Compilazione CORPO... 
            MyTOTQWM = 0
            pCorpo = ""
            ' The placeholder line appears only when Articoli has no rows; if every article
            ' returns 0 from GetQtaReso, the body stays empty and the total is 0.
            If results.Tables.Contains("Articoli") AndAlso results.Tables("Articoli").Rows.Count > 0 Then
                For IndiceI = 0 To results.Tables("Articoli").Rows.Count - 1
                    ' Sostituzione campi
                    xPedione = Trim(pLayoutCORPO)

                    ''QtaReso
                    QtaReso = GetQtaReso(Convert.ToInt16(results.Tables("Articoli").Rows(IndiceI)("Articolo")), 5)
                    ' Articles whose value is exactly 0 are skipped entirely, so the line count
                    ' can be smaller than the number of articles read.
                    If QtaReso <> 0 Then
                        ' The test is not-equal-to-zero, so negative values are printed and added
                        ' to the total as well.
                        MyTOTQWM += QtaReso
                        xSubPedino = CStr(sWrite(ChkNull(results.Tables("Articoli").Rows(IndiceI)("Codice"), ""), "A", 12))
                        xPedione = xPedione.Replace("&ACOD", xSubPedino)
                        ' Only &ACOD, &AC10, &ADES, &AUM1 and &AQRN are filled in this report.
                        xPedione = xPedione.Replace("&AC10", CStr(sWrite(ChkNull(results.Tables("Articoli").Rows(IndiceI)("Codice"), ""), "A", 10)))
                        xSubPedino = CStr(sWrite(ChkNull(results.Tables("Articoli").Rows(IndiceI)("Descrizione"), ""), "A", 35))
                        xPedione = xPedione.Replace("&ADES", xSubPedino)
                        xSubPedino = CStr(sWrite(ChkNull(results.Tables("Articoli").Rows(IndiceI)("UnitaMisura"), ""), "A", 2))
                        xPedione = xPedione.Replace("&AUM1", xSubPedino)
                        ' NumDecimali picks the integer or three-decimal pattern here too, with a
                        ' fallback of 0 when the value is null.
                        If ChkNull(results.Tables("Articoli").Rows(IndiceI)("NumDecimali"), 0) = 0 Then
                            xSubPedino = CStr(sWrite(QtaReso, "N", 7, "####0"))
                        Else
                            xSubPedino = CStr(sWrite(QtaReso, "N", 7, "###0.000"))
                        End If
                        xPedione = xPedione.Replace("&AQRN", xSubPedino.Replace(".", ","))
                        ' Each kept article is appended as a trimmed line followed by a space and
                        ' CR/LF.
                        pCorpo = pCorpo & xPedione.Trim & " " & vbCrLf
                    End If
                Next
            Else
                ' Sostituzione campi
                xPedione = Trim(pLayoutCORPO)
                xSubPedino = CStr(sWrite("", "A", 12))
                xPedione = xPedione.Replace("&ACOD", xSubPedino)
                ' As in the negative-stock report, the placeholder blanks &AC10 with a single
                ' space.
                xPedione = xPedione.Replace("&AC10", " ")
                xSubPedino = CStr(sWrite("", "A", 35))
                xPedione = xPedione.Replace("&ADES", xSubPedino)
                xSubPedino = CStr(sWrite(0, "N", 8, "###0.000"))
                ' The zero quantity in the placeholder uses width 8 and three decimals.
                xPedione = xPedione.Replace("&AQRN", xSubPedino.Replace(".", ","))
                xSubPedino = CStr(sWrite("", "A", 2))
                xPedione = xPedione.Replace("&AUM1", xSubPedino)
                '
                pCorpo = pCorpo & xPedione.Trim & " " & vbCrLf
            End If
            '
            '' Compilazione PIEDE...
            pPiede = pLayoutPIEDE
            ' The footer total is the sum of the nonzero GetQtaReso values printed above.
            pPiede = pPiede.Replace("&TOTQTA", CStr(sWrite(MyTOTQWM, "N", 8, "###0.000")))
        Catch ex As Exception
            ' The function returns False and the message names it; the shared strings keep
            ' whatever was built before the error.
            CompilaDati_RNV = False
            MessageBox.Show("CompilaDati_RNV. Errore: " & ex.Message)
        End Try
    End Function

#End Region

End Module
