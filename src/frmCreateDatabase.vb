' Builds a SQL Server Compact schema from an XML description once the form is shown. Load enables
' the timer TI1. Its tick runs CreaTabelleDB against Main.gConn with the file TabelleDB.xml in
' Main.gPath. If no table or index statement failed, the tick then records the database version
' and closes the form. Progress reaches the label through CreazioneTabellaEvent, which the tick
' hooks only for the duration of the build.
Imports System.Data.SqlServerCe
Imports System.Text

Public Class frmCreateDatabase
    Inherits System.Windows.Forms.Form

    Public Event CreazioneTabellaEvent As CreazioneTabellaEventHandler
    ''' <summary>
    ''' Set once by the timer tick before the form closes. True when CreaTabelleDB reported no
    ''' failure.
    ''' </summary>
    Public pbEsito As Boolean
    Private Sub frmCreateDatabase_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.Refresh()
        Main.cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    Private Sub frmCreateDatabase_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Main.cApp.InfoTastiera(LantaviaTitolo1)
    End Sub

    Private Sub frmCreateDatabase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Application.DoEvents()
        ' The build runs from the timer rather than here, so Load can finish and the form can
        ' appear before the long, UI-thread work starts.
        TI1.Enabled = True
        lTabella.Visible = False
        cTabella.Visible = False
        lbMessaggio.Text = ""
    End Sub

    Private Sub TI1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TI1.Tick
        ' Disabled first so the build and the Close run only once.
        TI1.Enabled = False
        Application.DoEvents()
        AddHandler CreazioneTabellaEvent, AddressOf CreazioneTabella
        pbEsito = CreaTabelleDB(Main.gPath)
        If pbEsito Then
            ' The version row is written only on success, so a partial schema gets no version
            ' record.
            AggiornaVersioneDB()
        End If
        RemoveHandler CreazioneTabellaEvent, AddressOf CreazioneTabella
        Me.Close()
    End Sub

    Private Sub AggiornaVersioneDB()
        Dim cmd As SqlCeCommand = Main.gConn.CreateCommand()
        ' Changes the global version as a side effect, then stores it with an empty TipoRecord.
        ' This relies on a DBVersion table having been created from the XML.
        Main.gDBVersion = "1.0.5"
        Dim sql As String = "INSERT INTO DBVersion (Version, TipoRecord) VALUES ('" & Main.gDBVersion & "', '')"
        cmd.CommandText = sql
        cmd.ExecuteNonQuery()
        cmd.Dispose()
    End Sub

    Private Sub CreazioneTabella(ByVal sender As Object, ByVal e As CreazioneTabellaEventArgs)
        Me.lbMessaggio.Text = "Creazione tabella: " & e.NomeTabella
        ' The schema is built on the UI thread, so DoEvents lets the label repaint between
        ' statements.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' A failing CREATE shows a message box and sets the result to False, but later tables and
    ''' indexes are still attempted. A missing XML file creates nothing and returns True.
    ''' </summary>
    Private Function CreaTabelleDB(ByVal pCartellaStorage As String) As Boolean
        Dim bOK As Boolean = True
        Dim cmd As SqlCeCommand = Main.gConn.CreateCommand()
        Dim sSQLTabella As StringBuilder = New StringBuilder(1000)
        Dim sSQLIndice As StringBuilder = New StringBuilder(100)
        Dim sFile As String
        Dim bPrimoCampo As Boolean = True

        Dim doc As XDocument

        'File xml che contiene tabelle e indici del database
        sFile = System.IO.Path.Combine(pCartellaStorage, "TabelleDB.xml")
        If System.IO.File.Exists(sFile) Then
            doc = XDocument.Load(sFile)

            'Creazione tabelle
            For Each xTabella As XElement In doc.Descendants("TABELLA")
                ' Both builders are reused for every table. sSQLIndice gathers the primary-key
                ' column names for this table.
                sSQLTabella.Remove(0, sSQLTabella.Length)
                sSQLIndice.Remove(0, sSQLIndice.Length)
                sSQLTabella.Append("CREATE TABLE " & xTabella.Attribute("Nome").Value & "(")

                'Creazione campi
                bPrimoCampo = True
                ' Every attribute read below must exist on each CAMPO, since reading Value of a
                ' missing attribute throws outside the Try blocks.
                For Each xCampo As XElement In xTabella.Descendants("CAMPO")
                    If Not bPrimoCampo Then
                        sSQLTabella.Append(", ")
                    End If
                    sSQLTabella.Append(xCampo.Value & " ")
                    sSQLTabella.Append(xCampo.Attribute("Tipo").Value & " ")
                    ' For example, Importo with Tipo numeric, Lunghezza 18 and Decimali 2 gives
                    ' "Importo numeric (18,2)". With an empty Decimali it gives "(18)". When
                    ' Lunghezza is empty, no size is emitted at all.
                    If xCampo.Attribute("Decimali").Value <> "" Then
                        If xCampo.Attribute("Lunghezza").Value <> "" Then
                            sSQLTabella.Append("(" & xCampo.Attribute("Lunghezza").Value & "," & xCampo.Attribute("Decimali").Value & ")")
                        End If
                    Else
                        If xCampo.Attribute("Lunghezza").Value <> "" Then
                            sSQLTabella.Append("(" & xCampo.Attribute("Lunghezza").Value & ")")
                        End If
                    End If
                    If xCampo.Attribute("AmmettiNull").Value = "N" Then
                        sSQLTabella.Append(" NOT NULL")
                    End If
                    If xCampo.Attribute("IndiceUnivoco").Value = "S" Then
                        sSQLTabella.Append(" UNIQUE")
                    End If
                    ' Key columns accumulate in XML order into one composite key. For example, Id
                    ' and Riga in table T yield "CONSTRAINT PK_T PRIMARY KEY (Id, Riga)".
                    If xCampo.Attribute("ChiavePrimaria").Value = "S" Then
                        If sSQLIndice.Length > 0 Then
                            sSQLIndice.Append(", ")
                        End If
                        sSQLIndice.Append(xCampo.Value)
                    End If
                    bPrimoCampo = False
                Next

                'Creazione Primary key se definita
                If sSQLIndice.Length > 0 Then
                    sSQLTabella.Append(", CONSTRAINT PK_" & xTabella.Attribute("Nome").Value & " PRIMARY KEY (")
                    sSQLTabella.Append(sSQLIndice.ToString & ")")
                End If
                sSQLTabella.Append(")")

                'Crea Tabella
                Try
                    cmd.CommandText = sSQLTabella.ToString
                    cmd.ExecuteNonQuery()
                    ' Raised only after the table exists, so the label names the last table
                    ' actually created.
                    RaiseEvent CreazioneTabellaEvent(Me, New CreazioneTabellaEventArgs(xTabella.Attribute("Nome").Value))
                Catch ex As Exception
                    bOK = False
                    MessageBox.Show("ATTENZIONE! Errore durante la creazione della tabella: " & xTabella.Attribute("Nome").Value & ControlChars.NewLine & ex.Message & ControlChars.NewLine, "SqlCe Exception", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                End Try

                'Creazione Indici
                For Each xIndice As XElement In xTabella.Descendants("INDICE")
                    ' Each INDICE becomes "CREATE INDEX name ON table(col ord, ...)", with its
                    ' Ordinamento value placed after each column. Indexes are attempted even if
                    ' their table failed.
                    sSQLTabella.Remove(0, sSQLTabella.Length)
                    sSQLIndice.Remove(0, sSQLIndice.Length)
                    sSQLTabella.Append("CREATE INDEX " & xIndice.Attribute("Nome").Value & " ON " & xTabella.Attribute("Nome").Value & "(")
                    bPrimoCampo = True
                    For Each xCampoIdx As XElement In xIndice.Descendants("CAMPOIDX")
                        If Not bPrimoCampo Then
                            sSQLTabella.Append(", ")
                        End If
                        sSQLTabella.Append(xCampoIdx.Value & " ")
                        sSQLTabella.Append(xCampoIdx.Attribute("Ordinamento").Value)
                        bPrimoCampo = False
                    Next
                    sSQLTabella.Append(")")
                    Try
                        cmd.CommandText = sSQLTabella.ToString
                        cmd.ExecuteNonQuery()
                    Catch ex As Exception
                        bOK = False
                        MessageBox.Show("ATTENZIONE! Errore durante la creazione dell'indice: " & xIndice.Attribute("Nome").Value & ControlChars.NewLine & ex.Message & ControlChars.NewLine, "SqlCe Exception", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    End Try
                Next
            Next
        End If

        cmd.Dispose()
        ' False if any table or index statement threw.
        Return bOK
    End Function

End Class
