' Stand-in for System.Data.SqlServerCe (SQL Server Compact), written over SQLite through
' Mono.Data.Sqlite: SqlCeCommand with its parameters. The text goes through SqlCeDialect.Rewrite;
' each execution runs on a SQLite command of its own, so a reader stays usable after its
' SqlCeCommand is disposed.
Namespace System.Data.SqlServerCe

    Public Class SqlCeCommand
        Implements IDisposable

        Public Property CommandText As String = ""
        Public Property CommandType As CommandType = CommandType.Text
        Public Property Connection As SqlCeConnection
        Public ReadOnly Property Parameters As New SqlCeParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal commandText As String, ByVal connection As SqlCeConnection)
            Me.CommandText = commandText
            Me.Connection = connection
        End Sub

        Private Function NewCommand(ByVal sql As String) As SqliteCommand
            Dim cmd As New SqliteCommand(sql, Connection.Sqlite)
            For Each p As SqlCeParameter In Parameters
                cmd.Parameters.AddWithValue(p.ParameterName, ParameterValue(p.Value))
            Next
            Return cmd
        End Function

        ''' <summary>
        ''' Runs every statement the text becomes but the last, whose SQLite command is returned;
        ''' after DDL the table's triggers are made again.
        ''' </summary>
        Private Function Prepare(ByRef rows As Integer) As SqliteCommand
            Dim table As String = Nothing
            Dim statements As List(Of String) = Rewrite(CommandText, table)
            Try
                For i As Integer = 0 To statements.Count - 2
                    Using cmd As SqliteCommand = NewCommand(statements(i))
                        rows = cmd.ExecuteNonQuery()
                    End Using
                Next
                If table Is Nothing Then Return NewCommand(statements(statements.Count - 1))
                Using cmd As SqliteCommand = NewCommand(statements(statements.Count - 1))
                    rows = cmd.ExecuteNonQuery()
                End Using
                MakeTriggers(Connection.Sqlite, table)
                Return Nothing
            Catch ex As SqliteException
                Throw New SqlCeException(ex.Message, ex)
            End Try
        End Function

        Public Function ExecuteNonQuery() As Integer
            Dim rows As Integer = -1
            Dim cmd As SqliteCommand = Prepare(rows)
            If cmd Is Nothing Then Return rows
            Try
                Return cmd.ExecuteNonQuery()
            Catch ex As SqliteException
                Throw New SqlCeException(ex.Message, ex)
            Finally
                cmd.Dispose()
            End Try
        End Function

        Public Function ExecuteReader() As SqlCeDataReader
            Return New SqlCeDataReader(Prepare(0))
        End Function

        Public Function ExecuteResultSet(ByVal options As ResultSetOptions) As SqlCeResultSet
            Return New SqlCeResultSet(Prepare(0))
        End Function

        ''' <summary>The first column of the first row; Nothing when there is no row.</summary>
        Public Function ExecuteScalar() As Object
            Using rdr As SqlCeDataReader = ExecuteReader()
                If rdr.Read() Then Return rdr.GetValue(0)
                Return Nothing
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

    Public Class SqlCeParameter
        Public Property ParameterName As String
        Public Property Value As Object
    End Class

    Public Class SqlCeParameterCollection
        Inherits Collections.ObjectModel.Collection(Of SqlCeParameter)

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As SqlCeParameter
            Dim p As New SqlCeParameter With {.ParameterName = parameterName, .Value = value}
            Add(p)
            Return p
        End Function

        ''' <summary>The type is not kept: SQLite compares the value by the column's affinity.</summary>
        Public Overloads Function Add(ByVal parameterName As String, ByVal type As SqlDbType) As SqlCeParameter
            Dim p As New SqlCeParameter With {.ParameterName = parameterName}
            Add(p)
            Return p
        End Function

    End Class

End Namespace
