<%@ Page %>
<!DOCTYPE html>
<html>
<head><title>Password Reset Portal Reports</title></head>
<body>
    <h1>Reports</h1>
    <ul>
        <li><a href="datareport.aspx?ReportType=PolicyConflict">Show Users who have multiple policies</a></li>
        <li><a href="datareport.aspx?ReportType=NoPolicy">Show users who have no policy</a></li>
        <li><a href="datareport.aspx?ReportType=SecurityGroupMembers">Show members of each Security Group</a></li>
        <li><a href="datareport.aspx?ReportType=MembersNoSecurityGroups">Show members not in any Security Groups</a></li>
        <li><a href="datareport.aspx?ReportType=ShowPolicyMembers">Show policies and assigned members</a></li>
        <li><a href="datareport.aspx?ReportType=YetToEnroll">Show users who are yet to enroll</a></li>
        <li><a href="datareport.aspx?ReportType=ShowEnrolledStatus">Show the enrolled status for all users</a></li>
        <li><a href="datareport.aspx?ReportType=IssuesEnrolling">Show users who are having issues enrolling</a></li>
        <li><a href="datareport.aspx?ReportType=EnrollmentEmails">Show summary of which enrollment emails have been sent</a></li>
        <li><a href="datareport.aspx?ReportType=AccountOptionIssues">Show summary of which accounts have non-recommended account settings</a></li>
    </ul>
</body>
</html>
