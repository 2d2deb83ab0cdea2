Namespace Data.Common
    ' Carries the message of what went wrong in a Manage call; "" when all went well.
    Public Class ErrorObj
        Public Property Message As String = ""
    End Class
End Namespace
