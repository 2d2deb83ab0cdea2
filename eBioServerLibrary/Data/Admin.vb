Namespace Data.Admin
    ' The signed-in user: Location is the location filter (location ids, comma separated; "" = every location).
    Public Class User
        Public Property UserId As Integer
        Public Property Location As String = ""
        Public Property PermissionList As New List(Of String)
    End Class
End Namespace
