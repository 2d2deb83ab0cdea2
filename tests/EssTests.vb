Imports eBioServerLibrary.Utilities

Public Class EssTests
    ' An employee of a new location (no weekly offs) who can sign in to self-service.
    Private Shared Function AddEmployee(ByRef Id As Integer, ByVal ParamArray Punches() As String) As String
        Dim Shift As String = Nothing, Code As String = Unique("E")
        Id = AttendanceTests.AddEmployee(AttendanceTests.AddLocation(Shift), Shift, Code, False, False, Punches)
        ' Clearing both weekly offs makes every day without punches or leave a working day, which
        ' the dashboard's absent count relies on.
        Scalar("UPDATE employees SET weeklyoff1 = NULL, weeklyoff2 = NULL WHERE id = @p0", Id)
        ' RETURNING username hands the generated name to the caller for Site.SignIn.
        Return CStr(Scalar("INSERT INTO users (username, employeecode) VALUES (@p0, @p1) RETURNING username", Unique("ess"), Code))
    End Function

    <Fact>
    Public Sub DashboardShowsTheChosenMonthWithItsTotals()
        ' March of the previous year has wholly passed. Id is left unset here for AddEmployee to
        ' fill.
        Dim Year As Integer = Now.Year - 1, Id As Integer
        Dim User As String = AddEmployee(Id, Year & "-03-03 09:00", Year & "-03-03 18:00", Year & "-03-04 09:00", Year & "-03-04 17:00")
        Scalar("INSERT INTO leaves (employeeid, leavedate) VALUES (@p0, @p1::date)", Id, Year & "-03-05")
        Dim Employee As Site = Site.SignIn(User)
        ' The fields carry the Dashboard$ prefix because the form sits inside the Dashboard
        ' control of Main.aspx. BtnGo posts the chosen month and year.
        Dim Answer As Answer = Employee.Submit("/ess/Main.aspx?Page=Dashboard", "", "", "Dashboard$ddlMonths=03", "Dashboard$ddlYears=" & Year, "Dashboard$BtnGo=Go")
        Assert.Contains("Present: <b>2</b>", Answer.Body)
        ' Of March's 31 days, 2 have punches and 1 has leave: 31 - 2 - 1 = 28 absent.
        Assert.Contains("Absent: <b>28</b>", Answer.Body)
        Assert.Contains("Leave or Comp Off: <b>1</b>", Answer.Body)
        ' Only the 4th counts, since it ends at 17:00 before the 18:00 shift end; the 3rd keeps
        ' the full shift.
        Assert.Contains("Late or Early: <b>1</b>", Answer.Body)
        Assert.Contains("<td>04&nbsp;Mar&nbsp;" & Year & "</td><td>", Answer.Body)
        ' 09:00 to 17:00 is 480 minutes, and the day shows both the Present and the Late/Early
        ' badges.
        Assert.Contains("(09:00&minus;18:00)</td><td>09:00&minus;17:00</td><td>480&nbsp;MIns</td><td><span class='badge bg-primary'>Present</span><span class='badge bg-warning'>Late/Early</span></td>", Answer.Body)
        Assert.Contains("<td>31&nbsp;Mar&nbsp;" & Year & "</td>", Answer.Body)
        ' The list stops at the 31st without an April row.
        Assert.DoesNotContain("<td>01&nbsp;Apr", Answer.Body)
    End Sub

    <Fact>
    Public Sub PayslipDetailsShowTheNonZeroComponentsGrossAndNet()
        ' An employee with no punches still gives a user who can sign in; Id is filled before
        ' SignIn runs.
        Dim Id As Integer, Employee As Site = Site.SignIn(AddEmployee(Id))
        Dim Earning As String = Unique("E"), Deduction As String = Unique("D"), Zero As String = Unique("Z")
        Dim CycleId As Integer = CInt(Scalar("INSERT INTO paycycles (name, year) VALUES ('Mar 2025', 2025) RETURNING id"))
        Dim PayslipId As Integer = CInt(Scalar("INSERT INTO payslips (paycycleid, employeeid, grosssalary, netsalary) VALUES (@p0, @p1, 1000, 900) RETURNING id", CycleId, Id))
        ' One statement inserts three pay components and, through the ids and types the CTE
        ' returns, their payslip lines: 1000 for the earning with remark base, 100 for the
        ' deduction and 0 for the third.
        Scalar("WITH c AS (INSERT INTO paycomponents (name, type, sortorder) VALUES (@p1, 'Earning', 1), (@p2, 'Deduction', 2), (@p3, 'Zero', 3) RETURNING id, type) " &
               "INSERT INTO payslipcomponents SELECT @p0, id, 0, CASE type WHEN 'Earning' THEN 1000 WHEN 'Deduction' THEN 100 ELSE 0 END, CASE type WHEN 'Earning' THEN 'base' END FROM c",
               PayslipId, Earning, Deduction, Zero)
        Dim Page As String = "/ess/Main.aspx?Page=payslipsdetails&Id="
        Dim Query As String = "id=" & PayslipId & "&PayCycleId=" & CycleId & "&PayCycle=Mar 2025&sessionid="
        ' The encoded query carries this browser's session id, wrapped by Encode into the single
        ' Id parameter.
        Dim Mine As String = Page & URLEncodeDecode.Encode(Query & Employee.SessionId) & "&Year=2025"
        Dim Answer As Answer = Employee.Open(Mine)
        Assert.Contains("<h2>Payslip Mar&nbsp;2025</h2>", Answer.Body)
        Assert.Contains("<td style='text-align:left;'>" & Earning & " (base)</td><td>Earning</td><td>1000</td>", Answer.Body)
        Assert.Contains("<td style='text-align:left;'>" & Deduction & "</td><td>Deduction</td><td>100</td>", Answer.Body)
        ' The component whose value is 0 is left out of the payslip entirely.
        Assert.DoesNotContain(Zero, Answer.Body)
        Assert.Contains("Gross Salary</td><td></td><td>1000</td>", Answer.Body)
        Assert.Contains("Net Salary</td><td></td><td>900</td>", Answer.Body)

        ' BtnGo leads back to the payslip list for the year the link carried.
        Answer = Employee.Post(Mine, Answer.Body, "", "", False, "payslipsdetails$BtnGo=Payslips")
        Assert.EndsWith("/ess/Main.aspx?Page=payslips&Year=2025", Answer.Location)
        ' The same link with a session id that is not this browser's sends the employee to
        ' Default.aspx.
        Assert.EndsWith("/ess/Default.aspx", Employee.Open(Page & URLEncodeDecode.Encode(Query & "another") & "&Year=2025", False).Location)
    End Sub
End Class
