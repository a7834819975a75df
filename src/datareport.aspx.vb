' Shows one of ten administrative reports in a Telerik grid, picked by the ReportType query-string
' value, which each handler reads again instead of keeping it in a field. Page_Load checks the
' session and the reporting role, then sets the report's title and description on the first
' request. The grid's NeedDataSource handler loads the matching data set. PreRender then hides
' identifier columns and applies culture-based date formats for some reports. Two buttons export
' the grid to Excel in different file formats. A missing or unknown ReportType matches no branch,
' so the titles stay empty and the grid gets no data source.
Partial Class admin_passwordresetportal_reporting_datareport
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The role check runs on every request, postbacks included; titles are set only on the first.
        Passwordstate.Common.QuerySessionStatus(Page.Request.Url.AbsolutePath)

        ' The stylesheet markup is written on every request, postbacks included, after a line
        ' break so it starts on its own line in the head literal.
        litHead.Text = System.Environment.NewLine & Passwordstate.Common.ReturnCSSStyling()

        If Passwordstate.SecurityAdmin.QueryIfSecurityAdminRole("PR Reporting") = False Then
            ' Passing True ends the response, so no report text or data is set for users without the
            ' reporting role.
            Response.Redirect("/error/nonsecurityadmin.aspx", True)
        End If

        ' On postbacks the labels are not set again, so they keep the text from the first request
        ' only if their view state is kept.
        If Page.IsPostBack = False Then
            ' The report checks are separate Ifs rather than ElseIf, so every comparison runs, but
            ' each is an exact, case-sensitive match, so at most one branch applies. HtmlEncode
            ' turns characters such as the apostrophe in the PolicyConflict description into
            ' entities, so they show as literal text.
            If Request.QueryString("ReportType") = "PolicyConflict" Then
                ReportName.Text = Server.HtmlEncode("Show Users who have multiple policies")
                ReportDescription.Text = Server.HtmlEncode("This report will show if multiple Verification Policies have been applied to any users. The order in which policies are applied to a user's account can be set on the Verification Policies screen.")
            End If

            If Request.QueryString("ReportType") = "NoPolicy" Then
                ReportName.Text = Server.HtmlEncode("Show users who have no policy")
                ReportDescription.Text = Server.HtmlEncode("This report will show any users who do not have a Verification Policy applied for their account, or to a security group they are a member of. If no policy is applied for them, they cannot enroll to use this feature.")
            End If

            If Request.QueryString("ReportType") = "SecurityGroupMembers" Then
                ReportName.Text = Server.HtmlEncode("Show members of each Security Group")
                ReportDescription.Text = Server.HtmlEncode("This report will show all Security Groups and each of their members.")
            End If

            If Request.QueryString("ReportType") = "MembersNoSecurityGroups" Then
                ReportName.Text = Server.HtmlEncode("Show members not in any Security Groups")
                ReportDescription.Text = Server.HtmlEncode("This report will show a list of user accounts who are not members of any Security Groups in Passwordstate.")
            End If

            If Request.QueryString("ReportType") = "ShowPolicyMembers" Then
                ReportName.Text = Server.HtmlEncode("Show policies and assigned members")
                ReportDescription.Text = Server.HtmlEncode("Show each of the Verification Policies, and which users are assigned to each policy.")
            End If

            If Request.QueryString("ReportType") = "YetToEnroll" Then
                ReportName.Text = Server.HtmlEncode("Show users who are yet to enroll")
                ReportDescription.Text = Server.HtmlEncode("Show a list of user accounts which are still to complete the enrollment process.")
            End If

            If Request.QueryString("ReportType") = "ShowEnrolledStatus" Then
                ReportName.Text = Server.HtmlEncode("Show the enrolled status for all users")
                ReportDescription.Text = Server.HtmlEncode("Show the Enrolled status of all users accounts.")
            End If

            If Request.QueryString("ReportType") = "IssuesEnrolling" Then
                ReportName.Text = Server.HtmlEncode("Show users who are having issues enrolling")
                ReportDescription.Text = Server.HtmlEncode("Shows users who are having issues enrolling to use the Portal, and associated auditing data.")
            End If

            If Request.QueryString("ReportType") = "EnrollmentEmails" Then
                ReportName.Text = Server.HtmlEncode("Show summary of which enrollment emails have been sent")
                ReportDescription.Text = Server.HtmlEncode("Shows a summary of which Enrollment Emails have been sent to all users, and the date they were sent.")
            End If

            If Request.QueryString("ReportType") = "AccountOptionIssues" Then
                ReportName.Text = Server.HtmlEncode("Show summary of which accounts have non-recommended account settings")
                ReportDescription.Text = Server.HtmlEncode("Shows a summary of which accounts either have the 'Password Never Expires' or 'User Cannot Change Password' option set in Active Directory.")
            End If
        End If
    End Sub

    ''' <summary>
    ''' RadGrid raises this whenever it needs rows: on first load, on paging, sorting and filtering,
    ''' and on each Rebind call. ReportType is read again each time, so the report stays the same
    ''' across postbacks only while the posted URL keeps the query string.
    ''' </summary>
    Protected Sub RadGrid1_NeedDataSource(source As Object, e As Telerik.Web.UI.GridNeedDataSourceEventArgs) Handles RadGrid1.NeedDataSource
        If Request.QueryString("ReportType") = "PolicyConflict" Then
            RadGrid1.DataSource = PasswordResetPortal.VerificationPolicy.CheckVerficationPolicyConflicts()
        End If

        If Request.QueryString("ReportType") = "NoPolicy" Then
            RadGrid1.DataSource = PasswordResetPortal.VerificationPolicy.CheckNoPoliciesApplied()
        End If

        If Request.QueryString("ReportType") = "SecurityGroupMembers" Then
            RadGrid1.DataSource = PasswordResetPortal.SecurityGroup.QuerySecurityMembers()
        End If

        If Request.QueryString("ReportType") = "MembersNoSecurityGroups" Then
            RadGrid1.DataSource = PasswordResetPortal.SecurityGroup.QueryUsersNotInSecurityMembers()
        End If

        If Request.QueryString("ReportType") = "ShowPolicyMembers" Then
           RadGrid1.DataSource = PasswordResetPortal.VerificationPolicy.QueryVerificationPolicyMembers()
        End If

        If Request.QueryString("ReportType") = "YetToEnroll" Then
            ' YetToEnroll and ShowEnrolledStatus call the same QueryUsers method and differ only
            ' in the third argument. PreRender also hides the Enrolled column for YetToEnroll but
            ' not for ShowEnrolledStatus.
            RadGrid1.DataSource = PasswordResetPortal.User.QueryUsers("", "", "2")
        End If

        If Request.QueryString("ReportType") = "ShowEnrolledStatus" Then
            RadGrid1.DataSource = PasswordResetPortal.User.QueryUsers("", "", "3")
        End If

        If Request.QueryString("ReportType") = "IssuesEnrolling" Then
            RadGrid1.DataSource = PasswordResetPortal.Audit.QueryUsersIssueEnrolling()
        End If

        If Request.QueryString("ReportType") = "EnrollmentEmails" Then
            RadGrid1.DataSource = PasswordResetPortal.User.QueryEnrollmentEmailStatus()
        End If

        If Request.QueryString("ReportType") = "AccountOptionIssues" Then
            RadGrid1.DataSource = PasswordResetPortal.User.QueryUserAccountSettingIssues()
        End If

    End Sub

    Protected Sub ReturnButton_Click(sender As Object, e As EventArgs) Handles ReturnButton.Click
        ' The relative URL resolves against this page's folder. The one-argument overload also
        ' ends the current response.
        Response.Redirect("default.aspx")
    End Sub

    ''' <summary>
    ''' There is no Handles clause, so this runs only where the grid's markup attaches it. Each
    ''' generated column then filters on a substring match and posts back as soon as the filter
    ''' changes, so typing "smi" keeps rows containing "Smith".
    ''' </summary>
    Protected Sub RadGrid1_ColumnCreated(sender As Object, e As Telerik.Web.UI.GridColumnCreatedEventArgs)
        e.Column.AutoPostBackOnFilter = True
        e.Column.CurrentFilterFunction = Telerik.Web.UI.GridKnownFunction.Contains
    End Sub


    Private Sub RadGrid1_PreRender(sender As Object, e As System.EventArgs) Handles RadGrid1.PreRender
        If Request.QueryString("ReportType") = "PolicyConflict" Or Request.QueryString("ReportType") = "NoPolicy" Then
            For Each col As Telerik.Web.UI.GridColumn In RadGrid1.MasterTableView.AutoGeneratedColumns
                If col.UniqueName = "VerificationPolicyID" Then
                    col.Visible = False
                End If
            Next
        End If

        If Request.QueryString("ReportType") = "YetToEnroll" Then
            For Each col As Telerik.Web.UI.GridColumn In RadGrid1.MasterTableView.AutoGeneratedColumns
                If col.UniqueName = "SID" Then
                    col.Visible = False
                End If
                If col.UniqueName = "Enrolled" Then
                    col.Visible = False
                End If
            Next
        End If

        If Request.QueryString("ReportType") = "ShowEnrolledStatus" Then
            For Each col As Telerik.Web.UI.GridColumn In RadGrid1.MasterTableView.AutoGeneratedColumns
                If col.UniqueName = "SID" Then
                    col.Visible = False
                End If
            Next
        End If

        ' Date formatting columns 
        If Request.QueryString("ReportType") = "IssuesEnrolling" Then
            For Each col As Telerik.Web.UI.GridColumn In RadGrid1.MasterTableView.AutoGeneratedColumns
                ' AuditDate column
                If col.UniqueName = "AuditDate" Then
                    ' The cast assumes the AuditDate column was generated as a bound column, which
                    ' is the type that carries DataFormatString.
                    Dim boundColumn As Telerik.Web.UI.GridBoundColumn = CType(col, Telerik.Web.UI.GridBoundColumn)

                    ' The per-user culture wins when it is not empty. Otherwise the CultureInfo
                    ' session value is used. Passing False ignores the server's regional
                    ' overrides, so the pattern comes from the culture's own defaults. For en-GB
                    ' the string becomes "{0:dd/MM/yyyy HH:mm:ss}".
                    If Session("UserCultureInfo").ToString <> "" Then
                        Dim CultureFormatInfo As Globalization.DateTimeFormatInfo = New System.Globalization.CultureInfo(Session("UserCultureInfo").ToString, False).DateTimeFormat
                        boundColumn.DataFormatString = "{0:" & CultureFormatInfo.ShortDatePattern & " " & CultureFormatInfo.LongTimePattern & "}"
                    Else
                        Dim CultureFormatInfo As Globalization.DateTimeFormatInfo = New System.Globalization.CultureInfo(Session("CultureInfo").ToString, False).DateTimeFormat
                        boundColumn.DataFormatString = "{0:" & CultureFormatInfo.ShortDatePattern & " " & CultureFormatInfo.LongTimePattern & "}"
                    End If
                End If
            Next

            ' This section is for Excel Export formatting of Dates
            Dim eventTarget As String = Page.Request.Params.Get("__EVENTTARGET")
            ' An empty __EVENTTARGET means the request was not raised through the postback script,
            ' as on first load or with a plain submit button. The grid is then rebound so the rows
            ' render again with the format strings just set, because the first binding happened
            ' before they existed. Postbacks raised through the script skip this extra bind.
            If eventTarget = "" Then
                RadGrid1.Rebind()
            End If
        End If


        ' Date formatting columns 
        If Request.QueryString("ReportType") = "EnrollmentEmails" Then
            ' The unique name contains a space because it matches the source field name exactly.
            ' The formatting and rebind steps that follow repeat the IssuesEnrolling branch for
            ' this column.
            For Each col As Telerik.Web.UI.GridColumn In RadGrid1.MasterTableView.AutoGeneratedColumns
                ' Date Sent column
                If col.UniqueName = "Date Sent" Then
                    Dim boundColumn As Telerik.Web.UI.GridBoundColumn = CType(col, Telerik.Web.UI.GridBoundColumn)

                    If Session("UserCultureInfo").ToString <> "" Then
                        Dim CultureFormatInfo As Globalization.DateTimeFormatInfo = New System.Globalization.CultureInfo(Session("UserCultureInfo").ToString, False).DateTimeFormat
                        boundColumn.DataFormatString = "{0:" & CultureFormatInfo.ShortDatePattern & " " & CultureFormatInfo.LongTimePattern & "}"
                    Else
                        Dim CultureFormatInfo As Globalization.DateTimeFormatInfo = New System.Globalization.CultureInfo(Session("CultureInfo").ToString, False).DateTimeFormat
                        boundColumn.DataFormatString = "{0:" & CultureFormatInfo.ShortDatePattern & " " & CultureFormatInfo.LongTimePattern & "}"
                    End If
                End If
            Next

            ' This section is for Excel Export formatting of Dates
            Dim eventTarget As String = Page.Request.Params.Get("__EVENTTARGET")
            If eventTarget = "" Then
                RadGrid1.Rebind()
            End If
        End If

    End Sub


    ''' <summary>
    ''' Exports as an .xlsx workbook. IgnorePaging writes every row, not just the current page.
    ''' ExportOnlyData drops controls and styling. SuppressColumnDataFormatStrings set to False
    ''' keeps column format strings, such as the date patterns, in the exported cells.
    ''' </summary>
    Private Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        RadGrid1.AllowFilteringByColumn = True
        RadGrid1.ExportSettings.FileName = "PasswordResetPortalReport"
        RadGrid1.ExportSettings.Excel.Format = Telerik.Web.UI.GridExcelExportFormat.Xlsx
        RadGrid1.ExportSettings.IgnorePaging = True
        RadGrid1.ExportSettings.ExportOnlyData = True
        RadGrid1.ExportSettings.OpenInNewWindow = True
        RadGrid1.ExportSettings.SuppressColumnDataFormatStrings = False

        ' Unlike the second export button, this one sets RequiresBinding to False on the master
        ' table before exporting.
        RadGrid1.MasterTableView.RequiresBinding = False
        RadGrid1.MasterTableView.ExportToExcel()
    End Sub

    Private Sub ExportButton2_Click(sender As Object, e As EventArgs) Handles ExportButton2.Click
        RadGrid1.AllowFilteringByColumn = True
        RadGrid1.ExportSettings.FileName = "PasswordResetPortalReport"
        ' The settings match the first button except for the format: ExcelML is an XML spreadsheet
        ' format rather than a zipped .xlsx package.
        RadGrid1.ExportSettings.Excel.Format = Telerik.Web.UI.GridExcelExportFormat.ExcelML
        RadGrid1.ExportSettings.IgnorePaging = True
        RadGrid1.ExportSettings.ExportOnlyData = True
        RadGrid1.ExportSettings.OpenInNewWindow = True
        RadGrid1.ExportSettings.SuppressColumnDataFormatStrings = False

        RadGrid1.MasterTableView.ExportToExcel()
    End Sub

End Class
