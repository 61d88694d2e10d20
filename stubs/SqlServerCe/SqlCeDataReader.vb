' Stand-in for System.Data.SqlServerCe (SQL Server Compact), written over SQLite through
' Mono.Data.Sqlite: SqlCeDataReader and the forward-only, read-only SqlCeResultSet.
Namespace System.Data.SqlServerCe

    Public Enum ResultSetOptions
        None = 0
        Updatable = 1
        Scrollable = 2
    End Enum

    Public Class SqlCeDataReader
        Implements IDisposable

        Private mCmd As SqliteCommand
        Private mRdr As SqliteDataReader

        Friend Sub New(ByVal cmd As SqliteCommand)
            mCmd = cmd
            Try
                mRdr = cmd.ExecuteReader()
            Catch ex As SqliteException
                cmd.Dispose()
                Throw New SqlCeException(ex.Message, ex)
            End Try
        End Sub

        Public Function Read() As Boolean
            Try
                Return mRdr.Read()
            Catch ex As SqliteException
                Throw New SqlCeException(ex.Message, ex)
            End Try
        End Function

        Public ReadOnly Property HasRows As Boolean
            Get
                Return mRdr.HasRows
            End Get
        End Property

        Public ReadOnly Property FieldCount As Integer
            Get
                Return mRdr.FieldCount
            End Get
        End Property

        Public Function GetName(ByVal i As Integer) As String
            Return mRdr.GetName(i)
        End Function

        ''' <summary>The first column with this name, compared without regard to case.</summary>
        Public Function GetOrdinal(ByVal name As String) As Integer
            For i As Integer = 0 To mRdr.FieldCount - 1
                If String.Equals(mRdr.GetName(i), name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Throw New IndexOutOfRangeException(name)
        End Function

        Public Function GetFieldType(ByVal i As Integer) As Type
            Return mRdr.GetFieldType(i)
        End Function

        Public Function GetValue(ByVal i As Integer) As Object
            Return mRdr.GetValue(i)
        End Function

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal i As Integer) As Object
            Get
                Return GetValue(i)
            End Get
        End Property

        Public Function IsDBNull(ByVal i As Integer) As Boolean
            Return mRdr.IsDBNull(i)
        End Function

        Public Function GetString(ByVal i As Integer) As String
            Return CStr(GetValue(i))
        End Function

        Public Function GetBoolean(ByVal i As Integer) As Boolean
            Return CBool(GetValue(i))
        End Function

        Public Function GetInt16(ByVal i As Integer) As Short
            Return CShort(GetValue(i))
        End Function

        Public Function GetInt32(ByVal i As Integer) As Integer
            Return CInt(GetValue(i))
        End Function

        Public Function GetDecimal(ByVal i As Integer) As Decimal
            Return CDec(GetValue(i))
        End Function

        Public Function GetDateTime(ByVal i As Integer) As DateTime
            Return CDate(GetValue(i))
        End Function

        Public ReadOnly Property IsClosed As Boolean
            Get
                Return mRdr Is Nothing
            End Get
        End Property

        Public Sub Close()
            If mRdr IsNot Nothing Then
                mRdr.Dispose()
                mCmd.Dispose()
                mRdr = Nothing
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

    End Class

    Public Class SqlCeResultSet
        Inherits SqlCeDataReader

        Friend Sub New(ByVal cmd As SqliteCommand)
            MyBase.New(cmd)
        End Sub

    End Class

End Namespace
