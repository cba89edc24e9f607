' Stand-in for the update server that CumulusUpdate asks; not the real service.
' Serves a folder laid out as <appCode>/<version>/<file> on loopback.
' Usage: UpdateServer <port> <folder>
Public Module UpdateServer

    Private Const PartSize As Integer = 2048

    Sub Main(ByVal args As String())
        Start(CInt(args(0)), args(1))
        Console.WriteLine("Update server stub on http://127.0.0.1:" + args(0) + "/ serving " + args(1))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    Public Function Start(ByVal port As Integer, ByVal folder As String) As HttpListener
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" + CStr(port) + "/")
        listener.Start()
        Dim worker As New Threading.Thread(Sub() Serve(listener, folder))
        worker.IsBackground = True
        worker.Start()
        Return listener
    End Function

    Private Sub Serve(ByVal listener As HttpListener, ByVal folder As String)
        While listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As HttpListenerException
                Return
            End Try
            ' The two requests differ only by the number of values in the query.
            Dim values As String() = context.Request.Url.Query.TrimStart("?"c).Split(New Char() {"&"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(p) Uri.UnescapeDataString(p.Substring(p.IndexOf("="c) + 1))).ToArray()
            Dim reply As String = ""
            If values.Length = 1 Then reply = Versions(folder, values(0))
            If values.Length = 2 Then reply = Parts(folder, values(0), values(1))
            Dim body As Byte() = Encoding.UTF8.GetBytes(reply)
            context.Response.OutputStream.Write(body, 0, body.Length)
            context.Response.Close()
        End While
    End Sub

    ' Rows FileName*Key*Version, oldest version first.
    Private Function Versions(ByVal folder As String, ByVal appCode As String) As String
        Dim appFolder As String = Path.Combine(folder, appCode)
        If Not Directory.Exists(appFolder) Then Return ""
        Dim rows As New List(Of String)
        For Each versionFolder As String In Directory.GetDirectories(appFolder).OrderBy(Function(d) Version.Parse(Path.GetFileName(d)))
            For Each file As String In Directory.GetFiles(versionFolder)
                rows.Add(Path.GetFileName(file) + "*" + appCode + "*" + Path.GetFileName(versionFolder))
            Next
        Next
        Return String.Join("@", rows)
    End Function

    ' Items <appCode>,<version>,<partName>|<content>, each file of the version cut into parts.
    Private Function Parts(ByVal folder As String, ByVal appCode As String, ByVal ver As String) As String
        Dim versionFolder As String = Path.Combine(folder, appCode, ver)
        If Not Directory.Exists(versionFolder) Then Return ""
        Dim items As New List(Of String)
        For Each file As String In Directory.GetFiles(versionFolder).OrderBy(Function(f) f, StringComparer.Ordinal)
            Dim bytes As Byte() = IO.File.ReadAllBytes(file)
            For offset As Integer = 0 To bytes.Length - 1 Step PartSize
                Dim text As String = Encoding.GetEncoding(1252).GetString(bytes, offset, Math.Min(PartSize, bytes.Length - offset))
                Dim partName As String = Path.GetFileNameWithoutExtension(file) + "." + (offset \ PartSize + 1).ToString("000") + Path.GetExtension(file) + StringResources.ReplaceTarget()
                items.Add(appCode + "," + ver + "," + partName + "|" + Convert.ToBase64String(Encoding.UTF8.GetBytes(text)))
            Next
        Next
        Return String.Join("@", items)
    End Function

End Module
