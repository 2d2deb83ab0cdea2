Namespace Data.Master
    ''' <summary>
    ''' Type is matched against 'Earning' and 'Deduction' when a payslip's gross and net are summed.
    ''' SortOrder is text that must parse as a whole number when saved.
    ''' </summary>
    Public Class PayComponent
        Public Property Id As Integer
        Public Property Name As String
        Public Property Type As String
        Public Property SortOrder As String
    End Class

    ''' <summary>
    ''' Id 0 makes AddUpdateLeaveType insert a new row, and an empty YearlyLimit is saved as NULL.
    ''' </summary>
    Public Class LeaveType
        Public Property Id As Integer
        Public Property Code As String
        Public Property Name As String
        Public Property YearlyLimit As String
    End Class

    Public Class EmployeeLeaveLimit
        Public Property Id As String
        Public Property EmployeeId As String
        Public Property LeaveTypeId As String
        Public Property AllowedLimit As String
        Public Property Year As String
    End Class

    ''' <summary>
    ''' AllPunchConsideration and OverTimeApplicable switch on only when they are exactly "True".
    ''' WeeklyOff1 and WeeklyOff2 are compared with English day names such as "Sunday", and
    ''' WeeklyOffDays with week-of-month numbers such as "2,4".
    ''' </summary>
    Public Class Employee
        Public Property EmployeeId As String
        Public Property EmployeeCode As String
        Public Property EmployeeName As String
        Public Property AttendanceLocationId As String
        Public Property AttendanceLocation As String
        Public Property Department As String
        Public Property Designation As String
        Public Property DefaultShiftCode As String
        Public Property WeeklyOff1 As String
        Public Property WeeklyOff2 As String
        Public Property WeeklyOffDays As String
        Public Property AllPunchConsideration As String
        Public Property OverTimeApplicable As String
    End Class

    ' The attendance rules of the company, in minutes.
    Public Class Company
        Public Property GraceMinutes As Integer
        Public Property HalfDayMinutes As Integer
        Public Property FullDayMinutes As Integer
    End Class
End Namespace
