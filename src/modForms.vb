''' <summary>
''' Keeps one shared instance of each application form in module fields and opens those forms
''' through helper routines. Each helper creates its form only when the field is Nothing or the form
''' is disposed. It then copies the caller's arguments into the form's properties, calls a load
''' routine and shows the form modally, and afterwards hands back any result the form left in its
''' properties. Several forms serve more than one helper, so those helpers reset result fields such
''' as Risposta or Result before showing the form. Bulk disposal leaves the fields set, which is why
''' every helper tests IsDisposed as well as Nothing.
''' </summary>
Module modForms
    Friend formMENU As frmMenu
    Friend formCreditori As frmCreditori
    Friend formSospesi As frmSospesi
    Friend formGiri As frmGiri
    Friend formCMV As frmCausaliMancataVisita
    Friend formClienti As frmClienti
    Friend formMovMerce As frmMovMerce
    Friend formTotali As frmTotali
    Friend formTipoDocumento As frmTipoDocumento
    Friend formDocumentiRighe As frmDocumentiRighe
    Friend formRicArticoli As frmRicArticoli
    Friend formQtaArticolo As frmQtaArticolo
    Friend formConfermaDocumento As frmConfermaDocumento
    Friend formExport As frmExport
    Friend formMSG As frmMSG
    Friend formSETUP As frmSetup
    Friend formMULTIUSO As frmMultiUso
    Friend formCassa As frmCassa

    Friend formNotaSpese As frmNotaSpese

    ''' <summary>
    ''' Only builds the menu, passing the splash form to its constructor; it never shows the menu.
    ''' While a live menu exists it is kept, so the splash argument has no effect on later calls.
    ''' </summary>
    Friend Sub formMENU_New(ByVal fSplash As frmSplash)
        If formMENU Is Nothing OrElse formMENU.IsDisposed Then formMENU = New frmMenu(fSplash)
    End Sub

    Friend Sub formCreditori_ShowDialog()
        If formCreditori Is Nothing OrElse formCreditori.IsDisposed Then formCreditori = New frmCreditori()
        formCreditori.LoadMe()
        formCreditori.ShowDialog()
    End Sub

    Friend Sub formCassa_ShowDialog()
        If formCassa Is Nothing OrElse formCassa.IsDisposed Then formCassa = New frmCassa()
        formCassa.LoadMe()
        formCassa.ShowDialog()
    End Sub

    Friend Sub formNotaSpese_ShowDialog()
        If formNotaSpese Is Nothing OrElse formNotaSpese.IsDisposed Then formNotaSpese = New frmNotaSpese()
        formNotaSpese.LoadMe()
        formNotaSpese.ShowDialog()
    End Sub

    ''' <summary>
    ''' Cliente and GeneraDocumenti are assigned on every call before LoadMe, because the reused
    ''' instance would otherwise keep the values from the previous customer.
    ''' </summary>
    Friend Sub formSospesi_ShowDialog(ByVal aCliente As Integer, ByVal aGeneraDocumenti As Boolean)
        If formSospesi Is Nothing OrElse formSospesi.IsDisposed Then formSospesi = New frmSospesi()
        formSospesi.Cliente = aCliente
        formSospesi.GeneraDocumenti = aGeneraDocumenti
        formSospesi.LoadMe()
        formSospesi.ShowDialog()
    End Sub

    Friend Sub formGiri_ShowDialog()
        If formGiri Is Nothing OrElse formGiri.IsDisposed Then formGiri = New frmGiri()
        formGiri.LoadMe()
        formGiri.ShowDialog()
        ' After the route screen closes, every cached form except formMENU and formClienti is
        ' disposed and a collection is forced. The fields still point at the disposed forms, and
        ' the IsDisposed tests in each helper rebuild them on their next use.
        If formGiri IsNot Nothing Then formGiri.Dispose()
        If formCreditori IsNot Nothing Then formCreditori.Dispose()
        If formSospesi IsNot Nothing Then formSospesi.Dispose()
        If formCMV IsNot Nothing Then formCMV.Dispose()
        If formMovMerce IsNot Nothing Then formMovMerce.Dispose()
        If formTotali IsNot Nothing Then formTotali.Dispose()
        If formTipoDocumento IsNot Nothing Then formTipoDocumento.Dispose()
        If formDocumentiRighe IsNot Nothing Then formDocumentiRighe.Dispose()
        If formRicArticoli IsNot Nothing Then formRicArticoli.Dispose()
        If formQtaArticolo IsNot Nothing Then formQtaArticolo.Dispose()
        If formConfermaDocumento IsNot Nothing Then formConfermaDocumento.Dispose()
        If formExport IsNot Nothing Then formExport.Dispose()
        If formMSG IsNot Nothing Then formMSG.Dispose()
        If formSETUP IsNot Nothing Then formSETUP.Dispose()
        If formMULTIUSO IsNot Nothing Then formMULTIUSO.Dispose()
        If formCassa IsNot Nothing Then formCassa.Dispose()
        If formNotaSpese IsNot Nothing Then formNotaSpese.Dispose()
        GC.Collect() 'forza la garbage collection
    End Sub

    Friend Sub formCMV_ShowDialog(ByVal Giro As DataRow)
        If formCMV Is Nothing OrElse formCMV.IsDisposed Then formCMV = New frmCausaliMancataVisita
        formCMV.pGiro = Giro
        formCMV.LoadMe()
        formCMV.ShowDialog()
        ' Clears the DataRow reference held by the reused form once the dialog has closed.
        If formCMV.pGiro IsNot Nothing Then formCMV.pGiro = Nothing
    End Sub

    Friend Sub formClienti_ShowDialog()
        If formClienti Is Nothing OrElse formClienti.IsDisposed Then formClienti = New frmClienti()
        formClienti.LoadMe()
        formClienti.ShowDialog()
        ' Same bulk disposal as after the route screen, except that this list includes formClienti
        ' itself and leaves out formGiri.
        If formClienti IsNot Nothing Then formClienti.Dispose()
        If formCreditori IsNot Nothing Then formCreditori.Dispose()
        If formSospesi IsNot Nothing Then formSospesi.Dispose()
        If formCMV IsNot Nothing Then formCMV.Dispose()
        If formMovMerce IsNot Nothing Then formMovMerce.Dispose()
        If formTotali IsNot Nothing Then formTotali.Dispose()
        If formTipoDocumento IsNot Nothing Then formTipoDocumento.Dispose()
        If formDocumentiRighe IsNot Nothing Then formDocumentiRighe.Dispose()
        If formRicArticoli IsNot Nothing Then formRicArticoli.Dispose()
        If formQtaArticolo IsNot Nothing Then formQtaArticolo.Dispose()
        If formConfermaDocumento IsNot Nothing Then formConfermaDocumento.Dispose()
        If formExport IsNot Nothing Then formExport.Dispose()
        If formMSG IsNot Nothing Then formMSG.Dispose()
        If formSETUP IsNot Nothing Then formSETUP.Dispose()
        If formMULTIUSO IsNot Nothing Then formMULTIUSO.Dispose()
        If formCassa IsNot Nothing Then formCassa.Dispose()
        If formNotaSpese IsNot Nothing Then formNotaSpese.Dispose()
        GC.Collect() 'forza la garbage collection
    End Sub

    Friend Sub formMovMerce_ShowDialog()
        If formMovMerce Is Nothing OrElse formMovMerce.IsDisposed Then formMovMerce = New frmMovMerce()
        formMovMerce.LoadMe()
        formMovMerce.ShowDialog()
    End Sub

    ''' <summary>
    ''' Customer, document number and document total are set on the reused instance before LoadMe
    ''' and ShowDialog are called.
    ''' </summary>
    Friend Sub formTotali_ShowDialog(ByVal aCliente As Integer, ByVal aNumDoc As Integer, ByVal aTotDoc As Double)
        If formTotali Is Nothing OrElse formTotali.IsDisposed Then formTotali = New frmTotali
        formTotali.Cliente = aCliente
        formTotali.NumDoc = aNumDoc
        formTotali.TotDoc = aTotDoc
        formTotali.LoadMe()
        formTotali.ShowDialog()
    End Sub

    Friend Sub formTipoDocumento_ShowDialog(ByVal aCliente As Integer, ByVal aCodCliente As String, ByVal aRagCliente As String, ByVal aFrom As Object)
        If formTipoDocumento Is Nothing OrElse formTipoDocumento.IsDisposed Then formTipoDocumento = New frmTipoDocumento
        formTipoDocumento.Cliente = aCliente
        formTipoDocumento.CodCliente = aCodCliente
        formTipoDocumento.RagCliente = aRagCliente
        formTipoDocumento.From = aFrom
        ' LoadMe returns a Boolean here; when it is False the form is not shown and the routine
        ' simply returns.
        If formTipoDocumento.LoadMe Then formTipoDocumento.ShowDialog()
    End Sub

    ''' <summary>
    ''' aSaved travels both ways. The caller's value seeds the form's Saved property, and after the
    ''' dialog closes whatever Saved holds is written back. For example, passing False and then
    ''' saving in the form leaves the caller's variable True.
    ''' </summary>
    Friend Sub formDocumentiRighe_ShowDialog(ByVal aCliente As Integer, ByVal aTipoDocumento As String, ByVal aDocumento As Integer, ByVal aIsNewDoc As Boolean _
                                             , ByVal aRagioneSociale As String, ByRef aSaved As Boolean, ByVal aNDoc As Integer, ByVal aModificabile As Boolean _
                                             , Optional ByVal aSegno As Char = "+"c)
        If formDocumentiRighe Is Nothing OrElse formDocumentiRighe.IsDisposed Then formDocumentiRighe = New frmDocumentiRighe
        formDocumentiRighe.Cliente = aCliente
        formDocumentiRighe.TipoDocumento = aTipoDocumento
        formDocumentiRighe.Documento = aDocumento
        formDocumentiRighe.IsNewDoc = aIsNewDoc
        formDocumentiRighe.RagioneSociale = aRagioneSociale
        formDocumentiRighe.Saved = aSaved
        formDocumentiRighe.NDoc = aNDoc
        formDocumentiRighe.Modificabile = aModificabile
        formDocumentiRighe.Segno = aSegno
        formDocumentiRighe.LoadMe()
        formDocumentiRighe.ShowDialog()
        aSaved = formDocumentiRighe.Saved
    End Sub

    Friend Sub formRicArticoli_ShowDialog( _
                            ByVal aTipoDocumento As String _
                            , ByVal aNumDoc As Integer _
                            , ByVal aCliente As Integer _
                            , ByVal aTabella As String _
                            , ByVal aCatArt1 As Integer _
                            , ByVal aCatArt2 As Integer _
                            , ByVal aCodCat1 As String _
                            , ByVal aCodCampagnaOmaggio As String _
                            , ByVal aTipoCampagna As String _
                            , Optional ByVal aSegno As Char = "+"c _
                           )
        ' All search filters, including Segno, which defaults to "+", are reassigned on each call
        ' so none carry over from the previous search on the shared instance.
        If formRicArticoli Is Nothing OrElse formRicArticoli.IsDisposed Then formRicArticoli = New frmRicArticoli
        formRicArticoli.TipoDocumento = aTipoDocumento
        formRicArticoli.NumDoc = aNumDoc
        formRicArticoli.Cliente = aCliente
        formRicArticoli.Tabella = aTabella
        formRicArticoli.CatArt1 = aCatArt1
        formRicArticoli.CatArt2 = aCatArt2
        formRicArticoli.CodCat1 = aCodCat1
        formRicArticoli.CodCampagnaOmaggio = aCodCampagnaOmaggio
        formRicArticoli.TipoCampagna = aTipoCampagna
        formRicArticoli.Segno = aSegno
        formRicArticoli.LoadMe()
        formRicArticoli.ShowDialog()
    End Sub

    Friend Sub formQtaArticolo_ShowDialog( _
                            ByVal aTipoDocumento As String _
                            , ByVal aNumDoc As Integer _
                            , ByVal aCliente As Integer _
                            , ByVal aDocumentoRiga As Integer _
                            , ByVal aCausaleRiga As Char _
                            , ByVal aArticolo As Integer _
                            , ByVal aCodArticolo As String _
                            , ByVal aDesArticolo As String _
                            , ByVal aLotto As String _
                            , ByVal aQta As Double _
                            , ByVal aModificaRiga As Boolean _
                            , ByVal aCampagnaOmaggio As String _
                           )
        ' FormCalled is True only while this helper drives the form. It is set before the
        ' properties and LoadMe, and reset after the dialog, including when LoadMe returns False
        ' and nothing is shown.
        If formQtaArticolo Is Nothing OrElse formQtaArticolo.IsDisposed Then formQtaArticolo = New frmQtaArticolo
        formQtaArticolo.FormCalled = True
        ' The local alias only shortens the With block and refers to the same instance as
        ' formQtaArticolo, so setting it to Nothing afterwards does not touch the form.
        Dim fQtaArticolo As frmQtaArticolo = formQtaArticolo
        With fQtaArticolo
            .TipoDocumento = aTipoDocumento
            .NumDoc = aNumDoc
            .Cliente = aCliente
            .DocumentoRiga = aDocumentoRiga
            .CausaleRiga = aCausaleRiga
            .Articolo = aArticolo
            .CodArticolo = aCodArticolo
            .DesArticolo = aDesArticolo
            .Lotto = aLotto
            .Qta = aQta
            .ModificaRiga = aModificaRiga
            .CampagnaOmaggio = aCampagnaOmaggio
        End With
        fQtaArticolo = Nothing
        If formQtaArticolo.LoadMe() Then formQtaArticolo.ShowDialog()
        formQtaArticolo.FormCalled = False
    End Sub

    ''' <summary>
    ''' Both totals arrive as strings and are passed to the form unchanged, along with the
    ''' payment-handling flag.
    ''' </summary>
    Friend Sub frmConfermaDocumento_ShowDialog(ByVal aTipoDoc As String, ByVal aNumDoc As Integer, ByVal aCliente As Integer, ByVal aRagSociale As String, ByVal aTotDoc As String, ByVal aTotInc As String, ByVal aGestionePagamenti As Boolean)
        If formConfermaDocumento Is Nothing OrElse formConfermaDocumento.IsDisposed Then formConfermaDocumento = New frmConfermaDocumento
        formConfermaDocumento.TipoDoc = aTipoDoc
        formConfermaDocumento.NumDoc = aNumDoc
        formConfermaDocumento.Cliente = aCliente
        formConfermaDocumento.RagSociale = aRagSociale
        formConfermaDocumento.TotDoc = aTotDoc
        formConfermaDocumento.TotInc = aTotInc
        formConfermaDocumento.GestionePagamenti = aGestionePagamenti
        formConfermaDocumento.LoadMe()
        formConfermaDocumento.ShowDialog()
    End Sub

    ''' <summary>
    ''' Shows the menu's processing panel for the whole operation. When TX or RiTX is set, the
    ''' export form runs first, and the transfer starts only if it reports Result True. Otherwise a
    ''' receive transfer starts at once with an empty document and file name, whatever RX is.
    ''' </summary>
    Friend Sub formImportExport_ShowDialog(ByVal TX As Boolean, ByVal RiTX As Boolean, ByVal SoloRiordino As Boolean, ByVal RX As Boolean)
        Dim fMyDocument As String
        Dim fMyFilename As String
        Dim fOk As Boolean
        Dim fTipoCOM As Main.gTipoCOM
        formMENU.panelElabora.Visible = True
        formMENU.panelElabora.BringToFront()
        If TX Or RiTX Then
            If formExport Is Nothing OrElse formExport.IsDisposed Then formExport = New frmExport()
            formExport.Result = False
            formExport.Trasmetti = TX
            formExport.Ritrasmetti = RiTX
            formExport.SoloRiordino = SoloRiordino
            formExport.Ricevi = RX
            formExport.LoadMe()
            formExport.ShowDialog()
            If formExport.Result Then
                fOk = True 'Flag Trasferimento
                ' The mode is chosen in this order: SoloRiordino wins, then TX together with RX,
                ' else plain transmission. For example, TX False, RiTX True and RX True gives
                ' TRASMISSIONE, because TX And RX is False.
                If SoloRiordino Then
                    fTipoCOM = Main.gTipoCOM.TRASMISSIONE_RIORDINO
                Else
                    If TX And RX Then
                        fTipoCOM = Main.gTipoCOM.TRASMISSIONE_RICEZIONE
                    Else
                        fTipoCOM = Main.gTipoCOM.TRASMISSIONE
                    End If
                End If
                ' fMyDocument keeps the full export path, and fMyFilename keeps only the file-name
                ' part of the same path.
                fMyDocument = formExport.FileExport
                fMyFilename = IO.Path.GetFileName(formExport.FileExport)
            End If
        Else
            fOk = True 'Flag Trasferimento
            fTipoCOM = Main.gTipoCOM.RICEZIONE
            fMyDocument = ""
            fMyFilename = ""
        End If

        If fOk Then
            Try
                ' The database connection is closed before the transfer form runs and reopened in
                ' Finally, so it is reopened even when the transfer throws. The error is only
                ' shown in a message box and is not rethrown.
                Main.CloseDBConnection()
                Using ftrasfer As New frmTrasfer()
                    ftrasfer.Lancia(fTipoCOM, fMyDocument, fMyFilename)
                End Using
            Catch ex As Exception
                MessageBox.Show("Errore non previsto in frmTrasfer. Errore: " & ex.Message)
            Finally
                Main.OpenDBConnection("")
            End Try
        End If
        formMENU.panelElabora.Visible = False
        formMENU.panelElabora.SendToBack()
    End Sub

    Friend Function formMsg_ShowDialog(ByVal aTitolo As String, ByVal aMessaggio As String) As Boolean
        If formMSG Is Nothing OrElse formMSG.IsDisposed Then formMSG = New frmMSG()
        formMSG.Titolo = aTitolo
        formMSG.Messaggio = aMessaggio
        ' Risposta is cleared before showing, so a dialog closed without setting it returns False
        ' rather than an answer left from an earlier call on the shared instance.
        formMSG.Risposta = False
        formMSG.LoadMsgOK()
        formMSG.ShowDialog()
        Return formMSG.Risposta
    End Function

    ''' <summary>
    ''' This overload takes the default button and forces Critico to False. The other overload never
    ''' sets PulsantePredefinito, so it keeps whatever value the shared instance last received.
    ''' </summary>
    Friend Function formMsgYesNo_ShowDialog(ByVal aTitolo As String, ByVal aMessaggio As String, ByVal PulsantePredefinito As Short) As Boolean
        If formMSG Is Nothing OrElse formMSG.IsDisposed Then formMSG = New frmMSG()
        formMSG.Titolo = aTitolo
        formMSG.Messaggio = aMessaggio
        formMSG.Critico = False
        formMSG.Risposta = False
        formMSG.PulsantePredefinito = PulsantePredefinito
        formMSG.LoadMsgYesNo()
        formMSG.ShowDialog()
        Return formMSG.Risposta
    End Function

    ''' <summary>
    ''' A call with only a title and a message binds to this overload, with Critico False.
    ''' </summary>
    Friend Function formMsgYesNo_ShowDialog(ByVal aTitolo As String, ByVal aMessaggio As String, Optional ByVal aCritico As Boolean = False) As Boolean
        If formMSG Is Nothing OrElse formMSG.IsDisposed Then formMSG = New frmMSG()
        formMSG.Titolo = aTitolo
        formMSG.Messaggio = aMessaggio
        formMSG.Critico = aCritico
        formMSG.Risposta = False
        formMSG.LoadMsgYesNo()
        formMSG.ShowDialog()
        Return formMSG.Risposta
    End Function

    ''' <summary>
    ''' The result is returned through the function name. bRistampaMulti receives the form's
    ''' RistampaMulti after the dialog, so a caller must pass a variable to see it.
    ''' </summary>
    Friend Function formSTAMPA_ShowDialog(ByVal aTipoDoc As String, ByVal aNumDoc As Long, ByVal aCliente As Integer, ByVal UltimoDoc As Integer, ByVal bMultiBolla As Boolean, ByRef bRistampaMulti As Boolean) As Boolean
        If formMSG Is Nothing OrElse formMSG.IsDisposed Then formMSG = New frmMSG()
        formMSG.TipoDoc = aTipoDoc
        formMSG.NumDoc = aNumDoc
        formMSG.Cliente = aCliente
        formMSG.Risposta = False
        formMSG.UltimoDoc = UltimoDoc
        formMSG.Multibolla = bMultiBolla
        formMSG.LoadSTAMPA()
        formMSG.ShowDialog()
        formSTAMPA_ShowDialog = formMSG.Risposta
        bRistampaMulti = formMSG.RistampaMulti
    End Function

    Friend Function formSTAMPA_ShowDialog(ByVal aTipoDoc As String, ByVal aNumDoc As Long, ByVal aCliente As Integer) As Boolean
        ' Uses the document number as UltimoDoc and turns multi-delivery off. The literal False
        ' passed for the ByRef flag means RistampaMulti lands in a discarded temporary. aNumDoc is
        ' a Long and UltimoDoc an Integer, so the number must fit in an Integer.
        Return formSTAMPA_ShowDialog(aTipoDoc, aNumDoc, aCliente, aNumDoc, False, False)
    End Function

    ''' <summary>
    ''' formSETUP serves the settings, password and date-time dialogs. Each of these helpers resets
    ''' Result before its load routine, so the call returns True only if the form sets Result.
    ''' </summary>
    Friend Function formSETTAGGI_ShowDialog() As Boolean
        If formSETUP Is Nothing OrElse formSETUP.IsDisposed Then formSETUP = New frmSetup()
        formSETUP.Result = False
        formSETUP.LoadSettaggi()
        formSETUP.ShowDialog()
        Return formSETUP.Result
    End Function

    ''' <summary>
    ''' PWEdited is copied out of the form after the dialog, whatever Result is. OnlyAdmin defaults
    ''' to True.
    ''' </summary>
    Friend Function formPASSWORD_ShowDialog(ByRef PWEdited As String, Optional ByVal OnlyAdmin As Boolean = True) As Boolean
        If formSETUP Is Nothing OrElse formSETUP.IsDisposed Then formSETUP = New frmSetup()
        formSETUP.Result = False
        formSETUP.LoadPASSWORD(OnlyAdmin)
        formSETUP.ShowDialog()
        PWEdited = formSETUP.PWEdited
        Return formSETUP.Result
    End Function

    Friend Function formDATAORA_ShowDialog(ByVal PWEdited As String) As Boolean
        If formSETUP Is Nothing OrElse formSETUP.IsDisposed Then formSETUP = New frmSetup()
        formSETUP.Result = False
        formSETUP.LoadDATAORA(PWEdited)
        formSETUP.ShowDialog()
        Return formSETUP.Result
    End Function

    Friend Sub formStampeRIEPILOGO_ShowDialog()
        ' formMULTIUSO is shared by the summary prints, the article category prints and the
        ' start-of-day screens; each helper chooses its layout through a different load routine.
        If formMULTIUSO Is Nothing OrElse formMULTIUSO.IsDisposed Then formMULTIUSO = New frmMultiUso()
        formMULTIUSO.LoadStampeRIEPILOGO()
        formMULTIUSO.ShowDialog()
    End Sub

    Friend Sub formStampeARTICOLICATEGORIE_ShowDialog()
        If formMULTIUSO Is Nothing OrElse formMULTIUSO.IsDisposed Then formMULTIUSO = New frmMultiUso()
        formMULTIUSO.LoadStampeARTICOLICATEGORIE()
        formMULTIUSO.ShowDialog()
    End Sub

    ''' <summary>
    ''' Uses the same load routine as formPostIMPORT_ShowDialog, but with an empty text argument,
    ''' and returns Result to the caller.
    ''' </summary>
    Friend Function formInizioGIORNO_ShowDialog() As Boolean
        If formMULTIUSO Is Nothing OrElse formMULTIUSO.IsDisposed Then formMULTIUSO = New frmMultiUso()
        formMULTIUSO.Result = False
        formMULTIUSO.LoadInizioGIORNO("")
        formMULTIUSO.ShowDialog()
        Return formMULTIUSO.Result
    End Function

    ''' <summary>
    ''' Passes a fixed end-of-import text to LoadInizioGIORNO; Result is reset but not returned.
    ''' </summary>
    Friend Sub formPostIMPORT_ShowDialog()
        If formMULTIUSO Is Nothing OrElse formMULTIUSO.IsDisposed Then formMULTIUSO = New frmMultiUso()
        formMULTIUSO.Result = False
        formMULTIUSO.LoadInizioGIORNO("Fine IMPORTAZIONE")
        formMULTIUSO.ShowDialog()
    End Sub

    ''' <summary>
    ''' Disposes each cached form in this list, with formMENU last. The fields stay set, so the
    ''' helpers would rebuild the forms through their IsDisposed tests if called again.
    ''' </summary>
    Friend Sub formsDispose()
        If formCreditori IsNot Nothing Then formCreditori.Dispose()
        If formSospesi IsNot Nothing Then formSospesi.Dispose()
        If formCMV IsNot Nothing Then formCMV.Dispose()
        If formGiri IsNot Nothing Then formGiri.Dispose()
        If formClienti IsNot Nothing Then formClienti.Dispose()
        If formMovMerce IsNot Nothing Then formMovMerce.Dispose()
        If formTotali IsNot Nothing Then formTotali.Dispose()
        If formTipoDocumento IsNot Nothing Then formTipoDocumento.Dispose()
        If formDocumentiRighe IsNot Nothing Then formDocumentiRighe.Dispose()
        If formRicArticoli IsNot Nothing Then formRicArticoli.Dispose()
        If formQtaArticolo IsNot Nothing Then formQtaArticolo.Dispose()
        If formConfermaDocumento IsNot Nothing Then formConfermaDocumento.Dispose()
        If formMSG IsNot Nothing Then formMSG.Dispose()
        If formSETUP IsNot Nothing Then formSETUP.Dispose()
        If formMULTIUSO IsNot Nothing Then formMULTIUSO.Dispose()
        If formCassa IsNot Nothing Then formCassa.Dispose()
        If formMENU IsNot Nothing Then formMENU.Dispose()
    End Sub
End Module
