Imports System.Globalization
Imports eBioServerLibrary.Data.Common
Imports eBioServerLibrary.Data.Master

Namespace Manage
    ''' <summary>
    ''' GetAttendanceDataSet loads every table for a date range into one DataSet.
    ''' CalculateAttendance then reads those tables for a single employee and day, so it needs that
    ''' DataSet and a Company already filled by the first call.
    ''' </summary>
    Public Class AttendanceManagement
        ' Fills the company and gives dtEmployees (location 0 = all; the user's location filter and an employee code narrow it),
        ' an empty dtAttendance, and the punches, shifts, holidays, leaves and approvals of the days FromDate to ToDate.
        Public Shared Sub GetAttendanceDataSet(ByVal Company As Company, ByVal ds As DataSet, ByVal LocationId As String, ByVal UserLocationFilter As String, ByVal UserId As String, ByVal EmployeeCode As String, ByVal FromDate As String, ByVal ToDate As String, ByVal Err As ErrorObj, ByVal Sort As String)
            Try
                ' A failure here only sets Err.Message and loading goes on, so a later exception
                ' replaces the message.
                CompanyManagement.GetCompanyDetails(Company, Err)
                ' ToDay is the midnight after ToDate, so the half-open ranges below (>= FromDay, <
                ' ToDay) take in every punch of the last day. The same date for both gives one
                ' full day.
                Dim FromDay As Date = CDate(FromDate), ToDay As Date = CDate(ToDate).AddDays(1)
                ' LocationId must be a whole number, and 0 keeps every location. The comma
                ' separated ids of UserLocationFilter and the EmployeeCode each narrow the list
                ' only when they are not empty.
                ds.Tables.Add(Db.Fill(New DataTable("dtEmployees"), "SELECT e.id AS employeeid, e.employeecode, e.employeename, e.locationid AS attendancelocationid, l.code AS attendancelocation, " &
                    "e.department, e.designation, e.defaultshiftcode, e.weeklyoff1, e.weeklyoff2, e.weeklyoffdays, e.allpunchconsideration, e.overtimeapplicable " &
                    "FROM employees e JOIN locations l ON l.id = e.locationid WHERE (@p0 = 0 OR e.locationid = @p0) " &
                    "AND (@p1 = '' OR e.locationid = ANY (string_to_array(@p1, ',')::int[])) AND (@p2 = '' OR e.employeecode = @p2) ORDER BY e.employeename" & Db.Direction(Sort),
                    CInt(LocationId), UserLocationFilter, EmployeeCode))
                ' The punches are ordered by time, so each employee's punch list in
                ' CalculateAttendance comes out in order; its first, last and pairwise sums rely
                ' on that.
                ds.Tables.Add(Db.Fill(New DataTable("dtPunches"), "SELECT employeeid, punchtime FROM punches WHERE punchtime >= @p0 AND punchtime < @p1 ORDER BY punchtime", FromDay, ToDay))
                ds.Tables.Add(Db.Fill(New DataTable("dtShifts"), "SELECT code, starttime, endtime FROM shifts"))
                ' Holiday rows with a NULL location count for every location in
                ' CalculateAttendance.
                ds.Tables.Add(Db.Fill(New DataTable("dtHolidays"), "SELECT holidaydate, locationid FROM holidays WHERE holidaydate >= @p0 AND holidaydate < @p1", FromDay, ToDay))
                ds.Tables.Add(Db.Fill(New DataTable("dtLeaves"), "SELECT employeeid, leavedate, duration, iscompoff FROM leaves WHERE leavedate >= @p0 AND leavedate < @p1", FromDay, ToDay))
                ds.Tables.Add(Db.Fill(New DataTable("dtApprovals"), "SELECT employeeid, attendancedate, approvedduration, approvedovertime FROM attendanceregister WHERE attendancedate >= @p0 AND attendancedate < @p1", FromDay, ToDay))
                Dim Attendance As DataTable = ds.Tables.Add("dtAttendance")
                ' Every column is text, and CalculateAttendance writes each one by these exact
                ' names, so a column renamed here breaks it there.
                For Each Name As String In "EmployeeId EmployeeCode EmployeeName AttendanceDate Punches Shift InTime OutTime Duration Overtime ApprovedDuration ApprovedOverTime LateBy EarlyBy Present Absent Leave CompOff WeeklyOff Holiday".Split(" "c)
                    Attendance.Columns.Add(Name, GetType(String))
                Next
            Catch ex As Exception
                ' Tables added before the exception stay in ds.
                Err.Message = ex.Message
            End Try
        End Sub

        ' Fills one row of dtAttendance: the employee's day from the punches, the default shift and the company's rules.
        Public Shared Sub CalculateAttendance(ByVal dr As DataRow, ByVal AttendanceDate As Date, ByVal Company As Company, ByVal Employee As Employee, ByVal ds As DataSet, ByVal FromDate As String, ByVal ToDate As String)
            ' The time of day is dropped so that punches, approvals, holidays and leaves are
            ' matched on the calendar date.
            Dim Day As Date = AttendanceDate.Date
            Dim Punches As New List(Of Date)
            For Each Row As DataRow In ds.Tables("dtPunches").Rows
                ' Ids are compared as text, and every punch of the range is scanned on each call.
                If CStr(Row("employeeid")) = Employee.EmployeeId AndAlso CDate(Row("punchtime")).Date = Day Then Punches.Add(CDate(Row("punchtime")))
            Next

            ' Without a matching shift, HasShift stays False: Shift is "", no overtime is split
            ' off, and LateBy and EarlyBy stay 0. If several shifts share the code, the last one
            ' read wins.
            Dim ShiftStart, ShiftEnd As TimeSpan, HasShift As Boolean = False
            dr("Shift") = ""
            For Each Row As DataRow In ds.Tables("dtShifts").Rows
                If CStr(Row("code")) = Employee.DefaultShiftCode Then
                    ShiftStart = CType(Row("starttime"), TimeSpan)
                    ShiftEnd = CType(Row("endtime"), TimeSpan)
                    HasShift = True
                    dr("Shift") = Employee.DefaultShiftCode & " (" & ShiftStart.ToString("hh\:mm") & " - " & ShiftEnd.ToString("hh\:mm") & ")"
                End If
            Next

            ' Worked minutes: first to last punch, or each in/out pair when every punch counts.
            Dim Worked As Integer = 0
            ' A single punch gives no worked minutes.
            If Punches.Count > 1 Then
                If Employee.AllPunchConsideration = "True" Then
                    ' Punches pair as in/out by position: 09:00, 13:00, 14:00, 18:00 gives 240 +
                    ' 240 = 480. An odd last punch has no partner and is left out.
                    For Index As Integer = 0 To Punches.Count - 2 Step 2
                        Worked += CInt((Punches(Index + 1) - Punches(Index)).TotalMinutes)
                    Next
                Else
                    ' Only the first and last punch count, so 09:00 to 18:00 gives 540 with breaks
                    ' included.
                    Worked = CInt((Punches(Punches.Count - 1) - Punches(0)).TotalMinutes)
                End If
            End If
            Dim Duration As Integer = Worked, Overtime As Integer = 0
            ' Minutes past the shift length become overtime. A 09:00-18:00 shift is 540 minutes,
            ' so 600 worked gives Duration 540 and Overtime 60; otherwise Duration keeps every
            ' worked minute.
            If Employee.OverTimeApplicable = "True" AndAlso HasShift AndAlso Worked > (ShiftEnd - ShiftStart).TotalMinutes Then
                Duration = CInt((ShiftEnd - ShiftStart).TotalMinutes)
                Overtime = Worked - Duration
            End If

            Dim LateBy As Integer = 0, EarlyBy As Integer = 0
            If HasShift AndAlso Punches.Count > 0 Then
                ' These are the minutes from shift start to the first punch, and within the grace
                ' they count as 0. With start 09:00 and grace 15, a 09:20 punch gives 20 and a
                ' 09:10 punch gives 0; an early punch is negative and so also 0.
                LateBy = CInt((Punches(0).TimeOfDay - ShiftStart).TotalMinutes)
                If LateBy <= Company.GraceMinutes Then LateBy = 0
            End If
            If HasShift AndAlso Punches.Count > 1 Then
                ' These are the minutes from the last punch to shift end, measured only with two
                ' or more punches so that a lone punch is never read as leaving. The same grace
                ' applies.
                EarlyBy = CInt((ShiftEnd - Punches(Punches.Count - 1).TimeOfDay).TotalMinutes)
                If EarlyBy <= Company.GraceMinutes Then EarlyBy = 0
            End If

            Dim ApprovedDuration As String = "", ApprovedOverTime As String = ""
            For Each Row As DataRow In ds.Tables("dtApprovals").Rows
                If CStr(Row("employeeid")) = Employee.EmployeeId AndAlso CDate(Row("attendancedate")) = Day Then
                    ' If several approvals match, the last one read wins. A NULL column reads as
                    ' "", the same as no approval.
                    ApprovedDuration = Row("approvedduration").ToString()
                    ApprovedOverTime = Row("approvedovertime").ToString()
                End If
            Next

            ' The second weekly off falls only on the weeks of the month that WeeklyOffDays names ("" = every week).
            Dim DayName As String = Day.DayOfWeek.ToString()
            ' Week of the month by day: days 1-7 are week 1, 8-14 week 2, and 29-31 week 5. Day 15
            ' gives 14 \ 7 + 1 = 3.
            Dim Week As String = CStr((Day.Day - 1) \ 7 + 1)
            ' DayOfWeek names are English ("Saturday"), so the employee's off days must match them
            ' exactly. WeeklyOffDays "2, 4" loses its spaces and splits to "2" and "4", which
            ' makes WeeklyOff2 apply on the second and fourth such day.
            Dim WeeklyOff As Boolean = DayName = Employee.WeeklyOff1 OrElse
                (DayName = Employee.WeeklyOff2 AndAlso (Employee.WeeklyOffDays = "" OrElse Array.IndexOf(Employee.WeeklyOffDays.Replace(" ", "").Split(","c), Week) >= 0))
            Dim Holiday As Boolean = False
            For Each Row As DataRow In ds.Tables("dtHolidays").Rows
                ' Any matching row sets the flag, so a company-wide holiday and a local holiday on
                ' the same day still count once.
                If CDate(Row("holidaydate")) = Day AndAlso (IsDBNull(Row("locationid")) OrElse CStr(Row("locationid")) = Employee.AttendanceLocationId) Then Holiday = True
            Next
            Dim Leave As Double = 0, CompOff As Double = 0
            For Each Row As DataRow In ds.Tables("dtLeaves").Rows
                If CStr(Row("employeeid")) = Employee.EmployeeId AndAlso CDate(Row("leavedate")) = Day Then
                    ' Durations add up per kind, so two half-day leaves give Leave 1.
                    If CBool(Row("iscompoff")) Then CompOff += CDbl(Row("duration")) Else Leave += CDbl(Row("duration"))
                End If
            Next

            ' An approved duration stands in place of the punched one.
            Dim Effective As Integer = If(ApprovedDuration <> "", CInt(ApprovedDuration), Duration)
            Dim Present As Double = 0
            ' With FullDayMinutes 480 and HalfDayMinutes 240, 500 minutes gives 1, 300 gives 0.5
            ' and 200 gives 0. Zero or negative minutes never count as present.
            If Effective > 0 AndAlso Effective >= Company.FullDayMinutes Then
                Present = 1
            ElseIf Effective > 0 AndAlso Effective >= Company.HalfDayMinutes Then
                Present = 0.5
            End If
            ' Weekly offs and holidays are never absent. Otherwise absence is what present, leave
            ' and comp-off leave of the day, floored at 0: present 0.5 with leave 0.5 gives 0, and
            ' no punches with comp-off 0.5 gives 0.5.
            Dim Absent As Double = If(WeeklyOff OrElse Holiday, 0, Math.Max(0, 1 - Present - Leave - CompOff))

            dr("EmployeeId") = Employee.EmployeeId
            dr("EmployeeCode") = Employee.EmployeeCode
            dr("EmployeeName") = Employee.EmployeeName
            ' Invariant formats keep the text the same whatever the server's culture, so 0.5 never
            ' becomes 0,5.
            dr("AttendanceDate") = Day.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            dr("Punches") = String.Join(", ", Punches.ConvertAll(Function(Punch) Punch.ToString("HH:mm", CultureInfo.InvariantCulture)))
            dr("InTime") = If(Punches.Count > 0, Punches(0).ToString("HH:mm", CultureInfo.InvariantCulture), "")
            dr("OutTime") = If(Punches.Count > 1, Punches(Punches.Count - 1).ToString("HH:mm", CultureInfo.InvariantCulture), "")
            ' This writes the punched (or shift-capped) minutes, not the approved ones, which go
            ' in their own column.
            dr("Duration") = CStr(Duration)
            dr("Overtime") = CStr(Overtime)
            dr("ApprovedDuration") = ApprovedDuration
            dr("ApprovedOverTime") = ApprovedOverTime
            dr("LateBy") = CStr(LateBy)
            dr("EarlyBy") = CStr(EarlyBy)
            dr("Present") = Present.ToString(CultureInfo.InvariantCulture)
            dr("Absent") = Absent.ToString(CultureInfo.InvariantCulture)
            dr("Leave") = Leave.ToString(CultureInfo.InvariantCulture)
            dr("CompOff") = CompOff.ToString(CultureInfo.InvariantCulture)
            dr("WeeklyOff") = If(WeeklyOff, "1", "0")
            dr("Holiday") = If(Holiday, "1", "0")
        End Sub

        ' Records the approved duration and overtime (minutes; "" = none) of an employee's day.
        Public Shared Sub UpdateAttendanceRegister(ByVal AttendanceDate As String, ByVal EmployeeId As String, ByVal ApprovedDuration As String, ByVal ApprovedOverTime As String, ByVal Err As ErrorObj)
            Try
                ' There is one row per employee and date, so a second call replaces both approved
                ' values. An empty value saves NULL, and text that is not a number throws before
                ' the query and only sets Err.Message.
                Db.Execute("INSERT INTO attendanceregister (employeeid, attendancedate, approvedduration, approvedovertime) VALUES (@p0, @p1, @p2, @p3) " &
                           "ON CONFLICT (employeeid, attendancedate) DO UPDATE SET approvedduration = EXCLUDED.approvedduration, approvedovertime = EXCLUDED.approvedovertime",
                           CInt(EmployeeId), CDate(AttendanceDate), Db.Nullable(ApprovedDuration), Db.Nullable(ApprovedOverTime))
            Catch ex As Exception
                Err.Message = ex.Message
            End Try
        End Sub
    End Class
End Namespace
