Namespace ASP

    ''' <summary>
    ''' The application class: records the last unhandled error for the error page.
    ''' </summary>
    Public Class global_asax
        Inherits System.Web.HttpApplication

        Protected Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
            Dim lastError As Exception = Server.GetLastError().GetBaseException()
            Application("ErrorCode") = lastError.Message
            Application("stacktrace") = lastError.StackTrace
            Response.Redirect("/error/generalerror.aspx")
        End Sub

    End Class

End Namespace
