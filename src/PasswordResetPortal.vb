' The report queries. Each returns its report's rows; the grid makes its columns from the table's.
Namespace PasswordResetPortal

    Public Class VerificationPolicy
        Public Shared Function CheckVerficationPolicyConflicts() As DataTable
            ' The subquery keeps users linked to two or more distinct policies, and all of those
            ' users' UserPolicies rows come back, ordered by ApplyOrder per user. Example:
            ' policies A at order 1 and B at order 2 give two rows, while A linked twice gives
            ' none, since DISTINCT counts it once. SQLite's || makes Full Name NULL when either
            ' part is NULL.
            Return Database.Query("SELECT u.UserName AS [User Name], u.FirstName || ' ' || u.Surname AS [Full Name], p.PolicyName AS [Policy Name], up.ApplyOrder AS [Apply Order], p.VerificationPolicyID FROM UserPolicies up JOIN Users u ON u.UserID = up.UserID JOIN VerificationPolicies p ON p.VerificationPolicyID = up.VerificationPolicyID WHERE up.UserID IN (SELECT UserID FROM UserPolicies GROUP BY UserID HAVING COUNT(DISTINCT VerificationPolicyID) > 1) ORDER BY u.UserName, up.ApplyOrder")
        End Function

        Public Shared Function CheckNoPoliciesApplied() As DataTable
            ' The LEFT JOIN keeps every user and puts NULL in the policy column where no
            ' UserPolicies row exists. The WHERE then keeps only those users, so each appears once
            ' and VerificationPolicyID is always NULL.
            Return Database.Query("SELECT u.UserName AS [User Name], u.FirstName || ' ' || u.Surname AS [Full Name], up.VerificationPolicyID FROM Users u LEFT JOIN UserPolicies up ON up.UserID = u.UserID WHERE up.VerificationPolicyID IS NULL ORDER BY u.UserName")
        End Function

        Public Shared Function QueryVerificationPolicyMembers() As DataTable
            ' Starting from the policies with LEFT JOINs keeps a policy with no members as one row
            ' with empty user columns. DISTINCT merges repeated links of one user to one policy.
            Return Database.Query("SELECT DISTINCT p.PolicyName AS [Policy Name], u.UserName AS [User Name], u.FirstName || ' ' || u.Surname AS [Full Name] FROM VerificationPolicies p LEFT JOIN UserPolicies up ON up.VerificationPolicyID = p.VerificationPolicyID LEFT JOIN Users u ON u.UserID = up.UserID ORDER BY p.PolicyName, u.UserName")
        End Function
    End Class

    Public Class SecurityGroup
        Public Shared Function QuerySecurityMembers() As DataTable
            ' A group with no members still gives one row, with empty user columns.
            Return Database.Query("SELECT g.GroupName AS [Security Group], u.UserName AS [User Name], u.FirstName || ' ' || u.Surname AS [Full Name] FROM SecurityGroups g LEFT JOIN SecurityGroupMembers m ON m.SecurityGroupID = g.SecurityGroupID LEFT JOIN Users u ON u.UserID = m.UserID ORDER BY g.GroupName, u.UserName")
        End Function

        Public Shared Function QueryUsersNotInSecurityMembers() As DataTable
            Return Database.Query("SELECT UserName AS [User Name], FirstName || ' ' || Surname AS [Full Name], EmailAddress AS [Email Address] FROM Users WHERE UserID NOT IN (SELECT UserID FROM SecurityGroupMembers) ORDER BY UserName")
        End Function
    End Class

    Public Class User
        ' userName and emailAddress filter the users, "" meaning none; status "2" keeps only the users
        ' not yet enrolled, "3" keeps all.
        Public Shared Function QueryUsers(ByVal userName As String, ByVal emailAddress As String, ByVal status As String) As DataTable
            ' Each optional test passes when its parameter switches it off, as in (@p0 = '' OR
            ' ...). Example: '', '', '2' keeps every user with Enrolled = 0, while any status
            ' other than '2' keeps enrolled users too.
            Return Database.Query("SELECT UserName AS [User Name], FirstName AS [First Name], Surname, EmailAddress AS [Email Address], SID, Enrolled FROM Users WHERE (@p0 = '' OR UserName = @p0) AND (@p1 = '' OR EmailAddress = @p1) AND (@p2 <> '2' OR Enrolled = 0) ORDER BY UserName", userName, emailAddress, status)
        End Function

        Public Shared Function QueryEnrollmentEmailStatus() As DataTable
            ' The inner join gives one row per email sent, so users without emails are absent.
            Return Database.Query("SELECT u.UserName AS [User Name], u.EmailAddress AS [Email Address], e.EmailType AS [Email Type], e.DateSent AS [Date Sent] FROM EnrollmentEmails e JOIN Users u ON u.UserID = e.UserID ORDER BY u.UserName, e.DateSent")
        End Function

        Public Shared Function QueryUserAccountSettingIssues() As DataTable
            ' A user with either flag set appears once.
            Return Database.Query("SELECT UserName AS [User Name], FirstName || ' ' || Surname AS [Full Name], PasswordNeverExpires AS [Password Never Expires], UserCannotChangePassword AS [User Cannot Change Password] FROM Users WHERE PasswordNeverExpires = 1 OR UserCannotChangePassword = 1 ORDER BY UserName")
        End Function
    End Class

    Public Class Audit
        ' Users who are not enrolled yet but have tried, with their audit rows.
        Public Shared Function QueryUsersIssueEnrolling() As DataTable
            ' The inner join keeps only users with at least one Auditing row, giving one row per
            ' audit entry in date order.
            Return Database.Query("SELECT u.UserName AS [User Name], u.FirstName || ' ' || u.Surname AS [Full Name], a.AuditDate, a.Activity, a.Description FROM Auditing a JOIN Users u ON u.UserID = a.UserID WHERE u.Enrolled = 0 ORDER BY u.UserName, a.AuditDate")
        End Function
    End Class

End Namespace
