' Subclasses the standard Repeater without adding or overriding any member.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class MyRepeater
    Inherits System.Web.UI.WebControls.Repeater
End Class
