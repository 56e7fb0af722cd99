''' <summary>
''' Code-behind for a user control that adds no members or handlers of its own to UserControl.
''' </summary>
Public Class live_Footer
    Inherits System.Web.UI.UserControl

End Class
