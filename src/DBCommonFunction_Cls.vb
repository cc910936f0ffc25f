' Reads single values out of ADO.NET DataSet, DataTable and DataRow objects and finds column
' positions, letting callers name a table or column either by Integer position or by String name.
' Names are compared after upper-casing both sides, so lookups ignore case and the first match
' wins. Each GetDBValue overload first resolves its indexes, then reads the cell and swaps DBNull
' for a caller-supplied replacement, which defaults to an empty string. The DataSet overload of
' GetDBFieldIndex resolves the table and then hands off to the DataTable overload. SQLString
' doubles single quotes in text meant for a SQL string literal.
Imports System.Data.SqlClient
Public Class DBCommonFunction_Cls

#Region "Get Value From Objects(DataSet, DataTable, DataRow)"

    ''' <summary>
    ''' __GetDBValue from DataSet
    ''' </summary>
    ''' <param name="obj_DataSet"></param>
    ''' <param name="obj_TableIndex">Index or TableName</param>
    ''' <param name="int_RowIndex">Index of TableRow</param>
    ''' <param name="obj_FieldIndex">Index or FieldName</param>
    ''' <param name="obj_NULLReplace">DBNull Replacement Value</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDBValue(ByVal obj_DataSet As DataSet, ByVal obj_TableIndex As Object, ByVal int_RowIndex As Integer, ByVal obj_FieldIndex As Object, Optional ByVal obj_NULLReplace As Object = "") As Object
        ' Left at 0 when obj_TableIndex is neither Integer nor String (Nothing included, since
        ' TypeOf Nothing is never true), so such a value selects the first table.
        Dim int_TableIndex As Integer
        Dim int_FieldIndex As Integer
        Try
            ' Lookup errors such as a Nothing DataSet are swallowed here; the read further down
            ' then fails again, and that exception goes to the caller.
            Try
                If TypeOf obj_TableIndex Is Integer Then
                    int_TableIndex = CType(obj_TableIndex, Integer)
                ElseIf TypeOf obj_TableIndex Is String Then
                    Dim str_TableName As String = CType(obj_TableIndex, String)
                    ' A VB For loop leaves its counter one past the bound when it ends without
                    ' Exit For: with tables Cust and Inv, "inv" exits at 1, while "Stock" ends the
                    ' loop at 2, which the next line treats as not found.
                    For int_TableIndex = 0 To obj_DataSet.Tables.Count - 1
                        If obj_DataSet.Tables(int_TableIndex).TableName.ToUpper = str_TableName.ToUpper Then Exit For
                    Next
                    ' Also covers a DataSet with no tables: the loop never runs, the index stays
                    ' 0, and 0 > -1 returns the replacement.
                    If int_TableIndex > obj_DataSet.Tables.Count - 1 Then Return obj_NULLReplace
                End If
            Catch ex As Exception
            End Try
            Try
                If TypeOf obj_FieldIndex Is Integer Then
                    int_FieldIndex = CType(obj_FieldIndex, Integer)
                ElseIf TypeOf obj_FieldIndex Is String Then
                    Dim str_FieldName As String = CType(obj_FieldIndex, String)
                    ' Searches the columns of the table just resolved; an unmatched name ends at
                    ' Columns.Count and returns the replacement.
                    For int_FieldIndex = 0 To obj_DataSet.Tables(int_TableIndex).Columns.Count - 1
                        If obj_DataSet.Tables(int_TableIndex).Columns(int_FieldIndex).ColumnName.ToUpper = str_FieldName.ToUpper Then Exit For
                    Next
                    If int_FieldIndex > obj_DataSet.Tables(int_TableIndex).Columns.Count - 1 Then Return obj_NULLReplace
                End If
            Catch ex As Exception
            End Try
            ' A row index outside the table, or an Integer table or column index out of range,
            ' throws here and is rethrown rather than replaced.
            Dim obj_Return As Object = obj_DataSet.Tables(int_TableIndex).Rows(int_RowIndex).Item(int_FieldIndex)
            ' Only DBNull is replaced; a stored empty string or zero comes back as it is.
            If Not IsDBNull(obj_Return) Then Return obj_Return Else Return obj_NULLReplace
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns -1 when the table name is not found, otherwise the case-insensitive position of
    ''' str_FieldName in the resolved table.
    ''' </summary>
    Public Shared Function GetDBFieldIndex(ByVal obj_DataSet As DataSet, ByVal obj_TableIndex As Object, ByVal str_FieldName As String) As Integer
        Dim int_TableIndex As Integer
        Try
            Try
                If TypeOf obj_TableIndex Is Integer Then
                    int_TableIndex = CType(obj_TableIndex, Integer)
                ElseIf TypeOf obj_TableIndex Is String Then
                    Dim str_TableName As String = CType(obj_TableIndex, String)
                    For int_TableIndex = 0 To obj_DataSet.Tables.Count - 1
                        If obj_DataSet.Tables(int_TableIndex).TableName.ToUpper = str_TableName.ToUpper Then Exit For
                    Next
                    If int_TableIndex > obj_DataSet.Tables.Count - 1 Then Return -1
                End If
            Catch ex As Exception
            End Try
            Return GetDBFieldIndex(obj_DataSet.Tables(int_TableIndex), str_FieldName)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns the first column whose name matches ignoring case, or -1; a Nothing table or Nothing
    ''' name throws inside the loop, is swallowed, and also gives -1.
    ''' </summary>
    Public Shared Function GetDBFieldIndex(ByVal obj_DataTable As DataTable, ByVal str_FieldName As String) As Integer
        Try
            Try
                For int_FieldIndex As Integer = 0 To obj_DataTable.Columns.Count - 1
                    If obj_DataTable.Columns(int_FieldIndex).ColumnName.ToUpper = str_FieldName.ToUpper Then Return int_FieldIndex
                Next
            Catch ex As Exception
            End Try
            Return -1
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' __GetDBValue from DataTable
    ''' </summary>
    ''' <param name="obj_DataTable"></param>
    ''' <param name="int_RowIndex">Index of TableRow</param>
    ''' <param name="obj_FieldIndex">Index or FieldName</param>
    ''' <param name="obj_NULLReplace">DBNull Replacement Value</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDBValue(ByVal obj_DataTable As DataTable, ByVal int_RowIndex As Integer, ByVal obj_FieldIndex As Object, Optional ByVal obj_NULLReplace As Object = "") As Object
        ' Same resolution as the DataSet overload, applied straight to one table; an index that is
        ' neither Integer nor String reads column 0.
        Dim int_FieldIndex As Integer
        Try
            Try
                If TypeOf obj_FieldIndex Is Integer Then
                    int_FieldIndex = CType(obj_FieldIndex, Integer)
                ElseIf TypeOf obj_FieldIndex Is String Then
                    Dim str_FieldName As String = CType(obj_FieldIndex, String)
                    For int_FieldIndex = 0 To obj_DataTable.Columns.Count - 1
                        If obj_DataTable.Columns(int_FieldIndex).ColumnName.ToUpper = str_FieldName.ToUpper Then Exit For
                    Next
                    If int_FieldIndex > obj_DataTable.Columns.Count - 1 Then Return obj_NULLReplace
                End If
            Catch ex As Exception
            End Try
            ' Row and Integer column ranges are not checked beforehand, so bad values throw from
            ' here.
            Dim obj_Return As Object = obj_DataTable.Rows(int_RowIndex).Item(int_FieldIndex)
            If Not IsDBNull(obj_Return) Then Return obj_Return Else Return obj_NULLReplace
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' __GetDBValue from DataRow
    ''' </summary>
    ''' <param name="obj_DataRow"></param>
    ''' <param name="obj_FieldIndex">Index or FieldName</param>
    ''' <param name="obj_NULLReplace">DBNull Replacement Value</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDBValue(ByVal obj_DataRow As DataRow, ByVal obj_FieldIndex As Object, Optional ByVal obj_NULLReplace As Object = "") As Object
        ' Resolves the column against the row's own Table, so the name lookup follows the table
        ' the row belongs to.
        Dim int_FieldIndex As Integer
        Try
            Try
                If TypeOf obj_FieldIndex Is Integer Then
                    int_FieldIndex = CType(obj_FieldIndex, Integer)
                ElseIf TypeOf obj_FieldIndex Is String Then
                    Dim str_FieldName As String = CType(obj_FieldIndex, String)
                    For int_FieldIndex = 0 To obj_DataRow.Table.Columns.Count - 1
                        If obj_DataRow.Table.Columns(int_FieldIndex).ColumnName.ToUpper = str_FieldName.ToUpper Then Exit For
                    Next
                    If int_FieldIndex > obj_DataRow.Table.Columns.Count - 1 Then Return obj_NULLReplace
                End If
            Catch ex As Exception
            End Try
            ' Reads through ItemArray, which builds an array of every value in the row, and then
            ' indexes it; a position outside that array throws.
            Dim obj_Return As Object = obj_DataRow.ItemArray(int_FieldIndex)
            If Not IsDBNull(obj_Return) Then Return obj_Return Else Return obj_NULLReplace
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region
    ''' <summary>
    ''' convert  '  to  ''   
    ''' </summary>
    ''' <param name="str_SQL"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SQLString(ByVal str_SQL As String) As String
        ' For example, O'Brien becomes O''Brien, the form a quote takes inside a SQL string
        ' literal.
        Return Replace(str_SQL, "'", "''")
    End Function
End Class
