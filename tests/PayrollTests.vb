Imports eBioServerLibrary.Utilities

Public Class PayrollTests
    ''' <summary>
    ''' Every component made here has sort order 100, so one with a lower sort order lists above it.
    ''' The new id is returned.
    ''' </summary>
    Private Shared Function AddPayComponent(ByVal Name As String, ByVal Type As String) As Integer
        Return CInt(Scalar("INSERT INTO paycomponents (name, type, sortorder) VALUES (@p0, @p1, 100) RETURNING id", Name, Type))
    End Function

    <Fact>
    Public Sub AddUpdateAndDeletePayComponentsInSortOrder()
        Dim Admin As Site = Site.SignIn("admin")
        Dim Name As String = Unique("P"), Later As String = Unique("P")
        AddPayComponent(Later, "Earning")
        ' A sort order of -5 lies below 100, so the new component must come before Later in the
        ' list.
        Dim Answer As Answer = Admin.Submit("/Payroll/PayComponents.aspx", "Dg_List", "Update", "Hdn_Id=0", "txt_Name=" & Name, "drp_Type=Deduction", "txt_SortOrder=-5")
        Assert.Contains("Pay Component Added Successfully.", Answer.Body)
        Assert.Contains("<tr><td>" & Name & "</td><td>Deduction</td><td>-5</td>", Answer.Body)
        ' Comparing positions in the body checks the order, not just that both names appear.
        Assert.True(Answer.Body.IndexOf(Name) < Answer.Body.IndexOf(Later))

        Dim Id As String = CStr(Scalar("SELECT id FROM paycomponents WHERE name = @p0", Name))
        ' Same name and sort order; only the type changes from Deduction to Earning.
        Answer = Admin.Submit("/Payroll/PayComponents.aspx", "Dg_List", "Update", "Hdn_Id=" & Id, "txt_Name=" & Name, "drp_Type=Earning", "txt_SortOrder=-5")
        Assert.Contains("Pay Component Updated Successfully.", Answer.Body)
        Assert.Contains("<td>" & Name & "</td><td>Earning</td>", Answer.Body)

        Answer = Admin.Submit("/Payroll/PayComponents.aspx", "Dg_List", "Delete", "Hdn_Id=" & Id)
        Assert.Contains("Pay Component Deleted Successfully.", Answer.Body)
        ' After the delete, the name is gone from the whole body.
        Assert.DoesNotContain(Name, Answer.Body)
    End Sub

    <Fact>
    Public Sub AUserWithALocationFilterMayNotDeleteAndSeesOnlyWhatThePermissionsAllow()
        Dim Id As Integer = AddPayComponent(Unique("P"), "Earning")
        ' The location filter "1" is enough to block the delete, even though the permissions
        ' include DeletePayComponents.
        Dim Local As Site = Site.SignIn(AddUser("ViewPayComponents,DeletePayComponents", "1"))
        Dim Answer As Answer = Local.Submit("/Payroll/PayComponents.aspx", "Dg_List", "Delete", "Hdn_Id=" & Id)
        Assert.Contains("No Permission.", Answer.Body)
        ' The component still exists after the refusal.
        Assert.Equal(1L, Scalar("SELECT count(*) FROM paycomponents WHERE id = @p0", Id))
        Assert.DoesNotContain(">Edit</a>", Answer.Body)
        ' The Delete link is still rendered and Edit is not; the refusal only comes on posting.
        Assert.Contains(">Delete</a>", Answer.Body)
        ' Without DeletePayComponents or EditPayComponents the posted commands are refused as well.
        Dim Viewer As Site = Site.SignIn(AddUser("ViewPayComponents"))
        Assert.Contains("No Permission.", Viewer.Submit("/Payroll/PayComponents.aspx", "Dg_List", "Delete", "Hdn_Id=" & Id).Body)
        ' The update posts a new name and sort order 1. The check below shows sort order still at
        ' 100, so nothing was written.
        Assert.Contains("No Permission.", Viewer.Submit("/Payroll/PayComponents.aspx", "Dg_List", "Update", "Hdn_Id=" & Id, "txt_Name=Renamed", "txt_SortOrder=1").Body)
        Assert.Equal(1L, Scalar("SELECT count(*) FROM paycomponents WHERE id = @p0 AND sortorder = 100", Id))
    End Sub

    <Fact>
    Public Sub SalaryStructureComponentValues()
        Dim Name As String = Unique("P")
        Dim ComponentId As Integer = AddPayComponent(Name, "Earning")
        ' The structure has no values yet, so the component's value cell is empty.
        Dim StructureId As Integer = CInt(Scalar("INSERT INTO salarystructures (name, year) VALUES ('S', 2026) RETURNING id"))
        ' Location=7 and Year=2026 ride inside the encoded Id and come back in the Back redirect.
        Dim Page As String = "/Payroll/SalaryStructureComponents.aspx?Id=" & URLEncodeDecode.Encode("Id=" & StructureId & "&Location=7&Year=2026")
        Dim Admin As Site = Site.SignIn("admin")
        Assert.Contains("<td>" & Name & "</td><td>Earning</td><td></td>", Admin.Open(Page).Body)

        ' Hdn_Id here is the pay component's id, since the structure has no value row yet.
        Dim Answer As Answer = Admin.Submit(Page, "Dg_List", "Update", "Hdn_Id=" & ComponentId, "txt_Value=2500")
        Assert.Contains("Updated Successfully.", Answer.Body)
        Assert.Contains("<td>" & Name & "</td><td>Earning</td><td>2500</td>", Answer.Body)

        ' 12x is not a number: the page says so and keeps 2500.
        Answer = Admin.Submit(Page, "Dg_List", "Update", "Hdn_Id=" & ComponentId, "txt_Value=12x")
        Assert.Contains("Invalid Value.", Answer.Body)
        Assert.Contains("<td>2500</td>", Answer.Body)

        ' btnBack redirects to the structures list for the location and year taken from the
        ' encoded query.
        Answer = Admin.Post(Page, Admin.Open(Page).Body, "", "", False, "btnBack=Back")
        Assert.EndsWith("/Payroll/SalaryStructures.aspx?Location=7&Year=2026", Answer.Location)

        ' An update that fails (the structure is gone) says so, and a link without the structure's Id still opens.
        Scalar("DELETE FROM salarystructures WHERE id = @p0", StructureId)
        ' With the structure gone, the save breaks a foreign key, and the database's message
        ' reaches the page instead of a success message.
        Answer = Admin.Submit(Page, "Dg_List", "Update", "Hdn_Id=" & ComponentId, "txt_Value=100")
        Assert.DoesNotContain("Updated Successfully.", Answer.Body)
        Assert.Contains("foreign key", Answer.Body)
        ' An encoded query without Id still opens the page with status 200.
        Assert.Equal(200, Admin.Open("/Payroll/SalaryStructureComponents.aspx?Id=" & URLEncodeDecode.Encode("Location=7&Year=2026")).Status)
    End Sub

    Private Shared Function PayslipPage(ByRef PayslipId As Integer, ByRef CycleId As Integer, ByVal Earning As Integer, ByVal Deduction As Integer) As String
        CycleId = CInt(Scalar("INSERT INTO paycycles (name, year) VALUES ('Cycle', 2026) RETURNING id"))
        PayslipId = CInt(Scalar("INSERT INTO payslips (paycycleid, grosssalary, netsalary) VALUES (@p0, 1000, 900) RETURNING id", CycleId))
        Scalar("INSERT INTO payslipcomponents VALUES (@p0, @p1, 1000, 1000, 'base'), (@p0, @p2, 100, 100, NULL)", PayslipId, Earning, Deduction)
        ' Location=3 and PayCycleName travel inside the encoded Id, so the Back button can rebuild
        ' the payslips link.
        Return "/Payroll/PayslipComponents.aspx?Id=" & URLEncodeDecode.Encode("Id=" & PayslipId & "&PayCycleId=" & CycleId & "&Year=2026&Location=3&PayCycleName=Dec 2026")
    End Function

    <Fact>
    Public Sub PayslipComponentsEditRecomputesGrossAndNet()
        Dim Earning As String = Unique("E"), Deduction As String = Unique("D")
        Dim EarningId As Integer = AddPayComponent(Earning, "Earning"), DeductionId As Integer = AddPayComponent(Deduction, "Deduction")
        Dim PayslipId, CycleId As Integer
        Dim Page As String = PayslipPage(PayslipId, CycleId, EarningId, DeductionId)
        Dim Admin As Site = Site.SignIn("admin")
        Dim Body As String = Admin.Open(Page).Body
        Assert.Contains("<td>" & Earning & "</td><td>Earning</td><td>1000</td><td>1000</td><td>base</td>", Body)
        Assert.Contains("<td>" & Deduction & "</td><td>Deduction</td><td>100</td><td>100</td><td></td>", Body)

        ' Only the final value and the remark change; the original 100 stays beside them.
        Dim Answer As Answer = Admin.Submit(Page, "Dg_List", "Update", "Hdn_Id=" & DeductionId, "txt_FinalValue=150", "txt_remarks=loan")
        Assert.Contains("Updated Successfully.", Answer.Body)
        Assert.Contains("<td>" & Deduction & "</td><td>Deduction</td><td>100</td><td>150</td><td>loan</td>", Answer.Body)
        Admin.Submit(Page, "Dg_List", "Update", "Hdn_Id=" & EarningId, "txt_FinalValue=1200", "txt_remarks=raise")
        ' Gross becomes the earning's final 1200, and net is 1200 - 150 = 1050.
        Assert.Equal("1200|1050", Scalar("SELECT grosssalary || '|' || netsalary FROM payslips WHERE id = @p0", PayslipId))

        ' A malformed number is refused, and both totals stay as they were.
        Answer = Admin.Submit(Page, "Dg_List", "Update", "Hdn_Id=" & EarningId, "txt_FinalValue=1.2.3")
        Assert.Contains("Invalid Final Value.", Answer.Body)
        Assert.Equal("1200|1050", Scalar("SELECT grosssalary || '|' || netsalary FROM payslips WHERE id = @p0", PayslipId))

        Answer = Admin.Post(Page, Admin.Open(Page).Body, "", "", False, "btnBack=Back")
        ' The payslips link puts name, cycle id and year inside the encoded Id, with Location left
        ' outside it.
        Assert.EndsWith("/Payroll/Payslips.aspx?Id=" & URLEncodeDecode.Encode("Name=Dec 2026&Id=" & CycleId & "&Year=2026") & "&Location=3", Answer.Location)
        ' A payslip that is gone opens with no rows.
        Scalar("DELETE FROM payslips WHERE id = @p0", PayslipId)
        ' With the payslip deleted, the page still answers 200.
        Assert.Equal(200, Admin.Open(Page).Status)
    End Sub

    <Fact>
    Public Sub PayslipsOfAFrozenCycleOrWithoutEditPayslipsCannotBeEdited()
        Dim PayslipId, CycleId As Integer, EarningId As Integer = AddPayComponent(Unique("E"), "Earning")
        Dim Page As String = PayslipPage(PayslipId, CycleId, EarningId, AddPayComponent(Unique("D"), "Deduction"))
        ' The admin sees Edit while the cycle is still open.
        Assert.Contains(">Edit</a>", Site.SignIn("admin").Open(Page).Body)
        Dim Viewer As Site = Site.SignIn(AddUser("ViewPayComponents"))
        ' ViewPayComponents shows the page but offers no Edit link.
        Assert.DoesNotContain(">Edit</a>", Viewer.Open(Page).Body)
        Assert.Contains("No Permission.", Viewer.Submit(Page, "Dg_List", "Update", "Hdn_Id=" & EarningId, "txt_FinalValue=5").Body)
        ' A cycle whose status is Freezed takes editing away even from the admin.
        Scalar("UPDATE paycycles SET status = 'Freezed' WHERE id = @p0", CycleId)
        Assert.DoesNotContain(">Edit</a>", Site.SignIn("admin").Open(Page).Body)
        Assert.Contains("No Permission.", Site.SignIn("admin").Submit(Page, "Dg_List", "Update", "Hdn_Id=" & EarningId, "txt_FinalValue=5").Body)
        ' Neither refused edit changed the totals set by PayslipPage.
        Assert.Equal("1000|900", Scalar("SELECT grosssalary || '|' || netsalary FROM payslips WHERE id = @p0", PayslipId))
    End Sub
End Class
