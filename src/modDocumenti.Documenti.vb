Imports System.Data.SqlServerCe

Partial Module modDocumenti

#Region "Documenti"

    ''' <summary>
    ''' Loads the session tables of gDS read by the document screens, replacing the previous ones:
    ''' "DocumentiTeste", the heads of the customer (Cliente = 0: the warehouse document DocumentoTesta
    ''' of type TipoDocumento) in DocumentoTesta order, with ImportoS, the total as the grid shows it;
    ''' "DocumentiRighe", the rows of DocumentoTesta (-1: none, a new document).
    ''' </summary>
    Friend Sub LoadDocumentiCliente(ByVal Cliente As Integer, ByVal DocumentoTesta As Integer, ByVal TipoDocumento As String)
        Dim DA As SqlCeDataAdapter

        If gDS.Tables.Contains("DocumentiTeste") Then gDS.Tables.Remove("DocumentiTeste")
        If Cliente = 0 Then
            DA = New SqlCeDataAdapter("SELECT * FROM DocumentiTeste WHERE Annullato = 0 AND DocumentoTesta = @Documento AND TipoDocumento = @TipoDocumento ORDER BY DocumentoTesta", gConn)
            DA.SelectCommand.Parameters.AddWithValue("@Documento", DocumentoTesta)
            DA.SelectCommand.Parameters.AddWithValue("@TipoDocumento", TipoDocumento)
        Else
            DA = New SqlCeDataAdapter("SELECT * FROM DocumentiTeste WHERE Annullato = 0 AND Cliente = @Cliente ORDER BY DocumentoTesta", gConn)
            DA.SelectCommand.Parameters.AddWithValue("@Cliente", Cliente)
        End If
        DA.Fill(gDS, "DocumentiTeste")
        DA.Dispose()

        With gDS.Tables("DocumentiTeste")
            .Columns.Add("ImportoS", GetType(String))
            For Each Testa As DataRow In .Rows
                Testa("ImportoS") = Format(ChkNull(Testa("TotaleLordoDocumento"), 0D), "#,##0.00").PadLeft(8)
            Next
            .AcceptChanges()
        End With

        LoadRigheDocumento(DocumentoTesta)
    End Sub

    ''' <summary>
    ''' gDS "DocumentiRighe": the stored rows of the document with the article columns the rows added
    ''' by frmQtaArticolo carry (CodArticolo, DesArticolo, Barcode, TipoArticolo, PrezzoBase) and the
    ''' letter of the row type (DesTipoRiga). With Sconto1aValore the value discount, stored in
    ''' ScontoValore, goes back to PercSconto1, where the screen keeps it.
    ''' </summary>
    Private Sub LoadRigheDocumento(ByVal DocumentoTesta As Integer)
        If gDS.Tables.Contains("DocumentiRighe") Then gDS.Tables.Remove("DocumentiRighe")
        Dim DA As New SqlCeDataAdapter("SELECT R.*, A.Codice AS CodArticolo, A.Descrizione AS DesArticolo, A.Barcode, A.TipoArticolo, " & _
                                       "A." & If(gTipoRecord = "1", "PrezzoNetto", "PrezzoUFF1") & " AS PrezzoBase " & _
                                       "FROM DocumentiRighe AS R LEFT OUTER JOIN Articoli AS A ON A.Articolo = R.Articolo " & _
                                       "WHERE R.Annullato = 0 AND R.DocumentoTesta = @Documento ORDER BY R.NumeroRiga", gConn)
        DA.SelectCommand.Parameters.AddWithValue("@Documento", DocumentoTesta)
        DA.Fill(gDS, "DocumentiRighe")
        DA.Dispose()

        With gDS.Tables("DocumentiRighe")
            .Columns.Add("DesTipoRiga", GetType(String))
            ' The rows stay added ones, as the document screen takes them: a row it deletes leaves the table.
            For Each Riga As DataRow In .Rows
                Riga.SetAdded()
                For k As Integer = 1 To 10
                    If Convert.ToString(Riga("TipoRiga")) = gCausaleRiga(k).TipoRiga Then
                        Riga("DesTipoRiga") = gCausaleRiga(k).DesTipoRiga
                        Exit For
                    End If
                Next
                If gSconto1aValore = 1 Then Riga("PercSconto1") = ChkNull(Riga("ScontoValore"), 0D)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Opens the document screen on a new (DocumentoTesta -1 or a new id: the next free one is taken)
    ''' or stored document and returns whether it was saved. A customer's document gets his price list
    ''' and discount campaigns for the article search; a warehouse document (Cliente -1) has no
    ''' customer. After the screen: a new goods movement gets its DocumentiTesteAltro row (causale,
    ''' exchange agent), then the document saved with "print" is printed, each document of an order
    ''' split by supplier in turn, all again when a reprint is asked for the last one.
    ''' </summary>
    Friend Function InsMod_Documento(ByVal NuovoDocumento As Boolean, ByVal TipoDocumento As String, ByVal DocumentoTesta As Integer, ByVal NumeroDocumento As Integer, ByVal Cliente As Integer, ByVal RagioneSociale As String, ByVal Modificabile As Boolean, ByVal MM_Causale As Integer, ByVal MM_AgenteScambio As Integer, ByVal MM_Segno As String) As Boolean
        Dim Saved As Boolean = False
        Dim Ristampa As Boolean

        If Cliente > 0 Then
            Dim SoloCaricati As Boolean = SoloArticoliCaricati(TipoDocumento)
            gCliente.LoadListinoCliente(True, SoloCaricati)
            gCliente.LoadPromoScontiCliente(True, SoloCaricati)
        Else
            gCliente.CliID = 0
            gCliente.GetDatiGenerali()
            gCliente.GetDatiContabili()
        End If

        If NuovoDocumento Then
            DocumentoTesta = Convert.ToInt32(ChkNull(EseguiSQL("SELECT MAX(DocumentoTesta) FROM DocumentiTeste", True), 0D)) + 1
        End If
        LoadRigheDocumento(DocumentoTesta)

        gStampaDoc = False
        formDocumentiRighe_ShowDialog(Cliente, TipoDocumento, DocumentoTesta, NuovoDocumento, RagioneSociale, Saved, NumeroDocumento, Modificabile, MM_Segno)
        If Not Saved Then Return False
        ' A sale marks the customer visited on the route.
        Check_ClienteVisitato(Cliente, True)

        If NuovoDocumento And TipoDocumento = gTipoDocumento(gTD.MOVIMENTO_MERCE).Sigla Then
            Dim Cmd As New SqlCeCommand("INSERT INTO DocumentiTesteAltro (DocumentoTesta, Annullato, Agente, CausaleMM, AgenteScambio) " & _
                                        "VALUES (@Documento, 0, @Agente, @CausaleMM, @AgenteScambio)", gConn)
            Cmd.Parameters.AddWithValue("@Documento", DocumentoTesta)
            Cmd.Parameters.AddWithValue("@Agente", gAgente)
            Cmd.Parameters.AddWithValue("@CausaleMM", MM_Causale)
            Cmd.Parameters.AddWithValue("@AgenteScambio", MM_AgenteScambio)
            Cmd.ExecuteNonQuery()
            Cmd.Dispose()
        End If

        If gStampaDoc Then
            gStampaDoc = False
            Do
                For Doc As Integer = gDocStampa To gNumDocMultiBolla
                    If formSTAMPA_ShowDialog(TipoDocumento, Doc, 0, gNumDocMultiBolla, gNumDocMultiBolla > gDocStampa, Ristampa) Then
                        For Each Testa As DataRow In gDS.Tables("DocumentiTeste").Select("DocumentoTesta = " & Doc)
                            Testa("Stampato") = True
                        Next
                    End If
                Next
            Loop While Ristampa
        End If

        Return True
    End Function

    ''' <summary>
    ''' Deletes a stored document, after the question when asked; a transmitted one is refused. Its
    ''' stock goes back, its rows, head and DocumentiTesteAltro row are deleted, its own collection and
    ''' open item go with it. The collections of open items tied to it are deleted and their open items
    ''' open again (with cheque handling also the customer's cheques are deleted), unless collections
    ''' are not printed and cheques not handled. The number goes back when it was the last issued and
    ''' RecuperaNumLastDocCanc is set. True when deleted; the caller drops the head from gDS.
    ''' </summary>
    Friend Function EliminazioneDocumento(ByVal TipoDocumento As String, ByVal NumeroDocumento As Integer, ByVal DocumentoTesta As Integer, ByVal Cliente As Integer, ByVal InHost As Boolean, ByVal RichiediConferma As Boolean) As Boolean
        Dim ClDoc As New clDocumento(Trim(TipoDocumento))
        ' Come in frmDocumentiRighe.AnnullaDOCUMENTO e FRMCONFERMADOCUMENTO.cmdAnnulla_Click
        Dim CancellaIncassiSospesi As Boolean = (gStampaIncassi = 0 Or gStampaIncassi = 3) And Not gGestioneAssegni
        Dim S As String

        If InHost Then
            MessageBox.Show("Impossibile annullare un documento già trasmesso!", "ANNULLA DOCUMENTO", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End If

        If RichiediConferma Then
            S = ClDoc.pDescrizione.Trim & " N. " & NumeroDocumento & vbCrLf
            If CancellaIncassiSospesi Then
                S &= "Proseguendo, il documento verrà eliminato!"
            ElseIf gGestioneAssegni Then
                S &= "Proseguendo, il documento, eventuali incassi abbinati e tutti gli assegni del cliente verranno eliminati!"
            Else
                S &= "Proseguendo, il documento ed eventuali incassi abbinati del cliente verranno eliminati!"
            End If
            If MessageBox.Show(S & vbCrLf & "Proseguire?", "ANNULLA DOCUMENTO", MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                               MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then
                Return False
            End If
        End If

        Try
            ' RIPRISTINO GIACENZE: prima di cancellare le righe che le hanno prese
            If ClDoc.pGestioneGiacenze Then
                RipristinaGiacenze(DocumentoTesta, ClDoc.pSegnoScarico, If(Trim(TipoDocumento) = "N", "N", ""))
            End If
            ClDoc.GetNumeroDoc()

            Dim Cmd As New SqlCeCommand("", gConn)
            Cmd.Parameters.AddWithValue("@Documento", DocumentoTesta)
            ' INCASSI ABBINATI
            If Not CancellaIncassiSospesi Then
                If gGestionePartiteAperte Then
                    Cmd.CommandText = "UPDATE Sospesi SET Annullato = 0 WHERE Sospeso IN " & _
                                      "(SELECT RifSospeso FROM Incassi WHERE DocumentoTestaStampa = @Documento AND RifSospeso <> 0 AND Annullato = 0)"
                    Cmd.ExecuteNonQuery()
                End If
                Cmd.CommandText = "DELETE FROM Incassi WHERE DocumentoTestaStampa = @Documento"
            Else
                Cmd.CommandText = "DELETE FROM Incassi WHERE DocumentoTestaStampa = @Documento AND RifSospeso = 0"
            End If
            Cmd.ExecuteNonQuery()
            ' RIGHE, TESTA, TESTA ALTRO
            For Each Tabella As String In New String() {"DocumentiRighe", "DocumentiTeste", "DocumentiTesteAltro"}
                Cmd.CommandText = "DELETE FROM " & Tabella & " WHERE DocumentoTesta = @Documento"
                Cmd.ExecuteNonQuery()
            Next

            ' SOSPESO DEL DOCUMENTO
            Cmd.Parameters.Clear()
            Cmd.CommandText = "UPDATE Sospesi SET Annullato = 1 WHERE Cliente = @Cliente AND TipoDocumento = @TipoDocumento " & _
                              "AND AnnoDocumento = @Anno AND NumeratoreDocumento = @Numeratore AND NumeroDocumento = @Numero"
            Cmd.Parameters.AddWithValue("@Cliente", Cliente)
            Cmd.Parameters.AddWithValue("@TipoDocumento", Trim(TipoDocumento))
            Cmd.Parameters.AddWithValue("@Anno", ClDoc.pAnno)
            Cmd.Parameters.AddWithValue("@Numeratore", ClDoc.pNumeratore)
            Cmd.Parameters.AddWithValue("@Numero", NumeroDocumento)
            Cmd.ExecuteNonQuery()
            ' ASSEGNI DEL CLIENTE
            If gGestioneAssegni Then
                Cmd.Parameters.Clear()
                Cmd.CommandText = "DELETE FROM Assegni WHERE Cliente = @Cliente"
                Cmd.Parameters.AddWithValue("@Cliente", Cliente)
                Cmd.ExecuteNonQuery()
            End If
            Cmd.Dispose()

            ' RECUPERO NUMERO: solo se era l'ultimo emesso
            If gRecuperaNumLastDocCanc And ClDoc.pNumero = NumeroDocumento Then ClDoc.DecrNumeroDoc()

            Aggiorna_Flags(AggiornaFlags.Dopo_Elimina_Doc)

            If gDS.Tables.Contains("Sospesi") Then
                gDS.Tables.Remove("Sospesi")
                LoadSOSPESI()
            End If

        Catch ex As Exception
            MessageBox.Show("ANNULLA DOCUMENTO. Errore: " & ex.Message, "ANNULLA DOCUMENTO")
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' "Documents of this customer" from the customer list and the visit routes: loads the customer,
    ''' shows his note (Note comes back "" once "Non visualizzare più in seguito" is ticked) and then,
    ''' as frmSospesi.Documenti, the document screen, or straight a new document of the customer's
    ''' type when he has none yet and the type may not be changed.
    ''' </summary>
    Friend Sub GestioneDocumenti(ByVal Cliente As Integer, ByVal CodCliente As String, ByVal RagioneSociale As String, ByVal TipoDocumento As String, ByRef Note As String, ByVal Chiamante As Form)
        Try
            gCliente.CliID = Cliente
            gCliente.GetDatiGenerali()
            gCliente.GetDatiContabili()

            If Note <> "" Then
                If Not formMsg_ShowDialog("NOTE CLIENTE", Note.Replace("|", vbCrLf)) Then Note = ""
            End If

            LoadDocumentiCliente(Cliente, -1, "")
            If gDS.Tables("DocumentiTeste").Rows.Count > 0 Or TipoDocumento.Trim = "" Or SceltaDocumentoAbilitata() Then
                formTipoDocumento_ShowDialog(Cliente, CodCliente, RagioneSociale, Chiamante)
            Else
                InsMod_Documento(True, TipoDocumento.Trim, -1, 0, Cliente, RagioneSociale, True, 0, 0, "+")
            End If
        Catch ex As Exception
            MessageBox.Show("Nuovo Documento. Errore: " & ex.Message, "DOCUMENTI")
        End Try
    End Sub

    ''' <summary>May the agent choose another type for a customer with a fixed document type.</summary>
    Friend Function SceltaDocumentoAbilitata() As Boolean
        Return gModificaTipoDocumento
    End Function

    ''' <summary>
    ''' The article search of this document type lists only loaded articles: the type's flag (7th
    ''' character of TipoDocumentoX), when FiltraArtCarico is set.
    ''' </summary>
    Friend Function SoloArticoliCaricati(ByVal TipoDocumento As String) As Boolean
        For i As Integer = 0 To 13
            If gTipoDocumento(i).Sigla = Trim(TipoDocumento) Then Return gFiltraArtCarico And gTipoDocumento(i).SoloArtCaricati
        Next
        Return False
    End Function

    ''' <summary>
    ''' Copies printed of a document of this type (9th character of TipoDocumentoX); collections,
    ''' open items and other prints take NumeroCopie of [Stampa].
    ''' </summary>
    Friend Function NumeroCopieStampa(ByVal TipoDocumento As String) As Integer
        For i As Integer = 0 To 13
            If gTipoDocumento(i).Sigla = Trim(TipoDocumento) Then Return gTipoDocumento(i).NumeroCopie
        Next
        Return gNumeroCopie
    End Function

#End Region

End Module
