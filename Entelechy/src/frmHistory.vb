''' <summary>
''' Profile ▸ History: the chat logs the program keeps (LogChat), one file a day in AppData\Logs\&lt;profile&gt;\yyyy-MM-dd.html.
''' The profile's days are listed, newest first; the chosen day's rows are shown as text, one line a row.
''' </summary>
Public Class frmHistory
    Inherits Form

    Public Sub New()
        InitializeComponent()
    End Sub

    Private ReadOnly Property LogDir As String
        Get
            Return AppData() & "\Logs"
        End Get
    End Property

    ''' <summary>Lists the profiles with logs and picks the one of the selected tab.</summary>
    Private Sub frmHistory_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If Not Me.Visible Then Exit Sub
        cmbProfile.Items.Clear()
        If IO.Directory.Exists(LogDir) Then
            cmbProfile.Items.AddRange(IO.Directory.GetDirectories(LogDir).Select(Function(d) CObj(IO.Path.GetFileName(d))).OrderBy(Function(d) d).ToArray)
        End If
        Dim Tab As TabPage = frmMain.tbsProfiles.SelectedTab
        Dim Current As String = If(Tab Is Nothing, String.Empty, DirectCast(Tab.Tag, BnetClient).Config.Account.ProfileName)
        If cmbProfile.Items.Contains(Current) Then
            cmbProfile.SelectedItem = Current
        ElseIf cmbProfile.Items.Count > 0 Then
            cmbProfile.SelectedIndex = 0
        Else
            lstDays.Items.Clear()
            txtLog.Text = "No chat logs yet: switch on LogChat in the profile's options."
        End If
    End Sub

    Private Sub cmbProfile_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbProfile.SelectedIndexChanged
        lstDays.Items.Clear()
        txtLog.Clear()
        Dim Files() As String = IO.Directory.GetFiles(LogDir & "\" & cmbProfile.SelectedItem, "*.html")
        lstDays.Items.AddRange(Files.Select(Function(f) CObj(IO.Path.GetFileNameWithoutExtension(f))).OrderByDescending(Function(d) d).ToArray)
        If lstDays.Items.Count > 0 Then lstDays.SelectedIndex = 0
    End Sub

    Private Sub lstDays_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstDays.SelectedIndexChanged
        If lstDays.SelectedItem Is Nothing Then Exit Sub
        Dim Html As String = IO.File.ReadAllText(LogDir & "\" & cmbProfile.SelectedItem & "\" & lstDays.SelectedItem & ".html")
        ' The log writes each row on a line of its own inside the chat table.
        Dim Start As Integer = Html.IndexOf("<table class=""chat"">")
        If Start >= 0 Then Html = Html.Substring(Start)
        Dim Lines As New List(Of String)
        For Each Row As String In Html.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim Plain As String = Net.WebUtility.HtmlDecode(System.Text.RegularExpressions.Regex.Replace(Row, "<[^>]*>", " "))
            Plain = System.Text.RegularExpressions.Regex.Replace(Plain, "\s+", " ").Trim
            If Row.Contains("<hr") Then Plain = New String("-"c, 40)
            If Plain.Length > 0 Then Lines.Add(Plain)
        Next
        txtLog.Text = String.Join(vbCrLf, Lines)
        txtLog.Select(0, 0)
    End Sub
End Class
