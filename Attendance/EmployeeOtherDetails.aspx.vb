Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.Adapters

Partial Class Attendance_EmployeeOtherDetails
    Inherits System.Web.UI.Page

End Class
