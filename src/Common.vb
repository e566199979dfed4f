Namespace Passwordstate

    Public Module Common

        ''' <summary>
        ''' The styling markup that pages put into their head.
        ''' </summary>
        Public Function ReturnCSSStyling() As String
            Return "<style type=""text/css"">" & Environment.NewLine &
                "    body { margin: 0; font-family: Verdana, Arial, sans-serif; font-size: 12px; color: #333333; background-color: #ffffff; }" & Environment.NewLine &
                "</style>" & Environment.NewLine
        End Function

        ''' <summary>
        ''' Appends one entry (time, type, title, details) to the debug-info store,
        ''' App_Data/debuginfo.log, and stays on the current page.
        ''' </summary>
        Public Sub AddDebugInfoDataNoRedirect(ByVal title As String, ByVal details As String, ByVal type As String)
            Dim folder As String = HttpRuntime.AppDomainAppPath & "App_Data"
            Directory.CreateDirectory(folder)
            File.AppendAllText(Path.Combine(folder, "debuginfo.log"), Now.ToString("yyyy-MM-dd HH:mm:ss") & vbTab & type & vbTab & title & vbTab & details & Environment.NewLine)
        End Sub

    End Module

End Namespace
