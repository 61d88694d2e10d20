' Stand-in for System.Data.SqlServerCe (SQL Server Compact), written over SQLite through
' Mono.Data.Sqlite: SqlCeConnection, one open SQLite database file.
Namespace System.Data.SqlServerCe

    Public Class SqlCeConnection
        Implements IDisposable

        Private mConn As SqliteConnection

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(SqlCeCollation))
            SqliteFunction.RegisterFunction(GetType(SqlCeSum))
        End Sub

        Public Property ConnectionString As String = ""

        Public ReadOnly Property State As ConnectionState
            Get
                If mConn Is Nothing Then Return ConnectionState.Closed
                Return mConn.State
            End Get
        End Property

        ''' <summary>The SQLite connection under this one; while closed, an InvalidOperationException.</summary>
        Friend ReadOnly Property Sqlite As SqliteConnection
            Get
                If mConn Is Nothing Then Throw New InvalidOperationException("The connection is not open.")
                Return mConn
            End Get
        End Property

        ''' <summary>
        ''' The file named by "Data Source" in a SQL Server Compact connection string; the other
        ''' keys (SSCE:Database Password and the like) have no SQLite counterpart and are ignored.
        ''' </summary>
        Friend Shared Function FileName(ByVal connectionString As String) As String
            For Each part As String In connectionString.Split(";"c)
                Dim eq As Integer = part.IndexOf("="c)
                If eq > 0 Then
                    Dim key As String = part.Substring(0, eq).Replace(" ", "").ToUpperInvariant()
                    If key = "DATASOURCE" Then
                        Dim file As String = part.Substring(eq + 1).Trim()
                        If IO.Path.DirectorySeparatorChar <> "\"c Then file = file.Replace("\"c, IO.Path.DirectorySeparatorChar)
                        Return file
                    End If
                End If
            Next
            Throw New ArgumentException("The connection string has no Data Source.")
        End Function

        Public Sub Open()
            If mConn IsNot Nothing Then Throw New InvalidOperationException("The connection is already open.")
            Dim file As String = FileName(ConnectionString)
            If Not IO.File.Exists(file) Then
                Throw New SqlCeException("The database file cannot be found. Check the path to the database. [ File name = " & file & " ]", Nothing)
            End If
            Dim conn As New SqliteConnection("Data Source=" & file & ";FailIfMissing=True")
            Try
                conn.Open()
                ' One file with a rollback journal (no WAL), so the closed database copies whole;
                ' no wait for the disk after each of the import's many single INSERTs.
                Using cmd As New SqliteCommand("PRAGMA journal_mode = DELETE; PRAGMA synchronous = OFF", conn)
                    cmd.ExecuteNonQuery()
                End Using
            Catch ex As SqliteException
                conn.Dispose()
                Throw New SqlCeException(ex.Message, ex)
            End Try
            mConn = conn
        End Sub

        Public Sub Close()
            If mConn IsNot Nothing Then
                mConn.Dispose()
                mConn = Nothing
            End If
        End Sub

        Public Function CreateCommand() As SqlCeCommand
            Return New SqlCeCommand("", Me)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

    End Class

End Namespace
