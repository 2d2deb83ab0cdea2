''' <summary>
''' Exercises the leave-types page of the site. An admin adds, edits and deletes a type through grid
''' postbacks. Users without the matching permissions see no edit or delete links, have their posted
''' commands refused, or are redirected, and each test works on its own type made under a Unique
''' code.
''' </summary>
Public Class LeaveTypesTests
    Private Const Page As String = "/Attendance/LeaveTypes.aspx"

    <Fact>
    Public Sub AddEditAndDeleteALeaveType()
        Dim Admin As Site = Site.SignIn("admin")
        Dim Code As String = Unique("T")
        ' Hdn_Id=0 makes the Update command add a row; an existing id edits that row instead.
        Dim Answer As Answer = Admin.Submit(Page, "Dg_List", "Update", "Hdn_Id=0", "txt_Code=" & Code, "txt_Name=Test Leave", "txt_YearlyLimit=7.5")
        Assert.Contains("Leave Type Added Successfully.", Answer.Body)
        Assert.Contains("<td>" & Code & "</td><td>Test Leave</td><td>7.5</td>", Answer.Body)

        ' The id is read from the database because the page shows only code, name and limit.
        Dim Id As String = CStr(Scalar("SELECT id FROM leavetypes WHERE code = @p0", Code))
        Answer = Admin.Submit(Page, "Dg_List", "Update", "Hdn_Id=" & Id, "txt_Code=" & Code, "txt_Name=Renamed", "txt_YearlyLimit=3")
        Assert.Contains("Leave Type Updated Successfully.", Answer.Body)
        Assert.Contains("<td>" & Code & "</td><td>Renamed</td><td>3</td>", Answer.Body)

        ' Deleting needs only the row's id.
        Answer = Admin.Submit(Page, "Dg_List", "Delete", "Hdn_Id=" & Id)
        Assert.Contains("Leave Type Deleted Successfully.", Answer.Body)
        Assert.DoesNotContain("<td>" & Code & "</td>", Answer.Body)
    End Sub

    <Fact>
    Public Sub EditAndDeleteNeedTheirPermissions()
        Dim Id As Integer = CInt(Scalar("INSERT INTO leavetypes (code, name) VALUES (@p0, 'Any') RETURNING id", Unique("T")))
        Dim Viewer As Site = Site.SignIn(AddUser("ViewLeaveTypes"))
        Dim Body As String = Viewer.Open(Page).Body
        Assert.Contains("<table id=""Dg_List""", Body)
        Assert.DoesNotContain(">Edit</a>", Body)
        Assert.DoesNotContain(">Delete</a>", Body)
        ' Both postbacks are refused even though no link was offered, and the name stays Any.
        Assert.Contains("No Permission.", Viewer.Submit(Page, "Dg_List", "Delete", "Hdn_Id=" & Id).Body)
        Assert.Contains("No Permission.", Viewer.Submit(Page, "Dg_List", "Update", "Hdn_Id=" & Id, "txt_Code=X", "txt_Name=Renamed").Body)
        Assert.Equal("Any", Scalar("SELECT name FROM leavetypes WHERE id = @p0", Id))
        ' The admin is offered Delete for the same row, so its absence above comes from
        ' permissions.
        Assert.Contains(">Delete</a>", Site.SignIn("admin").Open(Page).Body)
    End Sub

    <Fact>
    Public Sub PagesRedirectWhenNotSignedInOrNotPermitted()
        ' A browser that never signed in goes to LogOut.aspx; Follow False keeps that first
        ' redirect.
        Assert.EndsWith("/LogOut.aspx", New Site().Open(Page, False).Location)
        Assert.EndsWith("/UserPermissions.aspx", Site.SignIn(AddUser("")).Open(Page, False).Location)
    End Sub

    <Fact>
    Public Sub EmployeePhotoAndOtherDetailsOpen()
        ' Both pages answer 200 without any sign-in.
        Assert.Equal(200, New Site().Open("/Attendance/EmployeePhoto.aspx").Status)
        Assert.Equal(200, New Site().Open("/Attendance/EmployeeOtherDetails.aspx").Status)
    End Sub
End Class
