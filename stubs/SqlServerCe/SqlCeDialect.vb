' Stand-in for System.Data.SqlServerCe (SQL Server Compact), written over SQLite through
' Mono.Data.Sqlite: what SQL Server Compact does that SQLite does not, done here.
' - Dates are stored as one number, yyyyMMdd.HHmmss (20240131 or 20240131.143000), so that a
'   'yyyyMMdd' literal (made a number by the column's NUMERIC affinity), a 'yyyyMMdd HH:mm:ss'
'   literal and an ODBC escape {d '...'} / {t '...'} / {ts '...'} (both rewritten to that number)
'   and a DateTime parameter all compare and sort alike; readers turn the number back into a
'   DateTime.
' - Text columns are declared COLLATE SQLCE, a collation that ignores case and trailing blanks
'   (a name of its own, so SQLite never takes its LIKE shortcut for NOCASE columns); nchar(n)
'   reads back blank-padded to n.
' - Triggers put a bit column given -1 (or any non-zero) back to 1 and a numeric column given ''
'   to 0.
' - SUM adds exactly (Decimal); decimal columns read back as Decimal.
' - ALTER TABLE ... ADD a ..., b ... becomes one ALTER per column; index names are made per table.
Namespace System.Data.SqlServerCe

    ''' <summary>How a column reads back, from its declared type.</summary>
    Friend Enum ColumnKind
        Undeclared
        Bool
        DateTime
        Int16
        Int32
        Int64
        DecimalNumber
        DoubleNumber
        Text
        Other
    End Enum

    Friend Module SqlCeDialect

        Private ReadOnly OdbcEscape As New Regex("\{\s*(?:d|t|ts)\s*'([^']*)'\s*\}", RegexOptions.IgnoreCase)
        Private ReadOnly DateTimeLiteral As New Regex("(?<!')'(\d{8} \d\d:\d\d:\d\d)'(?!')")
        Private ReadOnly CreateTable As New Regex("^\s*CREATE\s+TABLE\s+(\w+)\s*\((.*)\)\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Private ReadOnly AlterAdd As New Regex("^\s*ALTER\s+TABLE\s+(\w+)\s+ADD\s+(?!CONSTRAINT\b|COLUMN\b)(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Private ReadOnly CreateIndex As New Regex("^(\s*CREATE\s+(?:UNIQUE\s+)?INDEX\s+)(\w+)(\s+ON\s+)(\w+)", RegexOptions.IgnoreCase)
        Private ReadOnly ColumnType As New Regex("^\s*\w+\s+(\w+)(\s*\([^)]*\))?", RegexOptions.IgnoreCase)
        Private ReadOnly DateForms As String() = {"yyyyMMdd", "yyyyMMdd HH:mm:ss", "yyyyMMdd HH:mm", "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm:ss", "yyyy/MM/dd", "yyyy/MM/dd HH:mm:ss", "yyyy/MM/dd HH:mm"}
        Private ReadOnly TimeForms As String() = {"HH:mm:ss", "HH:mm", "H:mm:ss", "H:mm"}

        ''' <summary>The kind of a declared type such as "nchar(4)"; width is n for nchar(n)/char(n).</summary>
        Friend Function KindOf(ByVal declaredType As String, ByRef width As Integer) As ColumnKind
            width = 0
            Dim t As String = If(declaredType, "").Trim().ToUpperInvariant()
            Dim p As Integer = t.IndexOf("("c)
            Dim name As String = If(p >= 0, t.Substring(0, p).Trim(), t)
            Select Case name
                Case "" : Return ColumnKind.Undeclared
                Case "BIT" : Return ColumnKind.Bool
                Case "DATETIME", "DATE", "SMALLDATETIME" : Return ColumnKind.DateTime
                Case "TINYINT", "SMALLINT" : Return ColumnKind.Int16
                Case "INT", "INTEGER" : Return ColumnKind.Int32
                Case "BIGINT" : Return ColumnKind.Int64
                Case "NUMERIC", "DECIMAL", "MONEY", "SMALLMONEY" : Return ColumnKind.DecimalNumber
                Case "FLOAT", "REAL", "DOUBLE" : Return ColumnKind.DoubleNumber
                Case "NCHAR", "CHAR"
                    Integer.TryParse(t.Substring(p + 1).TrimEnd(")"c, " "c), width)
                    Return ColumnKind.Text
                Case "NVARCHAR", "VARCHAR", "NTEXT", "TEXT" : Return ColumnKind.Text
                Case Else : Return ColumnKind.Other
            End Select
        End Function

        ''' <summary>The CLR type SQL Server Compact gives a column of this kind.</summary>
        Friend Function TypeOfKind(ByVal kind As ColumnKind) As Type
            Select Case kind
                Case ColumnKind.Bool : Return GetType(Boolean)
                Case ColumnKind.DateTime : Return GetType(DateTime)
                Case ColumnKind.Int16 : Return GetType(Short)
                Case ColumnKind.Int32 : Return GetType(Integer)
                Case ColumnKind.Int64 : Return GetType(Long)
                Case ColumnKind.DecimalNumber : Return GetType(Decimal)
                Case ColumnKind.DoubleNumber : Return GetType(Double)
                Case ColumnKind.Text : Return GetType(String)
                Case Else : Return Nothing
            End Select
        End Function

#Region "Dates"

        ''' <summary>The stored number of a date: yyyyMMdd, or yyyyMMdd.HHmmss when it has a time.</summary>
        Friend Function DateNumber(ByVal d As DateTime) As String
            If d.TimeOfDay = TimeSpan.Zero Then Return d.ToString("yyyyMMdd", CultureInfo.InvariantCulture)
            Return d.ToString("yyyyMMdd.HHmmss", CultureInfo.InvariantCulture)
        End Function

        Friend Function NumberDate(ByVal n As Double) As DateTime
            Dim day As Long = CLng(Math.Floor(n))
            Dim time As Long = CLng(Math.Round((n - day) * 1000000.0))
            Return New DateTime(CInt(day \ 10000), CInt((day \ 100) Mod 100), CInt(day Mod 100),
                                CInt(time \ 10000), CInt((time \ 100) Mod 100), CInt(time Mod 100))
        End Function

        ''' <summary>A date written as text in any of the forms the program uses; a time alone falls on 1900-01-01.</summary>
        Friend Function TextDate(ByVal text As String, ByRef d As DateTime) As Boolean
            text = text.Trim()
            If DateTime.TryParseExact(text, DateForms, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return True
            If DateTime.TryParseExact(text, TimeForms, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then
                d = New DateTime(1900, 1, 1).Add(d.TimeOfDay)
                Return True
            End If
            Return False
        End Function

        Private Function DateReplacement(ByVal m As Match) As String
            Dim d As DateTime
            If TextDate(m.Groups(1).Value, d) Then Return DateNumber(d)
            Return m.Value
        End Function

#End Region

#Region "Statements"

        ''' <summary>
        ''' The SQLite statements that do what the SQL Server Compact text does. table is set to the
        ''' table made or altered, whose triggers must then be made again.
        ''' </summary>
        Friend Function Rewrite(ByVal sql As String, ByRef table As String) As List(Of String)
            table = Nothing
            sql = OdbcEscape.Replace(sql, AddressOf DateReplacement)
            sql = DateTimeLiteral.Replace(sql, AddressOf DateReplacement)
            Dim result As New List(Of String)
            Dim m As Match = CreateTable.Match(sql)
            If m.Success Then
                table = m.Groups(1).Value
                Dim defs As List(Of String) = SplitList(m.Groups(2).Value)
                For i As Integer = 0 To defs.Count - 1
                    defs(i) = WithCollation(defs(i))
                Next
                result.Add("CREATE TABLE " & table & " (" & String.Join(", ", defs) & ")")
                Return result
            End If
            m = AlterAdd.Match(sql)
            If m.Success Then
                table = m.Groups(1).Value
                For Each def As String In SplitList(m.Groups(2).Value)
                    result.Add("ALTER TABLE " & table & " ADD COLUMN " & WithCollation(def))
                Next
                Return result
            End If
            ' SQLite index names are database-wide: IX on table T becomes T_IX.
            result.Add(CreateIndex.Replace(sql, "$1$4_$2$3$4", 1))
            Return result
        End Function

        ''' <summary>A column definition of a text type gets COLLATE SQLCE after its type.</summary>
        Private Function WithCollation(ByVal def As String) As String
            Dim m As Match = ColumnType.Match(def)
            If Not m.Success Then Return def
            Select Case m.Groups(1).Value.ToUpperInvariant()
                Case "NCHAR", "CHAR", "NVARCHAR", "VARCHAR", "NTEXT", "TEXT"
                    Return def.Substring(0, m.Length) & " COLLATE SQLCE" & def.Substring(m.Length)
            End Select
            Return def
        End Function

        ''' <summary>The items of a comma-separated list, commas inside brackets or quotes kept.</summary>
        Private Function SplitList(ByVal text As String) As List(Of String)
            Dim items As New List(Of String)
            Dim depth As Integer = 0, quoted As Boolean = False, start As Integer = 0
            For i As Integer = 0 To text.Length - 1
                Select Case text(i)
                    Case "'"c : quoted = Not quoted
                    Case "("c : If Not quoted Then depth += 1
                    Case ")"c : If Not quoted Then depth -= 1
                    Case ","c
                        If Not quoted AndAlso depth = 0 Then
                            items.Add(text.Substring(start, i - start).Trim())
                            start = i + 1
                        End If
                End Select
            Next
            items.Add(text.Substring(start).Trim())
            Return items
        End Function

        ''' <summary>
        ''' Makes again the triggers that keep a bit column at 0/1 and a numeric column given '' at
        ''' 0 after every INSERT and UPDATE on the table.
        ''' </summary>
        Friend Sub MakeTriggers(ByVal conn As SqliteConnection, ByVal table As String)
            Dim sets As New List(Of String), tests As New List(Of String)
            Using cmd As New SqliteCommand("PRAGMA table_info(" & table & ")", conn)
                Using rdr As SqliteDataReader = cmd.ExecuteReader()
                    While rdr.Read()
                        Dim col As String = rdr.GetString(1)
                        Select Case KindOf(rdr.GetString(2), 0)
                            Case ColumnKind.Bool
                                sets.Add(col & " = CASE WHEN " & col & " <> 0 THEN 1 ELSE " & col & " END")
                                tests.Add(col & " NOT IN (0, 1)")
                            Case ColumnKind.Int16, ColumnKind.Int32, ColumnKind.Int64, ColumnKind.DecimalNumber, ColumnKind.DoubleNumber
                                sets.Add(col & " = CASE WHEN " & col & " = '' THEN 0 ELSE " & col & " END")
                                tests.Add(col & " = ''")
                        End Select
                    End While
                End Using
            End Using
            For Each evento As String In {"INSERT", "UPDATE"}
                Dim name As String = table & "_sqlce_" & evento
                Dim sql As String = "DROP TRIGGER IF EXISTS " & name
                If sets.Count > 0 Then
                    sql &= "; CREATE TRIGGER " & name & " AFTER " & evento & " ON " & table & " BEGIN UPDATE " & table &
                           " SET " & String.Join(", ", sets) & " WHERE rowid = NEW.rowid AND (" & String.Join(" OR ", tests) & "); END"
                End If
                Using cmd As New SqliteCommand(sql, conn)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Sub

        ''' <summary>A parameter value as SQLite must get it: dates as their number, exact numbers as Double.</summary>
        Friend Function ParameterValue(ByVal value As Object) As Object
            If value Is Nothing Then Return DBNull.Value
            If TypeOf value Is DateTime Then Return Double.Parse(DateNumber(CDate(value)), CultureInfo.InvariantCulture)
            If TypeOf value Is Boolean Then Return If(CBool(value), 1L, 0L)
            If TypeOf value Is Decimal Then Return CDbl(value)
            Return value
        End Function

#End Region

#Region "Reading"

        ''' <summary>Column i of the current row, as SQL Server Compact gives a column of this kind.</summary>
        Friend Function ReadValue(ByVal rdr As SqliteDataReader, ByVal i As Integer, ByVal kind As ColumnKind, ByVal width As Integer) As Object
            If rdr.IsDBNull(i) Then Return DBNull.Value
            Select Case kind
                Case ColumnKind.DateTime
                    Dim n As Double
                    Try
                        n = rdr.GetDouble(i)
                    Catch ex As InvalidCastException
                        Dim d As DateTime
                        If TextDate(rdr.GetString(i), d) Then Return d
                        Throw
                    End Try
                    Return NumberDate(n)
                Case ColumnKind.DoubleNumber
                    Try
                        Return rdr.GetDouble(i)
                    Catch ex As InvalidCastException
                        Return Convert.ToDouble(rdr.GetValue(i))
                    End Try
                Case ColumnKind.Bool : Return Convert.ToBoolean(rdr.GetValue(i))
                Case ColumnKind.Int16 : Return Convert.ToInt16(rdr.GetValue(i))
                Case ColumnKind.Int32 : Return Convert.ToInt32(rdr.GetValue(i))
                Case ColumnKind.Int64 : Return Convert.ToInt64(rdr.GetValue(i))
                Case ColumnKind.DecimalNumber : Return Convert.ToDecimal(rdr.GetValue(i))
                Case ColumnKind.Text
                    Dim s As String = Convert.ToString(rdr.GetValue(i), CultureInfo.InvariantCulture)
                    If s.Length < width Then s = s.PadRight(width)
                    Return s
                Case ColumnKind.Undeclared
                    ' An expression: whole numbers as Int32 when they fit, others as Decimal.
                    Dim v As Object = rdr.GetValue(i)
                    If TypeOf v Is Long AndAlso CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue Then Return CInt(v)
                    If TypeOf v Is Double AndAlso Math.Abs(CDbl(v)) < 1.0E+28 Then Return CDec(v)
                    Return v
                Case Else
                    Return rdr.GetValue(i)
            End Select
        End Function

        ''' <summary>The type of an expression column, from its first row as SQLite sees it.</summary>
        Friend Function UndeclaredType(ByVal t As Type) As Type
            If t Is GetType(Long) Then Return GetType(Integer)
            If t Is GetType(Double) Then Return GetType(Decimal)
            Return t
        End Function

#End Region

    End Module

    ''' <summary>SQL Server Compact's default text comparison: case and trailing blanks ignored.</summary>
    <SqliteFunction(Name:="SQLCE", FuncType:=FunctionType.Collation)>
    Friend Class SqlCeCollation
        Inherits SqliteFunction

        Public Overrides Function Compare(ByVal param1 As String, ByVal param2 As String) As Integer
            Return String.Compare(param1.TrimEnd(" "c), param2.TrimEnd(" "c), CultureInfo.InvariantCulture, CompareOptions.IgnoreCase)
        End Function

    End Class

    ''' <summary>SUM added up exactly: Int64 when every value is whole, else the Double nearest the exact total.</summary>
    <SqliteFunction(Name:="SUM", Arguments:=1, FuncType:=FunctionType.Aggregate)>
    Friend Class SqlCeSum
        Inherits SqliteFunction

        Private Class Total
            Public Value As Decimal
            Public Whole As Boolean = True
        End Class

        Public Overrides Sub [Step](ByVal args() As Object, ByVal stepNumber As Integer, ByRef contextData As Object)
            Dim v As Object = args(0)
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return
            If contextData Is Nothing Then contextData = New Total
            Dim t As Total = DirectCast(contextData, Total)
            If TypeOf v Is Long Then
                t.Value += CLng(v)
            Else
                Dim n As Decimal
                If TypeOf v Is Double Then
                    n = CDec(v)
                Else
                    Decimal.TryParse(Convert.ToString(v, CultureInfo.InvariantCulture), NumberStyles.Float, CultureInfo.InvariantCulture, n)
                End If
                t.Value += n
                t.Whole = False
            End If
            contextData = t
        End Sub

        Public Overrides Function Final(ByVal contextData As Object) As Object
            Dim t As Total = TryCast(contextData, Total)
            If t Is Nothing Then Return DBNull.Value
            If t.Whole Then Return CLng(t.Value)
            Return CDbl(t.Value)
        End Function

    End Class

End Namespace
