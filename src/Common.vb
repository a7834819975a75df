Namespace Passwordstate

    Public Class Common
        ' Sets up the session of the account that the web server signed in, unless it holds a user already.
        ' An account that isn't in the Users table leaves the session without a user.
        Public Shared Sub QuerySessionStatus(ByVal path As String)
            Dim context As HttpContext = HttpContext.Current
            If context.Session("UserID") IsNot Nothing Then Return

            Dim user As DataTable = Database.Query("SELECT UserID, CultureInfo FROM Users WHERE UserName = @p0", context.Request.ServerVariables("LOGON_USER"))
            If user.Rows.Count = 0 Then Return

            context.Session("UserID") = user.Rows(0)("UserID")
            context.Session("UserCultureInfo") = user.Rows(0)("CultureInfo").ToString
            context.Session("CultureInfo") = ConfigurationManager.AppSettings("CultureInfo")
        End Sub

        Public Shared Function ReturnCSSStyling() As String
            Return "<link rel=""stylesheet"" href=""/styles.css"" />"
        End Function
    End Class

    Public Class SecurityAdmin
        ' True when the session's user holds the security administrator role.
        Public Shared Function QueryIfSecurityAdminRole(ByVal role As String) As Boolean
            Return Database.Query("SELECT 1 FROM SecurityAdminRoles WHERE UserID = @p0 AND Role = @p1", HttpContext.Current.Session("UserID"), role).Rows.Count > 0
        End Function
    End Class

End Namespace

' Runs one query against the database that Web.config's connection string names, with the values as
' parameters @p0, @p1, ...
Friend Module Database
    Function Query(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
        Using connection As New SqliteConnection(ConfigurationManager.ConnectionStrings("Database").ConnectionString), command As New SqliteCommand(sql, connection)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Dim table As New DataTable
            Call New SqliteDataAdapter(command).Fill(table)
            Return table
        End Using
    End Function
End Module
