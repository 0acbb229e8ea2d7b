-- Sample rows for the MariaDB database that stands in for the host's SQL Server database, so that
-- each add-in shows something at a first start. Load after schema.sql. Dates are relative to the
-- day the file is loaded:
--   this week's Monday     DATE_SUB(CURDATE(), INTERVAL WEEKDAY(CURDATE()) DAY)
--   this week's Sunday     DATE_ADD(CURDATE(), INTERVAL (6 - WEEKDAY(CURDATE())) DAY)  (week ending)
--   last full Sun-Sat week starts DATE_SUB(CURDATE(), INTERVAL (DAYOFWEEK(CURDATE()) + 6) DAY)
--                          (002's default range; its Monday is one day later)
--   first of this month    DATE_SUB(CURDATE(), INTERVAL (DAYOFMONTH(CURDATE()) - 1) DAY)
-- Contracts of 002 and 006 have EndDate 2000-01-01 for "no end date"; those of 003 have NULL.

INSERT INTO Teams (TeamId, TeamName) VALUES
('TM-01', 'Construction'),
('TM-02', 'Education');

-- Admin has no team (008's "not in team" query); Priya Shah is suspended (005's filter).
INSERT INTO Users (UserId, Username, ShortUser, Suspended, TeamId) VALUES
('U-001', 'Admin', 'ADM', 0, NULL),
('U-002', 'Sarah Mitchell', 'SM', 0, 'TM-01'),
('U-003', 'James Carter', 'JC', 0, 'TM-02'),
('U-004', 'Priya Shah', 'PS', 1, 'TM-02');

-- No Id 252 (dashboard not shown) and no Id 197 (Taldalio report) by default.
INSERT INTO Settings (SettingsId, Id, Username, StrValue1) VALUES
('ST-001', 101, '', 'Recruit Right Ltd'),
('ST-002', 120, 'Admin', 'Contacts'),
('ST-003', 120, 'Sarah Mitchell', 'Vacancies');

-- Clients (Descriptor 1), candidates (Descriptor 2) and one deleted contact (Descriptor 99).
INSERT INTO Contacts (ContactId, Descriptor, DisplayName, LastName, CompanyId, Company, JobTitle,
    Address1, Address2, Address3, City, WorkTel, HomeTel, MobileTel, Fax, Email, Newsletter,
    ContactStatus, Username, Discipline, ContactSource, Gender, IsEthnic, CandidateRef) VALUES
('CL-001', 1, 'Helen Brooks', 'Brooks', 'CO-001', 'Northgate Academy', 'Business Manager',
    'Northgate Academy', 'Moor Lane', '', 'Leeds', '01632 960 101', '', '07700 900 101', '01632 960 102',
    'helen.brooks@northgate.example.org', 1, 'Client', 'James Carter', 'Education', 'Referral', 'F', 0, NULL),
('CL-002', 1, 'Mark Dawson', 'Dawson', 'CO-002', 'Riverside Construction Ltd', 'Contracts Manager',
    'Unit 4 Riverside Park', 'Canal Road', '', 'Bradford', '01632 960 201', '', '07700 900 201', '',
    'mark.dawson@riverside.example.com', 1, 'Client', 'Sarah Mitchell', 'Construction', 'Cold call', 'M', 0, NULL),
('CL-003', 1, 'Alison Grant', 'Grant', 'CO-003', 'Hartwell Engineering', 'HR Director',
    '12 Foundry Street', '', '', 'Wakefield', '01632 960 301', '', '07700 900 301', '',
    '?alison.grant@hartwell.example.com', 0, 'Client', 'Admin', 'Engineering', 'Website', 'F', 0, NULL),
('CA-001', 2, 'Daniel Hughes', 'Hughes', '', '', 'Groundworker',
    '8 Elm Grove', 'Headingley', '', 'Leeds', '', '01632 960 411', '07700 900 411', '',
    'daniel.hughes@example.com', 1, 'Available', 'Sarah Mitchell', 'Construction', 'Job board', 'M', 0, 1001),
('CA-002', 2, 'Emma Wilson', 'Wilson', '', '', 'Science Teacher',
    '22 Park Avenue', '', '', 'Harrogate', '', '01632 960 412', '07700 900 412', '',
    'emma.wilson@example.com', 1, 'Placed', 'Sarah Mitchell', 'Teaching', 'Website', 'F', 0, 1002),
('CA-003', 2, 'Liam O''Connor', 'O''Connor', '', '', 'Electrician',
    '5 Station Road', 'Horsforth', '', 'Leeds', '', '01632 960 413', '07700 900 413', '',
    'liam.oconnor@example.net', 0, 'Available', 'James Carter', 'Engineering', 'Referral', 'M', 1, 1003),
('CA-004', 2, 'Sophie Turner', 'Turner', '', '', 'Teaching Assistant',
    '41 Church Street', '', '', 'York', '', '01632 960 414', '07700 900 414', '',
    'sophie.turner@example.com', 1, 'gone perm', 'Admin', 'Teaching', 'Job board', 'F', 0, 1004),
('CA-005', 2, 'Ryan Patel', 'Patel', '', '', 'Plant Operator',
    '17 Mill Lane', '', '', 'Halifax', '', '01632 960 415', '07700 900 415', '',
    '!ryan.patel@example.com', 0, 'Available', 'Admin', 'Construction', 'Website', 'M', 1, 1005),
('CA-006', 99, 'Ben Foster', 'Foster', '', '', 'Joiner',
    '3 Hill Top', '', '', 'Leeds', '', '', '07700 900 416', '',
    'ben.foster@example.com', 0, 'Available', 'Sarah Mitchell', 'Construction', 'Job board', 'M', 0, 1006);

INSERT INTO Candidates (ContactId, PayRollNo) VALUES
('CA-001', 'PR1001'),
('CA-002', 'PR1002'),
('CA-003', 'PR1003'),
('CA-004', 'PR1004'),
('CA-005', 'PR1005');

-- CT-101 (Sarah Mitchell) and CT-102 (Admin) have no end date in 003's way (NULL) and bookings
-- this week. CT-201 (James Carter) and CT-202 (Admin) have no end date in 002's and 006's way
-- (2000-01-01) and started in the last full Sun-Sat week, so 002 lists them by default and 006
-- counts them as open-ended. CT-203 (Admin) ends this Friday (006's "due to finish").
INSERT INTO Contracts2 (ContractId, ClientId, DisplayName, CompanyId, CompanyName, PurchaseRef,
    Location, Username, Status, Notes, Description, InvoicesTo, ReportTo, SiteName, ClientAccount,
    SiteReference, Sector, OperativeId, CandidateProvider, PAYE, PayPlan, StandardHours, ChargeRate,
    PayRate, EstimatedValue, StartDate, EndDate, CurrentWeekEnd, Lastupdate) VALUES
('CT-101', 'CL-002', 'Mark Dawson', 'CO-002', 'Riverside Construction Ltd', 'PO-44871',
    'Bradford', 'Sarah Mitchell', 'Active', 'Entered three weeks ago', 'Groundworks Team', 'Accounts Payable',
    'Site Foreman', 'Canal Road Site', 'RIV001', 'BD-CR-01', 'Construction', 'CA-001', 'Direct', 'PAYE',
    0, 40.00, 19.75, 14.50, 3160.00,
    DATE_SUB(CURDATE(), INTERVAL (WEEKDAY(CURDATE()) + 21) DAY), NULL,
    DATE_ADD(CURDATE(), INTERVAL (6 - WEEKDAY(CURDATE())) DAY), CURDATE()),
('CT-102', 'CL-001', 'Helen Brooks', 'CO-001', 'Northgate Academy', 'NA-2231',
    'Leeds', 'Admin', 'Active', 'Supply cover for the science department', 'Supply Teachers', 'Finance Office',
    'Head of Science', 'Main School', 'NOR002', 'LS-NA-01', 'Education', 'CA-003', 'Direct', 'PAYE',
    0, 32.50, 28.00, 21.00, 2275.00,
    DATE_SUB(CURDATE(), INTERVAL (WEEKDAY(CURDATE()) + 14) DAY), NULL,
    DATE_ADD(CURDATE(), INTERVAL (6 - WEEKDAY(CURDATE())) DAY), CURDATE()),
('CT-201', 'CL-001', 'Helen Brooks', 'CO-001', 'Northgate Academy', 'NA-2236',
    'Leeds', 'James Carter', 'Active', '', 'Cover Supervisor', 'Finance Office',
    'Deputy Head', 'Sixth Form Centre', 'NOR002', 'LS-NA-03', 'Education', 'CA-002', 'Apex Umbrella', 'Umbrella',
    0, 32.50, 24.00, 17.50, 1200.00,
    DATE_SUB(CURDATE(), INTERVAL (DAYOFWEEK(CURDATE()) + 5) DAY), '2000-01-01', NULL, CURDATE()),
('CT-202', 'CL-003', 'Alison Grant', 'CO-003', 'Hartwell Engineering', 'HE-7781',
    'Wakefield', 'Admin', 'Active', 'Night shift', 'Maintenance Electrician', 'Accounts',
    'Maintenance Lead', 'Foundry Street Works', 'HAR003', 'WF-FS-01', 'Engineering', 'CA-003', 'Sparks Staffing', 'Ltd Company',
    3, 8.00, 320.00, 250.00, 0.00,
    DATE_SUB(CURDATE(), INTERVAL (DAYOFWEEK(CURDATE()) + 4) DAY), '2000-01-01', NULL, CURDATE()),
('CT-203', 'CL-001', 'Helen Brooks', 'CO-001', 'Northgate Academy', 'NA-2240',
    'Leeds', 'Admin', 'Active', 'Maternity cover', 'Teaching Assistant', 'Finance Office',
    'SENCO', 'Main School', 'NOR002', 'LS-NA-02', 'Education', 'CA-001', 'Direct', 'PAYE',
    0, 32.50, 16.50, 12.00, 0.00,
    DATE_SUB(CURDATE(), INTERVAL (WEEKDAY(CURDATE()) + 21) DAY),
    DATE_ADD(CURDATE(), INTERVAL (4 - WEEKDAY(CURDATE())) DAY), NULL, CURDATE());

-- Bookings: three for this week (WeekEnding this Sunday at midnight), one of CT-102 for last week.
INSERT INTO OperativesTime (Id, ContractId, OperativeId, OperativeName, JobTitle, MobileTel, SiteName,
    TimeSheetNo, PayrollNo, PAYE, Notes, PayRollNotes, WeekEnding, StartDate, EndDate, Lastupdate,
    Mon, Tue, Wed, Thu, Fri, Sat, Sun, PaymentMade, HoursOfWork, BasicHours, OT1Hours, OT2Hours, OT3Hours,
    MonHours, TueHours, WedHours, ThuHours, FriHours, SatHours, SunHours,
    BasicPay, BasicCharge, OT1Pay, OT2Pay, OT3Pay, OT1Charge, OT2Charge, OT3Charge, DayPremium) VALUES
('OT-001', 'CT-101', 'CA-001', 'Daniel Hughes', 'Groundworker', '07700 900 411', 'Canal Road Site',
    'TS-5101', 'PR1001', 'PAYE', '', '', DATE_ADD(CURDATE(), INTERVAL (6 - WEEKDAY(CURDATE())) DAY),
    DATE_SUB(CURDATE(), INTERVAL (WEEKDAY(CURDATE()) + 21) DAY), NULL, CURDATE(),
    1, 1, 1, 1, 1, 0, 0, 0, 8.00, 40.00, 2.00, 0.00, 0.00,
    8.00, 8.00, 8.00, 8.00, 8.00, 0.00, 0.00,
    14.50, 19.75, 21.75, 29.00, 0.00, 29.60, 39.50, 0.00, 0.00),
('OT-002', 'CT-101', 'CA-002', 'Emma Wilson', 'Banksman', '07700 900 412', 'Canal Road Site',
    'TS-5102', 'PR1002', 'PAYE', 'Mornings only', '', DATE_ADD(CURDATE(), INTERVAL (6 - WEEKDAY(CURDATE())) DAY),
    DATE_SUB(CURDATE(), INTERVAL (WEEKDAY(CURDATE()) + 7) DAY), NULL, CURDATE(),
    1, 1, 1, 0, 0, 0, 0, 0, 8.00, 24.00, 0.00, 0.00, 0.00,
    8.00, 8.00, 8.00, 0.00, 0.00, 0.00, 0.00,
    13.00, 18.00, 19.50, 26.00, 0.00, 27.00, 36.00, 0.00, 0.00),
('OT-003', 'CT-102', 'CA-003', 'Liam O''Connor', 'Supply Teacher', '07700 900 413', 'Main School',
    'TS-5201', 'PR1003', 'PAYE', '', '', DATE_ADD(CURDATE(), INTERVAL (6 - WEEKDAY(CURDATE())) DAY),
    DATE_SUB(CURDATE(), INTERVAL (WEEKDAY(CURDATE()) + 14) DAY), NULL, CURDATE(),
    1, 1, 0, 1, 1, 0, 0, 0, 6.50, 26.00, 0.00, 0.00, 0.00,
    6.50, 6.50, 0.00, 6.50, 6.50, 0.00, 0.00,
    21.00, 28.00, 0.00, 0.00, 0.00, 0.00, 0.00, 0.00, 0.00),
('OT-004', 'CT-102', 'CA-003', 'Liam O''Connor', 'Supply Teacher', '07700 900 413', 'Main School',
    'TS-5200', 'PR1003', 'PAYE', '', 'Paid', DATE_ADD(CURDATE(), INTERVAL (-1 - WEEKDAY(CURDATE())) DAY),
    DATE_SUB(CURDATE(), INTERVAL (WEEKDAY(CURDATE()) + 14) DAY), NULL, DATE_SUB(CURDATE(), INTERVAL 7 DAY),
    1, 1, 1, 1, 1, 0, 0, 1, 6.50, 32.50, 0.00, 0.00, 0.00,
    6.50, 6.50, 6.50, 6.50, 6.50, 0.00, 0.00,
    21.00, 28.00, 0.00, 0.00, 0.00, 0.00, 0.00, 0.00, 0.00);

INSERT INTO Availability (AvailabilityId, DateAvailable, ContactId, Status, ContractId) VALUES
('AV-001', DATE_SUB(CURDATE(), INTERVAL WEEKDAY(CURDATE()) DAY), 'CA-001', 'Booked', 'CT-101'),
('AV-002', DATE_ADD(CURDATE(), INTERVAL (1 - WEEKDAY(CURDATE())) DAY), 'CA-001', 'Booked', 'CT-101'),
('AV-003', DATE_ADD(CURDATE(), INTERVAL (2 - WEEKDAY(CURDATE())) DAY), 'CA-004', 'Available', NULL);

-- Meetings (Type 10) on Monday to Friday of this week; DI-004 is a call, not a meeting.
INSERT INTO DiaryTable (DiaryId, ContactId, Type, ItemDate, Text, Username) VALUES
('DI-001', 'CL-002', 10, DATE_SUB(CURDATE(), INTERVAL WEEKDAY(CURDATE()) DAY) + INTERVAL 10 HOUR,
    'Site visit: labour needs for the new phase', 'Sarah Mitchell'),
('DI-002', 'CL-001', 10, DATE_ADD(CURDATE(), INTERVAL (1 - WEEKDAY(CURDATE())) DAY) + INTERVAL 870 MINUTE,
    'Termly review of supply cover', 'James Carter'),
('DI-003', 'CL-003', 10, DATE_ADD(CURDATE(), INTERVAL (3 - WEEKDAY(CURDATE())) DAY) + INTERVAL 570 MINUTE,
    'Introductory meeting with HR', 'Admin'),
('DI-004', 'CA-001', 3, DATE_ADD(CURDATE(), INTERVAL (2 - WEEKDAY(CURDATE())) DAY) + INTERVAL 9 HOUR,
    'Call to confirm availability', 'Sarah Mitchell'),
('DI-005', 'CL-001', 10, DATE_ADD(CURDATE(), INTERVAL (4 - WEEKDAY(CURDATE())) DAY) + INTERVAL 11 HOUR,
    'Handover of accounts', 'Priya Shah');

-- Notes (Event 58) this week, and the deletion (Event 17) of CA-006 last month.
INSERT INTO Journal (EventId, EventDate, Event, Username, Text, Value, EntityId, Name) VALUES
('JN-001', DATE_SUB(CURDATE(), INTERVAL WEEKDAY(CURDATE()) DAY) + INTERVAL 11 HOUR, 58, 'Sarah Mitchell',
    'Discussed overtime rates with the candidate', 0, 'CA-001', 'Daniel Hughes'),
('JN-002', DATE_ADD(CURDATE(), INTERVAL (1 - WEEKDAY(CURDATE())) DAY) + INTERVAL 15 HOUR, 58, 'Admin',
    'Client asked for two more electricians from next month', 0, 'CL-003', 'Alison Grant'),
('JN-003', DATE_ADD(CURDATE(), INTERVAL (2 - WEEKDAY(CURDATE())) DAY) + INTERVAL 10 HOUR, 58, 'James Carter',
    'References received', 0, 'CA-003', 'Liam O''Connor'),
('JN-004', DATE_SUB(CURDATE(), INTERVAL 1 MONTH), 17, 'Admin', 'Foster', 2, 'CA-006', 'Ben Foster');

INSERT INTO LogData (LogDataId, Data, DataType) VALUES
('LD-001', '550 5.1.1 Mailbox unavailable', 0),
('LD-002', 'Please confirm your start on Monday at 7:30.', 0);

INSERT INTO LogItems (LogItemId, ItemId, LogDate, Subject, Type, ShortUser, Icon, UserId, Highlight,
    CompanyId, HasLogData, LogDataId) VALUES
('LI-001', 'CL-002', DATE_SUB(CURDATE(), INTERVAL 21 DAY) + INTERVAL 9 HOUR, 'New Contract set up', 0, 'SM', 1,
    'U-002', 0, '', 0, NULL),
('LI-002', 'CA-005', DATE_SUB(CURDATE(), INTERVAL 3 DAY) + INTERVAL 14 HOUR,
    CONCAT('E-Mail address ryan.patel@example.com is not available.', CHAR(13, 10 USING utf8mb4),
        'Reason: Mailbox unavailable'), 0, 'Admin', 1,
    '', 1, '', 1, 'LD-001'),
('LI-003', 'CA-001', DATE_SUB(CURDATE(), INTERVAL 2 DAY) + INTERVAL 16 HOUR, 'Mobile Text sent', 0, 'SM', 4,
    'U-002', 0, '', 1, 'LD-002'),
('LI-004', 'CO-002', DATE_SUB(CURDATE(), INTERVAL 21 DAY) + INTERVAL 9 HOUR,
    'Daniel Hughes assigned to Job: Groundworks Team', 2, 'SM', 1, 'U-002', 0, 'CO-002', 0, NULL);

-- Vacancies registered this month; VAC-1002 and VAC-1004 have placements.
INSERT INTO Vacancies (JobNumber, VacancyId, UserName, Username2, UserId, Location, JobStatus, Company,
    DisplayName, JobTitle, Discipline, Sector, EngagementType, VacancySource, Fee, RegDate, Status,
    Salary, Salary1, PaymentTerms, PermanentJob, FullPart) VALUES
('VAC-1001', 'V1001', 'Sarah Mitchell', 'James Carter', 'U-002', 'Bradford', 'Open', 'Riverside Construction Ltd',
    'Mark Dawson', 'Site Manager', 'Construction', 'Building', 'Permanent', 'Website', '15%',
    DATE_SUB(CURDATE(), INTERVAL (DAYOFMONTH(CURDATE()) - 1) DAY) + INTERVAL 9 HOUR, 0,
    45000.00, 52000.00, 7500.00, 1, 1),
('VAC-1002', 'V1002', 'James Carter', '', 'U-003', 'Leeds', 'Filled', 'Northgate Academy',
    'Helen Brooks', 'Science Teacher', 'Teaching', 'Education', 'Permanent', 'Referral', '20%',
    DATE_SUB(CURDATE(), INTERVAL (DAYOFMONTH(CURDATE()) - 1) DAY) + INTERVAL 10 HOUR, 1,
    32000.00, 36000.00, 6400.00, 1, 0),
('VAC-1003', 'V1003', 'Admin', '', 'U-001', 'Wakefield', 'Open', 'Hartwell Engineering',
    'Alison Grant', 'Electrical Engineer', 'Engineering', 'Manufacturing', 'Contract', 'Job board', '12.5%',
    DATE_SUB(CURDATE(), INTERVAL (DAYOFMONTH(CURDATE()) - 1) DAY) + INTERVAL 11 HOUR, 0,
    38000.00, 42000.00, 4750.00, 0, 1),
('VAC-1004', 'V1004', 'Sarah Mitchell', '', 'U-002', 'Bradford', 'Filled', 'Riverside Construction Ltd',
    'Mark Dawson', 'Quantity Surveyor', 'Construction', 'Building', 'Permanent', 'Website', '18%',
    DATE_SUB(CURDATE(), INTERVAL (DAYOFMONTH(CURDATE()) - 1) DAY) + INTERVAL 14 HOUR, 1,
    40000.00, 45000.00, 7200.00, 1, 1);

INSERT INTO Placements (PlacementId, VacancyId, ContactId, DisplayName, Fee, DatePlaced, StartDate,
    BillableSalary, InvoiceTotal) VALUES
('PL-001', 'VAC-1002', 'CA-002', 'Emma Wilson', 6400.00,
    DATE_SUB(CURDATE(), INTERVAL (DAYOFMONTH(CURDATE()) - 1) DAY) + INTERVAL 15 HOUR,
    DATE_ADD(DATE_SUB(CURDATE(), INTERVAL (DAYOFMONTH(CURDATE()) - 1) DAY), INTERVAL 1 MONTH),
    32000.00, 7680.00),
('PL-002', 'VAC-1004', 'CA-001', 'Daniel Hughes', 7200.00,
    DATE_SUB(CURDATE(), INTERVAL (DAYOFMONTH(CURDATE()) - 1) DAY) + INTERVAL 16 HOUR,
    DATE_ADD(DATE_SUB(CURDATE(), INTERVAL (DAYOFMONTH(CURDATE()) - 1) DAY), INTERVAL 1 MONTH),
    40000.00, 8640.00);

-- Interviews this week (006) registered this month (008).
INSERT INTO Interviews (InterviewId, Username, Company, Job, ClientName, CandidateName, InterviewDate,
    IsFinalInterview, VacancyId, InterviewNo, RegDate) VALUES
('IV-001', 'Sarah Mitchell', 'Riverside Construction Ltd', 'Site Manager', 'Mark Dawson', 'Daniel Hughes',
    DATE_ADD(CURDATE(), INTERVAL (1 - WEEKDAY(CURDATE())) DAY) + INTERVAL 10 HOUR, 0, 'VAC-1001', 1,
    DATE_SUB(CURDATE(), INTERVAL (DAYOFMONTH(CURDATE()) - 1) DAY)),
('IV-002', 'James Carter', 'Northgate Academy', 'Science Teacher', 'Helen Brooks', 'Emma Wilson',
    DATE_SUB(CURDATE(), INTERVAL WEEKDAY(CURDATE()) DAY) + INTERVAL 14 HOUR, 0, 'VAC-1002', 1,
    DATE_SUB(CURDATE(), INTERVAL (DAYOFMONTH(CURDATE()) - 1) DAY)),
('IV-003', 'James Carter', 'Northgate Academy', 'Science Teacher', 'Helen Brooks', 'Emma Wilson',
    DATE_ADD(CURDATE(), INTERVAL (2 - WEEKDAY(CURDATE())) DAY) + INTERVAL 11 HOUR, 1, 'VAC-1002', 2,
    DATE_SUB(CURDATE(), INTERVAL (DAYOFMONTH(CURDATE()) - 1) DAY)),
('IV-004', 'Admin', 'Hartwell Engineering', 'Electrical Engineer', 'Alison Grant', 'Liam O''Connor',
    DATE_ADD(CURDATE(), INTERVAL (3 - WEEKDAY(CURDATE())) DAY) + INTERVAL 930 MINUTE, 0, 'VAC-1003', 1,
    DATE_SUB(CURDATE(), INTERVAL (DAYOFMONTH(CURDATE()) - 1) DAY));

-- CVs sent and offers this month.
INSERT INTO CandidatesList2 (CandidatesListId, JobNumber, DateCVSent, CVSent, Offered, RejectedOffer, RegDate) VALUES
('CV-001', 'VAC-1001', DATE_SUB(CURDATE(), INTERVAL (DAYOFMONTH(CURDATE()) - 1) DAY) + INTERVAL 12 HOUR, 1, 0, 0,
    DATE_SUB(CURDATE(), INTERVAL (DAYOFMONTH(CURDATE()) - 1) DAY)),
('CV-002', 'VAC-1001', DATE_SUB(CURDATE(), INTERVAL (DAYOFMONTH(CURDATE()) - 1) DAY) + INTERVAL 13 HOUR, 1, 1, 1,
    DATE_SUB(CURDATE(), INTERVAL (DAYOFMONTH(CURDATE()) - 1) DAY)),
('CV-003', 'VAC-1002', DATE_SUB(CURDATE(), INTERVAL (DAYOFMONTH(CURDATE()) - 1) DAY) + INTERVAL 12 HOUR, 1, 1, 0,
    DATE_SUB(CURDATE(), INTERVAL (DAYOFMONTH(CURDATE()) - 1) DAY)),
('CV-004', 'VAC-1004', DATE_SUB(CURDATE(), INTERVAL (DAYOFMONTH(CURDATE()) - 1) DAY) + INTERVAL 15 HOUR, 1, 1, 0,
    DATE_SUB(CURDATE(), INTERVAL (DAYOFMONTH(CURDATE()) - 1) DAY));

INSERT INTO Segments (SegmentId, Segment) VALUES
('SG-01', 'Residential'),
('SG-02', 'Commercial'),
('SG-03', 'Secondary Education');

-- Sub-sectors of vacancies (by JobNumber) and of candidates (by ContactId).
INSERT INTO SgmtInstances (SegmentId, ObjectId) VALUES
('SG-02', 'VAC-1001'),
('SG-03', 'VAC-1002'),
('SG-01', 'VAC-1004'),
('SG-03', 'CA-002');
