''' <summary>
''' Sends an unhandled exception, or a comment, to the bug tracker. ReportIssue answers "OK" when the report was taken,
''' otherwise the reason it was not; SendComment answers with the tracker's reply.
''' </summary>
Public Class MantisReporter

    Private Const ReportURL As String = "http://bugs.example/bug_report.php"

    Public Shared Function ReportIssue(ByVal ex As Exception) As String
        Try
            Dim Info As New SystemInfo
            Post(ex.Message, ex.ToString, Info.OperatingSystem & vbCrLf & Info.Processor & Info.Memory & vbCrLf & Info.Drives & Info.Video & Info.Audio)
            Return "OK"
        Catch wex As Exception
            Return wex.Message
        End Try
    End Function

    Public Shared Function SendComment(ByVal Comment As String) As String
        Try
            Return Post("Comment", Comment, String.Empty)
        Catch wex As Exception
            Return wex.Message
        End Try
    End Function

    ''' <summary>Posts one report; throws when the tracker does not take it, else gives its answer.</summary>
    Private Shared Function Post(ByVal Summary As String, ByVal Description As String, ByVal AdditionalInfo As String) As String
        Using wc As New Net.WebClient
            Dim Values As New Specialized.NameValueCollection
            Values.Add("project_id", "1")
            Values.Add("summary", Summary)
            Values.Add("description", Description)
            Values.Add("additional_info", AdditionalInfo)
            Values.Add("os", My.Computer.Info.OSFullName)
            Values.Add("os_build", My.Computer.Info.OSVersion)
            Values.Add("version", Version)
            wc.Headers.Add("User-Agent", My.Application.Info.ProductName & " " & Version)
            Return Text.Encoding.UTF8.GetString(wc.UploadValues(ReportURL, Values))
        End Using
    End Function

End Class
