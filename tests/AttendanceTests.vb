Imports System.Text.RegularExpressions
Imports eBioServerLibrary.Data.Common
Imports eBioServerLibrary.Data.Master
Imports eBioServerLibrary.Manage
Imports eBioServerLibrary.Utilities

''' <summary>
''' Tests the attendance register, employee leave limits and the attendance calculation against the
''' site and its database. Each test makes its own shift, location and employee under Unique names,
''' so rows left by earlier runs do not collide with them.
''' </summary>
Public Class AttendanceTests
    ' A location with a 09:00-18:00 shift; Employee adds an employee to it.
    Friend Shared Function AddLocation(ByRef Shift As String) As Integer
        ' Shift comes back through ByRef, so one call gives both the shift code and the location
        ' id. The shift row is not linked to the location; it only becomes an employee's default
        ' shift in AddEmployee.
        Shift = Unique("S")
        Scalar("INSERT INTO shifts VALUES (@p0, '09:00', '18:00')", Shift)
        ' RETURNING id makes Scalar yield the new key, which CInt turns into the Integer that
        ' callers pass on as a location.
        Return CInt(Scalar("INSERT INTO locations (code) VALUES (@p0) RETURNING id", Unique("L")))
    End Function

    ''' <summary>
    ''' Friend and Shared so that EssTests can reuse it. Code fills both the employee code and the
    ''' name, which is why register rows show Code twice. Weekly offs are Sunday and Saturday with
    ''' days '2,4'; the calculation test shows that this means every Sunday but only some Saturdays.
    ''' </summary>
    Friend Shared Function AddEmployee(ByVal Location As Integer, ByVal Shift As String, ByVal Code As String, ByVal OverTime As Boolean, ByVal AllPunches As Boolean, ByVal ParamArray Punches() As String) As Integer
        Dim Id As Integer = CInt(Scalar("INSERT INTO employees (employeecode, employeename, locationid, defaultshiftcode, weeklyoff1, weeklyoff2, weeklyoffdays, overtimeapplicable, allpunchconsideration) " &
                                        "VALUES (@p0, @p0, @p1, @p2, 'Sunday', 'Saturday', '2,4', @p3, @p4) RETURNING id", Code, Location, Shift, OverTime, AllPunches))
        ' Each punch is text in the form yyyy-MM-dd HH:mm, cast to a timestamp by PostgreSQL. With
        ' no punches given, no punch rows are written.
        For Each Punch As String In Punches
            Scalar("INSERT INTO punches VALUES (@p0, @p1::timestamp)", Id, Punch)
        Next
        Return Id
    End Function

    <Fact>
    Public Sub AttendanceRegisterShowsApprovesAndGoesToAnotherDay()
        ' VB evaluates these declarators left to right, so AddLocation fills Shift before Code is
        ' made.
        Dim Shift As String = Nothing, Location As Integer = AddLocation(Shift), Code As String = Unique("E")
        ' Overtime applies and AllPunches is False, so 13:00 is listed among the punches but only
        ' the first and last punch frame the day.
        Dim Id As Integer = AddEmployee(Location, Shift, Code, True, False, "2025-03-04 09:20", "2025-03-04 13:00", "2025-03-04 19:00")
        Dim Page As String = "/Attendance/AttendanceRegister.aspx?Location=" & Location & "&Year=2025&Month=03&Day=04"
        Dim Admin As Site = Site.SignIn("admin")
        Dim Body As String = Admin.Open(Page).Body
        ' In 09:20 and out 19:00 span 580 minutes. The 09:00-18:00 shift is 540, so duration shows
        ' 540 and overtime 40. Late is 20 and early 0, giving present 1 and absent 0. The two
        ' empty cells are the approved duration and overtime, not yet set.
        Assert.Contains("<td>2025-03-04</td><td>" & Code & "</td><td>" & Code & "</td><td>" & Shift & " (09:00 - 18:00)</td><td>09:20, 13:00, 19:00</td><td>09:20</td><td>19:00</td><td>540</td><td>40</td><td></td><td></td><td>20</td><td>0</td><td>1</td><td>0</td>", Body)
        ' The leave-limits link carries the employee in a query encoded by URLEncodeDecode.Encode,
        ' the same form EmployeeLeaveLimitsPerLeaveTypeAndYear opens.
        Assert.Contains("EmployeeLeaveLimits.aspx?Id=" & URLEncodeDecode.Encode("EmployeeId=" & Id & "&EmployeeName=" & Code) & "&Year=2025", Body)

        ' Submit reopens the page and posts the grid's Update command. Hdn_EmployeeId picks the
        ' row, and the approved 500 and 30 are shown beside the computed 540 and 40, not over
        ' them.
        Dim Answer As Answer = Admin.Submit(Page, "Dg_Employee", "Update", "Hdn_EmployeeId=" & Id, "txt_ApprovedDuration=500", "txt_ApprovedOverTime=30")
        Assert.Contains("Attendance Register Updated Successfully.", Answer.Body)
        Assert.Contains("<td>540</td><td>40</td><td>500</td><td>30</td>", Answer.Body)

        ' Each Post gets a freshly opened body so its view state is current. Setting hidSourceID
        ' to btlReset stands for the page's script, and 31 February must come back as a message.
        Answer = Admin.Post(Page, Admin.Open(Page).Body, "", "", False, "ddlDays=31", "ddlMonths=02", "hidSourceID=btlReset", "btlReset=Go")
        Assert.Contains("Invalid Attendance Date", Answer.Body)
        ' Without the script that fills hidSourceID, the register itself must not fail on the impossible day.
        Assert.Contains("Invalid Attendance Date", Admin.Post(Page, Admin.Open(Page).Body, "", "", False, "ddlDays=31", "ddlMonths=02", "btlReset=Go").Body)
        ' ddlMonths and ddlYears keep their selected options from the form, so the new date is
        ' 2025-03-05.
        Answer = Admin.Post(Page, Admin.Open(Page).Body, "", "", False, "ddlDays=05", "hidSourceID=btlReset", "btlReset=Go")
        ' Follow is False, so Location is the redirect itself: the loading page receives the
        ' register's query with '=' written as '[' and '&' as '}'.
        Assert.EndsWith("/Attendance/LoadingPage.aspx?Page=AttendanceRegister.aspx{Location[" & Location & "}Year[2025}Month[03}Day[05", Answer.Location)
        ' The loading page's body points back at the register for the 5th, with '&' escaped as
        ' &amp; in the HTML.
        Assert.Contains("url=AttendanceRegister.aspx?Location=" & Location & "&amp;Year=2025&amp;Month=03&amp;Day=05", Admin.Open(Answer.Location).Body)
    End Sub

    <Fact>
    Public Sub TheRegisterKeepsToTheUsersLocationsAndPermissions()
        ' The second AddLocation overwrites Shift with a new code, so both employees get the
        ' second shift and the first is unused.
        Dim Shift As String = Nothing, Mine As Integer = AddLocation(Shift), Other As Integer = AddLocation(Shift)
        Dim MyCode As String = Unique("E"), OtherCode As String = Unique("E")
        Dim MyId As Integer = AddEmployee(Mine, Shift, MyCode, False, False), OtherId As Integer = AddEmployee(Other, Shift, OtherCode, False, False)
        ' Location=0 asks for all locations, so what the user sees depends only on the location
        ' filter given to AddUser.
        Dim Page As String = "/Attendance/AttendanceRegister.aspx?Location=0&Year=2025&Month=03&Day=04"
        Dim Viewer As Site = Site.SignIn(AddUser("ViewAttendanceRegister", CStr(Mine)))
        Dim Body As String = Viewer.Open(Page).Body
        ' Singleline lets .*? cross lines, and the lazy match stops at the first </select>, taking
        ' only the location list.
        Dim Locations As String = Regex.Match(Body, "<select name=""drpLocation"".*?</select>", RegexOptions.Singleline).Value
        Assert.Contains("<option selected=""selected"" value=""0"">-- All Locations --</option>", Locations)
        Assert.Contains("value=""" & Mine & """", Locations)
        Assert.DoesNotContain("value=""" & Other & """", Locations)
        Assert.Contains("<td>" & MyCode & "</td>", Body)
        Assert.DoesNotContain(OtherCode, Body)
        ' Without EditAttendanceRegister no Edit link is rendered, yet the postbacks below must
        ' still be refused on their own.
        Assert.DoesNotContain(">Edit</a>", Body)
        ' Approving needs EditAttendanceRegister and an employee of the user's locations; a posted hidSourceID skips no check.
        Assert.Contains("No Permission.", Viewer.Submit(Page, "Dg_Employee", "Update", "Hdn_EmployeeId=" & MyId, "txt_ApprovedDuration=480").Body)
        Dim Editor As Site = Site.SignIn(AddUser("ViewAttendanceRegister,EditAttendanceRegister", CStr(Mine)))
        ' The editor holds both permissions, so this refusal comes only from OtherId being outside
        ' location Mine.
        Assert.Contains("No Permission.", Editor.Submit(Page, "Dg_Employee", "Update", "Hdn_EmployeeId=" & OtherId, "txt_ApprovedDuration=480").Body)
        ' Body is the viewer's page, reused for its view state. A user lacking
        ' ViewAttendanceRegister is redirected even on a postback that carries hidSourceID.
        Assert.EndsWith("/UserPermissions.aspx", Site.SignIn(AddUser("EditAttendanceRegister")).Post(Page, Body, "Dg_Employee", "Update", False, "hidSourceID=btlReset", "Hdn_EmployeeId=" & MyId).Location)
        ' None of the refused attempts may leave a register row for either employee.
        Assert.Equal(0L, Scalar("SELECT count(*) FROM attendanceregister WHERE employeeid IN (@p0, @p1)", MyId, OtherId))
        ' With Follow False and no query, this shows the redirect an unpermitted user gets on the
        ' bare page.
        Assert.EndsWith("/UserPermissions.aspx", Site.SignIn(AddUser("")).Open("/Attendance/AttendanceRegister.aspx", False).Location)
    End Sub

    <Fact>
    Public Sub EmployeeLeaveLimitsPerLeaveTypeAndYear()
        Dim Shift As String = Nothing, Code As String = Unique("E")
        ' AddLocation runs first inside the argument list, filling Shift before it is passed on,
        ' since arguments are evaluated left to right.
        Dim Id As Integer = AddEmployee(AddLocation(Shift), Shift, Code, False, False)
        Dim LeaveCode As String = Unique("LT")
        ' The leave type's yearly limit of 12 is what the page shows until an employee limit is
        ' saved.
        Dim LeaveTypeId As Integer = CInt(Scalar("INSERT INTO leavetypes (code, name, yearlylimit) VALUES (@p0, 'Earned', 12) RETURNING id", LeaveCode))
        Dim Page As String = "/Attendance/EmployeeLeaveLimits.aspx?Id=" & URLEncodeDecode.Encode("EmployeeId=" & Id & "&EmployeeName=" & Code) & "&Year=2025"
        Dim Admin As Site = Site.SignIn("admin")
        ' Both the leave type's limit and the employee's allowed limit read 12 before any save.
        Assert.Contains("<td>" & LeaveCode & "</td><td>Earned</td><td>12</td><td>12</td>", Admin.Open(Page).Body)

        ' Hdn_Id=0 asks for a new employee limit row for this leave type and the page's year.
        Dim Answer As Answer = Admin.Submit(Page, "Dg_Employee", "Update", "Hdn_Id=0", "Hdn_LeaveTypeId=" & LeaveTypeId, "txt_AllowedLimit=4.5")
        Assert.Contains("Employee Leave Limit Updated Successfully.", Answer.Body)
        Assert.Contains("<td>" & LeaveCode & "</td><td>Earned</td><td>12</td><td>4.5</td>", Answer.Body)
        ' A quarter day, 4.25, is refused where 4.5 was taken, and the saved 4.5 stays.
        Answer = Admin.Submit(Page, "Dg_Employee", "Update", "Hdn_Id=0", "Hdn_LeaveTypeId=" & LeaveTypeId, "txt_AllowedLimit=4.25")
        Assert.Contains("Invalid Leave Limit Value", Answer.Body)
        Assert.Contains("<td>4.5</td>", Answer.Body)

        ' btlReset posts the chosen year, and ddlYears=2026 turns into a redirect whose query ends
        ' with the new year.
        Answer = Admin.Post(Page, Admin.Open(Page).Body, "", "", False, "ddlYears=2026", "btlReset=Go")
        Assert.EndsWith("&Year=2026", Answer.Location)
        ' The 4.5 was saved for 2025 only, so 2026 falls back to the leave type's 12.
        Assert.Contains("<td>" & LeaveCode & "</td><td>Earned</td><td>12</td><td>12</td>", Admin.Open(Answer.Location).Body)
        Assert.EndsWith("/UserPermissions.aspx", Site.SignIn(AddUser("")).Open(Page, False).Location)
        ' Saving needs EditLeaveLimits, LeaveLimits on the postback too, and an employee of the user's locations.
        Dim Save() As String = {"Hdn_Id=0", "Hdn_LeaveTypeId=" & LeaveTypeId, "txt_AllowedLimit=2"}
        ' LeaveLimits alone opens the page but may not save.
        Assert.Contains("No Permission.", Site.SignIn(AddUser("LeaveLimits")).Submit(Page, "Dg_Employee", "Update", Save).Body)
        ' This user has both permissions, but only for a new location that does not hold this
        ' employee.
        Assert.Contains("No Permission.", Site.SignIn(AddUser("LeaveLimits,EditLeaveLimits", CStr(AddLocation(Shift)))).Submit(Page, "Dg_Employee", "Update", Save).Body)
        ' Without LeaveLimits even the postback is redirected; the admin's body supplies a valid
        ' form to post.
        Assert.EndsWith("/UserPermissions.aspx", Site.SignIn(AddUser("EditLeaveLimits")).Post(Page, Admin.Open(Page).Body, "Dg_Employee", "Update", False, Save).Location)
        ' None of the three refused saves changed the 4.5 saved earlier.
        Assert.Equal(4.5D, Scalar("SELECT allowedlimit FROM employeeleavelimits WHERE employeeid = @p0", Id))
    End Sub

    ' The rows that CalculateAttendance gives for March 2025 (the 1st is a Saturday), as the register computes them.
    Private Shared Function March(ByVal Location As Integer, ByVal Code As String) As Func(Of Integer, DataRow)
        ' ds is filled here and then handed to every calculation the returned function makes.
        Dim Company As New Company, ds As New DataSet, Err As New ErrorObj
        ' Loads 1 to 31 March for this location and employee code. A non-empty Err.Message fails
        ' the test here rather than in some later row.
        AttendanceManagement.GetAttendanceDataSet(Company, ds, CStr(Location), "", "", Code, "2025-03-01", "2025-03-31", Err, " asc")
        Assert.Equal("", Err.Message)
        ' Rows(0) is the employee because each test's code is unique.
        Dim Row As DataRow = ds.Tables("dtEmployees").Rows(0)
        ' CStr copies each column into the Employee that CalculateAttendance takes; a DBNull in
        ' any of these columns would throw here.
        Dim Employee As New Employee With {.EmployeeId = CStr(Row("EmployeeId")), .EmployeeCode = CStr(Row("EmployeeCode")), .EmployeeName = CStr(Row("EmployeeName")),
            .AttendanceLocationId = CStr(Row("AttendanceLocationId")), .AttendanceLocation = CStr(Row("AttendanceLocation")), .DefaultShiftCode = CStr(Row("DefaultShiftCode")),
            .WeeklyOff1 = CStr(Row("WeeklyOff1")), .WeeklyOff2 = CStr(Row("WeeklyOff2")), .WeeklyOffDays = CStr(Row("WeeklyOffDays")),
            .AllPunchConsideration = CStr(Row("AllPunchConsideration")), .OverTimeApplicable = CStr(Row("OverTimeApplicable"))}
        ' The closure captures ds, Company and Employee, so every call for a day reuses the one
        ' loaded month.
        Return Function(Day)
                   ' NewRow gives a row with the dtAttendance columns that Fields reads, without
                   ' adding it to the table.
                   Dim dr As DataRow = ds.Tables("dtAttendance").NewRow()
                   ' Only the date changes from call to call; the two date strings stay the same.
                   AttendanceManagement.CalculateAttendance(dr, New Date(2025, 3, Day), Company, Employee, ds, "2025-03-01", "2025-03-01")
                   Return dr
               End Function
    End Function

    ''' <summary>
    ''' Joins the named columns as Name=value with spaces, so one Assert.Equal checks several
    ''' values. DBNull prints as an empty string, and an unknown column name throws.
    ''' </summary>
    Private Shared Function Fields(ByVal dr As DataRow, ByVal ParamArray Names() As String) As String
        Return String.Join(" ", Array.ConvertAll(Names, Function(Name) Name & "=" & dr(Name).ToString()))
    End Function

    <Fact>
    Public Sub LateEarlyHalfDayLeaveHolidayWeeklyOffAndApprovedDays()
        Dim Shift As String = Nothing, Location As Integer = AddLocation(Shift), Code As String = Unique("E")
        ' Punches: on the 3rd 09:30-17:30, the 4th 09:00-13:00, the 7th 09:00-11:00, the 10th
        ' 09:00-20:00 and the 11th 09:05-13:05. The 5th and 6th have none.
        Dim Id As Integer = AddEmployee(Location, Shift, Code, False, False, "2025-03-03 09:30", "2025-03-03 17:30", "2025-03-04 09:00", "2025-03-04 13:00",
                                        "2025-03-07 09:00", "2025-03-07 11:00", "2025-03-10 09:00", "2025-03-10 20:00", "2025-03-11 09:05", "2025-03-11 13:05")
        ' A full day of plain leave on the 5th and half a comp-off on the 11th.
        Scalar("INSERT INTO leaves (employeeid, leavedate, duration, iscompoff) VALUES (@p0, '2025-03-05', 1, false), (@p0, '2025-03-11', 0.5, true)", Id)
        Scalar("INSERT INTO holidays VALUES ('2025-03-06', 'Holiday', @p0)", Location)
        ' Approves 480 minutes and 0 overtime for the 7th, when only two hours were punched.
        Scalar("INSERT INTO attendanceregister VALUES (@p0, '2025-03-07', 480, 0)", Id)
        Dim Day As Func(Of Integer, DataRow) = March(Location, Code)
        Const Summary As String = "Present Absent Leave CompOff WeeklyOff Holiday"
        ' 09:30 to 17:30 is 480 minutes: 30 late against 09:00 and 30 early against 18:00, yet
        ' still a full present day.
        Assert.Equal("InTime=09:30 OutTime=17:30 Duration=480 LateBy=30 EarlyBy=30 Present=1 Absent=0", Fields(Day(3), "InTime", "OutTime", "Duration", "LateBy", "EarlyBy", "Present", "Absent"))
        ' Leaving at 13:00 is 300 minutes before 18:00, and the day splits into half present and
        ' half absent.
        Assert.Equal("LateBy=0 EarlyBy=300 Present=0.5 Absent=0.5", Fields(Day(4), "LateBy", "EarlyBy", "Present", "Absent"))
        Assert.Equal("Present=0 Absent=0 Leave=1 CompOff=0 WeeklyOff=0 Holiday=0", Fields(Day(5), Summary.Split(" "c)))
        Assert.Equal("Present=0 Absent=0 Leave=0 CompOff=0 WeeklyOff=0 Holiday=1", Fields(Day(6), Summary.Split(" "c)))
        ' Duration stays at the punched 120, while the approved 480 makes the day present.
        Assert.Equal("Duration=120 ApprovedDuration=480 ApprovedOverTime=0 Present=1 Absent=0", Fields(Day(7), "Duration", "ApprovedDuration", "ApprovedOverTime", "Present", "Absent"))
        ' Half a comp-off joins half a day present from the 09:05-13:05 punches, leaving nothing
        ' absent.
        Assert.Equal("Present=0.5 Absent=0 Leave=0 CompOff=0.5 WeeklyOff=0 Holiday=0", Fields(Day(11), Summary.Split(" "c)))
        ' Sunday every week; Saturday only in the 2nd and 4th weeks.
        Assert.Equal("WeeklyOff=0 Absent=1 WeeklyOff=1 Absent=0 WeeklyOff=1 Absent=0 WeeklyOff=0 Absent=1 WeeklyOff=1 Absent=0",
                     String.Join(" ", Array.ConvertAll({1, 2, 8, 15, 22}, Function(D) Fields(Day(D), "WeeklyOff", "Absent"))))
        ' No overtime where it is not applicable: the whole day counts as duration.
        Assert.Equal("Duration=660 Overtime=0", Fields(Day(10), "Duration", "Overtime"))
    End Sub

    <Fact>
    Public Sub OvertimeWhereApplicableCountsEveryInOutPair()
        Dim Shift As String = Nothing, Location As Integer = AddLocation(Shift), Code As String = Unique("E")
        ' With all punches considered, the pairs 09:00-12:00 and 13:00-20:00 give 180 + 420 = 600
        ' minutes. Duration stops at the 540-minute shift, the 60 beyond it is overtime, and In
        ' and Out stay the first and last punch.
        AddEmployee(Location, Shift, Code, True, True, "2025-03-10 09:00", "2025-03-10 12:00", "2025-03-10 13:00", "2025-03-10 20:00")
        Assert.Equal("InTime=09:00 OutTime=20:00 Duration=540 Overtime=60 Present=1", Fields(March(Location, Code)(10), "InTime", "OutTime", "Duration", "Overtime", "Present"))
    End Sub
End Class
