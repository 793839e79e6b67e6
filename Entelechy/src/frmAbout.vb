''' <summary>
''' Help ▸ About: the program's name and version, and the update. On showing it reads the update list (UpdateURL) into
''' AppTemp\ver.xml and offers the files that are missing here or newer there; Download fetches them into
''' AppTemp\Update.zip, which EUp applies at exit (with the files' times from ver.xml).
''' </summary>
Public Class frmAbout
    Inherits Form

    Private ReadOnly lblName As New Label
    Private ReadOnly lblVersion As New Label
    Private ReadOnly lblUpdate As New Label
    Private WithEvents cmdDownload As New Button
    Private WithEvents cmdClose As New Button
    Private Updates As New List(Of XElement)

    Public Sub New()
        Text = "About " & Application.ProductName
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(360, 170)
        lblName.SetBounds(10, 10, 340, 30)
        lblName.Font = New Font(Font.FontFamily, 14, FontStyle.Bold)
        lblName.Text = Application.ProductName
        lblVersion.SetBounds(10, 45, 340, 20)
        lblVersion.Text = "Version " & Version
        lblUpdate.SetBounds(10, 70, 340, 60)
        cmdDownload.SetBounds(10, 137, 140, 23)
        cmdDownload.Text = "Download update"
        cmdDownload.Enabled = False
        cmdClose.SetBounds(275, 137, 75, 23)
        cmdClose.Text = "Close"
        Controls.AddRange(New Control() {lblName, lblVersion, lblUpdate, cmdDownload, cmdClose})
        CancelButton = cmdClose
    End Sub

    Private Async Sub frmAbout_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        lblUpdate.Text = "Checking for updates..."
        Dim sVer As String = AppTemp & "\ver.xml"
        Try
            Using wc As New Net.WebClient
                Await wc.DownloadFileTaskAsync(New Uri(UpdateURL), sVer)
            End Using
            Dim UpX As XElement = XDocument.Load(sVer).Element("verfile").Element("updates")
            If UpX IsNot Nothing Then Updates = UpX.Elements("file").Where(AddressOf IsNewer).ToList
        Catch ex As Exception
            lblUpdate.Text = "Could not check for updates: " & ex.Message
            Return
        End Try
        If Updates.Count = 0 Then
            lblUpdate.Text = Application.ProductName & " is up to date."
        Else
            lblUpdate.Text = "An update is available: " & String.Join(", ", Updates.Select(Function(x) x.Element("path").Value))
            cmdDownload.Enabled = True
        End If
    End Sub

    ''' <summary>A listed file is wanted when it is missing here, has a lower version, or (without a version) another hash.</summary>
    Private Function IsNewer(ByVal xUp As XElement) As Boolean
        Dim sFilePath As String = Application.StartupPath & "\" & xUp.Element("path").Value
        If Not My.Computer.FileSystem.FileExists(sFilePath) Then Return True
        Dim fVer As String = FileVersionInfo.GetVersionInfo(sFilePath).FileVersion
        If String.IsNullOrEmpty(fVer) Then
            Using hashgen As New System.Security.Cryptography.HMACMD5(System.Text.Encoding.ASCII.GetBytes("UPDATE_HASH_KEY_PLACEHOLDER"))
                Return BitConverter.ToString(hashgen.ComputeHash(My.Computer.FileSystem.ReadAllBytes(sFilePath))) <> xUp.Element("hash").Value
            End Using
        End If
        Return New System.Version(xUp.Element("ver").Value.Replace(",", ".")) > New System.Version(fVer.Replace(",", "."))
    End Function

    Private Async Sub cmdDownload_Click(sender As Object, e As EventArgs) Handles cmdDownload.Click
        cmdDownload.Enabled = False
        Try
            Using wc As New Net.WebClient, zip As New Ionic.Zip.ZipFile
                For Each xUp As XElement In Updates
                    lblUpdate.Text = "Downloading " & xUp.Element("path").Value & "..."
                    zip.AddEntry(xUp.Element("path").Value, Await wc.DownloadDataTaskAsync(xUp.Element("url").Value))
                Next
                zip.Save(AppTemp & "\Update.zip")
            End Using
            lblUpdate.Text = "The update is downloaded. It is applied when " & Application.ProductName & " exits."
        Catch ex As Exception
            lblUpdate.Text = "The update could not be downloaded: " & ex.Message
            cmdDownload.Enabled = True
        End Try
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Close()
    End Sub

End Class
