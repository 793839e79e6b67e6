Imports Ionic.Zip

' EUp.exe /tmp=DIR /app=DIR as Entelechy starts it at exit.
Public Class EUpTests

    Private ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "eup-" & Guid.NewGuid().ToString("N"))

    Private Function Prepare(withVerXml As Boolean) As String()
        Dim app = Path.Combine(Root, "app"), tmp = Path.Combine(Root, "tmp")
        Directory.CreateDirectory(Path.Combine(app, "sub"))
        Directory.CreateDirectory(tmp)
        File.WriteAllText(Path.Combine(app, "a.txt"), "old a")
        File.WriteAllText(Path.Combine(app, "sub", "b.txt"), "old b")
        ' What EUp restarts: a harmless managed program standing where Entelechy.exe would be.
        Dim here = Path.GetDirectoryName(GetType(EUpTests).Assembly.Location)
        File.Copy(Path.Combine(here, "EUp.exe"), Path.Combine(app, "Entelechy.exe"))
        File.Copy(Path.Combine(here, "DotNetZip.dll"), Path.Combine(app, "DotNetZip.dll"))
        Using zip As New ZipFile()
            zip.AddEntry("a.txt", "new a")
            zip.AddEntry("sub/c.txt", "new c")
            zip.Save(Path.Combine(tmp, "Update.zip"))
        End Using
        If withVerXml Then
            File.WriteAllText(Path.Combine(tmp, "ver.xml"),
                "<verfile><updates>" &
                "<file><path>a.txt</path><info><attributes>32</attributes><created>2012-05-01 10:30:00</created>" &
                "<lastwrite>2012-05-02 14:00:00</lastwrite><length>5</length></info><hash>h</hash><url>u</url><ver>1</ver></file>" &
                "<file><path>sub/c.txt</path><info><attributes>1</attributes><created>2011-01-01 08:00:00</created>" &
                "<lastwrite>2011-01-02 09:15:00</lastwrite><length>5</length></info><hash>h</hash><url>u</url><ver>1</ver></file>" &
                "</updates></verfile>")
        End If
        Return {app, tmp}
    End Function

    Private Function RunEUp(app As String, tmp As String) As String
        Dim here = Path.GetDirectoryName(GetType(EUpTests).Assembly.Location)
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(here, "EUp.exe") & """ /tmp=""" & tmp & """ /app=""" & app & """")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.RedirectStandardInput = True
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p = Process.Start(psi)
            p.StandardInput.Close()
            Dim output = p.StandardOutput.ReadToEnd()
            Assert.True(p.WaitForExit(60000))
            Return output
        End Using
    End Function

    <Fact>
    Public Sub AppliesUpdateWithTimesAndAttributes()
        Dim d = Prepare(True)
        Dim output = RunEUp(d(0), d(1))
        Assert.Contains("Update complete!", output)
        Assert.Equal("new a", File.ReadAllText(Path.Combine(d(0), "a.txt")))
        Assert.Equal("new c", File.ReadAllText(Path.Combine(d(0), "sub", "c.txt")))
        Assert.Equal("old b", File.ReadAllText(Path.Combine(d(0), "sub", "b.txt")))
        Assert.Equal("old a", File.ReadAllText(Path.Combine(d(1), "old", "a.txt")))
        Assert.Equal(New DateTime(2012, 5, 2, 14, 0, 0), File.GetLastWriteTimeUtc(Path.Combine(d(0), "a.txt")))
        Assert.Equal(New DateTime(2011, 1, 2, 9, 15, 0), File.GetLastWriteTimeUtc(Path.Combine(d(0), "sub", "c.txt")))
        Assert.True(File.GetAttributes(Path.Combine(d(0), "sub", "c.txt")).HasFlag(FileAttributes.ReadOnly))
        Assert.False(File.Exists(Path.Combine(d(1), "Update.zip")))
    End Sub

    <Fact>
    Public Sub FailedUpdateRollsBack()
        Dim d = Prepare(False) ' no ver.xml: reading it fails after the first file
        Dim output = RunEUp(d(0), d(1))
        Assert.Contains("Update failed.", output)
        Assert.Contains("Rolling back changes...", output)
        Assert.Equal("old a", File.ReadAllText(Path.Combine(d(0), "a.txt")))
        Assert.False(File.Exists(Path.Combine(d(1), "Update.zip")))
    End Sub

    <Fact>
    Public Sub WithoutUpdateZipExplainsItself()
        Dim d = Prepare(False)
        File.Delete(Path.Combine(d(1), "Update.zip"))
        Assert.Contains("You do not need to run this program", RunEUp(d(0), d(1)))
    End Sub

End Class
