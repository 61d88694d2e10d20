' Stand-in for System.Data.SqlServerCe (SQL Server Compact), written over SQLite through
' Mono.Data.Sqlite: SqlCeDataReader and the forward-only, read-only SqlCeResultSet. Values come
' back typed by the columns' declared types (SqlCeDialect.ReadValue).
Namespace System.Data.SqlServerCe

    ''' <summary>
    ''' Runs its SQLite command as soon as it is built, then reads each column's name, kind and
    ''' nchar width once, so that GetValue, GetFieldType and the typed getters convert values
    ''' through the dialect module. Close disposes both the SQLite reader and the command it was
    ''' given, which is why a reader still works after its SqlCeCommand is disposed.
    ''' </summary>
    Public Enum ResultSetOptions
        None = 0
        Scrollable = 2
    End Enum

    Public Class SqlCeDataReader
        Implements IDisposable

        Private mCmd As SqliteCommand
        Private mRdr As SqliteDataReader
        Private mNames() As String
        Private mKinds() As ColumnKind
        Private mWidths() As Integer

        Friend Sub New(ByVal cmd As SqliteCommand)
            mCmd = cmd
            Try
                mRdr = cmd.ExecuteReader()
            Catch ex As SqliteException
                cmd.Dispose()
                Throw New SqlCeException(ex.Message, ex)
            End Try
            Dim n As Integer = mRdr.FieldCount
            ReDim mNames(n - 1), mKinds(n - 1), mWidths(n - 1)
            For i As Integer = 0 To n - 1
                mNames(i) = mRdr.GetName(i)
                mKinds(i) = KindOf(mRdr.GetDataTypeName(i), mWidths(i))
            Next
        End Sub

        ''' <summary>True when column i is an expression, with no declared type.</summary>
        Friend ReadOnly Property IsExpression(ByVal i As Integer) As Boolean
            Get
                Return mKinds(i) = ColumnKind.Undeclared
            End Get
        End Property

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
                Return mNames.Length
            End Get
        End Property

        Public Function GetName(ByVal i As Integer) As String
            Return mNames(i)
        End Function

        ''' <summary>The first column with this name, compared without regard to case.</summary>
        Private Function GetOrdinal(ByVal name As String) As Integer
            For i As Integer = 0 To mNames.Length - 1
                If String.Equals(mNames(i), name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Throw New IndexOutOfRangeException(name)
        End Function

        Public Function GetFieldType(ByVal i As Integer) As Type
            Select Case mKinds(i)
                Case ColumnKind.Undeclared : Return UndeclaredType(mRdr.GetFieldType(i))
                Case ColumnKind.Other : Return mRdr.GetFieldType(i)
                Case Else : Return TypeOfKind(mKinds(i))
            End Select
        End Function

        Public Function GetValue(ByVal i As Integer) As Object
            Return ReadValue(mRdr, i, mKinds(i), mWidths(i))
        End Function

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        Public Function IsDBNull(ByVal i As Integer) As Boolean
            Return mRdr.IsDBNull(i)
        End Function

        Public Function GetString(ByVal i As Integer) As String
            Return DirectCast(GetValue(i), String)
        End Function

        Public Function GetBoolean(ByVal i As Integer) As Boolean
            Return Convert.ToBoolean(GetValue(i))
        End Function

        Public Function GetInt16(ByVal i As Integer) As Short
            Return Convert.ToInt16(GetValue(i))
        End Function

        Public Function GetInt32(ByVal i As Integer) As Integer
            Return Convert.ToInt32(GetValue(i))
        End Function

        Public Function GetDecimal(ByVal i As Integer) As Decimal
            Return Convert.ToDecimal(GetValue(i))
        End Function

        Public Function GetDateTime(ByVal i As Integer) As DateTime
            Return DirectCast(GetValue(i), DateTime)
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
