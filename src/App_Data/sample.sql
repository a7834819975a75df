INSERT INTO Users VALUES
(1, 'admin', 'Alice', 'Admin', 'alice@example.com', 'S-1-5-21-1001', 1, '', 0, 0),
(2, 'gbadmin', 'George', 'Brown', 'george@example.com', 'S-1-5-21-1002', 1, 'en-GB', 0, 0),
(3, 'jdoe', 'John', 'Doe', 'john@example.com', 'S-1-5-21-1003', 0, '', 0, 0),
(4, 'msmith', 'Mary', 'Smith', 'mary@example.com', 'S-1-5-21-1004', 1, '', 1, 0),
(5, 'bjones', 'Bob', 'Jones', 'bob@example.com', 'S-1-5-21-1005', 0, '', 0, 1),
(6, 'kwhite', 'Kate', 'White', 'kate@example.com', 'S-1-5-21-1006', 0, '', 0, 0),
(7, 'tgreen', 'Tom', 'Green', 'tom@example.com', 'S-1-5-21-1007', 1, '', 0, 0);
INSERT INTO SecurityAdminRoles VALUES (1, 'PR Reporting'), (2, 'PR Reporting'), (3, 'PR Settings');
INSERT INTO SecurityGroups VALUES (1, 'IT Staff'), (2, 'Sales');
INSERT INTO SecurityGroupMembers VALUES (1, 1), (1, 2), (2, 3), (2, 4);
INSERT INTO VerificationPolicies VALUES (1, 'Standard Policy'), (2, 'Sales Policy'), (3, 'Contractor Policy');
INSERT INTO VerificationPolicyMembers VALUES (1, NULL, 1, 1), (1, NULL, 2, 1), (2, NULL, 2, 2), (3, 5, NULL, 1);
INSERT INTO Auditing VALUES
(1, '2026-03-10 08:00:00', 'Enrolled', 'Enrollment completed'),
(3, '2026-03-14 09:05:00', 'Enrollment Failed', 'Verification code did not match'),
(3, '2026-03-15 10:30:00', 'Enrollment Failed', 'Verification code expired'),
(5, '2026-03-16 14:45:00', 'Enrollment Failed', 'No mobile number on the account');
INSERT INTO EnrollmentEmails VALUES
(1, 'Enrollment Invitation', '2026-03-14 09:05:00'),
(3, 'Enrollment Invitation', '2026-03-14 09:05:00'),
(3, 'Enrollment Reminder', '2026-03-21 09:05:00');
