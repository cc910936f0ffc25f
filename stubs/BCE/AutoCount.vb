' Stand-in for the accounting program's SDK (start-up, login, registry ids, search criteria, notifications):
' not the real SDK. It works over the SQLite book of BCE.Data.DBSetting.
Imports BCE.Data

Namespace BCE.AutoCount.RegistryID.Misc
    Public Class UseTaxType
        Inherits BaseRegistryID
    End Class

    Public Class InclusiveSalesGST
        Inherits BaseRegistryID
    End Class
End Namespace

Namespace BCE.AutoCount.MainEntry
    Public Class Startup
        Public Shared ReadOnly [Default] As New Startup

        ''' <summary>Opens the book once; fails when it is missing or is no book (no Users table).</summary>
        Public Sub SubProjectStartup(ByVal dbSetting As DBSetting)
            dbSetting.Query("SELECT COUNT(*) FROM Users")
        End Sub
    End Class
End Namespace

Namespace BCE.AutoCount.Authentication
    Public Class UserAuthentication
        Private ReadOnly Lobj_DBSetting As DBSetting

        Private Sub New(ByVal dbSetting As DBSetting)
            Lobj_DBSetting = dbSetting
        End Sub

        Public Shared Function GetOrCreate(ByVal dbSetting As DBSetting) As UserAuthentication
            Return New UserAuthentication(dbSetting)
        End Function

        Public Function Login(ByVal userName As String, ByVal password As String) As Boolean
            Return DBSession.Create(Lobj_DBSetting).Authenticate(userName, password)
        End Function
    End Class
End Namespace

Namespace BCE.AutoCount.SearchFilter
    Public Class SimpleSearch
        Public ReadOnly Text As String
        Public ReadOnly Column As String

        Public Sub New(ByVal text As String, ByVal column As String)
            Me.Text = text
            Me.Column = column
        End Sub
    End Class

    Public Class SearchCriteria
        Public ReadOnly Searches As New List(Of SimpleSearch)

        Public Sub AddSearch(ByVal search As SimpleSearch)
            Searches.Add(search)
        End Sub

        ''' <summary>Keeps the rows whose searched column holds each non-empty search text.</summary>
        Public Overridable Function Matches(ByVal row As DataRow) As Boolean
            For Each search As SimpleSearch In Searches
                If search.Text <> "" AndAlso Not Convert.ToString(row(search.Column)).IndexOf(search.Text, StringComparison.OrdinalIgnoreCase) >= 0 Then Return False
            Next
            Return True
        End Function
    End Class

    Public Class DebtorFilter
        Public ReadOnly Codes As New List(Of String)

        Public Sub ByOne(ByVal code As String)
            Codes.Clear()
            Codes.Add(code)
        End Sub
    End Class
End Namespace

Namespace BCE.AutoCount.Notification
    Public Class Notif
        Private ReadOnly Lobj_DBSetting As DBSetting
        Public Header As String
        Public Detail As String
        Public ReadOnly Recipients As New List(Of String)

        Friend Sub New(ByVal dbSetting As DBSetting)
            Lobj_DBSetting = dbSetting
        End Sub

        ''' <summary>Writes the notification and one recipient row per user into the book.</summary>
        Public Sub Save()
            Dim key As Object = Lobj_DBSetting.Query("INSERT INTO Notif (Header, Detail, CreatedTimeStamp) VALUES (?, ?, ?); SELECT last_insert_rowid()", Header, Detail, Now).Rows(0)(0)
            For Each user As String In Recipients
                Lobj_DBSetting.Execute("INSERT INTO NotifRecipient (NotifKey, UserID) VALUES (?, ?)", key, user)
            Next
        End Sub
    End Class

    Public Class NotifCommand
        Private ReadOnly Lobj_DBSetting As DBSetting

        Public Sub New(ByVal dbSetting As DBSetting)
            Lobj_DBSetting = dbSetting
        End Sub

        Public Function [New]() As Notif
            Return New Notif(Lobj_DBSetting)
        End Function
    End Class
End Namespace
