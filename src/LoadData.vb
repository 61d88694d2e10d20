Module LoadData

    ''' <summary>
    ''' Returns True only when the table was absent and has now been filled. An existing table is
    ''' left untouched and False is returned.
    ''' </summary>
    Public Function LoadDSTable(ByVal ds As DataSet, ByVal strSQL As String, ByVal TableName As String) As Boolean
        Cursor.Current = Cursors.WaitCursor
        Dim bRet As Boolean

        ' carica DataSet solo se non già presente, nel caso dei parametri selezione tabelle sempre caricate (abbiano nome diverso)
        If Not ds.Tables.Contains(TableName) Then
            FillDataSet(ds, strSQL, TableName)
            bRet = True
        End If
        Cursor.Current = Cursors.Default

        Return bRet

    End Function
    ''' <summary>
    ''' The table must already exist in ds. It is filled only while it has no rows; otherwise
    ''' nothing is loaded and False is returned.
    ''' </summary>
    Public Function AppendDSTable(ByVal ds As DataSet, ByVal strSQL As String, ByVal TableName As String) As Boolean
        Dim bRet As Boolean

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' carica DataSet solo se non già presente, nel caso dei parametri selezione tabelle sempre caricate (abbiano nome diverso)
        If ds.Tables(TableName).Rows.Count = 0 Then
            FillDataSet(ds, strSQL, TableName)
            bRet = True
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        Return bRet

    End Function

End Module
