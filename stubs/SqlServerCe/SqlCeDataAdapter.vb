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
        ''' column not yet there; a later column of the same name gets 1, 2... after it. A declared
        ''' column keeps its declared type, an expression takes the widest type of its values.
        ''' Rows merge on the table's primary key when it has one.
        ''' </summary>
        Public Function Fill(ByVal dataSet As DataSet, ByVal tableName As String) As Integer
            Dim table As DataTable
            If dataSet.Tables.Contains(tableName) Then
                table = dataSet.Tables(tableName)
            Else
                table = dataSet.Tables.Add(tableName)
            End If
            Dim rows As New List(Of Object())
            Dim names As New List(Of String)
            Using rdr As SqlCeDataReader = SelectCommand.ExecuteReader()
                While rdr.Read()
                    Dim values(rdr.FieldCount - 1) As Object
                    For i As Integer = 0 To values.Length - 1
                        values(i) = rdr.GetValue(i)
                    Next
                    rows.Add(values)
                End While
                For i As Integer = 0 To rdr.FieldCount - 1
                    Dim name As String = rdr.GetName(i)
                    Dim n As Integer = 0
                    While names.Exists(Function(x) String.Equals(x, If(n = 0, name, name & n), StringComparison.OrdinalIgnoreCase))
                        n += 1
                    End While
                    If n > 0 Then name &= n
                    names.Add(name)
                    If Not table.Columns.Contains(name) Then
                        Dim t As Type = rdr.GetFieldType(i)
                        If rdr.IsExpression(i) AndAlso rows.Count > 0 Then t = WidestType(rows, i)
                        table.Columns.Add(name, t)
                    End If
                Next
            End Using
            table.BeginLoadData()
            For Each values As Object() In rows
                Dim row(table.Columns.Count - 1) As Object
                For i As Integer = 0 To names.Count - 1
                    row(table.Columns(names(i)).Ordinal) = values(i)
                Next
                table.LoadDataRow(row, True)
            Next
            table.EndLoadData()
            Return rows.Count
        End Function

        ''' <summary>Int32, Int64, Decimal, then anything else (String), by the values in column i; Object when all are null.</summary>
        Private Shared Function WidestType(ByVal rows As List(Of Object()), ByVal i As Integer) As Type
            Dim order() As Type = {GetType(Integer), GetType(Long), GetType(Decimal)}
            Dim widest As Type = Nothing
            For Each values As Object() In rows
                Dim t As Type = values(i).GetType()
                If t Is GetType(DBNull) OrElse t Is widest Then Continue For
                If widest Is Nothing OrElse Array.IndexOf(order, t) > Array.IndexOf(order, widest) OrElse Array.IndexOf(order, t) < 0 Then widest = t
                If Array.IndexOf(order, widest) < 0 Then Exit For
            Next
            Return If(widest, GetType(Object))
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
