CREATE TABLE Users (UserID INTEGER PRIMARY KEY, UserName TEXT, FirstName TEXT, Surname TEXT, EmailAddress TEXT, SID TEXT, Enrolled BOOLEAN, CultureInfo TEXT, PasswordNeverExpires BOOLEAN, UserCannotChangePassword BOOLEAN);
CREATE TABLE SecurityAdminRoles (UserID INTEGER, Role TEXT);
CREATE TABLE SecurityGroups (SecurityGroupID INTEGER PRIMARY KEY, GroupName TEXT);
CREATE TABLE SecurityGroupMembers (SecurityGroupID INTEGER, UserID INTEGER);
CREATE TABLE VerificationPolicies (VerificationPolicyID INTEGER PRIMARY KEY, PolicyName TEXT);
-- A policy applies to one user (UserID) or to a security group's members (SecurityGroupID), in ApplyOrder.
CREATE TABLE VerificationPolicyMembers (VerificationPolicyID INTEGER, UserID INTEGER, SecurityGroupID INTEGER, ApplyOrder INTEGER);
CREATE TABLE Auditing (UserID INTEGER, AuditDate DATETIME, Activity TEXT, Description TEXT);
CREATE TABLE EnrollmentEmails (UserID INTEGER, EmailType TEXT, DateSent DATETIME);
-- Each policy that applies to a user, directly or through a security group the user is a member of.
CREATE VIEW UserPolicies AS
SELECT UserID, VerificationPolicyID, ApplyOrder FROM VerificationPolicyMembers WHERE UserID IS NOT NULL
UNION SELECT g.UserID, m.VerificationPolicyID, m.ApplyOrder FROM SecurityGroupMembers g JOIN VerificationPolicyMembers m ON m.SecurityGroupID = g.SecurityGroupID;
