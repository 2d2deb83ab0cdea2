Imports eBioServerLibrary.Data.Common

Namespace Manage
    Public Class PayCycleManagement
        ' FinalTable: one row, a column per pay component id holding "final|remarks" (DBNull where the payslip has none, or a zero without remarks),
        ' with GrossSalary and NetSalary; OriginalTable: one row of the original values; Status: the pay cycle's status.
        Public Shared Sub GetPayslipDetailsbyId(ByVal PayslipId As String, ByVal PayCycleId As String, ByVal FinalTable As DataTable, ByVal OriginalTable As DataTable, ByRef Status As String, ByVal Err As ErrorObj)
            Try
                ' The left join keeps a row for every pay component, so both tables get a column
                ' for each. As examples, final is "1500|bonus" for 1500 with remarks "bonus",
                ' "0|adjusted" for a zero with remarks, and NULL for a zero without remarks or no
                ' row.
                Dim Values As DataTable = Db.Fill(New DataTable, "SELECT p.id, c.originalvalue, CASE WHEN c.finalvalue <> 0 OR c.remarks <> '' THEN c.finalvalue || '|' || COALESCE(c.remarks, '') END AS final FROM paycomponents p " &
                                                  "LEFT JOIN payslipcomponents c ON c.paycomponentid = p.id AND c.payslipid = @p0", CInt(PayslipId))
                ' This matches only when the payslip belongs to the pay cycle. With no match,
                ' Rows(0) below throws after the component columns were added, which leaves both
                ' tables with columns but no row.
                Dim Payslip As DataTable = Db.Fill(New DataTable, "SELECT s.grosssalary, s.netsalary, y.status FROM payslips s JOIN paycycles y ON y.id = s.paycycleid WHERE s.id = @p0 AND y.id = @p1", CInt(PayslipId), CInt(PayCycleId))
                Dim Finals As New List(Of Object), Originals As New List(Of Object)
                For Each Value As DataRow In Values.Rows
                    ' Columns are named by component id, so a table that already holds such a
                    ' column makes Add throw; pass empty tables.
                    FinalTable.Columns.Add(CStr(Value("id")), GetType(String))
                    OriginalTable.Columns.Add(CStr(Value("id")), GetType(String))
                    ' Values are added in column order, since Rows.Add places them by position.
                    Finals.Add(Value("final"))
                    Originals.Add(Value("originalvalue"))
                Next
                FinalTable.Columns.Add("GrossSalary", GetType(String))
                FinalTable.Columns.Add("NetSalary", GetType(String))
                ' Gross and net go last, after the component values, to match the two columns
                ' added just above.
                Finals.Add(Payslip.Rows(0)("grosssalary"))
                Finals.Add(Payslip.Rows(0)("netsalary"))
                FinalTable.Rows.Add(Finals.ToArray())
                OriginalTable.Rows.Add(Originals.ToArray())
                Status = CStr(Payslip.Rows(0)("status"))
            Catch ex As Exception
                Err.Message = ex.Message
            End Try
        End Sub

        ' Sets a component's final value and remarks, then the payslip's gross (the Earning finals) and net (gross less the Deduction finals).
        Public Shared Function UpdatePayslipComponent(ByVal PayslipId As String, ByVal ComponentId As String, ByVal FinalValue As Integer, ByVal Remarks As String) As String
            Try
                ' Both statements run in one command: the component is upserted, then gross and
                ' net are recomputed from all of this payslip's components. Earnings of 30000 and
                ' 5000 with a deduction of 2000 give gross 35000 and net 33000, and components of
                ' any other type count in neither.
                Db.Execute("INSERT INTO payslipcomponents (payslipid, paycomponentid, finalvalue, remarks) VALUES (@p0, @p1, @p2, @p3) " &
                           "ON CONFLICT (payslipid, paycomponentid) DO UPDATE SET finalvalue = EXCLUDED.finalvalue, remarks = EXCLUDED.remarks; " &
                           "UPDATE payslips s SET grosssalary = t.gross, netsalary = t.gross - t.deductions FROM (" &
                           "SELECT COALESCE(SUM(c.finalvalue) FILTER (WHERE p.type = 'Earning'), 0) AS gross, COALESCE(SUM(c.finalvalue) FILTER (WHERE p.type = 'Deduction'), 0) AS deductions " &
                           "FROM payslipcomponents c JOIN paycomponents p ON p.id = c.paycomponentid WHERE c.payslipid = @p0) t WHERE s.id = @p0",
                           CInt(PayslipId), CInt(ComponentId), FinalValue, Remarks)
                ' Unlike the other calls here, success returns the empty string and failure
                ' returns the exception message.
                Return ""
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function
    End Class
End Namespace
