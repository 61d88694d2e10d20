' Maintains the local SQL Server Compact database used for data exchange. ImportazioneDati unzips
' a received archive, checks that it holds the agent's PAAGE file, optionally deletes and
' recreates the database, and runs the modal import form. Check_DBVersion reads DBVersion and
' applies schema upgrades one version at a time. PreparaQuery_Export builds the export queries,
' and Check_ClienteVisitato works out, and can store in Giri, whether a customer counts as
' visited. The functions share the global connection through EseguiSQL and globals such as
' gDBVersion, gTipoRecord and gDS.
Imports System.Data.SqlServerCe
Imports System.IO

Module modDati

    ''' <summary>
    ''' Returns True only when the zip exists, extracts, contains PAAGE.&lt;gCodAgente&gt;, any
    ''' requested rebuild succeeds, and the import form closes without throwing. A missing zip
    ''' returns False at once. In every other case the zip is deleted at the end, whatever the
    ''' result.
    ''' </summary>
    Friend Function ImportazioneDati(ByVal PathIMPORT As String, ByVal FileNameIMPORT As String, ByVal CancellaDB_PostRX As Boolean) As Boolean

        Dim RitornoImportazioneDati As Boolean
        Dim FullPath As String = System.IO.Path.Combine(PathIMPORT, FileNameIMPORT)
        Dim CopyOK As Boolean

        If Not File.Exists(FullPath) Then
            ImportazioneDati = False
            Exit Function
        End If

        Try
            CopyOK = True
            ' Extracts into the zip's own folder. A corrupt archive is reported and blocks every
            ' later step.
            CompressVB.ZipConstants.UnZipToDirectory(FullPath, PathIMPORT, True)
        Catch ex As Exception
            CopyOK = False
            MsgBox("Errore sul file arrivato dalla sede:" & vbCrLf & ex.Message & vbCrLf & vbCrLf & "Occorre scaricare nuovamente il file!", MsgBoxStyle.SystemModal, "Attenzione")
        End Try


        If CopyOK Then
            ' The agent-specific file is the sign that the archive suits this agent. For example,
            ' gCodAgente '12' requires PAAGE.12 in PathIMPORT.
            CopyOK = File.Exists(System.IO.Path.Combine(PathIMPORT, "PAAGE." & gCodAgente))
            If Not CopyOK Then
                MessageBox.Show("Trovato il file " & FullPath & " che non contiene archivi validi!", "Importazione Dati", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If
        End If


        ' BACKUP_ProxProgVENDITA runs while the connection is open. The connection is then closed
        ' before Cancella_DATABASE, and the result of Ricrea_DATABASE decides whether the import
        ' goes on.
        If CopyOK And CancellaDB_PostRX Then
            OpenDBConnection("")
            BACKUP_ProxProgVENDITA()
            CloseDBConnection()
            Cancella_DATABASE()
            CopyOK = Ricrea_DATABASE()
        End If


        If CopyOK Then
            ' Document types are reloaded before the import. frmSplash is hidden before the modal
            ' form is shown. If the form throws, the database is deleted and False is returned.
            GetTipiDocumentiFromINI()
            Try
                RitornoImportazioneDati = False
                Dim f As New frmImport
                frmSplash.Hide()
                f.ShowDialog()
                f.Dispose()
                RitornoImportazioneDati = True
            Catch
                RitornoImportazioneDati = False
                MessageBox.Show("Errore durante l'acquisizione del file!", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Cancella_DATABASE()
            End Try
        End If

        File.Delete(FullPath)

        Return RitornoImportazioneDati

    End Function

    ''' <summary>
    ''' Reads the first DBVersion row. No row, or a SqlCeException, gives an empty version and
    ''' TipoRecord '1'. Each If block below raises one version and stores it, so the blocks must
    ''' stay in ascending order: a database at 1.0.2 runs three blocks and ends at 1.0.5. The
    ''' function returns False only when the version stays empty.
    ''' </summary>
    Friend Function Check_DBVersion() As Boolean
        Dim sql As String
        Dim cmd As SqlCeCommand
        Dim dr As SqlCeDataReader

        Try
            sql = "SELECT Version, TipoRecord FROM DBVersion"
            cmd = New SqlCeCommand(sql, gConn)
            dr = cmd.ExecuteReader
            If dr.Read Then
                gDBVersion = ChkNull(dr("Version"), "")
                gTipoRecord = ChkNull(dr("TipoRecord"), "")
            Else
                gDBVersion = ""
                gTipoRecord = "1"
            End If
            dr.Close()

        Catch ex As SqlCeException
            gDBVersion = ""
            gTipoRecord = "1"
        Finally
            If dr IsNot Nothing Then
                If Not dr.IsClosed Then
                    dr.Close()
                End If
            End If
            If cmd IsNot Nothing Then
                cmd.Dispose()
            End If
        End Try

        ' Trimming lets padded values such as '1.0.1 ' match the exact comparisons below.
        gDBVersion = gDBVersion.Trim
        gTipoRecord = gTipoRecord.Trim
        ' For an unversioned database these Clienti and Agenti columns are added, and then the
        ' check below returns False anyway. AnnoRABBOCCO defaults to the four-digit year current
        ' when the statement runs.
        If gDBVersion = "" Then
            'la versione 1.0.3 deve coincidere con le modifiche contenute in frmImport --> Private Sub MigrateDB
            '=> modifiche su Import e DB
            sql = "ALTER TABLE Clienti ADD Modificato bit NOT NULL DEFAULT 0"
            EseguiSQL(sql, False)
            sql = "ALTER TABLE Agenti ADD AnnoRABBOCCO nchar(4) NOT NULL DEFAULT '" & Now.ToString("yyyy") & "', NumeratoreRABBOCCO nchar(2) NOT NULL DEFAULT 'C', NumeroRABBOCCO int NOT NULL DEFAULT 9999999"
            EseguiSQL(sql, False)
        End If

        If gDBVersion = "" Then
            MessageBox.Show("ATTENZIONE" & vbCrLf & "La versione del DB '1.0.0' deve essere aggiornata alla versione DB '1.0.1', trasmettendo tutti i dati con l'Dorvalin Versione 2.8.2 e quindi importando i nuovi dati con l'Dorvalin 3.0.0 o superiori !!!", "Versione DATABASE", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        End If


        If gDBVersion = "1.0.1" Then
            'la versione 1.0.2 NON deve coincidere con le modifiche contenute in frmImport --> Private Sub MigrateDB
            '=> solo modifiche su DB
            sql = "CREATE TABLE Barcodes (" _
                & "Articolo int NOT NULL, " _
                & "Barcode nchar(30) NOT NULL, " _
                & "CONSTRAINT PK_Barcodes PRIMARY KEY (Barcode)" _
                & ")"
            EseguiSQL(sql, False)
            gDBVersion = "1.0.2"
            sql = "UPDATE DBVersion SET Version = '" & gDBVersion & "'"
            EseguiSQL(sql, False)
        End If

        If gDBVersion = "1.0.2" Then
            'la versione 1.0.3 NON deve coincidere con le modifiche contenute in frmImport --> Private Sub MigrateDB
            '=> solo modifiche su DB
            sql = "DROP TABLE CategorieArticolo2"
            EseguiSQL(sql, False)
            sql = "CREATE TABLE CategorieArticolo2 (" _
                & "CategoriaArticolo2 smallint NOT NULL, " _
                & "Annullato bit NOT NULL, " _
                & "Codice nchar(15) NOT NULL, " _
                & "Descrizione nvarchar(50) NOT NULL, " _
                & "CategoriaArticolo1 smallint NOT NULL, " _
                & "CONSTRAINT PK_CategorieArticolo2 PRIMARY KEY (CategoriaArticolo1, CategoriaArticolo2)" _
                & ")"
            EseguiSQL(sql, False)
            gDBVersion = "1.0.3"
            sql = "UPDATE DBVersion SET Version = '" & gDBVersion & "'"
            EseguiSQL(sql, False)
        End If

        If gDBVersion = "1.0.3" Then
            'la versione 1.0.4 NON deve coincidere con le modifiche contenute in frmImport --> Private Sub MigrateDB
            '=> solo modifiche su DB
            sql = "ALTER TABLE Progressivi ADD QtaIniziale float"
            EseguiSQL(sql, False)
            ' The new column is seeded from QtaDisponibile, so existing rows start with their
            ' current available quantity.
            sql = "UPDATE Progressivi SET QtaIniziale = QtaDisponibile"
            EseguiSQL(sql, False)
            gDBVersion = "1.0.4"
            sql = "UPDATE DBVersion SET Version = '" & gDBVersion & "'"
            EseguiSQL(sql, False)
        End If

        If gDBVersion = "1.0.4" Then
            '=> solo modifiche su DB
            sql = "ALTER TABLE Progressivi ADD QtaCarico float, " _
                 & "CaricatoProgressivo float, " _
                 & "QtaMovMercePositiva float, QtaMovMerceNegativa float, " _
                 & "QtaInventarioPositiva float, QtaInventarioNegativa float"
            EseguiSQL(sql, False)
            sql = "CREATE TABLE CausaliMM (" _
                & "CausaleMM smallint NOT NULL PRIMARY KEY, " _
                & "Annullato bit NOT NULL, " _
                & "Codice nchar(15) NOT NULL, " _
                & "Descrizione nchar(50) NOT NULL, " _
                & "Segno nchar(1) NOT NULL, " _
                & "RichiediAgente bit NOT NULL" _
                & ")"
            EseguiSQL(sql, False)
            sql = "CREATE TABLE DocumentiTesteAltro (" _
                & "DocumentoTesta int NOT NULL PRIMARY KEY, " _
                & "Annullato bit NOT NULL, Agente int NOT NULL, " _
                & "CausaleMM smallint, AgenteScambio int" _
                & ")"
            EseguiSQL(sql, False)
            ' 1.0.5 is the newest version handled. A database at any later or unrecognised version
            ' passes through every block unchanged and returns True.
            gDBVersion = "1.0.5"
            sql = "UPDATE DBVersion SET Version = '" & gDBVersion & "'"
            EseguiSQL(sql, False)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Fills both ByRef strings, with SelectWhat inserted as the column list, e.g. 'COUNT(*)'.
    ''' SoloRiordino selects only non-cancelled documents of the gTipoDocumento(10) type and leaves
    ''' Sql_Incassi empty. Otherwise TEST mode selects all documents and other modes exclude that
    ''' type. Incassi are all rows when gEsportaIncassiDoc is set, else only those with RifSospeso
    ''' other than 0.
    ''' </summary>
    Friend Sub PreparaQuery_Export(ByVal SoloRiordino As Boolean, ByVal SelectWhat As String, ByRef Sql_DocTeste As String, ByRef Sql_Incassi As String)

        If SoloRiordino Then
            Sql_DocTeste = "SELECT " & SelectWhat & " FROM DocumentiTeste WHERE TipoDocumento = '" & gTipoDocumento(10).Sigla & "' AND Annullato = 0"
            Sql_Incassi = ""
        Else
            If gTipoTXRiordino = gConnType.TEST Then
                Sql_DocTeste = "SELECT " & SelectWhat & " FROM DocumentiTeste WHERE 1=1"
            Else
                Sql_DocTeste = "SELECT " & SelectWhat & " FROM DocumentiTeste WHERE TipoDocumento <> '" & gTipoDocumento(10).Sigla & "'"
            End If
            If gEsportaIncassiDoc Then
                Sql_Incassi = "SELECT " & SelectWhat & " FROM Incassi WHERE 1=1"
            Else
                Sql_Incassi = "SELECT " & SelectWhat & " FROM Incassi WHERE RifSospeso <> 0"
            End If
        End If

    End Sub

    ''' <summary>
    ''' A customer counts as visited when at least one non-cancelled DocumentiTeste or Incassi row
    ''' exists for it. CliID 0 returns False without touching the database. The Giri table is
    ''' changed only when UpdateTableGIRI is True.
    ''' </summary>
    Friend Function Check_ClienteVisitato(ByVal CliID As Integer, Optional ByVal UpdateTableGIRI As Boolean = False, Optional ByVal CausaleMV As Integer = 0) As Boolean
        Dim sql As String
        Dim ret As Object
        Dim NumFatt As Integer
        Dim NumInc As Integer
        Dim CheckOK As Boolean
        Dim CausaleMancataVisita As Integer

        If CliID = 0 Then
            Check_ClienteVisitato = False
            Exit Function
        End If

        'ci sono fatture associate al ClienteVisitato?
        sql = "SELECT COUNT(*) FROM DocumentiTeste WHERE Cliente = " & CliID & " AND Annullato = 0"
        ret = EseguiSQL(sql, True)
        ' ChkNull turns a null count into zero, so Convert gives 0.
        NumFatt = Convert.ToInt32(ChkNull(ret, Decimal.Zero))

        'ci sono incassi associai al ClienteVisitato?
        sql = "SELECT COUNT(*) FROM Incassi WHERE Cliente = " & CliID & " AND Annullato = 0"
        ret = EseguiSQL(sql, True)
        NumInc = Convert.ToInt32(ChkNull(ret, Decimal.Zero))


        CheckOK = (NumFatt > 0 Or NumInc > 0)

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'per il momento in base all'esistenza di documenti o incassi (cliente visitato vuol dire che è stato fatto un DOCUMENTO o un INCASSO)
        'non aggiorniamo in maniera sistematica la CausaleMancataVisita col valore -1 che sta per "non gestita"
        'in teoria su Giri la CausaleMancataVisita dovrebbe essere sempre e solo valorizzata con un valore presente su CausaliMancataVisita
        'e tabella ACTION del Buono Caricamento dipende da CausaliMV creata sull'Host Centrale
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        If UpdateTableGIRI Then
            If CheckOK Then
                sql = "UPDATE Giri SET Visitato = 1, CausaleMancataVisita = -1 "
            Else
                If CausaleMV > 0 Then
                    sql = "UPDATE Giri SET Visitato = 1, CausaleMancataVisita = " & CausaleMV & " "
                Else
                    ' Example: with no documents or payments and CausaleMV 0, a stored cause of 3
                    ' keeps Visitato 1 and leaves the cause unchanged, while a stored 0 or -1 sets
                    ' Visitato 0.
                    CausaleMancataVisita = Convert.ToInt32(ChkNull(EseguiSQL("SELECT CausaleMancataVisita FROM Giri WHERE Cliente = " & CliID, True), Decimal.Zero))
                    'modifica al nuovo giri2 caricato...
                    If CausaleMancataVisita > 0 Then
                        sql = "UPDATE Giri SET Visitato = 1 "
                    Else
                        sql = "UPDATE Giri SET Visitato = 0 "
                    End If
                End If
            End If
            ' The WHERE clause is shared by all three branches, each of which ends its SET list
            ' with a space.
            sql = sql & "WHERE Cliente = " & CliID
            EseguiSQL(sql, True)
        End If

        Return CheckOK

    End Function

    ''' <summary>
    ''' Removes every table from gDS, walking from the last index down so that each removal leaves
    ''' the indexes still to visit in place.
    ''' </summary>
    Friend Sub RemoveTabella_GiriVisita()

        If gDS IsNot Nothing Then
            If gDS.Tables.Count > 0 Then
                For i As Integer = gDS.Tables.Count - 1 To 0 Step -1
                    gDS.Tables.RemoveAt(i)
                Next
            End If
        End If

    End Sub

End Module
