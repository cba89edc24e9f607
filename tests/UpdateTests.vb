' The library's jobs through the update server stub, started in-process on a free loopback port.
Public Class UpdateTests

    Private Shared ReadOnly Published As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Bytes run 0, 7, 14 and so on, wrapping at 256; 9000 bytes make the stub cut setup.zip into
    ''' five parts of 2048, 2048, 2048, 2048 and 808 bytes, so the rejoin is tested across several
    ''' parts.
    ''' </summary>
    Private Shared ReadOnly Package As Byte() = Enumerable.Range(0, 9000).Select(Function(i) CByte((i * 7) Mod 256)).ToArray()

    Private Shared ReadOnly Server As String

    Shared Sub New()
        Directory.CreateDirectory(Path.Combine(Published, "APP1", "1.0"))
        Directory.CreateDirectory(Path.Combine(Published, "APP1", "1.2"))
        File.WriteAllText(Path.Combine(Published, "APP1", "1.0", "readme.txt"), "old")
        File.WriteAllBytes(Path.Combine(Published, "APP1", "1.2", "setup.zip"), Package)
        ' Binding port 0 lets the system pick a free loopback port, which is read and released so
        ' the stub can take it.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        UpdateServer.Start(port, Published)
        Server = "http://127.0.0.1:" + CStr(port)
        ' Tests that swap this variable must set it back to Server, since every test shares it.
        Environment.SetEnvironmentVariable("UPDATE_SERVER", Server)
    End Sub

    Private Shared Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

    <Fact>
    Public Sub VersionCheckGivesTheNewestOrEmptyText()
        Assert.Equal("1.2", New CumulusUpdate("APP1").returnCurrentWebVersion())
        ' With no UNKNOWN folder the stub replies with an empty body.
        Assert.Equal(StringResources.EmptyText(), New CumulusUpdate("UNKNOWN").returnCurrentWebVersion())

        ' A reply with no version rows, such as a maintenance page.
        Dim down As New Net.HttpListener()
        ' This listener shares the stub's port but answers only under /down/.
        down.Prefixes.Add(Server + "/down/")
        down.Start()
        ' Only one reply is served, as one version check is made against it.
        down.BeginGetContext(Sub(ar)
                                 Dim context As Net.HttpListenerContext = down.EndGetContext(ar)
                                 Dim body As Byte() = Text.Encoding.UTF8.GetBytes("Down for maintenance")
                                 context.Response.OutputStream.Write(body, 0, body.Length)
                                 context.Response.Close()
                             End Sub, Nothing)
        Environment.SetEnvironmentVariable("UPDATE_SERVER", Server + "/down")
        Try
            Assert.Equal(StringResources.EmptyText(), New CumulusUpdate("APP1").returnCurrentWebVersion())
        Finally
            ' Restored in Finally so a failed assert still leaves later tests on the stub.
            Environment.SetEnvironmentVariable("UPDATE_SERVER", Server)
            down.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DownloadRejoinsThePartsIntoThePublishedFile()
        Dim folder As String = NewFolder()
        ' A file already in the folder must be gone afterwards, so the download clears the target
        ' folder.
        File.WriteAllText(Path.Combine(folder, "stale.txt"), "stale")
        Dim lblStatus As New Label()
        Dim update As New CumulusUpdate("APP1")

        Dim result As String = update.downloadUpdate(folder, lblStatus, New Form())

        Assert.Equal(StringResources.ResultOk(), result)
        Assert.False(File.Exists(Path.Combine(folder, "stale.txt")))
        ' The rejoined file must match the published bytes exactly.
        Assert.Equal(Package, File.ReadAllBytes(update.returnZipFilePath()))
        Assert.Equal(StringResources.StatusDone(), lblStatus.Text)
    End Sub

    <Fact>
    Public Sub DownloadReportsNoVersionAndErrors()
        Dim lblStatus As New Label()
        Dim result As String = New CumulusUpdate("UNKNOWN").downloadUpdate(NewFolder(), lblStatus, New Form())
        Assert.StartsWith(StringResources.StatusReady(), result)
        Assert.Equal(StringResources.StatusReady(), lblStatus.Text)

        ' The target folder is never created.
        Dim missing As String = Path.Combine(NewFolder(), "missing")
        Assert.StartsWith(StringResources.ErrorPrefix(), New CumulusUpdate("APP1").downloadUpdate(missing))
    End Sub

End Class
