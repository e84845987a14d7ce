-- Seed data: a small company of each role, with leave applications in each state.
-- Passwords: every seed user's password is "pass123". SUP01 endorses for EMP01 and EMP02 and
-- approves for EMP05; MGR01 approves what SUP01 endorsed; OFF01 approves for EMP03 and EMP04.
INSERT INTO companies VALUES ('C01', 'Alpha Trading'), ('C02', 'Beta Logistics');
INSERT INTO workdays VALUES ('D1', 'Monday', 1), ('D1', 'Tuesday', 2), ('D1', 'Wednesday', 3),
    ('D1', 'Thursday', 4), ('D1', 'Friday', 5);
INSERT INTO leave_types VALUES ('VL', 'Vacation Leave'), ('SL', 'Sick Leave'), ('ML', 'Maternity Leave'),
    ('PL', 'Paternity Leave'), ('SPL', 'Solo Parent Leave'), ('EL', 'Emergency Leave'),
    ('NEL', 'Non-Emergency Leave'), ('UT', 'Undertime'), ('EMLL', 'Extended Maternity Leave'),
    ('MCW', 'Magna Carta for Women Leave');

-- biocode, empcode, first, last, email, company, depot, supervisor, manager, HR, officer, officer2, password
INSERT INTO employees VALUES
    ('HR01',  'E-0001', 'Hannah', 'Reyes',  'hannah@localhost', 'C01', 'D1', NULL, NULL, true,  false, false, 'pass123'),
    ('MGR01', 'E-0002', 'Maria',  'Santos', 'maria@localhost',  'C01', 'D1', NULL, NULL, false, true,  false, 'pass123'),
    ('OFF01', 'E-0003', 'Oscar',  'Diaz',   'oscar@localhost',  'C02', 'D1', NULL, NULL, false, true,  false, 'pass123'),
    ('SUP01', 'E-0004', 'Sam',    'Cruz',   'sam@localhost',    'C01', 'D1', NULL, 'MGR01', false, true,  true, 'pass123'),
    ('EMP01', 'E-0101', 'Ella',   'Lim',    'ella@localhost',   'C01', 'D1', 'SUP01', 'MGR01', false, false, false, 'pass123'),
    ('EMP02', 'E-0102', 'Ben',    'Tan',    'ben@localhost',    'C01', 'D1', 'SUP01', 'MGR01', false, false, false, 'pass123'),
    ('EMP03', 'E-0103', 'Carla',  'Go',     'carla@localhost',  'C02', 'D1', NULL, 'OFF01', false, false, false, 'pass123'),
    ('EMP04', 'E-0104', 'Dan',    'Yu',     'dan@localhost',    'C02', 'D1', NULL, 'OFF01', false, false, false, 'pass123'),
    ('EMP05', 'E-0105', 'Fe',     'Ramos',  'fe@localhost',     'C01', 'D1', NULL, 'SUP01', false, false, false, 'pass123');

INSERT INTO balances VALUES
    ('EMP01', 'VL', 2), ('EMP01', 'SL', 8), ('EMP01', 'EL', 3), ('EMP01', 'NEL', 3), ('EMP01', 'SPL', 7),
    ('EMP02', 'VL', 12), ('EMP02', 'SL', 8), ('EMP02', 'EL', 3), ('EMP02', 'NEL', 3), ('EMP02', 'PL', 7),
    ('EMP03', 'VL', 10), ('EMP03', 'SL', 6), ('EMP03', 'ML', 105), ('EMP03', 'EMLL', 30), ('EMP03', 'NEL', 3),
    ('EMP03', 'MCW', 60),
    ('EMP04', 'VL', 9), ('EMP04', 'SL', 5), ('EMP04', 'NEL', 3), ('EMP04', 'PL', 7),
    ('EMP05', 'VL', 4), ('EMP05', 'SL', 4);

INSERT INTO holidays (holiday_date, description) VALUES ('2026-12-24', 'Christmas Eve'), ('2026-12-25', 'Christmas Day'),
    ('2026-12-30', 'Rizal Day'), ('2026-12-31', 'New Year''s Eve'), ('2027-01-01', 'New Year''s Day');

-- rowid, biocode, leave, filed, reason, status, cancelled, HR checked
INSERT INTO leave_headers VALUES
    (1,  'EMP03', 'VL',  '2026-12-10', 'Family trip',          'Pending',                 false, false),
    (2,  'EMP03', 'SL',  '2026-12-15', 'Flu',                  'Pending',                 false, false),
    (3,  'EMP03', 'ML',  '2026-12-01', 'Maternity',            'Pending',                 false, false),
    (4,  'EMP03', 'NEL', '2026-12-03', 'Enrollment of child',  'Approved',                false, true),
    (5,  'EMP03', 'VL',  '2026-11-02', 'Rest',                 'Disapproved',             false, false),
    (6,  'EMP03', 'VL',  '2026-12-14', 'Shift swap',           'Pending',                 false, false),
    (7,  'EMP04', 'VL',  '2026-11-16', 'Vacation',             'Approved',                false, true),
    (8,  'EMP04', 'SL',  '2026-11-30', 'Fever',                'Approved',                false, false),
    (9,  'EMP01', 'VL',  '2026-12-11', 'Out of town',          'Pending',                 false, false),
    (10, 'EMP01', 'SL',  '2026-12-10', 'Check-up',             'Endorsed - Authorized',   false, false),
    (11, 'EMP01', 'NEL', '2026-12-14', 'Personal errand',      'Pending',                 false, false),
    (12, 'EMP01', 'VL',  '2026-10-01', 'Holiday',              'Approved',                false, false),
    (13, 'EMP02', 'EL',  '2026-12-15', 'Emergency at home',    'Pending',                 false, false),
    (14, 'EMP02', 'VL',  '2026-11-25', 'Trip',                 'Endorsed - Unauthorized', false, false),
    (15, 'EMP04', 'VL',  '2026-09-01', 'Old trip',             'Approved',                true,  true),
    (16, 'EMP05', 'SL',  '2026-12-14', 'Migraine',             'Pending',                 false, false);
SELECT setval('leave_headers_rowid_seq', 100);

-- hrowid, date, consumed, deduct, from, to, shift, charge to VL, employee remarks, approve, authorize, authorize2, supervisor remarks, manager remarks
INSERT INTO leave_details (hrowid, leave_date, leave_consumed, deduct, time_from, time_to, shift, charge_to_vl,
                           emp_remarks, approve, authorize, authorize2, sup_remarks, mgr_remarks) VALUES
    (1,  '2027-01-04', 1,   1, '08:00 AM', '05:00 PM', false, false, 'Booked flights', false, '', '', '', ''),
    (1,  '2027-01-05', 1,   1, '08:00 AM', '05:00 PM', false, false, 'Booked flights', false, '', '', '', ''),
    (2,  '2026-12-14', 1,   1, '08:00 AM', '05:00 PM', false, false, 'With medical certificate', false, '', '', '', ''),
    (3,  '2027-01-11', 1,   1, '08:00 AM', '05:00 PM', false, false, 'Due date', false, '', '', '', ''),
    (3,  '2027-01-12', 1,   1, '08:00 AM', '05:00 PM', false, false, 'Due date', false, '', '', '', ''),
    (3,  '2027-01-13', 1,   1, '08:00 AM', '05:00 PM', false, false, 'Due date', false, '', '', '', ''),
    (4,  '2026-12-07', 1,   1, '08:00 AM', '05:00 PM', false, false, 'School', true, 'Yes', '', '', 'Noted'),
    (5,  '2026-11-09', 1,   1, '08:00 AM', '05:00 PM', false, false, '', false, 'No', '', '', 'Peak season'),
    (6,  '2027-01-18', 1,   1, '10:00 PM', '07:00 AM', true,  false, 'Night shift', false, '', '', '', ''),
    (6,  '2027-01-19', 1,   1, '08:00 AM', '05:00 PM', false, false, 'Day shift', false, '', '', '', ''),
    (7,  '2026-11-23', 1,   1, '08:00 AM', '05:00 PM', false, false, '', true, 'Yes', '', '', 'Approved'),
    (8,  '2026-12-01', 1,   1, '08:00 AM', '05:00 PM', false, false, '', true, 'Yes', '', '', 'Get well'),
    (9,  '2027-01-06', 1,   1, '08:00 AM', '05:00 PM', false, false, 'Province visit', false, '', '', '', ''),
    (9,  '2027-01-07', 1,   1, '08:00 AM', '05:00 PM', false, false, 'Province visit', false, '', '', '', ''),
    (10, '2026-12-09', 0.5, 1, '08:00 AM', '12:00 PM', false, false, 'Dentist', true, 'Yes', '', 'Endorsed', ''),
    (11, '2026-12-21', 1,   1, '08:00 AM', '05:00 PM', false, false, 'Bank', false, '', '', '', ''),
    (12, '2026-10-05', 1,   1, '08:00 AM', '05:00 PM', false, false, '', true, 'Yes', 'Yes', 'OK', 'OK'),
    (13, '2026-12-15', 0.5, 1, '01:00 PM', '05:00 PM', false, true, 'Water leak', false, '', '', '', ''),
    (14, '2026-12-02', 1,   1, '08:00 AM', '05:00 PM', false, false, 'Late filing', true, 'No', '', 'Filed late', ''),
    (15, '2026-09-07', 1,   1, '08:00 AM', '05:00 PM', false, false, '', true, 'Yes', '', '', ''),
    (16, '2026-12-11', 1,   1, '08:00 AM', '05:00 PM', false, false, 'Clinic visit', false, '', '', '', '');

-- Amendment requests: Carla moves her approved NEL; Ella moves her approved VL.
INSERT INTO amendments (hrowid, date_filed, date_from, date_to, leavecode, days, remarks, status) VALUES
    (4,  '2026-12-04', '2026-12-09', '2026-12-09', 'NEL', 1, 'School moved the meeting', 'Pending'),
    (12, '2026-10-02', '2026-10-06', '2026-10-06', 'VL', 1, 'Flight rebooked', 'Pending');

INSERT INTO attachments (biocode, upload_date, filename, size, date_from, date_to) VALUES
    ('EMP03', '2026-12-15', 'medcert.pdf', '1 KB', '2026-12-14', '2026-12-14');

INSERT INTO opened_cancellations (hrowid, biocode, remarks, processed_by, processed_on) VALUES
    (7, 'EMP04', 'Trip postponed', 'HR01', '2026-12-01');
