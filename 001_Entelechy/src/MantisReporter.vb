''' <summary>
''' Sends an unhandled exception to the bug tracker. ReportIssue answers "OK" when the report was taken, otherwise
''' the reason it was not.
''' </summary>
Public Class MantisReporter

    Private Const ReportURL As String = "http://bugs.example/bug_report.php"

    Public Shared Function ReportIssue(ByVal ex As Exception) As String
        Try
            Using wc As New Net.WebClient
                Dim Values As New Specialized.NameValueCollection
                Values.Add("project_id", "1")
                Values.Add("summary", ex.Message)
                Values.Add("description", ex.ToString)
                Values.Add("os", My.Computer.Info.OSFullName)
                Values.Add("os_build", My.Computer.Info.OSVersion)
                Values.Add("version", Version)
                wc.Headers.Add("User-Agent", My.Application.Info.ProductName & " " & Version)
                wc.UploadValues(ReportURL, Values)
            End Using
            Return "OK"
        Catch wex As Exception
            Return wex.Message
        End Try
    End Function

End Class
