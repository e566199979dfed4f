' Stand-in for Telerik UI for ASP.NET AJAX: just the three controls the error page builds, each on
' the ASP.NET control that does its work.

Public Class RadScriptManager
    Inherits System.Web.UI.ScriptManager
End Class

Public Class RadCodeBlock
    Inherits System.Web.UI.Control
End Class

Public Class RadAjaxPanel
    Inherits System.Web.UI.WebControls.Panel
End Class
