Imports System.Data.SqlServerCe

Partial Module modDocumenti

    ''' <summary>
    ''' Loads into gDS the table "Sospesi": the open items (not annulled) of all the customers, the
    ''' oldest first, with the display column ImportoS. A table already there is kept, so callers
    ''' remove it to force a reload.
    ''' </summary>
    Friend Sub LoadSOSPESI()
        Dim R As DataRow
        If LoadDSTable(gDS, "SELECT * FROM Sospesi WHERE Annullato = 0 ORDER BY DataDocumento, Sospeso", "Sospesi") Then
            gDS.Tables("Sospesi").Columns.Add("ImportoS", Type.GetType("System.String"))
            For Each R In gDS.Tables("Sospesi").Rows
                R("ImportoS") = Format(R("Importo"), "#,##0.00").PadLeft(10, " "c)
            Next
            gDS.Tables("Sospesi").AcceptChanges()
        End If
    End Sub

    ''' <summary>
    ''' Collection from a customer through frmAccontoSaldo, in three forms: Sospeso = -1 collects on
    ''' account, with no open item (frmCreditori); with gIncassoTotDettPartite the amount collected
    ''' on ImportoTotale, the whole balance, is spread over all the customer's open items, credit
    ''' notes ("N") first and then the oldest; otherwise the single open item Sospeso is collected.
    ''' Each item gets one Incassi row not yet tied to a document (DocumentoTestaStampa = -1), which
    ''' the next document saved takes or GestioneStampaINCASSI prints. With open-item management the
    ''' item is annulled even when only part of it is paid, and ImportoOriginale keeps its amount
    ''' for the balance; without it the items stay open and a collection of the same reference not
    ''' yet printed is replaced by the new one (frmAccontoSaldo asks to confirm the change).
    ''' Returns True when something was collected.
    ''' </summary>
    Friend Function GestioneINCASSO(ByVal Sospeso As Integer, ByVal Cliente As Integer, ByVal RagioneSociale As String, ByVal ImportoTotale As Decimal) As Boolean
        Dim DS As New DataSet
        Dim DA As SqlCeDataAdapter
        Dim Cmd As SqlCeCommand
        Dim frmInc As frmAccontoSaldo
        Dim Righe As New List(Of DataRow)
        Dim R As DataRow
        Dim Monte As Boolean = gIncassoTotDettPartite And Sospeso <> -1
        Dim Rif As String
        Dim TipoDoc As String = ""
        Dim Divisore As Short = 0
        Dim Residuo As Decimal
        Dim GiaIncassato As Decimal = 0
        Dim Pool As Decimal
        Dim Importo As Decimal
        Dim NextIdIncasso As Integer
        Dim i As Integer

        GestioneINCASSO = False
        Try
            ' frmAccontoSaldo takes the ticket commission from gCliente.
            If gCliente.CliID <> Cliente Then
                gCliente.CliID = Cliente
                gCliente.GetDatiGenerali()
                gCliente.GetDatiContabili()
            End If

            DA = New SqlCeDataAdapter("SELECT * FROM Sospesi WHERE Cliente = @Cliente AND Annullato = 0" &
                                      If(Monte Or Sospeso = -1, "", " AND Sospeso = @Sospeso") &
                                      " ORDER BY DataDocumento, Sospeso", gConn)
            DA.SelectCommand.Parameters.AddWithValue("@Cliente", Cliente)
            If Not (Monte Or Sospeso = -1) Then DA.SelectCommand.Parameters.AddWithValue("@Sospeso", Sospeso)
            DA.Fill(DS, "Sospesi")
            DA.Dispose()

            If Sospeso = -1 Then
                ' In conto: one reference of its own for the balance of the open items.
                Residuo = 0
                For Each R In DS.Tables("Sospesi").Rows
                    Residuo += Convert.ToDecimal(R("Importo"))
                Next
                R = DS.Tables("Sospesi").NewRow
                R("Sospeso") = -1
                R("TipoDocumento") = ""
                R("AnnoDocumento") = Format(gDataDocumenti, "yyyy")
                R("NumeratoreDocumento") = ""
                R("NumeroDocumento") = 0
                R("DataDocumento") = gDataDocumenti.Date
                R("TipoScaduto") = "0"
                R("Importo") = Residuo
                R("ClienteRiferimento") = 0
                R("SiglaDocumento") = ""
                R("Divisore") = 0
                Righe.Add(R)
                Rif = "In conto del " & Format(gDataDocumenti, "dd/MM/yy")
            Else
                For Each R In DS.Tables("Sospesi").Rows
                    If Trim(Convert.ToString(R("TipoDocumento"))) = "N" Then
                        Righe.Insert(0, R)
                    Else
                        Righe.Add(R)
                    End If
                Next
                If Righe.Count = 0 Then
                    MessageBox.Show("Nessun sospeso da incassare!", "INCASSO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Function
                End If
                If Monte Then
                    Residuo = ImportoTotale
                    Rif = "Monte sospesi"
                Else
                    R = Righe(0)
                    Residuo = Convert.ToDecimal(R("Importo"))
                    TipoDoc = Trim(Convert.ToString(R("TipoDocumento")))
                    Divisore = ChkNull(R("Divisore"), 0S)
                    Rif = TipoDoc & " " & Convert.ToString(R("NumeroDocumento")) & " del " & Format(R("DataDocumento"), "dd/MM/yy")
                End If
            End If

            Cmd = New SqlCeCommand("", gConn)
            If Not gGestionePartiteAperte And Not Monte Then
                Cmd.CommandText = "SELECT SUM(Importo) FROM Incassi WHERE Cliente = @Cliente AND RifSospeso = @Sospeso " &
                                  "AND DocumentoTestaStampa = -1 AND Stampato = 0 AND Annullato = 0 AND InHost = 0"
                Cmd.Parameters.AddWithValue("@Cliente", Cliente)
                Cmd.Parameters.AddWithValue("@Sospeso", Sospeso)
                GiaIncassato = ChkNull(Cmd.ExecuteScalar, 0D)
            End If

            gImportoIncassato = 0
            frmInc = New frmAccontoSaldo(Sospeso, Rif, Cliente, RagioneSociale, Residuo, Divisore, GiaIncassato, TipoDoc)
            frmInc.ShowDialog()
            frmInc.Dispose()
            frmInc = Nothing
            Application.DoEvents()

            If gImportoIncassato = 0 Then Exit Function

            If GiaIncassato <> 0 Then
                ' The new amount takes the place of the one not yet printed.
                Cmd.CommandText = "UPDATE Incassi SET Annullato = 1 WHERE Cliente = @Cliente AND RifSospeso = @Sospeso " &
                                  "AND DocumentoTestaStampa = -1 AND Stampato = 0 AND Annullato = 0 AND InHost = 0"
                Cmd.ExecuteNonQuery()
            End If

            NextIdIncasso = Convert.ToInt32(ChkNull(EseguiSQL("SELECT MAX(Incasso) AS Num FROM Incassi", True), 0) + 1)
            Pool = gImportoIncassato
            For i = 0 To Righe.Count - 1
                R = Righe(i)
                Importo = Convert.ToDecimal(R("Importo"))
                ' A credit note is settled in full, so its amount adds to what is left to spread;
                ' every other item takes what is left up to its amount, the last one all of it.
                If Trim(Convert.ToString(R("TipoDocumento"))) <> "N" Then
                    If i = Righe.Count - 1 Or Pool < Importo Then Importo = Pool
                End If
                Pool -= Importo

                Cmd.Parameters.Clear()
                Cmd.CommandText = "INSERT INTO Incassi (Agente, Incasso, Annullato, Cliente, TipoDocumento, AnnoDocumento, " &
                                  "NumeratoreDocumento, NumeroDocumento, DataDocumento, TipoScaduto, Importo, ClienteRiferimento, " &
                                  "DataIncasso, DocumentoTestaStampa, RifSospeso, Stampato, SiglaDocumento, Divisore, " &
                                  "ImportoOriginale, InHost, ImportoCommissione, ImportoTicket) VALUES (" &
                                  "@Agente, @Incasso, 0, @Cliente, @TipoDocumento, @AnnoDocumento, " &
                                  "@NumeratoreDocumento, @NumeroDocumento, @DataDocumento, @TipoScaduto, @Importo, @ClienteRiferimento, " &
                                  "@DataIncasso, -1, @RifSospeso, 0, @SiglaDocumento, @Divisore, " &
                                  "@ImportoOriginale, 0, @ImportoCommissione, @ImportoTicket)"
                Cmd.Parameters.AddWithValue("@Agente", gAgente)
                Cmd.Parameters.AddWithValue("@Incasso", NextIdIncasso)
                Cmd.Parameters.AddWithValue("@Cliente", Cliente)
                Cmd.Parameters.AddWithValue("@TipoDocumento", ChkNull(R("TipoDocumento"), ""))
                Cmd.Parameters.AddWithValue("@AnnoDocumento", ChkNull(R("AnnoDocumento"), ""))
                Cmd.Parameters.AddWithValue("@NumeratoreDocumento", ChkNull(R("NumeratoreDocumento"), ""))
                Cmd.Parameters.AddWithValue("@NumeroDocumento", Convert.ToString(R("NumeroDocumento")))
                Cmd.Parameters.AddWithValue("@DataDocumento", R("DataDocumento"))
                Cmd.Parameters.AddWithValue("@TipoScaduto", ChkNull(R("TipoScaduto"), ""))
                Cmd.Parameters.AddWithValue("@Importo", Importo)
                Cmd.Parameters.AddWithValue("@ClienteRiferimento", ChkNull(R("ClienteRiferimento"), 0D))
                Cmd.Parameters.AddWithValue("@DataIncasso", gDataDocumenti.Date.Add(Now.TimeOfDay))
                Cmd.Parameters.AddWithValue("@RifSospeso", R("Sospeso"))
                Cmd.Parameters.AddWithValue("@SiglaDocumento", ChkNull(R("SiglaDocumento"), ""))
                Cmd.Parameters.AddWithValue("@Divisore", ChkNull(R("Divisore"), 0S))
                ' The balance counts what an annulled item has not been paid (Stampe Calcola_SaldoContabile).
                Cmd.Parameters.AddWithValue("@ImportoOriginale", If(gGestionePartiteAperte, Convert.ToDecimal(R("Importo")), 0D))
                Cmd.Parameters.AddWithValue("@ImportoCommissione", gImportoCommissione)
                Cmd.Parameters.AddWithValue("@ImportoTicket", gImportoTicket)
                If Cmd.ExecuteNonQuery() > 0 Then
                    GestioneINCASSO = True
                    ' Commission and ticket go on the first receipt only.
                    gImportoCommissione = 0
                    gImportoTicket = 0
                    If gGestionePartiteAperte And Sospeso <> -1 Then
                        Cmd.Parameters.Clear()
                        Cmd.CommandText = "UPDATE Sospesi SET Annullato = 1 WHERE Cliente = @Cliente AND Sospeso = @Sospeso"
                        Cmd.Parameters.AddWithValue("@Cliente", Cliente)
                        Cmd.Parameters.AddWithValue("@Sospeso", R("Sospeso"))
                        Cmd.ExecuteNonQuery()
                    End If
                End If
                NextIdIncasso += 1
                If Pool = 0 Then Exit For
            Next
            Cmd.Dispose()

            If GestioneINCASSO Then
                Aggiorna_Flags(AggiornaFlags.Dopo_Incasso)
                ' A collection marks the customer visited on the route.
                Check_ClienteVisitato(Cliente, True)
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Prints the receipt of the customer's collections not tied to a document and not printed yet
    ''' (type "I"; Stampe then marks them printed), when there are any. Printing follows
    ''' gStampaIncassi (0 = no receipts); a reprint asked for by the agent (Ristampa) always prints.
    ''' </summary>
    Friend Sub GestioneStampaINCASSI(ByVal Cliente As Integer, ByVal RagioneSociale As String, ByVal Ristampa As Boolean)
        Dim Cmd As SqlCeCommand
        Dim nIncassi As Integer

        If gStampaIncassi = 0 And Not Ristampa Then Exit Sub
        Cmd = New SqlCeCommand("SELECT COUNT(*) FROM Incassi WHERE Annullato = 0 AND Cliente = @Cliente " &
                               "AND DocumentoTestaStampa = -1 AND Stampato = 0", gConn)
        Cmd.Parameters.AddWithValue("@Cliente", Cliente)
        nIncassi = Convert.ToInt32(ChkNull(Cmd.ExecuteScalar, 0D))
        Cmd.Dispose()
        If nIncassi <> 0 Then
            formSTAMPA_ShowDialog("I", -1, Cliente)
        End If
    End Sub

    ''' <summary>
    ''' Undoes the customer's collections not yet tied to a document nor printed (those a new
    ''' document being annulled would have taken): their open items are open again and the
    ''' collections are deleted. gDS "Sospesi" is loaded again.
    ''' </summary>
    Friend Sub RipristinaSospesi(ByVal Cliente As Integer)
        Dim Cmd As New SqlCeCommand("UPDATE Sospesi SET Annullato = 0 WHERE Cliente = @Cliente AND Sospeso IN " &
                                    "(SELECT RifSospeso FROM Incassi WHERE Cliente = @Cliente " &
                                    "AND DocumentoTestaStampa = -1 AND Stampato = 0 AND Annullato = 0)", gConn)
        Cmd.Parameters.AddWithValue("@Cliente", Cliente)
        Cmd.ExecuteNonQuery()
        Cmd.CommandText = "DELETE FROM Incassi WHERE Cliente = @Cliente " &
                          "AND DocumentoTestaStampa = -1 AND Stampato = 0 AND Annullato = 0"
        Cmd.ExecuteNonQuery()
        Cmd.Dispose()

        If gDS.Tables.Contains("Sospesi") Then
            gDS.Tables.Remove("Sospesi")
        End If
        LoadSOSPESI()
    End Sub

    ''' <summary>
    ''' The cheques the customer gave for the collections (frmAssegni, on the total collected from
    ''' him). Nothing opens when there are no collections, or when they have all been transmitted;
    ''' Flag shows why.
    ''' </summary>
    Friend Sub Assegni(ByVal Cliente As Integer, ByVal RagioneSociale As String, ByVal Flag As Boolean)
        Dim Cmd As New SqlCeCommand("SELECT SUM(Importo) FROM Incassi WHERE Annullato = 0 AND Cliente = @Cliente", gConn)
        Dim Importo As Decimal
        Dim nNonTrasmessi As Integer
        Dim fAssegni As frmAssegni

        Cmd.Parameters.AddWithValue("@Cliente", Cliente)
        Importo = ChkNull(Cmd.ExecuteScalar, 0D)
        Cmd.CommandText = "SELECT COUNT(*) FROM Incassi WHERE Annullato = 0 AND InHost = 0 AND Cliente = @Cliente"
        nNonTrasmessi = Convert.ToInt32(ChkNull(Cmd.ExecuteScalar, 0D))
        Cmd.Dispose()

        If Importo = 0 Then
            If Flag Then
                MessageBox.Show("Non ci sono incassi per il cliente selezionato!", "INCASSI",
                                MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
        ElseIf nNonTrasmessi = 0 Then
            If Flag Then
                MessageBox.Show("Impossibile modificare l'incasso già trasmesso!", "INCASSI",
                                MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
        Else
            fAssegni = New frmAssegni(Cliente, RagioneSociale, Importo)
            fAssegni.ShowDialog()
            fAssegni.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The search by code finds the first code not lower than the one typed, so the row chosen may
    ''' belong to another code: then the agent confirms it. The typed code is compared zero-padded
    ''' to the length of the code when codes have a fixed length. True goes on, False cancels.
    ''' </summary>
    Friend Function CTRLCodiceScelto(ByVal CodiceDigitato As String, ByVal Codice As Object, ByVal Descrizione As Object, ByVal Entita As String, ByVal LunghezzaFissa As Boolean) As Boolean
        Dim sCodice As String = Trim(Convert.ToString(Codice))
        Dim sDigitato As String = Trim(CodiceDigitato)

        If sDigitato = "" Then Return True
        If LunghezzaFissa Then sDigitato = sDigitato.PadLeft(sCodice.Length, "0"c)
        If String.Compare(sDigitato, sCodice, True) = 0 Then Return True

        Return MessageBox.Show("Il codice " & sDigitato & " non esiste." & vbCrLf &
                               "Confermi " & Entita & " " & sCodice & " " & Trim(Convert.ToString(Descrizione)) & "?",
                               Entita, MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                               MessageBoxDefaultButton.Button2) = DialogResult.Yes
    End Function

End Module
