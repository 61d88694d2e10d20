' Stand-in for System.Data.SqlServerCe (SQL Server Compact), written over SQLite through
' Mono.Data.Sqlite: SqlCeEngine, which makes the empty database file.
Namespace System.Data.SqlServerCe

    Public Class SqlCeEngine
        Implements IDisposable

        Private mConnectionString As String

        Public Sub New(ByVal connectionString As String)
            mConnectionString = connectionString
        End Sub

        ''' <summary>Makes the empty database file; fails when the file already exists.</summary>
        Public Sub CreateDatabase()
            Dim file As String = SqlCeConnection.FileName(mConnectionString)
            If IO.File.Exists(file) Then
                Throw New SqlCeException("The database file already exists. [ File name = " & file & " ]", Nothing)
            End If
            Try
                Using conn As New SqliteConnection("Data Source=" & file)
                    conn.Open()
                    Using cmd As New SqliteCommand("PRAGMA user_version = 1", conn)
                        cmd.ExecuteNonQuery()
                    End Using
                End Using
            Catch ex As SqliteException
                Throw New SqlCeException(ex.Message, ex)
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
