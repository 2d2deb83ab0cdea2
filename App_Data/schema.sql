-- The PostgreSQL schema of the application, with the company row and the first admin user.
CREATE TABLE locations (id serial PRIMARY KEY, code text NOT NULL, name text);
-- location: the user's location filter (location ids, comma separated; '' = every location);
-- permissions: the permission names, comma separated; employeecode: the employee that self-service shows.
CREATE TABLE users (id serial PRIMARY KEY, username text NOT NULL UNIQUE, location text NOT NULL DEFAULT '',
    employeecode text NOT NULL DEFAULT '', permissions text NOT NULL DEFAULT '');
-- The attendance rules, in minutes.
CREATE TABLE company (id serial PRIMARY KEY, name text NOT NULL, graceminutes int NOT NULL,
    halfdayminutes int NOT NULL, fulldayminutes int NOT NULL);
CREATE TABLE paycomponents (id serial PRIMARY KEY, name text NOT NULL, type text NOT NULL, sortorder int NOT NULL);
CREATE TABLE salarystructures (id serial PRIMARY KEY, name text NOT NULL, locationid int REFERENCES locations, year int);
CREATE TABLE salarystructurecomponents (salarystructureid int REFERENCES salarystructures ON DELETE CASCADE,
    paycomponentid int REFERENCES paycomponents ON DELETE CASCADE, value numeric,
    PRIMARY KEY (salarystructureid, paycomponentid));
CREATE TABLE shifts (code text PRIMARY KEY, starttime time NOT NULL, endtime time NOT NULL);
-- weeklyoff1, weeklyoff2: day names (Sunday); weeklyoffdays: the weeks of the month (1-5, comma separated)
-- on which weeklyoff2 falls ('' = every week).
CREATE TABLE employees (id serial PRIMARY KEY, employeecode text NOT NULL UNIQUE, employeename text NOT NULL,
    locationid int NOT NULL REFERENCES locations, department text, designation text,
    defaultshiftcode text REFERENCES shifts, weeklyoff1 text, weeklyoff2 text, weeklyoffdays text NOT NULL DEFAULT '',
    allpunchconsideration boolean NOT NULL DEFAULT false, overtimeapplicable boolean NOT NULL DEFAULT false);
CREATE TABLE paycycles (id serial PRIMARY KEY, name text NOT NULL, year int, locationid int REFERENCES locations,
    status text NOT NULL DEFAULT 'Open');
CREATE TABLE payslips (id serial PRIMARY KEY, paycycleid int NOT NULL REFERENCES paycycles ON DELETE CASCADE,
    employeeid int REFERENCES employees ON DELETE CASCADE, grosssalary numeric NOT NULL DEFAULT 0, netsalary numeric NOT NULL DEFAULT 0);
CREATE TABLE payslipcomponents (payslipid int REFERENCES payslips ON DELETE CASCADE,
    paycomponentid int REFERENCES paycomponents ON DELETE CASCADE, originalvalue numeric, finalvalue numeric, remarks text,
    PRIMARY KEY (payslipid, paycomponentid));
CREATE TABLE leavetypes (id serial PRIMARY KEY, code text NOT NULL, name text NOT NULL, yearlylimit numeric);
CREATE TABLE employeeleavelimits (id serial PRIMARY KEY, employeeid int NOT NULL REFERENCES employees ON DELETE CASCADE,
    leavetypeid int NOT NULL REFERENCES leavetypes ON DELETE CASCADE, year int NOT NULL, allowedlimit numeric,
    UNIQUE (employeeid, leavetypeid, year));
CREATE TABLE punches (employeeid int NOT NULL REFERENCES employees ON DELETE CASCADE, punchtime timestamp NOT NULL);
-- A holiday with no location is a holiday everywhere.
CREATE TABLE holidays (holidaydate date NOT NULL, name text NOT NULL, locationid int REFERENCES locations);
-- duration: 1 or 0.5 of a day; iscompoff: a comp-off rather than a leave.
CREATE TABLE leaves (employeeid int NOT NULL REFERENCES employees ON DELETE CASCADE, leavedate date NOT NULL,
    leavetypeid int REFERENCES leavetypes ON DELETE CASCADE, duration numeric NOT NULL DEFAULT 1, iscompoff boolean NOT NULL DEFAULT false);
-- The approved duration and overtime (minutes) of an employee's day.
CREATE TABLE attendanceregister (employeeid int REFERENCES employees ON DELETE CASCADE, attendancedate date,
    approvedduration int, approvedovertime int, PRIMARY KEY (employeeid, attendancedate));

INSERT INTO company (name, graceminutes, halfdayminutes, fulldayminutes) VALUES ('Company', 10, 240, 480);
INSERT INTO users (username, permissions) VALUES ('admin',
    'ViewPayComponents,EditPayComponents,DeletePayComponents,EditPayslips,ViewLeaveTypes,EditLeaveTypes,DeleteLeaveTypes,'
    'LeaveLimits,EditLeaveLimits,ViewAttendanceRegister,EditAttendanceRegister');
