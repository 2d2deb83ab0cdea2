Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls


Imports eBioServerLibrary

Partial Public Class Attendance_AttendanceRegister
    Inherits System.Web.UI.Page


#Region "PageLoad"
    ''' <summary>
    ''' Processing runs in a fixed order: the session check, then CheckPermission, then an early
    ''' exit when hidSourceID was posted with a value. On the first request the filters are filled
    ''' from the query string or from today's date. Every request that gets this far ends by
    ''' rebuilding the grid in PopulateDatagrid.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The user is sent to LogOut.aspx unless both the session token and the cookie token exist
        ' and their strings are exactly equal.
        If Not Session("AuthToken") Is Nothing AndAlso Not Request.Cookies("AuthToken") Is Nothing Then
            If Not Session("AuthToken").ToString().Equals(Request.Cookies("AuthToken").Value) Then
                Response.Redirect("~/LogOut.aspx")
            End If
        Else
            Response.Redirect("~/LogOut.aspx")

        End If
        CheckPermission()
        Try
            ' When the hidden field hidSourceID is posted with a non-empty value, the load stops
            ' here, so the grid is not rebuilt for that request. Any exception raised while
            ' reading the form is swallowed, and the load then continues.
            If Request.Form(hidSourceID.UniqueID) <> "" Then
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        If Not IsPostBack Then

            Dim CurrentYear As Integer
            Dim CurrentMonth As String
            Dim CurrentDay As String

            Dim objErrObj As New eBioServerLibrary.Data.Common.ErrorObj()


            'bind All Locations to Dropdown

            'load locations based on the "Location Filter" for the Logged user
            Dim dtLocations As New DataTable
            ' The list holds only locations allowed by the logged user's Location filter and
            ' UserId, sorted by the " asc" argument.
            eBioServerLibrary.Manage.LocationManagement.GetLocationsByUserId(dtLocations, CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User).Location, CStr(CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User).UserId), objErrObj, " asc")

            ' The "-- All Locations --" row with Id "0" is added after the lookup, so it sits last
            ' in the table. It is added even when the lookup fails, but it is only bound when
            ' there is no error.
            Dim row As DataRow = dtLocations.NewRow
            row("Id") = "0"
            row("Code") = "-- All Locations --"
            dtLocations.Rows.Add(row)

            If Not objErrObj.Message = "" Then
            Else
                'bind Values to To dropdownlist
                drpLocation.DataTextField = "Code"
                drpLocation.DataValueField = "Id"
                drpLocation.DataSource = dtLocations
                drpLocation.DataBind()
            End If


            ' A Location value in the query string, as built by btlReset_Click, takes priority;
            ' otherwise "0" selects the All Locations row.
            If Not Request.QueryString("Location") Is Nothing Then
                drpLocation.SelectedValue = Request.QueryString("Location")
            Else
                drpLocation.SelectedValue = "0"
            End If


            CurrentYear = Now().Year

            ' Month and day are zero-padded so that the built values always have two digits, for
            ' example 5 becomes "05".
            CurrentMonth = CStr(Now().Month)
            If Now.Month < 10 Then
                CurrentMonth = "0" & CurrentMonth
            End If


            CurrentDay = CStr(Now().Day)
            If Now.Day < 10 Then
                CurrentDay = "0" & CurrentDay
            End If

            ' The year list is a fixed six-year window, from three years before the current year
            ' to two years after it.
            ddlYears.Items.Add(New ListItem(CStr(CurrentYear - 3), CStr(CurrentYear - 3)))
            ddlYears.Items.Add(New ListItem(CStr(CurrentYear - 2), CStr(CurrentYear - 2)))
            ddlYears.Items.Add(New ListItem(CStr(CurrentYear - 1), CStr(CurrentYear - 1)))
            ddlYears.Items.Add(New ListItem(CStr(CurrentYear), CStr(CurrentYear)))
            ddlYears.Items.Add(New ListItem(CStr(CurrentYear + 1), CStr(CurrentYear + 1)))
            ddlYears.Items.Add(New ListItem(CStr(CurrentYear + 2), CStr(CurrentYear + 2)))

            ' Values in the query string override today's date. CInt fails on a Year value that is
            ' not numeric.
            If Not Request.QueryString("Year") Is Nothing Then
                CurrentYear = CInt(Request.QueryString("Year"))
            End If
            If Not Request.QueryString("Month") Is Nothing Then
                CurrentMonth = Request.QueryString("Month")
            End If

            If Not Request.QueryString("Day") Is Nothing Then
                CurrentDay = Request.QueryString("Day")
            End If


            ddlYears.SelectedValue = CStr(CurrentYear)
            ddlMonths.SelectedValue = CurrentMonth
            ddlDays.SelectedValue = CurrentDay
        End If
        ' This also runs on postbacks, so the grid always reflects the current dropdown
        ' selections.
        PopulateDatagrid()



    End Sub


    ''' <summary>
    ''' A user without ViewAttendanceRegister is redirected away. Without EditAttendanceRegister,
    ''' the first column headed "Edit" is hidden. The loop after that blanks the text of every
    ''' "Edit" and "Delete" header. The hiding loop must run first, because it finds the column by
    ''' its header text.
    ''' </summary>
    Public Sub CheckPermission()

        If Not CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User).PermissionList.Contains("ViewAttendanceRegister") Then
            Response.Redirect("~/UserPermissions.aspx")
        Else
            Dim i As Integer = 0

            If Not CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User).PermissionList.Contains("EditAttendanceRegister") Then
                For i = 0 To Dg_Employee.Columns.Count - 1

                    If Dg_Employee.Columns.Item(i).HeaderText = "Edit" Then
                        Dg_Employee.Columns.Item(i).HeaderText = ""
                        Dg_Employee.Columns.Item(i).Visible = False
                        Exit For
                    End If
                Next


            End If


            For i = 0 To Dg_Employee.Columns.Count - 1

                ' This loop also blanks headers of columns that stay visible, so those columns
                ' show no header text.
                If Dg_Employee.Columns.Item(i).HeaderText = "Delete" Or Dg_Employee.Columns.Item(i).HeaderText = "Edit" Then
                    Dg_Employee.Columns.Item(i).HeaderText = ""

                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Both the from and to strings are built from the same dropdowns, so the range is always a
    ''' single day. If the combination is not a real date, such as day 30 in February, IsDate is
    ''' false and the method returns without binding the grid.
    ''' </summary>
    Private Sub PopulateDatagrid()


        Dim objErrObj As New eBioServerLibrary.Data.Common.ErrorObj()

        Dim AttendanceFromDate As DateTime = Now
        Dim StrAttendanceFromDate As String
        Dim StrAttendanceToDate As String
        Dim objCompany As eBioServerLibrary.Data.Master.Company
        objCompany = New eBioServerLibrary.Data.Master.Company()

        Dim ds As New DataSet

        Dim dtEmployee As DataTable
        Dim dtAttendance As DataTable

        StrAttendanceFromDate = ddlYears.SelectedValue & "-" & ddlMonths.SelectedValue & "-" & ddlDays.SelectedValue
        StrAttendanceToDate = ddlYears.SelectedValue & "-" & ddlMonths.SelectedValue & "-" & ddlDays.SelectedValue
        If Not IsDate(StrAttendanceFromDate) Then Exit Sub



        ' The dataset is expected to contain the tables dtEmployees and dtAttendance for the
        ' selected location, limited to the logged user's locations. Its error is reported through
        ' objErrObj.
        eBioServerLibrary.Manage.AttendanceManagement.GetAttendanceDataSet(objCompany, ds, drpLocation.SelectedValue, CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User).Location, CStr(CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User).UserId), "", StrAttendanceFromDate, StrAttendanceToDate, objErrObj, " asc")
        dtEmployee = ds.Tables("dtEmployees")
        dtAttendance = ds.Tables("dtAttendance")
        Dim objEmployee As eBioServerLibrary.Data.Master.Employee

        ' One Employee object is reused for every row, and each field is reassigned on every pass.
        ' The first five fields go through CStr directly, so a DBNull in those columns would
        ' throw.
        objEmployee = New eBioServerLibrary.Data.Master.Employee()

        Dim i As Integer
        For i = 0 To dtEmployee.Rows.Count - 1
            objEmployee.EmployeeId = CStr(dtEmployee.Rows(i)("EmployeeId"))
            objEmployee.EmployeeCode = CStr(dtEmployee.Rows(i)("EmployeeCode"))
            objEmployee.EmployeeName = CStr(dtEmployee.Rows(i)("EmployeeName"))
            objEmployee.AttendanceLocationId = CStr(dtEmployee.Rows(i)("AttendanceLocationId"))
            objEmployee.AttendanceLocation = CStr(dtEmployee.Rows(i)("AttendanceLocation"))

            ' Nullable columns are mapped to an empty string before conversion.
            objEmployee.Department = CStr(IIf(IsDBNull(dtEmployee.Rows(i)("Department")), "", dtEmployee.Rows(i)("Department")))
            objEmployee.Designation = CStr(IIf(IsDBNull(dtEmployee.Rows(i)("Designation")), "", dtEmployee.Rows(i)("Designation")))
            objEmployee.DefaultShiftCode = CStr(IIf(IsDBNull(dtEmployee.Rows(i)("DefaultShiftCode")), "", dtEmployee.Rows(i)("DefaultShiftCode")))


            objEmployee.WeeklyOff1 = CStr(IIf(IsDBNull(dtEmployee.Rows(i)("WeeklyOff1")), "", dtEmployee.Rows(i)("WeeklyOff1")))
            objEmployee.WeeklyOff2 = CStr(IIf(IsDBNull(dtEmployee.Rows(i)("WeeklyOff2")), "", dtEmployee.Rows(i)("WeeklyOff2")))

            objEmployee.WeeklyOffDays = CStr(IIf(IsDBNull(dtEmployee.Rows(i)("WeeklyOffDays")), "", dtEmployee.Rows(i)("WeeklyOffDays")))
            objEmployee.AllPunchConsideration = CStr(IIf(IsDBNull(dtEmployee.Rows(i)("AllPunchConsideration")), "", dtEmployee.Rows(i)("AllPunchConsideration")))
            objEmployee.OverTimeApplicable = CStr(IIf(IsDBNull(dtEmployee.Rows(i)("OverTimeApplicable")), "", dtEmployee.Rows(i)("OverTimeApplicable")))


            ' The loop adds one attendance row per day from the start date to the end date,
            ' inclusive. Because both dates are equal, each employee gets exactly one row. The
            ' start string is passed as both range arguments to CalculateAttendance.
            AttendanceFromDate = CDate(StrAttendanceFromDate)
            While (DateTime.Compare(AttendanceFromDate, CDate(StrAttendanceToDate)) <= 0)

                Dim dr As DataRow
                dr = dtAttendance.NewRow()
                eBioServerLibrary.Manage.AttendanceManagement.CalculateAttendance(dr, AttendanceFromDate, objCompany, objEmployee, ds, StrAttendanceFromDate, StrAttendanceFromDate)
                dtAttendance.Rows.Add(dr)
                AttendanceFromDate = AttendanceFromDate.AddDays(1)
            End While

        Next

        ' The grid is bound only when GetAttendanceDataSet left no error message.
        If Not objErrObj.Message = "" Then
        Else
            Dg_Employee.DataSource = dtAttendance
            Dg_Employee.DataBind()
        End If

    End Sub

    ''' <summary>
    ''' The grid's insert event is routed to the shared add-or-update logic.
    ''' </summary>
    Public Sub InsertRecord(ByVal sender As Object, ByVal e As Obout.Grid.GridRecordEventArgs)
        AddOrUpdateEmployeeDetails(e)

    End Sub
    ''' <summary>
    ''' The employee comes from the hidden field Hdn_EmployeeId, not from the grid record. The date
    ''' comes from the dropdowns, and the approved values come from the text boxes. The outcome is
    ''' returned to the grid through e.Record("Error"), for failures and for success alike.
    ''' </summary>
    Public Sub AddOrUpdateEmployeeDetails(ByVal e As Obout.Grid.GridRecordEventArgs)

        Dim objErrObj As New eBioServerLibrary.Data.Common.ErrorObj()

        Dim EmployeeId As String

        EmployeeId = Hdn_EmployeeId.Value

        Dim Msg As String

        Msg = "Updated"

        ' Edit permission and location membership are checked again here, so hiding the Edit
        ' column is not the only check before an update.
        If Not CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User).PermissionList.Contains("EditAttendanceRegister") OrElse Not eBioServerLibrary.Manage.EmployeeManagement.IsEmployeeInLocations(EmployeeId, CType(Session("LoginUser"), eBioServerLibrary.Data.Admin.User).Location) Then
            e.Record("Error") = "No Permission."
            Exit Sub
        End If
        ' Msg is always "Updated" at this point, so the success text always reads "Attendance
        ' Register Updated Successfully.".
        eBioServerLibrary.Manage.AttendanceManagement.UpdateAttendanceRegister(ddlYears.SelectedValue & "-" & ddlMonths.SelectedValue & "-" & ddlDays.SelectedValue, EmployeeId, txt_ApprovedDuration.Text, txt_ApprovedOverTime.Text, objErrObj)
        If Not objErrObj.Message = "" Then
            e.Record("Error") = objErrObj.Message
        Else
            e.Record("Error") = "Attendance Register " & Msg & " Successfully."
        End If

    End Sub

    ''' <summary>
    ''' The selected date is validated, and the filters are then encoded into a URL for
    ''' LoadingPage.aspx. The page later reloads with these values in its query string.
    ''' </summary>
    Protected Sub btlReset_Click(sender As Object, e As EventArgs) Handles btlReset.Click

        Dim url As String
        Dim CurrentDate As Date

        Try


            ' An impossible date shows "Invalid Attendance Date" and the user stays on the page.
            CurrentDate = CDate(ddlYears.SelectedValue & "-" & ddlMonths.SelectedValue & "-" & ddlDays.SelectedValue)
        Catch ex As Exception
            lblError.Text = "Invalid Attendance Date"
            Exit Sub
        End Try

        url = "AttendanceRegister.aspx?Location=" & drpLocation.SelectedValue & "&Year=" & ddlYears.SelectedValue & "&Month=" & ddlMonths.SelectedValue & "&Day=" & ddlDays.SelectedValue
        ' The characters ?, & and = are replaced by {, } and [, so the inner URL is not read as
        ' part of LoadingPage's own query string. For example,
        ' "AttendanceRegister.aspx?Location=0&Year=…" becomes
        ' "AttendanceRegister.aspx{Location[0}Year[…".
        url = url.Replace("?", "{")
        url = url.Replace("&", "}")
        url = url.Replace("=", "[")

        Response.Redirect("LoadingPage.aspx?Page=" & url)

    End Sub
#End Region

End Class
