''' <summary>
''' Header user control class that adds no members of its own to UserControl.
''' </summary>
Public Class header
    Inherits System.Web.UI.UserControl
End Class
