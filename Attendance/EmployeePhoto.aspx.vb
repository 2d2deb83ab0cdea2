Partial Class Attendance_EmployeePhoto
    Inherits System.Web.UI.Page

End Class
