' Stand-in for the accounting program's SDK (BCE.Data): not the real SDK.
' The books live in SQLite (<server folder>/<database>.db) instead of SQL Server; the gateway's SQL Server SQL
' runs after the dialect that SQLite lacks is rewritten, and result columns come back typed as SQL Server types them.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace BCE.Data

    Public Enum DBServerType
        SQL2000
    End Enum

    Public Class DBSetting
        Public ReadOnly ServerName As String
        Public ReadOnly DBName As String
        Public ReadOnly UserName As String
        Public ReadOnly Password As String

        ' The catalogs of SQL Server that the gateway asks, as per-connection views over sqlite_master.
        Private Const CatalogViews As String =
            "CREATE TEMP VIEW sysobjects AS SELECT name, CASE type WHEN 'table' THEN 'U' WHEN 'view' THEN 'V' ELSE type END AS type FROM sqlite_master;" &
            "CREATE TEMP VIEW sys_views AS SELECT name FROM sqlite_master WHERE type = 'view';" &
            "CREATE TEMP VIEW information_schema_COLUMNS AS SELECT m.name AS TABLE_NAME, p.name AS COLUMN_NAME, p.type AS DATA_TYPE FROM sqlite_master m, pragma_table_info(m.name) p WHERE m.type = 'table';"

        Public Sub New(ByVal serverType As DBServerType, ByVal server As String, ByVal user As String, ByVal password As String, ByVal database As String)
            ServerName = server
            UserName = user
            Me.Password = password
            DBName = database
        End Sub

        Public ReadOnly Property FileName As String
            Get
                Return Path.Combine(ServerName, DBName & ".db")
            End Get
        End Property

        Friend Function OpenConnection() As SqliteConnection
            If String.IsNullOrEmpty(DBName) OrElse Not File.Exists(FileName) Then
                Throw New IOException("Cannot open database """ & DBName & """ on server """ & ServerName & """.")
            End If
            Dim conn As New SqliteConnection("Data Source=" & FileName & ";Version=3;DateTimeFormat=ISO8601;")
            conn.Open()
            Using cmd As New SqliteCommand(CatalogViews, conn)
                cmd.ExecuteNonQuery()
            End Using
            Return conn
        End Function

        Public Function GetDataTable(ByVal sql As String) As DataTable
            Return GetDataTable(sql, False, Nothing)
        End Function

        Public Function GetDataTable(ByVal sql As String, ByVal flag As Boolean, ByVal ParamArray args() As Object) As DataTable
            Return Query(Rewrite(sql), args)
        End Function

        Public Function ExecuteNonQuery(ByVal sql As String, Optional ByVal flag As Boolean = False) As Integer
            Return Execute(Rewrite(sql))
        End Function

        ''' <summary>Runs SQLite SQL with ? marks; used by the stand-in's own commands too.</summary>
        Friend Function Query(ByVal sql As String, ByVal ParamArray args() As Object) As DataTable
            Using conn As SqliteConnection = OpenConnection(), cmd As SqliteCommand = NewCommand(conn, sql, args), reader As SqliteDataReader = cmd.ExecuteReader()
                Dim dt As New DataTable
                Dim types(reader.FieldCount - 1) As String
                For i As Integer = 0 To reader.FieldCount - 1
                    types(i) = reader.GetDataTypeName(i).ToLowerInvariant().Replace("[", "").Replace("]", "")
                    Dim name As String = reader.GetName(i)
                    Dim unique As String = name
                    Dim n As Integer = 1
                    While dt.Columns.Contains(unique)
                        unique = name & n
                        n += 1
                    End While
                    dt.Columns.Add(unique, ClrType(types(i)))
                Next
                Dim rows As New List(Of Object())
                While reader.Read()
                    Dim values(reader.FieldCount - 1) As Object
                    For i As Integer = 0 To reader.FieldCount - 1
                        values(i) = ToClr(RawValue(reader, i), types(i))
                    Next
                    rows.Add(values)
                End While
                ' A column without a declared type (an expression) takes the type of its first value.
                For i As Integer = 0 To dt.Columns.Count - 1
                    If dt.Columns(i).DataType Is GetType(Object) Then
                        Dim first As Object = rows.Select(Function(r) r(i)).FirstOrDefault(Function(v) Not IsDBNull(v))
                        If first IsNot Nothing AndAlso rows.All(Function(r) IsDBNull(r(i)) OrElse r(i).GetType() Is first.GetType()) Then dt.Columns(i).DataType = first.GetType()
                    End If
                Next
                For Each values As Object() In rows
                    dt.Rows.Add(values)
                Next
                dt.AcceptChanges()
                Return dt
            End Using
        End Function

        Friend Function Execute(ByVal sql As String, ByVal ParamArray args() As Object) As Integer
            Using conn As SqliteConnection = OpenConnection(), cmd As SqliteCommand = NewCommand(conn, sql, args)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Private Shared Function NewCommand(ByVal conn As SqliteConnection, ByVal sql As String, ByVal args() As Object) As SqliteCommand
            Dim cmd As New SqliteCommand(sql, conn)
            If args IsNot Nothing Then
                For Each arg As Object In args
                    ' A date is bound as text to the whole second, so the fraction of a second
                    ' that a SQL Server datetime keeps is dropped here.
                    If TypeOf arg Is Date Then arg = CDate(arg).ToString("yyyy-MM-dd HH:mm:ss")
                    ' SQL Server stores a decimal exactly, but here it is bound as a Double, so a
                    ' value with more digits than a Double holds can read back changed.
                    If TypeOf arg Is Decimal Then arg = CDbl(arg)
                    cmd.Parameters.Add(New SqliteParameter() With {.Value = If(arg, DBNull.Value)})
                Next
            End If
            Return cmd
        End Function

        Private Shared Function RawValue(ByVal reader As SqliteDataReader, ByVal i As Integer) As Object
            If reader.IsDBNull(i) Then Return DBNull.Value
            Try
                Return reader.GetValue(i)
            Catch ex As Exception
                Return reader.GetString(i)
            End Try
        End Function

        Private Shared Function ClrType(ByVal declared As String) As Type
            If declared = "" Then Return GetType(Object)
            If declared.StartsWith("bit") Then Return GetType(Boolean)
            If declared.Contains("date") Then Return GetType(Date)
            If declared.StartsWith("decimal") OrElse declared.StartsWith("numeric") OrElse declared.Contains("money") Then Return GetType(Decimal)
            If declared.StartsWith("bigint") Then Return GetType(Long)
            ' Types come back wider than through SqlClient: tinyint and smallint give Integer, not
            ' Byte and Short, and real gives Double, not Single. uniqueidentifier and time fall
            ' through to String, not Guid and TimeSpan.
            If declared.Contains("int") Then Return GetType(Integer)
            If declared.StartsWith("float") OrElse declared.StartsWith("real") Then Return GetType(Double)
            If declared.Contains("binary") OrElse declared.StartsWith("image") OrElse declared.StartsWith("blob") Then Return GetType(Byte())
            Return GetType(String)
        End Function

        Private Shared Function ToClr(ByVal value As Object, ByVal declared As String) As Object
            If IsDBNull(value) Then Return value
            Dim target As Type = ClrType(declared)
            If target Is GetType(Object) OrElse value.GetType() Is target Then Return value
            If target Is GetType(Boolean) Then
                Dim text As String = CStr(value).Trim().ToUpperInvariant()
                ' A SQL Server bit holds only 0, 1 or null, but SQLite keeps whatever text was
                ' stored. Here 1, TRUE and T (trimmed, any case) read as True, and every other
                ' value reads as False.
                Return text = "1" OrElse text = "TRUE" OrElse text = "T"
            End If
            If target Is GetType(Date) Then
                If TypeOf value Is Date Then Return value
                Return Date.Parse(CStr(value), Globalization.CultureInfo.InvariantCulture)
            End If
            If target Is GetType(String) Then
                If TypeOf value Is Date Then Return CDate(value).ToString("yyyy-MM-dd HH:mm:ss")
                If TypeOf value Is Double OrElse TypeOf value Is Decimal Then Return Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
                Return value.ToString()
            End If
            If target Is GetType(Byte()) Then Return value
            Return Convert.ChangeType(value, target, Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>Rewrites the SQL Server dialect that SQLite lacks, outside string literals.</summary>
        Public Shared Function Rewrite(ByVal sql As String) As String
            ' Functions whose arguments hold literals are rewritten first, over the whole text.
            sql = Regex.Replace(sql, "CONVERT\s*\(\s*datetime\s*,\s*'([^']*)'\s*,\s*105\s*\)", AddressOf DateLiteral, RegexOptions.IgnoreCase)
            ' SQL Server's style 23 formats a date as yyyy-mm-dd. Here the first ten characters of
            ' the stored text are taken, which match only for dates held as ISO text, and an
            ' argument containing a comma or parenthesis reaches SQLite unchanged.
            sql = Regex.Replace(sql, "CONVERT\s*\(\s*n?varchar\s*\(\s*\d+\s*\)\s*,\s*([^,()]+?)\s*,\s*23\s*\)", "substr($1,1,10)", RegexOptions.IgnoreCase)
            sql = Regex.Replace(sql, "FORMAT\s*\(\s*([^,()]+?)\s*,\s*'yyyy-MM-dd'\s*\)", "substr($1,1,10)", RegexOptions.IgnoreCase)
            Dim parts() As String = Regex.Split(sql, "('(?:[^']|'')*')")
            Dim result As New Text.StringBuilder
            For i As Integer = 0 To parts.Length - 1
                Dim part As String = parts(i)
                If i Mod 2 = 1 Then
                    ' SQL Server turns 'true' and 'false' into 1 and 0 only where a bit is wanted.
                    ' Here every literal spelled so, in any case, becomes the number, even one
                    ' written to a text column.
                    Dim inner As String = part.Substring(1, part.Length - 2).ToLowerInvariant()
                    If inner = "true" Then part = "1"
                    If inner = "false" Then part = "0"
                Else
                    part = Regex.Replace(part, "(\[dbo\]|\bdbo)\.", "", RegexOptions.IgnoreCase)
                    part = Regex.Replace(part, "\b(TEXTIMAGE_)?ON\s+\[PRIMARY\]", "", RegexOptions.IgnoreCase)
                    part = Regex.Replace(part, "\(\s*max\s*\)", "", RegexOptions.IgnoreCase)
                    part = Regex.Replace(part, ",\s*\)", ")")
                    ' SQL Server's GETDATE keeps fractions of a second; this gives this machine's
                    ' local time as text to the whole second.
                    part = Regex.Replace(part, "\bGETDATE\s*\(\s*\)", "datetime('now','localtime')", RegexOptions.IgnoreCase)
                    part = Regex.Replace(part, "\bsys\.views\b", "sys_views", RegexOptions.IgnoreCase)
                    part = Regex.Replace(part, "\binformation_schema\.COLUMNS\b", "information_schema_COLUMNS", RegexOptions.IgnoreCase)
                    If i < parts.Length - 1 Then part = Regex.Replace(part, "\bN$", "")
                End If
                result.Append(part)
            Next
            Return result.ToString()
        End Function

        Private Shared Function DateLiteral(ByVal m As Match) As String
            Dim value As Date
            Dim formats() As String = {"dd/MM/yyyy", "d/M/yyyy", "dd-MM-yyyy", "dd/MM/yyyy HH:mm:ss", "d/M/yyyy H:mm:ss", "d/M/yyyy h:mm:ss tt"}
            If Not Date.TryParseExact(m.Groups(1).Value, formats, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, value) Then
                value = Date.Parse(m.Groups(1).Value)
            End If
            Return "'" & value.ToString("yyyy-MM-dd HH:mm:ss") & "'"
        End Function
    End Class

    Public Class DBSession
        Private ReadOnly Lobj_DBSetting As DBSetting
        Public UseEncryptedPassword As Boolean

        Private Sub New(ByVal dbSetting As DBSetting)
            Lobj_DBSetting = dbSetting
        End Sub

        Public Shared Function Create(ByVal dbSetting As DBSetting) As DBSession
            Return New DBSession(dbSetting)
        End Function

        ''' <summary>True when the user is active and the password matches the book's users table; with
        ''' UseEncryptedPassword the password is given in its stored (encrypted) form.</summary>
        Public Function Authenticate(ByVal userID As String, ByVal password As String) As Boolean
            If Not UseEncryptedPassword Then password = EncryptPassword(password)
            Return Lobj_DBSetting.Query("SELECT UserID FROM Users WHERE UserID = ? AND Password = ? AND IsActive = 'T'", userID, password).Rows.Count > 0
        End Function

        ''' <summary>The stored form of a password: the upper-case hex MD5 of its UTF-8 bytes.</summary>
        Public Shared Function EncryptPassword(ByVal password As String) As String
            Using md5 As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create()
                Return BitConverter.ToString(md5.ComputeHash(Text.Encoding.UTF8.GetBytes(If(password, "")))).Replace("-", "")
            End Using
        End Function
    End Class

    Public MustInherit Class BaseRegistryID
        Public ReadOnly Property Name As String
            Get
                Return Me.GetType().Name
            End Get
        End Property
    End Class

    Public Class DBRegistry
        Private ReadOnly Lobj_DBSetting As DBSetting

        Private Sub New(ByVal dbSetting As DBSetting)
            Lobj_DBSetting = dbSetting
        End Sub

        Public Shared Function Create(ByVal dbSetting As DBSetting) As DBRegistry
            Return New DBRegistry(dbSetting)
        End Function

        Public Function GetBoolean(ByVal id As BaseRegistryID) As Boolean
            Dim dt As DataTable = Lobj_DBSetting.Query("SELECT RegValue FROM Registry WHERE RegName = ?", id.Name)
            If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)(0)) Then Return False
            Dim text As String = CStr(dt.Rows(0)(0)).Trim().ToUpperInvariant()
            Return text = "T" OrElse text = "1" OrElse text = "TRUE"
        End Function
    End Class

End Namespace
