Imports System.Web.UI.WebControls
Imports eBioServerLibrary.Data.Common
Imports eBioServerLibrary.Data.Master
Imports eBioServerLibrary.Manage

Public Class ess_Dashboard
    Inherits System.Web.UI.UserControl

    Protected WithEvents ddlMonths As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlYears As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents BtnGo As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ltlPresent As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents ltlAbsent As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents ltlLeaveOrCompOff As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents ltlLateOrEarly As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents ltlAttendanceSummarry As Global.System.Web.UI.WebControls.Literal

    ''' <summary>
    ''' On the first load only, fills the year list and selects the current month and year, then
    ''' draws the dashboard; postbacks keep the user's choice and redraw only through BtnGo_Click.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not IsPostBack Then

            Dim currentMonth As String
            Dim currentYear As Integer
            currentYear = Now.Year
            currentMonth = Now.Month
            ' Pads the month to two digits (3 becomes "03") so it can match a ddlMonths item
            ' value; SelectedValue throws if no item has that value.
            If Now.Month < 10 Then
                currentMonth = "0" + currentMonth
            End If
            ' The year list always offers exactly three years: the previous, the current and the
            ' next.
            ddlYears.Items.Add(New ListItem(currentYear - 1, currentYear - 1))
            ddlYears.Items.Add(New ListItem(currentYear, currentYear))
            ddlYears.Items.Add(New ListItem(currentYear + 1, currentYear + 1))
            ddlYears.SelectedValue = currentYear
            ddlMonths.SelectedValue = currentMonth
            DisplayDashBoard()

        End If
    End Sub
    ''' <summary>
    ''' Builds one table row per day of the chosen month into ltlAttendanceSummarry and totals the
    ''' present, absent, leave or comp-off, and late or early figures into the four summary
    ''' literals. Each day's figures come from AttendanceManagement.CalculateAttendance filling a
    ''' fresh row of the attendance table.
    ''' </summary>
    Public Sub DisplayDashBoard()
        Dim DtMonthlyAttendance As DataTable
        Dim dtEmployees As DataTable
        Dim CurrentDate As Date
        Dim ds As DataSet
        Dim present, absent, leaveOrCompOff, lateOrEarly As Double
        ' Cleared first because each day's row is appended with &=, so a redraw would otherwise
        ' stack onto the previous month.
        ltlAttendanceSummarry.Text = ""
        present = 0
        absent = 0
        leaveOrCompOff = 0
        lateOrEarly = 0
        Dim Employee As Employee
        Dim Company As Company
        Dim Err As New ErrorObj
        Company = New Company

        CompanyManagement.GetCompanyDetails(Company, Err)


        ' The start is built as text such as year + "-03-01" from the two lists, and the end is
        ' the first day of the following month, so the range is half-open.
        CurrentDate = ddlYears.SelectedValue + "-" + ddlMonths.SelectedValue + "-01"
        Dim CurrentDateTO As Date = CurrentDate.AddMonths(1)

        Err = New ErrorObj
        ds = New DataSet

        ' Loads the employee and attendance tables for the employee code held in session, with
        ' both bounds passed as invariant yyyy-MM-dd strings.
        AttendanceManagement.GetAttendanceDataSet(Company, ds, "0", "", "", CStr(Session("EmployeeCode")), CurrentDate.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture), CurrentDateTO.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture), Err, " asc")

        dtEmployees = ds.Tables.Item("dtEmployees")
        DtMonthlyAttendance = ds.Tables.Item("dtAttendance")
        Employee = New Employee

        ' Reads only the first employee row; if the employee table is empty this throws before
        ' anything is drawn.
        Employee.EmployeeId = dtEmployees.Rows(0)("EmployeeId")
        Employee.EmployeeCode = dtEmployees.Rows(0)("EmployeeCode")
        Employee.EmployeeName = dtEmployees.Rows(0)("EmployeeName")
        Employee.AttendanceLocationId = dtEmployees.Rows(0)("AttendanceLocationId")
        Employee.AttendanceLocation = dtEmployees.Rows(0)("AttendanceLocation")
        ' Optional columns that are DBNull become empty strings so the Employee properties never
        ' receive DBNull.
        Employee.Department = IIf(IsDBNull(dtEmployees.Rows(0)("Department")), "", dtEmployees.Rows(0)("Department"))
        Employee.Designation = IIf(IsDBNull(dtEmployees.Rows(0)("Designation")), "", dtEmployees.Rows(0)("Designation"))
        Employee.DefaultShiftCode = IIf(IsDBNull(dtEmployees.Rows(0)("DefaultShiftCode")), "", dtEmployees.Rows(0)("DefaultShiftCode"))
        Employee.WeeklyOff1 = IIf(IsDBNull(dtEmployees.Rows(0)("WeeklyOff1")), "", dtEmployees.Rows(0)("WeeklyOff1"))
        Employee.WeeklyOff2 = IIf(IsDBNull(dtEmployees.Rows(0)("WeeklyOff2")), "", dtEmployees.Rows(0)("WeeklyOff2"))
        Employee.WeeklyOffDays = IIf(IsDBNull(dtEmployees.Rows(0)("WeeklyOffDays")), "", dtEmployees.Rows(0)("WeeklyOffDays"))

        Employee.AllPunchConsideration = IIf(IsDBNull(dtEmployees.Rows(0)("AllPunchConsideration")), "", dtEmployees.Rows(0)("AllPunchConsideration"))
        Employee.OverTimeApplicable = IIf(IsDBNull(dtEmployees.Rows(0)("OverTimeApplicable")), "", dtEmployees.Rows(0)("OverTimeApplicable"))


        Dim DayDate As Date = CurrentDate
        ' Loops once per calendar day, from the first of the month up to but not including the
        ' first of the next month.
        While DayDate < CurrentDateTO
            Dim ImgPresent, ImgAbsent, ImgLeave, ImgLateOrEarly, ImgCompOff As String
            ImgPresent = "<span class='badge bg-primary'>Present</span>"
            ImgAbsent = "<span class='badge bg-danger'>Absent</span>"
            ImgLeave = "<span class='badge bg-info'>Leave</span>"
            ImgCompOff = "<span class='badge bg-info'>CompOff</span>"
            ImgLateOrEarly = "<span class='badge bg-warning'>Late/Early</span>"
            Dim ImgWly = "<span class='badge bg-secondary'>Weekly Off</span>"
            Dim ImgHly = "<span class='badge bg-secondary'>Holiday</span>"
            Dim dr As DataRow
            ' The new row is never added to the table; it only carries the values
            ' CalculateAttendance computes for this day.
            dr = DtMonthlyAttendance.NewRow

            AttendanceManagement.CalculateAttendance(dr, DayDate, Company, Employee, ds, CStr(CurrentDate), CStr(CurrentDate))
            ltlAttendanceSummarry.Text &= "<tr>"
            ' DayDate is midnight, so today counts as past. Future days keep their shift and punch
            ' cells but lose every badge and add nothing to the totals.
            If DayDate <= Now Then
                ' Each status value is compared with "0" and "0.5"; "0" hides the badge, "0.5"
                ' shows a half badge and adds 0.5, and any other value counts as a full day.
                If dr("Present") = "0" Then
                    ImgPresent = ""
                Else
                    If dr("Present") = "0.5" Then

                        ImgPresent = ImgPresent.Replace("Present", "½Present")
                        present = present + 0.5
                    Else
                        present = present + 1
                    End If
                End If
                If dr("Absent") = "0" Then
                    ImgAbsent = ""
                Else
                    If dr("Absent") = "0.5" Then

                        ImgAbsent = ImgAbsent.Replace("Absent", "½Absent")
                        absent = absent + 0.5
                    Else
                        absent = absent + 1
                    End If
                End If
                ' Late or early adds 1 per day whatever the minutes, and the badge stays when
                ' either value is non-zero.
                If dr("LateBy") = "0" And dr("EarlyBy") = "0" Then
                    ImgLateOrEarly = ""
                Else
                    lateOrEarly = lateOrEarly + 1
                End If
                If dr("Leave") = "0" Then
                    ImgLeave = ""

                Else
                    ' Leave and comp-off share one total, so a day with half leave and half
                    ' comp-off adds 1 to leaveOrCompOff.
                    If dr("Leave") = "0.5" Then
                        ImgLeave = ImgLeave.Replace("Leave", "½Leave")
                        leaveOrCompOff = leaveOrCompOff + 0.5
                    Else
                        leaveOrCompOff = leaveOrCompOff + 1
                    End If

                End If

                If dr("CompOff") = "0" Then
                    ImgCompOff = ""
                Else
                    If dr("CompOff") = "0.5" Then
                        ImgCompOff = ImgCompOff.Replace("CompOff", "½CompOff")
                        leaveOrCompOff += 0.5
                    Else
                        leaveOrCompOff += 1
                    End If

                End If

                ' Weekly off and holiday only show a badge; they do not change any total.
                If dr("WeeklyOff") = "0" Then
                    ImgWly = ""

                End If
                If dr("Holiday") = "0" Then
                    ImgHly = ""

                End If
            Else
                ImgPresent = ""
                ImgAbsent = ""
                ImgLeave = ""
                ImgCompOff = ""
                ImgLateOrEarly = ""
                ImgWly = ""
                ImgHly = ""

            End If
            ' Spaces become &nbsp; so the date stays on one line.
            ltlAttendanceSummarry.Text &= ("<td>" + DayDate.ToString("dd MMM yyyy") + "</td>").Replace(" ", "&nbsp;")
            ltlAttendanceSummarry.Text &= "<td>" + dr("Shift").ToString.Replace(" ", "").Replace("-", "&minus;") + "</td>"
            ltlAttendanceSummarry.Text &= "<td>" + dr("InTime").ToString + "&minus;" + dr("OutTime").ToString + "</td>"
            ' Shows duration plus overtime as a single number; both columns must convert to Double
            ' or this throws.
            ltlAttendanceSummarry.Text &= "<td>" + CStr(CDbl(dr("Duration")) + CDbl(dr("Overtime"))) + "&nbsp;MIns</td>"

            ' All badges still set are shown side by side, so a day can show several statuses.
            ltlAttendanceSummarry.Text &= "<td>" + ImgPresent + ImgAbsent + ImgLeave + ImgCompOff + ImgLateOrEarly + ImgWly + ImgHly + "</td>"


            ltlAttendanceSummarry.Text &= "</tr>"

            DayDate = DayDate.AddDays(1)
        End While


        ' Totals are written only after every day is processed.
        ltlPresent.Text = present
        ltlAbsent.Text = absent
        ltlLeaveOrCompOff.Text = leaveOrCompOff
        ltlLateOrEarly.Text = lateOrEarly

    End Sub

    Protected Sub BtnGo_Click(sender As Object, e As EventArgs) Handles BtnGo.Click
        DisplayDashBoard()
    End Sub
End Class
