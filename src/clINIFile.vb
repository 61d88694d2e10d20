Imports System.IO
Imports System.Text

''' <summary>
''' Keeps an INI file in memory as a DataTable of section, key and value rows in file order.
''' GetValue reads a key and, when it is missing or blank, stores the given default; the Set
''' functions overwrite it. Both raise pValueChanged, and Update then rewrites the whole file from
''' the table. ReadChiaveINI and WriteChiaveINI work straight on any file path and never touch the
''' table.
''' </summary>
Friend Class clINIFile
    Private pINIFile As String                           ' Nome File di inizializzazione
    Private pTableINI As DataTable                       ' Tabella di appoggio componenti INI
    ''' <summary>
    ''' Set by GetValue when it stores a default and by every SetValue call. It is cleared only by
    ''' LoadTableINI and Dispose, so it stays set after a save and each later Update rewrites the
    ''' file.
    ''' </summary>
    Private pValueChanged As Boolean                     ' Flag per indicare se il valore e' cambiato

    ''' <summary>
    ''' Changing the path does not reload the table; the next Update writes the current rows to the
    ''' new path.
    ''' </summary>
    Friend Property INIFile() As String              ' Nome File di inizializzazione
        Get
            Return pINIFile
        End Get

        Set(ByVal value As String)
            pINIFile = value                             ' Nome File di inizializzazione
        End Set
    End Property

    ''' <summary>
    ''' Builds no table, so GetValue, SetValue and the typed wrappers need the other constructor.
    ''' ReadChiaveINI and WriteChiaveINI still work.
    ''' </summary>
    Friend Sub New()
        pINIFile = ""
    End Sub

    Friend Sub New(ByVal INIFile As String)
        pINIFile = INIFile ' Nome File di inizializzazione
        ' A missing file gives an empty table, and the first Update then creates the file.
        LoadTableINI()
    End Sub

    ' Libera la tabella in memoria
    Friend Sub Dispose()
        ' Drops the rows without saving, so pending changes are lost unless Update runs first.
        ' Afterwards Update writes nothing, since the table is Nothing.
        If pTableINI IsNot Nothing Then
            pTableINI.Clear()
            pTableINI = Nothing
        End If
        pValueChanged = False
    End Sub

    ' Forza la scrittura del file INI se il contenuto ha subito modifiche
    Friend Sub Update(Optional ByVal ForceUpdate As Boolean = False)
        ' ForceUpdate writes the file even when nothing has changed.
        If pValueChanged Or ForceUpdate Then
            SaveINIFromdTable()
        End If
    End Sub

    ' Carica i dati nella tabella dal file fisico indicato
    Private Sub LoadTableINI()
        Dim loStreamReader As StreamReader
        Dim loRecord As DataRow
        Dim loIndex As Integer
        Dim loFileLine As String
        Dim loSezione As String
        Dim loChiave As String
        Dim loValore As String
        Dim keys(2) As DataColumn

        ' Azzero il flag delle modifiche
        pValueChanged = False

        ' Creato la tabella in memoria contenente le colonne e la chiave della tabella
        If pTableINI Is Nothing Then
            ' The table is built once per object. A reload only empties it and keeps the columns
            ' and the key on Sezione plus Chiave.
            pTableINI = New DataTable("TabellaINI")
            pTableINI.Columns.Add("Sezione", System.Type.GetType("System.String"))
            pTableINI.Columns.Add("Chiave", System.Type.GetType("System.String"))
            pTableINI.Columns.Add("Valore", System.Type.GetType("System.String"))
            keys(0) = pTableINI.Columns("Sezione")
            keys(1) = pTableINI.Columns("Chiave")
            pTableINI.PrimaryKey = keys
        Else
            pTableINI.Clear()
        End If

        ' Rileggo tutte le variabili dal file INI e le inserisco in tabella
        If Not File.Exists(pINIFile) Then Exit Sub
        ' Encoding.Default reads with the system ANSI code page, the same encoding the writers
        ' below use.
        loStreamReader = New StreamReader(pINIFile, Encoding.Default)
        While Not loStreamReader.EndOfStream
            Try
                loFileLine = loStreamReader.ReadLine
                ' Blank lines are skipped and are not restored on save.
                If loFileLine.Length > 0 Then
                    If loFileLine.StartsWith("[") Then
                        ' Strips the brackets: "[Main]" gives section "Main". A line starting with
                        ' "[" counts as a header even without a closing bracket.
                        loSezione = loFileLine.TrimStart("["c).TrimEnd("]"c)
                    Else
                        ' loSezione starts as Nothing, which VB compares equal to "", so lines
                        ' before the first header are dropped.
                        If loSezione <> "" Then
                            ' Trovo se il carattere uguale
                            loIndex = loFileLine.IndexOf("=")
                            ' Splits at the first "=" only and trims nothing. "Port=8080" gives
                            ' key "Port" and value "8080", and "a=b=c" gives "a" and "b=c". A line
                            ' with no "=" becomes a key with an empty value.
                            If loIndex >= 0 Then
                                loChiave = loFileLine.Substring(0, loIndex)
                                loValore = loFileLine.Substring(loIndex + 1)
                            Else
                                loChiave = loFileLine
                                loValore = ""
                            End If

                            ' Inserisco il record nella tabella
                            loRecord = pTableINI.NewRow
                            loRecord.Item("Sezione") = loSezione
                            loRecord.Item("Chiave") = loChiave
                            loRecord.Item("Valore") = loValore
                            pTableINI.Rows.Add(loRecord)
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Shows the line being processed, closes the file and rethrows, so one bad line
                ' aborts the whole load.
                MsgBox("Errore lettura file INI. Chiave: " + loFileLine, MsgBoxStyle.Critical, "Dorvalin")
                loStreamReader.Close()
                Throw ex
            End Try
        End While

        loStreamReader.Close()
        loStreamReader = Nothing
    End Sub

#Region "Get Setting from INI File"

    ' Ritorna la stringa decriptata letta dal file INI
    Friend Function GetCryptedValue(ByVal Sezione As String, ByVal Chiave As String, Optional ByVal NuovoValore As String = "") As String
        ' The default is encoded before storage, and the stored text is decoded on return.
        Return CType(GetValue(Sezione, Chiave, NuovoValore, True, False), String)
    End Function

    ' Ritorna il valore booleano letto dal file INI
    Friend Function GetBoolValue(ByVal Sezione As String, ByVal Chiave As String, ByVal NuovoValore As Boolean) As Boolean
        ' Stored as "1" or "0". On reading, any text other than "0" counts as True.
        Return CType(GetValue(Sezione, Chiave, NuovoValore, False, True), Boolean)
    End Function

    ' Ritorna il valore secco letto dalla chiave nel file INI
    Friend Function GetValue(ByVal Sezione As String, ByVal Chiave As String, ByVal NuovoValore As Object, Optional ByVal ValoreCriptato As Boolean = False, Optional ByVal ValoreBooleano As Boolean = False) As Object
        Dim loRows() As DataRow                          ' Serve per contare i record trovati con il Select
        Dim loRecord As DataRow
        Dim loIndex As Integer
        Dim loSerializzato As String ' Rappresentazione Stringa del valore da memorizzare
        Dim loRetValue As Object ' Valore di ritorno
        Dim loScryptedValue As String

        ' Initialize variabile di ritorno 
        loRetValue = Nothing

        ' Calcolo il nuovo valore serializzato in base al tipo cript, boolean o string
        If ValoreCriptato Then
            ' Every branch serializes the default up front, even when the key already holds a
            ' value and the default goes unused.
            loSerializzato = EncryptValue(CType(NuovoValore, String).Trim)
        ElseIf ValoreBooleano Then
            loSerializzato = BoolValueToString(CBool(NuovoValore))
        Else
            loSerializzato = Convert.ToString(NuovoValore)
        End If

        ' Leggo il valore attuale della chiave (e la inserisco nella tabella se non esiste)
        loRows = pTableINI.Select("Sezione = '" & Sezione & "' and Chiave = '" & Chiave & "'")
        If loRows.Length = 0 Then
            loRecord = pTableINI.NewRow
            loRecord.Item("Sezione") = Sezione
            loRecord.Item("Chiave") = Chiave
            loRecord.Item("Valore") = loSerializzato
            ' A new key is placed before the first row of its section, found ignoring case, so on
            ' save it lands at the top of that section. A key for a new section is appended at the
            ' end.
            loRows = pTableINI.Select("Sezione = '" & Sezione & "'")
            If loRows.Length = 0 Then
                pTableINI.Rows.Add(loRecord)
            Else
                For loIndex = 0 To pTableINI.Rows.Count - 1
                    If Convert.ToString(pTableINI.Rows(loIndex).Item("Sezione")).ToUpper = Sezione.ToUpper Then
                        pTableINI.Rows.InsertAt(loRecord, loIndex)
                        Exit For
                    End If
                Next
            End If
            pValueChanged = True
            ' Returns the default exactly as passed, not its stored form; for an encoded key this
            ' is the plain text.
            loRetValue = NuovoValore
        Else
            loScryptedValue = CType(loRows(0).Item("Valore"), String).Trim
            ' A key that exists but is blank after trimming is treated as missing: the default is
            ' written into its row and used as the value.
            If loScryptedValue = "" Then
                For loIndex = 0 To pTableINI.Rows.Count - 1
                    ' Finds the row again by index, comparing section and key in upper case, so it
                    ' edits the same row that Select returned.
                    If Convert.ToString(pTableINI.Rows(loIndex).Item("Sezione")).ToUpper = Sezione.ToUpper And Convert.ToString(pTableINI.Rows(loIndex).Item("Chiave")).ToUpper = Chiave.ToUpper Then
                        pTableINI.Rows(loIndex).BeginEdit()
                        pTableINI.Rows(loIndex).Item("Valore") = loSerializzato
                        pTableINI.Rows(loIndex).EndEdit()
                        pValueChanged = True
                        Exit For
                    End If
                Next
                loScryptedValue = loSerializzato
            End If
            If ValoreCriptato Then
                loRetValue = DecryptValue(loScryptedValue)
            ElseIf ValoreBooleano Then
                ' Any stored text other than "0" counts as True, for example "1", "yes" or
                ' "false".
                loRetValue = (loScryptedValue <> "0")
            Else
                ' Returns the trimmed stored text, while the table row itself keeps any spaces.
                loRetValue = loScryptedValue
            End If
        End If

        Return loRetValue
    End Function

#End Region

#Region "Set Setting from INI File"

    ' Salva una variabile nel file INI
    Friend Function SetInt16Value(ByVal Sezione As String, ByVal Chiave As String, ByVal NuovoValore As Int16) As Int16
        Dim loStrValue As String
        ' SetValue hands back the string passed in, so this returns NuovoValore itself after a
        ' round trip through text.
        loStrValue = CType(SetValue(Sezione, Chiave, NuovoValore.ToString, False, False), String)
        If loStrValue.Trim = "" Then
            Return 0
        Else
            Return Convert.ToInt16(loStrValue)
        End If
    End Function

    ' Salva una variabile nel file INI
    Friend Function SetInt16Value(ByVal Sezione As String, ByVal Chiave As String, ByVal NuovoValore As Integer) As Int16
        Dim loStrValue As String
        ' The text is stored first, and then Convert.ToInt16 raises OverflowException for values
        ' outside -32768 to 32767. For example, 40000 is already in the table when the exception
        ' is raised.
        loStrValue = CType(SetValue(Sezione, Chiave, NuovoValore.ToString, False, False), String)
        If loStrValue.Trim = "" Then
            Return 0
        Else
            Return Convert.ToInt16(loStrValue)
        End If
    End Function

    ' Salva una variabile nel file INI
    Friend Function SetInt32Value(ByVal Sezione As String, ByVal Chiave As String, ByVal NuovoValore As Integer) As Integer
        Dim loStrValue As String
        loStrValue = CType(SetValue(Sezione, Chiave, NuovoValore.ToString, False, False), String)
        If loStrValue.Trim = "" Then
            Return 0
        Else
            Return Convert.ToInt32(loStrValue)
        End If
    End Function

    ' Salva una variabile nel file INI
    Friend Function SetSingleValue(ByVal Sezione As String, ByVal Chiave As String, ByVal NuovoValore As Single) As Single
        Dim loStrValue As String
        ' ToString and Convert.ToSingle both use the current culture, so the decimal separator
        ' written is the one read back.
        loStrValue = CType(SetValue(Sezione, Chiave, NuovoValore.ToString, False, False), String)
        If loStrValue.Trim = "" Then
            Return 0
        Else
            Return Convert.ToSingle(loStrValue)
        End If
    End Function

    ' Salva una variabile nel file INI
    Friend Function SetStringValue(ByVal Sezione As String, ByVal Chiave As String, ByVal NuovoValore As String) As String
        Return CType(SetValue(Sezione, Chiave, NuovoValore, False, False), String)
    End Function

    ' Salva una variabile criptata nel file INI
    Friend Function SetCryptedValue(ByVal Sezione As String, ByVal Chiave As String, ByVal NuovoValore As String) As String
        Return CType(SetValue(Sezione, Chiave, NuovoValore, True, False), String)
    End Function

    ' Salva una variabile booleana nel file INI
    Friend Function SetBoolValue(ByVal Sezione As String, ByVal Chiave As String, ByVal NuovoValore As Boolean) As Boolean
        ' Returns the Boolean given, not the "1" or "0" that is stored.
        Return CType(SetValue(Sezione, Chiave, NuovoValore, False, True), Boolean)
    End Function

    ' Salva il valore nella chiave nel file INI
    Private Function SetValue(ByVal Sezione As String, ByVal Chiave As String, ByVal NuovoValore As Object, Optional ByVal ValoreCriptato As Boolean = False, Optional ByVal ValoreBooleano As Boolean = False) As Object
        Dim loRows() As DataRow                          ' Serve per contare i record trovati con il Select
        Dim loRecord As DataRow
        Dim loIndex As Integer

        ' Calcolo il nuovo valore serializzato
        Dim loSerializzato As String ' Rappresentazione ultima memorizzata
        If ValoreCriptato Then
            loSerializzato = EncryptValue(CType(NuovoValore, String).Trim)
        ElseIf ValoreBooleano Then
            loSerializzato = BoolValueToString(CBool(NuovoValore))
        Else
            loSerializzato = Convert.ToString(NuovoValore)
        End If

        ' Leggo il valore attuale della chiave
        loRows = pTableINI.Select("Sezione = '" & Sezione & "' and Chiave = '" & Chiave & "'")
        If loRows.Length = 0 Then
            loRecord = pTableINI.NewRow
            loRecord.Item("Sezione") = Sezione
            loRecord.Item("Chiave") = Chiave
            loRecord.Item("Valore") = loSerializzato
            loRows = pTableINI.Select("Sezione = '" & Sezione & "'")
            If loRows.Length = 0 Then
                pTableINI.Rows.Add(loRecord)
            Else
                ' Uses the same placement rule as GetValue: a new key goes before the first row of
                ' its section.
                For loIndex = 0 To pTableINI.Rows.Count - 1
                    If Convert.ToString(pTableINI.Rows(loIndex).Item("Sezione")).ToUpper = Sezione.ToUpper Then
                        pTableINI.Rows.InsertAt(loRecord, loIndex)
                        Exit For
                    End If
                Next
            End If
            pValueChanged = True
        Else
            For loIndex = 0 To pTableINI.Rows.Count - 1
                If Convert.ToString(pTableINI.Rows(loIndex).Item("Sezione")).ToUpper = Sezione.ToUpper And Convert.ToString(pTableINI.Rows(loIndex).Item("Chiave")).ToUpper = Chiave.ToUpper Then
                    pTableINI.Rows(loIndex).BeginEdit()
                    pTableINI.Rows(loIndex).Item("Valore") = loSerializzato
                    pTableINI.Rows(loIndex).EndEdit()
                    pValueChanged = True
                    Exit For
                End If
            Next
        End If

        ' Returns NuovoValore unchanged, never the serialized text.
        Return NuovoValore
    End Function

    ' Salva la tabella nel file dove ha le modifiche
    Private Sub SaveINIFromdTable()
        Dim loStreamWriter As StreamWriter
        Dim loSezione As String
        Dim loIndex As Integer
        Dim loDataView As DataView
        Dim loTempFile As String

        ' Exit if there is no table
        If pTableINI Is Nothing Then Exit Sub

        ' Cancello il file temporaneo
        loTempFile = IO.Path.Combine(IO.Path.GetDirectoryName(pINIFile), IO.Path.GetFileNameWithoutExtension(pINIFile) & ".TMP")
        File.Delete(loTempFile)
        loStreamWriter = New StreamWriter(loTempFile, True, Encoding.Default)
        loSezione = ""

        For loIndex = 0 To pTableINI.Rows.Count - 1
            ' A header is written whenever the section changes, ignoring case, so rows of one
            ' section that are not adjacent produce repeated headers.
            If loSezione.ToUpper <> Convert.ToString(pTableINI.Rows(loIndex).Item("Sezione")).ToUpper Then
                loSezione = Convert.ToString(pTableINI.Rows(loIndex).Item("Sezione"))
                loStreamWriter.WriteLine("[" & loSezione & "]")
            End If
            ' Every row is written as key=value with no spacing, whatever its original layout.
            loStreamWriter.WriteLine(Convert.ToString(pTableINI.Rows(loIndex).Item("Chiave")) & "=" & Convert.ToString(pTableINI.Rows(loIndex).Item("Valore")))
        Next

        ' Scrivo il file fisico
        loStreamWriter.Close()
        ' The whole file is built in the temporary file first and then copied over the original,
        ' which is replaced only once writing has finished.
        File.Copy(loTempFile, pINIFile, True)
        File.Delete(loTempFile)
    End Sub


#End Region

#Region "Conversione del valori stringa INI"

    ' Ritorna una stringa decriptata dalla stringa criptata del file INI
    Private Function DecryptValue(ByVal strValue As String) As String
        ' Reverses EncryptValue by taking four-digit groups from the end, halving each and adding
        ' 3 to get the character code. For example, "01260124" gives 0124, so 124/2+3 = 65 "A",
        ' then 0126, so 66 "B", giving "AB". The length must be a multiple of four, otherwise Mid
        ' receives a start below 1 and raises an exception.
        Dim loChar As String
        Dim loStr As String
        Dim loRetValue As String

        loStr = strValue.Trim
        loRetValue = ""
        While loStr.Length <> 0
            loChar = Mid(loStr, loStr.Length - 3)
            loStr = Mid(loStr, 1, loStr.Length - 4)
            loRetValue += Chr(Convert.ToInt32(Convert.ToInt32(loChar) / 2 + 3))
        End While
        Return loRetValue
    End Function

    ' Ritorna una stringa criptata dalla stringa per poter essere scritta nel file INI
    Private Function EncryptValue(ByVal strValue As String) As String
        Dim loStr As String
        Dim loChar As String
        Dim loRetValue As String

        loStr = strValue.Trim
        loRetValue = ""
        While loStr.Length <> 0
            loChar = Mid(loStr, loStr.Length)
            loStr = Mid(loStr, 1, loStr.Length - 1)
            loRetValue += Format((Asc(loChar) - 3) * 2, "0000").Trim
        End While
        Return loRetValue
    End Function

    ' Ritorna 0 oppure 1 a seconda che sia true oppure false
    Private Function BoolValueToString(ByVal BoolVal As Boolean) As String
        If BoolVal Then
            Return "1"
        Else
            Return "0"
        End If
    End Function

#End Region

#Region "Read e Write Chiave INI"

    ' Legge una chiave INI
    Friend Function ReadChiaveINI(ByVal FileIni As String, ByVal Sezione As String, ByVal Chiave As String) As String
        Dim loSezFound As Boolean
        Dim loKeyValue As String
        Dim loChiaveFound As Boolean
        Dim loStreamReader As IO.StreamReader
        Dim loLineStr As String

        loKeyValue = ""

        Sezione = "[" & Sezione & "]"
        Chiave = Chiave.ToUpper

        loStreamReader = New IO.StreamReader(FileIni, Encoding.Default)
        If loStreamReader.Peek >= 0 Then

            ' Search [Sezione] 
            Do While Not loSezFound And loStreamReader.Peek >= 0
                loLineStr = loStreamReader.ReadLine
                ' The header must match exactly apart from case: "[Main]" matches section "main",
                ' but "[Main] " with a trailing space does not.
                If loLineStr.ToUpper = Sezione.ToUpper Then
                    loSezFound = True
                End If
            Loop

            If Not loSezFound Then
                If loStreamReader.Peek >= 0 Then
                    ' The rest of the file is read only to consume it; the result stays "".
                    loStreamReader.ReadToEnd()
                End If
            Else
                Do While Not loChiaveFound And loSezFound And loStreamReader.Peek >= 0
                    loLineStr = loStreamReader.ReadLine
                    If loLineStr.Length > 0 Then
                        If loLineStr.Substring(0, 1) <> "[" Then
                            If loLineStr.Length >= (Chiave.Length + 1) Then
                                ' The key must start the line with "=" right after it. For key
                                ' "Port", "PORT=1" matches, but "Port =1" and "Portx=1" do not.
                                If loLineStr.Substring(0, (Chiave.Length + 1)).ToUpper = (Chiave & "=").ToUpper Then
                                    If loLineStr.Length > (Chiave.Length + 1) Then
                                        loKeyValue = loLineStr.Substring(Chiave.Length + 1)
                                    Else
                                        loKeyValue = ""
                                    End If
                                    loChiaveFound = True
                                End If
                            End If
                        Else
                            ' The next header ends the section, so the search stops without a
                            ' value.
                            loSezFound = False
                        End If
                    End If
                Loop
            End If
        End If
        loStreamReader.Close()

        Return loKeyValue
    End Function

    ' Scrive una chiave INI
    Friend Sub WriteChiaveINI(ByVal FileIni As String, ByVal Sezione As String, ByVal Chiave As String, ByVal Valore As String)
        Dim loChiaveTemp As String
        Dim loStreamReader As IO.StreamReader
        Dim loStreamWriter As IO.StreamWriter
        Dim loLine As String
        Dim loSezFound As Boolean = False
        Dim loScritto As Boolean = False
        Dim loSezScritta As Boolean = False

        ' The upper-case header is compared with each file header's upper-case form, and a newly
        ' added header is written in upper case.
        Sezione = "[" & Sezione.ToUpper & "]"

        ' Cancello il file temporaneo
        loChiaveTemp = IO.Path.Combine(gPath, IO.Path.GetFileNameWithoutExtension(FileIni) & ".TMP")
        File.Delete(loChiaveTemp)
        loStreamWriter = New IO.StreamWriter(loChiaveTemp, True, Encoding.Default)

        If File.Exists(FileIni) Then

            ' Riscrivo tutto il file, individuo la chiave 
            loStreamReader = New IO.StreamReader(FileIni, Encoding.Default)

            Do While loStreamReader.Peek >= 0
                loLine = loStreamReader.ReadLine
                If loLine.Length > 0 Then
                    If loLine.Substring(0, 1) = "[" Then
                        loStreamWriter.WriteLine(loLine)
                        If loLine.ToUpper = Sezione Then
                            loSezScritta = True
                            loSezFound = True
                        Else
                            loSezFound = False
                        End If
                    Else
                        ' Every matching key line in the section is replaced and written with
                        ' Chiave as passed. Lines in other sections pass through untouched.
                        If loSezFound And loLine.Length >= (Chiave.Length + 1) AndAlso loLine.Substring(0, Chiave.Length + 1).ToUpper = (Chiave & "=").ToUpper Then
                            loStreamWriter.WriteLine(Chiave & "=" & Valore)
                            loScritto = True
                        Else
                            loStreamWriter.WriteLine(loLine)
                        End If
                    End If
                End If
            Loop
            loStreamReader.Close()

        End If

        ' With no such section, the header and the key are appended at the end of the copied file.
        If Not loSezScritta And Not loScritto Then
            ' La sezione non c'e' proprio
            loStreamWriter.WriteLine(Sezione)
            loStreamWriter.WriteLine(Chiave & "=" & Valore)
            loStreamWriter.Close()
        ElseIf loSezScritta And Not loScritto Then
            ' La sezione c'e' ma la chiave no: riscrivo il file aggiungendo la chiave sotto la sezione
            loStreamWriter.Close()
            File.Delete(loChiaveTemp)
            loStreamWriter = New IO.StreamWriter(loChiaveTemp, True, Encoding.Default)
            loStreamReader = New IO.StreamReader(FileIni, Encoding.Default)
            Do While loStreamReader.Peek >= 0
                loLine = loStreamReader.ReadLine
                If loLine.Length > 0 Then
                    loStreamWriter.WriteLine(loLine)
                    If loLine.Substring(0, 1) = "[" Then
                        If loLine.ToUpper = Sezione Then
                            loStreamWriter.WriteLine(Chiave & "=" & Valore)
                        End If
                    End If
                End If
            Loop
            loStreamReader.Close()
            loStreamWriter.Close()
        Else
            loStreamWriter.Close()
        End If

        ' Scrivo il file fisico
        File.Copy(loChiaveTemp, FileIni, True)
        File.Delete(loChiaveTemp)

    End Sub

#End Region

End Class
