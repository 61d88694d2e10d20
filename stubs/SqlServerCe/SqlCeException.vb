' Stand-in for System.Data.SqlServerCe (SQL Server Compact), written over SQLite through
' Mono.Data.Sqlite: SqlCeException, the error every failing SQLite call is raised as.
Namespace System.Data.SqlServerCe

    Public Class SqlCeException
        Inherits System.Data.Common.DbException

        Friend Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

    End Class

End Namespace
