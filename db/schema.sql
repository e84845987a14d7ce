-- The eLeave database for PostgreSQL 15: tables, and the procedures, functions and views that the
-- pages call, under the names they use. It is dropped and made anew on every load.
-- Names that the pages write in [brackets] reach PostgreSQL quoted (case kept); names written
-- bare, and the procedures called by EXEC or by RPC, reach it in lower case.
DROP SCHEMA IF EXISTS public CASCADE;
DROP SCHEMA IF EXISTS hr CASCADE;
CREATE SCHEMA public AUTHORIZATION :owner;
CREATE SCHEMA hr AUTHORIZATION :owner;
SET ROLE :owner;

-- ---------------------------------------------------------------- tables

CREATE TABLE companies (
    compcode text PRIMARY KEY,
    compname text NOT NULL
);

CREATE TABLE workdays (
    depotcode text NOT NULL,
    dayname   text NOT NULL,
    dayno     int  NOT NULL,
    PRIMARY KEY (depotcode, dayname)
);

CREATE TABLE leave_types (
    leavecode text PRIMARY KEY,
    leavedesc text NOT NULL
);

CREATE TABLE employees (
    biocode     varchar(5) PRIMARY KEY,
    empcode     text NOT NULL UNIQUE,
    fname       text NOT NULL,
    lname       text NOT NULL,
    email       text NOT NULL DEFAULT '',
    compcode    text NOT NULL REFERENCES companies,
    depotcode   text NOT NULL,
    supervisor  varchar(5) REFERENCES employees,   -- endorses first, when set
    manager     varchar(5) REFERENCES employees,   -- approves
    is_hr       boolean NOT NULL DEFAULT false,
    is_officer  boolean NOT NULL DEFAULT false,    -- approves (IsOfficer)
    is_officer2 boolean NOT NULL DEFAULT false,    -- endorses (IsOfficer2)
    password    text NOT NULL
);

CREATE TABLE balances (
    biocode   varchar(5) NOT NULL REFERENCES employees,
    leavecode text NOT NULL REFERENCES leave_types,
    balance   numeric(6,2) NOT NULL,
    PRIMARY KEY (biocode, leavecode)
);

CREATE TABLE leave_headers (
    rowid       serial PRIMARY KEY,
    biocode     varchar(5) NOT NULL REFERENCES employees,
    leavecode   text NOT NULL REFERENCES leave_types,
    date_filed  date NOT NULL,
    reason      text NOT NULL DEFAULT '',
    status      text NOT NULL DEFAULT 'Pending',
    cancelled   boolean NOT NULL DEFAULT false,
    hr_checked  boolean NOT NULL DEFAULT false
);

CREATE TABLE leave_details (
    rowid          serial PRIMARY KEY,
    hrowid         int NOT NULL REFERENCES leave_headers,
    leave_date     date NOT NULL,
    leave_consumed numeric(4,2) NOT NULL,
    deduct         numeric(4,2) NOT NULL,
    time_from      text NOT NULL DEFAULT '08:00 AM',
    time_to        text NOT NULL DEFAULT '05:00 PM',
    shift          boolean NOT NULL DEFAULT false,
    charge_to_vl   boolean NOT NULL DEFAULT false,
    emp_remarks    text NOT NULL DEFAULT '',
    approve        boolean NOT NULL DEFAULT false,
    authorize      text NOT NULL DEFAULT '',
    authorize2     text NOT NULL DEFAULT '',
    sup_remarks    text NOT NULL DEFAULT '',
    mgr_remarks    text NOT NULL DEFAULT ''
);

CREATE TABLE amendments (
    rowid       serial PRIMARY KEY,
    hrowid      int NOT NULL REFERENCES leave_headers,
    date_filed  date NOT NULL,
    date_from   date NOT NULL,
    date_to     date NOT NULL,
    leavecode   text NOT NULL REFERENCES leave_types,
    days        numeric(4,2) NOT NULL,
    remarks     text NOT NULL DEFAULT '',
    status      text NOT NULL DEFAULT 'Pending'
);

CREATE TABLE holidays (
    rowid        serial PRIMARY KEY,
    holiday_date date NOT NULL,
    description  text NOT NULL
);

CREATE TABLE attachments (
    rowid       serial PRIMARY KEY,
    biocode     varchar(5) NOT NULL REFERENCES employees,
    upload_date date NOT NULL,
    filename    text NOT NULL,
    size        text NOT NULL,
    date_from   date NOT NULL,
    date_to     date NOT NULL
);

CREATE TABLE logs (
    rowid       serial PRIMARY KEY,
    log_date    timestamp NOT NULL DEFAULT now(),
    activity    text NOT NULL,
    biocode     text NOT NULL,
    description text NOT NULL
);

CREATE TABLE opened_cancellations (
    rowid        serial PRIMARY KEY,
    hrowid       int NOT NULL UNIQUE REFERENCES leave_headers,
    biocode      varchar(5) NOT NULL REFERENCES employees,
    remarks      text NOT NULL,
    processed_by varchar(5) NOT NULL,
    processed_on date NOT NULL DEFAULT current_date
);

-- ---------------------------------------------------------------- helpers

CREATE FUNCTION empname(p_biocode text) RETURNS text LANGUAGE sql STABLE AS $$
    SELECT fname || ' ' || lname FROM employees WHERE biocode = p_biocode
$$;

CREATE FUNCTION mdy(d date) RETURNS text LANGUAGE sql IMMUTABLE AS $$
    SELECT to_char(d, 'MM/DD/YYYY')
$$;

-- The list of a leave application as both approval lists return it (26 columns, in the order of
-- grdApproval's constants).
CREATE VIEW v_leave_list AS
SELECT empname(h.biocode)                                 AS "Employee",
       mdy(h.date_filed)                                  AS "Date Filed",
       d.days                                             AS "No. of Days",
       t.leavedesc                                        AS "Leave Type",
       h.status                                           AS "Leave Status",
       empname(h.biocode)                                 AS "EmpFull",
       mdy(h.date_filed)                                  AS "DateFiled",
       h.leavecode                                        AS "Code",
       mdy(d.date_from)                                   AS "From",
       mdy(d.date_to)                                     AS "To",
       d.days                                             AS "Days",
       h.leavecode                                        AS "LeaveType",
       h.reason                                           AS "Reason",
       h.status                                           AS status,
       d.authorized                                       AS "Au",
       (d.days - d.authorized)::text                      AS "Dn",
       h.rowid                                            AS rowid,
       e.empcode                                          AS "EmpCode",
       CASE WHEN h.status = 'Approved' THEN 1 ELSE 0 END  AS "Approved",
       CASE WHEN h.status = 'Disapproved' THEN 1 ELSE 0 END AS "Disapproved",
       CASE WHEN h.cancelled THEN 1 ELSE 0 END            AS cancelled,
       (SELECT count(*)::int FROM attachments a
         WHERE a.biocode = h.biocode AND a.date_from <= d.date_to AND a.date_to >= d.date_from) AS "Attachment",
       COALESCE(e.supervisor, e.manager, '')::text        AS "Officer",
       CASE WHEN e.supervisor IS NULL THEN '' ELSE COALESCE(e.manager, '') END::text AS "Officer2",
       h.biocode::text                                    AS "Biocode",
       CASE WHEN h.status LIKE 'Endorsed%' THEN 1 ELSE 0 END AS "Endorsed",
       e.supervisor AS x_supervisor, e.manager AS x_manager
  FROM leave_headers h
  JOIN employees e ON e.biocode = h.biocode
  JOIN leave_types t ON t.leavecode = h.leavecode
  JOIN LATERAL (SELECT min(leave_date) AS date_from, max(leave_date) AS date_to,
                       sum(leave_consumed) AS days,
                       sum(CASE WHEN authorize = 'Yes' THEN leave_consumed ELSE 0 END) AS authorized
                  FROM leave_details WHERE hrowid = h.rowid) d ON true;

-- ---------------------------------------------------------------- approval lists

CREATE TYPE leave_list AS ("Employee" text, "Date Filed" text, "No. of Days" numeric, "Leave Type" text,
    "Leave Status" text, "EmpFull" text, "DateFiled" text, "Code" text, "From" text, "To" text, "Days" numeric,
    "LeaveType" text, "Reason" text, status text, "Au" numeric, "Dn" text, rowid int, "EmpCode" text,
    "Approved" int, "Disapproved" int, cancelled int, "Attachment" int, "Officer" text, "Officer2" text,
    "Biocode" text, "Endorsed" int);

-- Requests waiting for this officer's approval: staff without a supervisor once filed, staff
-- with one once endorsed.
CREATE FUNCTION "fn_Leave_ForApproval"(p_biocode text) RETURNS SETOF leave_list LANGUAGE sql STABLE AS $$
    SELECT "Employee", "Date Filed", "No. of Days", "Leave Type", "Leave Status", "EmpFull", "DateFiled",
           "Code", "From", "To", "Days", "LeaveType", "Reason", status, "Au", "Dn", rowid, "EmpCode",
           "Approved", "Disapproved", cancelled, "Attachment", "Officer", "Officer2", "Biocode", "Endorsed"
      FROM v_leave_list
     WHERE x_manager = p_biocode AND cancelled = 0
       AND ((x_supervisor IS NULL AND status = 'Pending')
         OR (x_supervisor IS NOT NULL AND status IN ('Endorsed - Authorized', 'Endorsed - Unauthorized')))
$$;
CREATE FUNCTION fn_leave_forapproval(p_biocode text) RETURNS SETOF leave_list LANGUAGE sql STABLE AS $$
    SELECT * FROM "fn_Leave_ForApproval"(p_biocode)
$$;

-- Every request of the staff this supervisor endorses.
CREATE FUNCTION "fn_Leave_ForEndorsements"(p_biocode text) RETURNS SETOF leave_list LANGUAGE sql STABLE AS $$
    SELECT "Employee", "Date Filed", "No. of Days", "Leave Type", "Leave Status", "EmpFull", "DateFiled",
           "Code", "From", "To", "Days", "LeaveType", "Reason", status, "Au", "Dn", rowid, "EmpCode",
           "Approved", "Disapproved", cancelled, "Attachment", "Officer", "Officer2", "Biocode", "Endorsed"
      FROM v_leave_list
     WHERE x_supervisor = p_biocode
$$;
CREATE FUNCTION fn_leave_forendorsements(p_biocode text) RETURNS SETOF leave_list LANGUAGE sql STABLE AS $$
    SELECT * FROM "fn_Leave_ForEndorsements"(p_biocode)
$$;

-- Amendment requests of the officer's staff (approval) or the supervisor's staff (endorsement):
-- the request's columns, with the amendment's row id at 16, its status at 15 and the leave
-- header id at 18.
CREATE FUNCTION amendment_list(p_biocode text, p_endorsement boolean) RETURNS SETOF leave_list
LANGUAGE sql STABLE AS $$
    SELECT l."Employee", mdy(a.date_filed), a.days, t.leavedesc, a.status, l."EmpFull", mdy(a.date_filed),
           a.leavecode, mdy(a.date_from), mdy(a.date_to), a.days, a.leavecode, a.remarks, l.status, l."Au",
           a.status, a.rowid, l."EmpCode", l.rowid, l."Disapproved", l.cancelled, l."Attachment",
           l."Officer", l."Officer2", l."Biocode", l."Endorsed"
      FROM amendments a
      JOIN v_leave_list l ON l.rowid = a.hrowid
      JOIN leave_types t ON t.leavecode = a.leavecode
     WHERE CASE WHEN p_endorsement THEN l.x_supervisor = p_biocode ELSE l.x_manager = p_biocode END
$$;
CREATE FUNCTION fn_amendment_forapproval(p_biocode text) RETURNS SETOF leave_list LANGUAGE sql STABLE AS $$
    SELECT * FROM amendment_list(p_biocode, false)
$$;
CREATE FUNCTION fn_amendment_forendorsements(p_biocode text) RETURNS SETOF leave_list LANGUAGE sql STABLE AS $$
    SELECT * FROM amendment_list(p_biocode, true)
$$;

CREATE FUNCTION sp_counterhrchecking() RETURNS TABLE ("HRCount" int) LANGUAGE sql STABLE AS $$
    SELECT count(*)::int FROM leave_headers WHERE status = 'Approved' AND NOT hr_checked AND NOT cancelled
$$;

-- The staff of an officer (as supervisor or manager), after an ALL row.
CREATE FUNCTION sp_list_employees(p_biocode text)
RETURNS TABLE ("EmpCode" text, "Biocode" text, "Employee" text) LANGUAGE sql STABLE AS $$
    SELECT 'ALL', 'ALL', '--ALL--'
    UNION ALL
    (SELECT empcode, biocode::text, fname || ' ' || lname FROM employees
      WHERE supervisor = p_biocode OR manager = p_biocode ORDER BY 3)
$$;

-- Every employee, or those of one company, after an ALL row.
CREATE FUNCTION sp_list_employees(p_biocode text, p_x int, p_y int, p_compcode text)
RETURNS TABLE ("EmpCode" text, "Biocode" text, "Employee" text) LANGUAGE sql STABLE AS $$
    SELECT 'ALL', 'ALL', '--ALL--'
    UNION ALL
    (SELECT empcode, biocode::text, fname || ' ' || lname FROM employees
      WHERE p_compcode IN ('', 'ALL') OR compcode = p_compcode ORDER BY 3)
$$;

CREATE FUNCTION sp_statusloaddropdown(p_biocode text) RETURNS TABLE ("RowID" text, "Status" text)
LANGUAGE sql STABLE AS $$
    VALUES ('ALL', 'ALL'), ('Pending', 'Pending'), ('Endorsed - Authorized', 'Endorsed - Authorized'),
           ('Endorsed - Unauthorized', 'Endorsed - Unauthorized'), ('Approved', 'Approved'),
           ('Disapproved', 'Disapproved')
$$;

CREATE FUNCTION sp_display_workdays(p_depotcode text, p_biocode text) RETURNS TABLE ("WorkDay" text)
LANGUAGE sql STABLE AS $$
    SELECT dayname FROM workdays WHERE depotcode = p_depotcode ORDER BY dayno
$$;

-- ---------------------------------------------------------------- a request

CREATE FUNCTION "fn_CheckEmpWithSupervisor"(p_biocode text) RETURNS TABLE ("WithSupervisor" boolean)
LANGUAGE sql STABLE AS $$
    SELECT supervisor IS NOT NULL FROM employees WHERE biocode = p_biocode
$$;

-- A row per leave date of a request.
CREATE TYPE leave_dates AS ("Approve" boolean, "Date" text, "LeaveConsumed" numeric, "Deduct" numeric,
    "Time" text, "Reason" text, "Employee Remarks" text, "ChargeToVL" boolean, "Supervisor Remarks" text,
    "Authorize" text, "Authorize2" text, "Manager Remarks" text, "Leave" text, "Shift" boolean);

-- With totals, every row carries the request's days (the modal reads them from the first row);
-- without, each date's own.
CREATE FUNCTION leave_dates_of(p_empcode text, p_hrowid int, p_totals boolean) RETURNS SETOF leave_dates
LANGUAGE sql STABLE AS $$
    SELECT d.approve, mdy(d.leave_date),
           CASE WHEN p_totals THEN sum(d.leave_consumed) OVER () ELSE d.leave_consumed END,
           CASE WHEN p_totals THEN sum(d.deduct) OVER () ELSE d.deduct END,
           d.time_from || ' - ' || d.time_to, h.reason, d.emp_remarks, d.charge_to_vl, d.sup_remarks,
           d.authorize, d.authorize2, d.mgr_remarks, h.leavecode, d.shift
      FROM leave_details d
      JOIN leave_headers h ON h.rowid = d.hrowid
     WHERE d.hrowid = p_hrowid
     ORDER BY d.leave_date
$$;

CREATE FUNCTION sp_leavedetails_forapproval(p_empcode text, p_hrowid int) RETURNS SETOF leave_dates
LANGUAGE sql STABLE AS $$ SELECT * FROM leave_dates_of(p_empcode, p_hrowid, true) $$;

-- Mode 1: for the request modal (totals); mode 2: the dates list.
CREATE FUNCTION sp_leaved_display(p_empcode text, p_x int, p_hrowid int, p_mode int) RETURNS SETOF leave_dates
LANGUAGE sql STABLE AS $$ SELECT * FROM leave_dates_of(p_empcode, p_hrowid, p_mode = 1) $$;

CREATE FUNCTION sp_getleavecodes(p_empcode text) RETURNS TABLE ("LeaveCode" text) LANGUAGE sql STABLE AS $$
    SELECT b.leavecode FROM balances b JOIN employees e ON e.biocode = b.biocode
     WHERE e.empcode = p_empcode ORDER BY b.leavecode
$$;

CREATE FUNCTION sp_balancestatus(p_biocode text)
RETURNS TABLE ("VL" numeric, "SL" numeric, "ML" numeric, "PL" numeric, "SPL" numeric, "EMLL" numeric, "MCW" numeric)
LANGUAGE sql STABLE AS $$
    SELECT sum(balance) FILTER (WHERE leavecode = 'VL'),   sum(balance) FILTER (WHERE leavecode = 'SL'),
           sum(balance) FILTER (WHERE leavecode = 'ML'),   sum(balance) FILTER (WHERE leavecode = 'PL'),
           sum(balance) FILTER (WHERE leavecode = 'SPL'),  sum(balance) FILTER (WHERE leavecode = 'EMLL'),
           sum(balance) FILTER (WHERE leavecode = 'MCW')
      FROM (SELECT t.leavecode, COALESCE(b.balance, 0) AS balance
              FROM leave_types t LEFT JOIN balances b ON b.leavecode = t.leavecode AND b.biocode = p_biocode) x
$$;

CREATE FUNCTION sp_signaturesname_display(p_biocode text)
RETURNS TABLE ("Filler" text, "Endorser" text, "Approver" text) LANGUAGE sql STABLE AS $$
    SELECT empname(e.biocode), COALESCE(empname(e.supervisor), ''), COALESCE(empname(e.manager), '')
      FROM employees e WHERE e.biocode = p_biocode
$$;

CREATE FUNCTION sp_getemployeeinfo(p_biocode text) RETURNS TABLE ("EmpName" text) LANGUAGE sql STABLE AS $$
    SELECT fname || ' ' || lname FROM employees WHERE biocode = p_biocode
$$;

-- Attachments of an employee over a leave's dates, or on one date.
CREATE TYPE upload_files AS ("Biocode" text, "UploadDate" text, "FileName" text, "Size" text, "RowID" int,
    "From" text, "To" text);

CREATE FUNCTION sp_uploadfiles(p_biocode text, p_x text, p_y int, p_from text, p_to text) RETURNS SETOF upload_files
LANGUAGE sql STABLE AS $$
    SELECT biocode::text, mdy(upload_date), filename, size, rowid, mdy(date_from), mdy(date_to)
      FROM attachments
     WHERE biocode = p_biocode AND date_from <= p_to::date AND date_to >= p_from::date
     ORDER BY rowid
$$;

CREATE FUNCTION sp_uploadfiles(p_biocode text, p_date text) RETURNS SETOF upload_files LANGUAGE sql STABLE AS $$
    SELECT * FROM sp_uploadfiles(p_biocode, '', 0, p_date, p_date)
$$;

-- The status of a request as the given level sees it (1: the first approver, 2: after endorsement).
CREATE FUNCTION fn_loadleavestatus(p_hrowid int, p_level int) RETURNS TABLE ("Status" text)
LANGUAGE sql STABLE AS $$
    SELECT upper(status) FROM leave_headers WHERE rowid = p_hrowid
$$;

-- Days of a request: authorized leave consumes its leave days; unauthorized leave deducts a
-- whole day for every date.
CREATE FUNCTION sp_computeunauthorizedleave(p_hrowid int, p_authorized int, p_level int)
RETURNS TABLE ("TotalConsumedOrDeduct" numeric) LANGUAGE sql STABLE AS $$
    SELECT COALESCE(sum(CASE WHEN p_authorized = 1 THEN leave_consumed ELSE deduct END), 0)
      FROM leave_details WHERE hrowid = p_hrowid
$$;

CREATE FUNCTION sp_computeunauthorizedleave(p_hrowid int) RETURNS TABLE ("TotalConsumedOrDeduct" numeric)
LANGUAGE sql STABLE AS $$ SELECT * FROM sp_computeunauthorizedleave(p_hrowid, 0, 1) $$;

CREATE FUNCTION fn_holidays() RETURNS TABLE (rowid int, holidaydate date) LANGUAGE sql STABLE AS $$
    SELECT rowid, holiday_date FROM holidays ORDER BY holiday_date
$$;

-- Leaves already filed by an employee on a date (any leave type, cancelled ones left out).
CREATE FUNCTION sp_checkexistingleave(p_biocode text, p_date text, p_leavecode text)
RETURNS TABLE ("Date" text, "Leave" text) LANGUAGE sql STABLE AS $$
    SELECT mdy(d.leave_date), h.leavecode
      FROM leave_details d JOIN leave_headers h ON h.rowid = d.hrowid
     WHERE h.biocode = p_biocode AND d.leave_date = p_date::date AND NOT h.cancelled
       AND h.status <> 'Disapproved'
$$;

CREATE FUNCTION sp_sendpaneltoemail(p_hrowid int)
RETURNS TABLE ("Employee" text, "EmailAdd" text, "OfficerEmail" text, "OfficerEmail2" text, "EmpFName" text,
               "EmpLName" text, "DateFiled" text, "LeaveDateFromNew" text, "LeaveDateToNew" text, "LeaveDesc" text,
               "Amended" text, "AmendRemarks" text, "AmendLogs" text, "EmpRemarks" text)
LANGUAGE sql STABLE AS $$
    SELECT e.fname || ' ' || e.lname, e.email,
           COALESCE((SELECT email FROM employees WHERE biocode = COALESCE(e.supervisor, e.manager)), ''),
           CASE WHEN e.supervisor IS NULL THEN '' ELSE COALESCE((SELECT email FROM employees WHERE biocode = e.manager), '') END,
           e.fname, e.lname, mdy(h.date_filed),
           COALESCE(mdy(a.date_from), ''), COALESCE(mdy(a.date_to), ''), COALESCE(t.leavedesc, ''),
           COALESCE(a.days::text, ''), COALESCE(a.remarks, ''),
           COALESCE('Filed on ' || mdy(a.date_filed), ''), h.reason
      FROM leave_headers h
      JOIN employees e ON e.biocode = h.biocode
      LEFT JOIN LATERAL (SELECT * FROM amendments WHERE hrowid = h.rowid ORDER BY rowid DESC LIMIT 1) a ON true
      LEFT JOIN leave_types t ON t.leavecode = a.leavecode
     WHERE h.rowid = p_hrowid
$$;

-- ---------------------------------------------------------------- decisions

-- Moves a request on by level. Level 1 is the supervisor's endorsement for staff with one, and
-- the officer's approval for staff without; level 2 is the manager's approval after an
-- endorsement. Returns a message instead of changing a request in another state.
CREATE FUNCTION sp_leaveh_changestatus(p_level text, p_processed boolean, p_id int, p_isauthorized boolean,
                                       OUT "pErrMsg" text) LANGUAGE plpgsql AS $$
DECLARE
    h leave_headers;
    with_supervisor boolean;
BEGIN
    SELECT * INTO h FROM leave_headers WHERE rowid = p_id FOR UPDATE;
    IF NOT FOUND THEN
        "pErrMsg" := 'Leave application not found.';
        RETURN;
    END IF;
    SELECT supervisor IS NOT NULL INTO with_supervisor FROM employees WHERE biocode = h.biocode;
    IF h.cancelled THEN
        "pErrMsg" := 'Leave application is already cancelled.';
    ELSIF trim(p_level) = '1' AND h.status <> 'Pending' THEN
        "pErrMsg" := 'Leave application is already ' || h.status || '.';
    ELSIF trim(p_level) = '2' AND h.status NOT IN ('Endorsed - Authorized', 'Endorsed - Unauthorized') THEN
        "pErrMsg" := 'Leave application is not endorsed; it is ' || h.status || '.';
    ELSIF NOT p_processed THEN
        "pErrMsg" := NULL;
    ELSIF trim(p_level) = '1' AND with_supervisor THEN
        UPDATE leave_headers
           SET status = CASE WHEN p_isauthorized THEN 'Endorsed - Authorized' ELSE 'Endorsed - Unauthorized' END
         WHERE rowid = p_id;
    ELSE
        UPDATE leave_headers SET status = 'Approved' WHERE rowid = p_id;
    END IF;
END $$;

-- Records the decision on every date of a request at a level: approval, authorization and
-- remarks (the supervisor's at an endorsement, the manager's otherwise). A disapproval
-- disapproves the request.
CREATE FUNCTION sp_leaved_changestatus(p_authorize boolean, p_approve boolean, p_remarks text, p_hrowid int,
                                       p_level text, OUT "pErrMsg" text) LANGUAGE plpgsql AS $$
DECLARE
    h leave_headers;
    with_supervisor boolean;
    auth text := CASE WHEN p_authorize THEN 'Yes' ELSE 'No' END;
BEGIN
    SELECT * INTO h FROM leave_headers WHERE rowid = p_hrowid FOR UPDATE;
    IF NOT FOUND THEN
        "pErrMsg" := 'Leave application not found.';
        RETURN;
    END IF;
    SELECT supervisor IS NOT NULL INTO with_supervisor FROM employees WHERE biocode = h.biocode;
    IF trim(p_level) = '1' AND with_supervisor THEN
        UPDATE leave_details SET approve = p_approve, authorize = auth, sup_remarks = COALESCE(p_remarks, '')
         WHERE hrowid = p_hrowid;
    ELSIF trim(p_level) = '1' THEN
        UPDATE leave_details SET approve = p_approve, authorize = auth, mgr_remarks = COALESCE(p_remarks, '')
         WHERE hrowid = p_hrowid;
    ELSE
        UPDATE leave_details SET approve = p_approve, authorize2 = auth, mgr_remarks = COALESCE(p_remarks, '')
         WHERE hrowid = p_hrowid;
    END IF;
    IF NOT p_approve THEN
        UPDATE leave_headers SET status = 'Disapproved' WHERE rowid = p_hrowid;
    END IF;
END $$;

-- Changes the leave type of a request.
CREATE FUNCTION sp_leaved_leavechange(p_hrowid int, p_leavetype text) RETURNS TABLE ("Changed" int)
LANGUAGE sql AS $$
    UPDATE leave_headers SET leavecode = trim(p_leavetype) WHERE rowid = p_hrowid RETURNING 1
$$;

CREATE FUNCTION sp_eleave_logs_insert(p_activity text, p_biocode text, p_desc text, OUT "pErrMsg" text)
LANGUAGE plpgsql AS $$
BEGIN
    INSERT INTO logs (activity, biocode, description) VALUES (p_activity, COALESCE(p_biocode, ''), COALESCE(p_desc, ''));
END $$;

-- ---------------------------------------------------------------- open cancellation

CREATE FUNCTION sp_list_companies() RETURNS TABLE (compcode text, compname text) LANGUAGE sql STABLE AS $$
    SELECT 'ALL', '--ALL--'
    UNION ALL
    (SELECT compcode, compname FROM companies ORDER BY compname)
$$;

CREATE VIEW v_leave AS SELECT leavecode, leavedesc FROM leave_types;

CREATE VIEW hr.v_employees AS
SELECT biocode, empcode, fname, lname, compcode, depotcode, email FROM public.employees;

-- The employees that have opened cancellations (for the filter list).
CREATE FUNCTION sp_listopenedcancellation(p_biocode text, p_list int)
RETURNS TABLE ("Biocode" text, "Employee Name" text) LANGUAGE sql STABLE AS $$
    SELECT 'ALL', '--ALL--'
    UNION ALL
    (SELECT DISTINCT o.biocode::text, empname(o.biocode) FROM opened_cancellations o ORDER BY 2)
$$;

-- Opened cancellations, by employee (ALL: any) and status (ALL, Open: the leave is not cancelled
-- yet, Cancelled).
CREATE FUNCTION sp_listopenedcancellation(p_biocode text, p_list int, p_status text)
RETURNS TABLE ("Employee Name" text, "Leave Code" text, "From" text, "To" text, "Processed By" text,
               "Remarks" text, "SVRBiocode" text, "SVREmpName" text, "SVRLeaveCode" text, "SVRFrom" text,
               "SVRTo" text, "SVRProcessBy" text, "SVRDate" text, "SVRRemarks" text, "SVRRowID" int)
LANGUAGE sql STABLE AS $$
    SELECT empname(o.biocode), h.leavecode, mdy(d.date_from), mdy(d.date_to), empname(o.processed_by), o.remarks,
           o.biocode::text, empname(o.biocode), h.leavecode, mdy(d.date_from), mdy(d.date_to),
           o.processed_by::text, mdy(o.processed_on), o.remarks, o.hrowid
      FROM opened_cancellations o
      JOIN leave_headers h ON h.rowid = o.hrowid
      JOIN LATERAL (SELECT min(leave_date) AS date_from, max(leave_date) AS date_to
                      FROM leave_details WHERE hrowid = h.rowid) d ON true
     WHERE (COALESCE(p_biocode, '') IN ('', 'ALL') OR o.biocode = p_biocode)
       AND (COALESCE(p_status, '') IN ('', 'ALL')
         OR (p_status = 'Open' AND NOT h.cancelled) OR (p_status = 'Cancelled' AND h.cancelled))
     ORDER BY 1, o.hrowid
$$;

-- Approved leaves that may be opened for cancellation, by employee, leave type, company and
-- dates (ALL or '' mean any).
CREATE FUNCTION fn_leave_opencancellation(p_employee text, p_leavecode text, p_compcode text,
                                          p_datefrom text, p_dateto text)
RETURNS TABLE ("Date Filed" text, employee text, "Leave Code" text, "Days" numeric, "Status" text,
               "SVRDateFiled" text, "SVREmployee" text, "SVRLeaveCode" text, "SVRDays" numeric,
               "SVRStatus" text, "SVRBiocode" text, "SVRRowID" int, "AlreadyOpened" text)
LANGUAGE sql STABLE AS $$
    SELECT mdy(h.date_filed), empname(h.biocode), h.leavecode, d.days, h.status,
           mdy(h.date_filed), empname(h.biocode), h.leavecode, d.days, h.status, h.biocode::text, h.rowid,
           CASE WHEN o.rowid IS NULL THEN 'False' ELSE 'True' END
      FROM leave_headers h
      JOIN employees e ON e.biocode = h.biocode
      JOIN LATERAL (SELECT min(leave_date) AS date_from, max(leave_date) AS date_to, sum(leave_consumed) AS days
                      FROM leave_details WHERE hrowid = h.rowid) d ON true
      LEFT JOIN opened_cancellations o ON o.hrowid = h.rowid
     WHERE h.status = 'Approved' AND NOT h.cancelled
       AND (COALESCE(p_employee, '') IN ('', 'ALL') OR h.biocode = p_employee)
       AND (COALESCE(p_leavecode, '') IN ('', 'ALL') OR h.leavecode = p_leavecode)
       AND (COALESCE(p_compcode, '') IN ('', 'ALL') OR e.compcode = p_compcode)
       AND (COALESCE(p_datefrom, '') = '' OR d.date_to >= p_datefrom::date)
       AND (COALESCE(p_dateto, '') = '' OR d.date_from <= p_dateto::date)
$$;

CREATE FUNCTION sp_opencancellation_insert(p_remarks text, p_hrbiocode text, p_biocode text, p_hrowid int,
                                           OUT "pErrMsg" text) LANGUAGE plpgsql AS $$
DECLARE
    h leave_headers;
BEGIN
    SELECT * INTO h FROM leave_headers WHERE rowid = p_hrowid AND biocode = trim(p_biocode);
    IF NOT FOUND THEN
        "pErrMsg" := 'Leave application ' || p_hrowid || ' of ' || trim(p_biocode) || ' not found.';
    ELSIF h.status <> 'Approved' OR h.cancelled THEN
        "pErrMsg" := 'Only approved leaves can be opened for cancellation (' || p_hrowid || ' is ' || h.status || ').';
    ELSIF EXISTS (SELECT 1 FROM opened_cancellations WHERE hrowid = p_hrowid) THEN
        "pErrMsg" := 'Leave application ' || p_hrowid || ' is already opened for cancellation.';
    ELSE
        INSERT INTO opened_cancellations (hrowid, biocode, remarks, processed_by)
        VALUES (p_hrowid, trim(p_biocode), trim(p_remarks), trim(p_hrbiocode));
        INSERT INTO logs (activity, biocode, description)
        VALUES ('Open Cancellation', trim(p_hrbiocode), 'Opened HRowID ' || p_hrowid || ' of ' || trim(p_biocode));
    END IF;
END $$;

CREATE FUNCTION sp_opencancellation_delete(p_hrowid int, p_hrbiocode text, p_biocode text, OUT "pErrMsg" text)
LANGUAGE plpgsql AS $$
BEGIN
    IF EXISTS (SELECT 1 FROM leave_headers WHERE rowid = p_hrowid AND cancelled) THEN
        "pErrMsg" := 'Leave application ' || p_hrowid || ' is already cancelled; its opening cannot be deleted.';
        RETURN;
    END IF;
    DELETE FROM opened_cancellations WHERE hrowid = p_hrowid AND biocode = trim(p_biocode);
    IF NOT FOUND THEN
        "pErrMsg" := 'No opened cancellation of ' || p_hrowid || ' for ' || trim(p_biocode) || '.';
    ELSE
        INSERT INTO logs (activity, biocode, description)
        VALUES ('Delete Open Cancellation', trim(p_hrbiocode), 'Deleted opening of HRowID ' || p_hrowid);
    END IF;
END $$;
