' On first load, logs an error stored in Application state under ErrorCode and stacktrace to the
' Windows event log and the debug log, then removes both keys so it is reported once. Missing SQL
' client drivers, and sessions lacking UserID or PaneWidth, are redirected elsewhere.
Imports System.Web
Imports System.Web.UI
Imports Passwordstate

Partial Public Class error_generalerror
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not Page.IsPostBack Then

            litHead.Text = Environment.NewLine & Common.ReturnCSSStyling()

            If Not (Application("ErrorCode") Is Nothing) Then

                ' Response.Redirect ends the request here, so a missing SQL client driver is
                ' cleared first and not logged.
                If Application("ErrorCode").ToString.Contains("SQLNCLI11") Then
                    Application.Remove("ErrorCode")
                    Application.Remove("stacktrace")
                    Response.Redirect("/help/sqlclient.aspx")
                End If

                ' A missing stacktrace entry concatenates as an empty string, so the message is
                ' still logged.
                Dim errorCode As String = Application("ErrorCode") & ", StackTrace = " & Application("stacktrace")
                Using EventLog As New System.Diagnostics.EventLog("Application")
                    EventLog.Source = "Application"
                    EventLog.WriteEntry("A Passwordstate Error Has Occurred with the following details: Error Code = " & errorCode, System.Diagnostics.EventLogEntryType.Error)
                End Using
                Common.AddDebugInfoDataNoRedirect("General Error", errorCode, "Error")

                ' InStr returns 0 when the text is absent, so when SQL Server is unreachable the
                ' session check is skipped and the page renders.
                If InStr(Application("ErrorCode").ToString, "SQL Server does not exist or access denied") = 0 Then
                    If Session("UserID") = "" Or Session("PaneWidth") = "" Then
                        Application.Remove("ErrorCode")
                        Application.Remove("stacktrace")
                        Response.Redirect("/sessionendprep.aspx")
                    End If
                End If

                ' The keys are cleared here too because Application state is shared by all
                ' sessions.
                Application.Remove("ErrorCode")
                Application.Remove("stacktrace")
                Server.ClearError()

            End If

        End If
    End Sub

End Class
