Imports eBioServerLibrary.Data.Common
Imports eBioServerLibrary.Data.Master

Namespace Manage
    Public Class CompanyManagement
        Public Shared Sub GetCompanyDetails(ByVal Company As Company, ByVal Err As ErrorObj)
            Try
                ' This reads the company row with the lowest id. With no row, Rows(0) throws and
                ' only Err.Message is set, which leaves the Company's minutes unchanged (zero on a
                ' new Company).
                Dim Row As DataRow = Db.Fill(New DataTable, "SELECT graceminutes, halfdayminutes, fulldayminutes FROM company ORDER BY id LIMIT 1").Rows(0)
                Company.GraceMinutes = CInt(Row("graceminutes"))
                Company.HalfDayMinutes = CInt(Row("halfdayminutes"))
                Company.FullDayMinutes = CInt(Row("fulldayminutes"))
            Catch ex As Exception
                Err.Message = ex.Message
            End Try
        End Sub
    End Class
End Namespace
