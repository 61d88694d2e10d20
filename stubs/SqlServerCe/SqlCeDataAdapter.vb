' Stand-in for System.Data.SqlServerCe (SQL Server Compact), written over SQLite through
' Mono.Data.Sqlite: SqlCeDataAdapter, which fills a DataSet table from its SelectCommand.
Namespace System.Data.SqlServerCe

    Public Class SqlCeDataAdapter
        Implements IDisposable

        Public Property SelectCommand As SqlCeCommand

        Public Sub New(ByVal selectCommandText As String, ByVal connection As SqlCeConnection)
            SelectCommand = New SqlCeCommand(selectCommandText, connection)
        End Sub

        ''' <summary>
        ''' Adds the rows to the table named tableName, made when missing, with a column per result
        ''' column not yet there; a later column of the same name gets 1, 2... after it. Rows merge
        ''' on the table's primary key when it has one.
        ''' </summary>
        Public Function Fill(ByVal dataSet As DataSet, ByVal tableName As String) As Integer
            Dim table As DataTable
            If dataSet.Tables.Contains(tableName) Then
                table = dataSet.Tables(tableName)
            Else
                table = dataSet.Tables.Add(tableName)
            End If
            Dim righe As Integer = 0
            Using rdr As SqlCeDataReader = SelectCommand.ExecuteReader()
                Dim nomi As New List(Of String)
                For i As Integer = 0 To rdr.FieldCount - 1
                    Dim nome As String = rdr.GetName(i)
                    Dim n As Integer = 0
                    While nomi.Exists(Function(x) String.Equals(x, If(n = 0, nome, nome & n), StringComparison.OrdinalIgnoreCase))
                        n += 1
                    End While
                    If n > 0 Then nome &= n
                    nomi.Add(nome)
                    If Not table.Columns.Contains(nome) Then table.Columns.Add(nome, rdr.GetFieldType(i))
                Next
                table.BeginLoadData()
                While rdr.Read()
                    Dim valori(table.Columns.Count - 1) As Object
                    For i As Integer = 0 To nomi.Count - 1
                        valori(table.Columns(nomi(i)).Ordinal) = rdr.GetValue(i)
                    Next
                    table.LoadDataRow(valori, True)
                    righe += 1
                End While
                table.EndLoadData()
            End Using
            Return righe
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
