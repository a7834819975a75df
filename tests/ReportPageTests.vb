''' <summary>
''' Integration tests that drive the running reporting page over HTTP and check its HTML, redirects
''' and export files. IClassFixture(Of Site) has xUnit start one Site before these tests and dispose
''' it after, so every test shares one server and one database copy. Report fetches a report with a
''' GET. PostBack fetches the report first and replays its input fields, so the server sees a
''' browser-like postback.
''' </summary>
Public Class ReportPageTests
    Implements IClassFixture(Of Site)

    Private ReadOnly Admin As HttpClient = Site.Client("admin")

    Private Function Report(ByVal type As String) As String
        Return Admin.GetStringAsync(Site.Url & "datareport.aspx?ReportType=" & type).Result
    End Function

    ' Opens the report, then posts the page back with its fields, as a browser does when the target is
    ' clicked after typing text in a filter box.
    Private Function PostBack(ByVal type As String, ByVal target As String, Optional ByVal filter As String = Nothing, Optional ByVal text As String = Nothing) As HttpResponseMessage
        ' Collects each input whose name comes before its value, hidden state fields and filter
        ' boxes included. The values are HTML-decoded so the raw text is posted back, and a
        ' repeated name makes ToDictionary throw.
        Dim fields = Regex.Matches(Report(type), "<input[^>]* name=""([^""]*)""[^>]* value=""([^""]*)""").Cast(Of Match).
            ToDictionary(Function(m) WebUtility.HtmlDecode(m.Groups(1).Value), Function(m) WebUtility.HtmlDecode(m.Groups(2).Value))
        ' ASP.NET Web Forms reads __EVENTTARGET to pick the control that raised the postback.
        fields("__EVENTTARGET") = target
        If filter IsNot Nothing Then fields(filter) = text
        Return Admin.PostAsync(Site.Url & "datareport.aspx?ReportType=" & type, New FormUrlEncodedContent(fields)).Result
    End Function

    ''' <summary>
    ''' Arguments are the report type, its title, a cell that must appear, a cell that must not, and
    ''' a header that must not appear, where Nothing skips that check.
    ''' Sales&lt;/td&gt;&lt;td&gt;jdoe checks two adjacent cells of one row.
    ''' </summary>
    <Theory>
    <InlineData("PolicyConflict", "Show Users who have multiple policies", "msmith", "admin", "VerificationPolicyID")>
    <InlineData("NoPolicy", "Show users who have no policy", "kwhite", "bjones", "VerificationPolicyID")>
    <InlineData("SecurityGroupMembers", "Show members of each Security Group", "Sales</td><td>jdoe", "bjones", Nothing)>
    <InlineData("MembersNoSecurityGroups", "Show members not in any Security Groups", "tgreen", "msmith", Nothing)>
    <InlineData("ShowPolicyMembers", "Show policies and assigned members", "Contractor Policy</td><td>bjones", "kwhite", Nothing)>
    <InlineData("YetToEnroll", "Show users who are yet to enroll", "kwhite", "tgreen", "Enrolled")>
    <InlineData("ShowEnrolledStatus", "Show the enrolled status for all users", "tom@example.com</td><td>True", "S-1-5-21-1007", "SID")>
    <InlineData("IssuesEnrolling", "Show users who are having issues enrolling", "3/14/2026 9:05:00 AM", "kwhite", Nothing)>
    <InlineData("EnrollmentEmails", "Show summary of which enrollment emails have been sent", "3/21/2026 9:05:00 AM", "kwhite", Nothing)>
    <InlineData("AccountOptionIssues", "Show summary of which accounts have non-recommended account settings", "msmith", "kwhite", Nothing)>
    Public Sub EachReportShowsTheRowsOfItsRule(ByVal type As String, ByVal name As String, ByVal shown As String, ByVal leftOut As String, ByVal hidden As String)
        Dim page As String = Report(type)
        Assert.Contains(">" & name & "</span>", page)
        Assert.Contains("<td>" & shown & "</td>", page)
        Assert.DoesNotContain("<td>" & leftOut & "</td>", page)
        If hidden IsNot Nothing Then Assert.DoesNotContain("<th>" & hidden & "</th>", page)
    End Sub

    <Theory>
    <InlineData("jdoe")>
    <InlineData("ghost")>
    Public Sub AccountsWithoutTheReportingRoleLandOnTheErrorPage(ByVal account As String)
        Dim browser As HttpClient = Site.Client(account)
        ' The client does not follow redirects, so Follow sends the GET with the same sign-in.
        Dim response = Site.Follow(browser, browser.GetAsync(Site.Url & "datareport.aspx?ReportType=NoPolicy").Result)
        Assert.Equal("/error/nonsecurityadmin.aspx", response.RequestMessage.RequestUri.AbsolutePath)
        Assert.Contains("security administrator role", response.Content.ReadAsStringAsync().Result)

        ' A bare postback from a fresh client must be turned away too. The redirect is not
        ' followed, so the Location header is compared, and ?. makes a missing header fail the
        ' check instead of throwing.
        Dim filtered = Site.Client(account).PostAsync(Site.Url & "datareport.aspx?ReportType=NoPolicy", New FormUrlEncodedContent(New Dictionary(Of String, String) From {{"__EVENTTARGET", "RadGrid1"}})).Result
        Assert.Equal("/error/nonsecurityadmin.aspx", filtered.Headers.Location?.OriginalString)
    End Sub

    <Fact>
    Public Sub DatesFollowTheUsersOwnCulture()
        ' The audit time that admin sees as 3/14/2026 9:05:00 AM must render day first, in 24-hour
        ' form.
        Dim page As String = Site.Client("gbadmin").GetStringAsync(Site.Url & "datareport.aspx?ReportType=IssuesEnrolling").Result
        Assert.Contains("<td>14/03/2026 09:05:00</td>", page)
    End Sub

    <Fact>
    Public Sub AReportTypeThatIsNotKnownShowsNothing()
        ' This differs from PolicyConflict only in case and must still count as unknown.
        Dim page As String = Report("policyconflict")
        Assert.Contains("<span id=""ReportName""></span>", page)
        Assert.DoesNotContain("<td>", page)
    End Sub

    <Fact>
    Public Sub AColumnFilterKeepsOnlyTheMatchingRows()
        ' SMITH must keep msmith, so matching ignores case and looks inside the value. The box
        ' must also keep the typed text.
        Dim page As String = PostBack("ShowEnrolledStatus", "RadGrid1", "RadGrid1$User Name", "SMITH").Content.ReadAsStringAsync().Result
        Assert.Contains("<td>msmith</td>", page)
        Assert.DoesNotContain("<td>jdoe</td>", page)
        Assert.Contains("value=""SMITH""", page)
    End Sub

    <Theory>
    <InlineData("ExportButton", "PasswordResetPortalReport.xlsx")>
    <InlineData("ExportButton2", "PasswordResetPortalReport.xml")>
    Public Sub ExportsHoldTheFilteredRowsWithFormattedDates(ByVal button As String, ByVal file As String)
        ' Filtering Email Type to reminder must keep the 3/21 email and drop the 3/14 one, in both
        ' formats.
        Dim response = PostBack("EnrollmentEmails", button, "RadGrid1$Email Type", "reminder")
        Assert.Equal(file, response.Content.Headers.ContentDisposition.FileName)
        Dim content As New MemoryStream(response.Content.ReadAsByteArrayAsync().Result)
        ' An .xlsx file is a zip, so the text of every entry is joined before searching. The .xml
        ' file must load as XML.
        Dim text As String = If(file.EndsWith(".xlsx"),
            String.Concat(New Compression.ZipArchive(content).Entries.Select(Function(e) New StreamReader(e.Open()).ReadToEnd())),
            Xml.Linq.XDocument.Load(content).ToString())
        Assert.Contains("3/21/2026 9:05:00 AM", text)
        Assert.DoesNotContain("3/14/2026", text)
    End Sub

    <Fact>
    Public Sub ReturnGoesToTheListOfReports()
        ' Following the redirect must land on the list of reports.
        Dim response = Site.Follow(Admin, PostBack("NoPolicy", "ReturnButton"))
        Assert.Equal("/admin/passwordresetportal/reporting/default.aspx", response.RequestMessage.RequestUri.AbsolutePath)
        Assert.Contains("datareport.aspx?ReportType=AccountOptionIssues", response.Content.ReadAsStringAsync().Result)
    End Sub
End Class
