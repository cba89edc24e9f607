Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Net
Imports System.Management
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Localization

Namespace cumulusgate
Public Class CumulusUpdate
    Private webVersion As String = StringResources.EmptyText()
    Private applicationCode As String = StringResources.EmptyText()
    Private zipFilePath As String = StringResources.EmptyText()

    Private Structure UpdateEntry
        Dim Source As String
        Dim FileName As String
        Dim Version As String
        Dim Key As String
    End Structure

    Public Sub New(xcode As String)
        webVersion = getWebVersion(xcode)
        applicationCode = xcode
    End Sub

    Public Function returnCurrentWebVersion()
        Return webVersion
    End Function

    Public Function returnZipFilePath()
        Return zipFilePath
    End Function

    Public Function downloadUpdate(ByVal destinationFolder As String, Optional ByRef lblStatus As Label = Nothing, Optional ByRef frm As Form = Nothing) As String

        If lblStatus Is Nothing Then lblStatus = New Label()
        If frm Is Nothing Then frm = New Form()

        Dim returnStatus As String = StringResources.StatusReady()

        lblStatus.Text = StringResources.StatusChecking()
        frm.Refresh()
        If webVersion = StringResources.EmptyText() Or applicationCode = StringResources.EmptyText() Then

            If Not lblStatus Is Nothing Then
                lblStatus.Text = returnStatus
                frm.Refresh()
            End If

            Return returnStatus + StringResources.ResultSuffix()

        Else

            Try
                returnStatus = downloadLorvevioSoftwarePatchDatabase(applicationCode, webVersion, destinationFolder, lblStatus, frm)
            Catch ex As Exception
                returnStatus = StringResources.ErrorPrefix() + ex.ToString
            End Try

            Return returnStatus

        End If

    End Function

    Private Function getWebVersion(ByVal appCode As String) As String

        Dim newestVersion As String = StringResources.EmptyText()
        Dim versionList As String = getVersionList(appCode)

        If versionList.Length > 5 Then

            Dim entries As New List(Of UpdateEntry)
            Dim rows() As String = versionList.Split("@"c)
            Dim seenKeys As New List(Of String)
            For Each row As String In rows
                If row.Contains(StringResources.KeySeparator()) Then
                    Dim fields() As String = row.Split("*"c)
                    If Not seenKeys.Contains(fields(1) + StringResources.KeySeparator() + fields(2)) Then
                        seenKeys.Add(fields(1) + StringResources.KeySeparator() + fields(2))
                        Dim entry As UpdateEntry
                        entry.FileName = fields(0)
                        entry.Source = appCode
                        entry.Version = fields(2)
                        entry.Key = fields(1)
                        entries.Add(entry)
                    End If
                End If
            Next
            If entries.Count > 0 Then newestVersion = entries(entries.Count - 1).Version

        End If

        Return newestVersion
    End Function

    Private Function getVersionList(ByVal appCode As String) As String

        Dim address As String = StringResources.RequestBase() + StringResources.UrlPrefix() + appCode
        Dim request = WebRequest.Create(updateServerUri(address))
        Dim response = request.GetResponse
        Dim reader = New StreamReader(response.GetResponseStream)
        Dim reply As String = reader.ReadToEnd
        response.Close()
        Return reply

    End Function

    Private Function downloadLorvevioSoftwarePatchDatabase(ByVal xhash As String, ByVal verstring As String, ByVal destinationFolder As String, Optional ByRef lblStatus As Label = Nothing, Optional ByRef frm As Form = Nothing) As String

        If lblStatus Is Nothing Then lblStatus = New Label()
        If frm Is Nothing Then frm = New Form()

        Dim destination As String

        For Each oldFile As String In System.IO.Directory.GetFiles(destinationFolder, StringResources.ScriptFilePattern())
            FileIO.FileSystem.DeleteFile(oldFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        Next

        Dim sXurl As String = getPackageParts(xhash, verstring)

        Dim UrlItems() As String = sXurl.Split("@"c)

        Dim t As Integer = 1
        For Each url As String In UrlItems
            If url.Contains(StringResources.EntryMarker()) Then

                If Not lblStatus Is Nothing Then
                    lblStatus.Text = StringResources.ApplyingProgressPrefix() + CStr(t) + StringResources.ProgressSeparator() + CStr(UrlItems.Count())
                    frm.Refresh()
                End If

                Dim subfolderName() As String = url.Split("*"c)
                Dim entryParts() As String = subfolderName(0).Split("|"c)
                Dim xcx() As String = entryParts(0).Split(","c)

                destination = destinationFolder + StringResources.PathSeparator() + xcx(2)
                If Not IsInsideFolder(destinationFolder, destination) Then Continue For
                File.WriteAllText(destination, subfolderName(0))
                t += 1

            End If
        Next

        Dim dx As String() = System.IO.Directory.GetFiles(destinationFolder, StringResources.ContentFilePattern())
        Dim y As Integer = 1

        For Each f As String In dx
            If Not lblStatus Is Nothing Then
                lblStatus.Text = StringResources.ReadingProgressPrefix() + CStr(y) + StringResources.ProgressSeparator() + CStr(dx.Count())
                frm.Refresh()
            End If
            Dim binaryfile() As String = System.IO.File.ReadAllText(f).Split("|"c)
            System.IO.File.WriteAllText(f, binaryfile(1), Encoding.UTF8)
            Dim ff As String = f.Replace(StringResources.ReplaceTarget(), StringResources.ReplacementText())

            Dim c As String = System.IO.File.ReadAllText(f)
            Dim d As String = DECODING(c)
            Dim Byteyze As Byte() = System.Text.Encoding.Default.GetBytes(d)
            File.WriteAllBytes(ff, Byteyze)

            y += 1
        Next

        If Not lblStatus Is Nothing Then
            lblStatus.Text = StringResources.StatusDone()
            frm.Refresh()
        End If

        zipCompressedLorvevio(destinationFolder)
        Return StringResources.ResultOk()

    End Function

    Private Function IsInsideFolder(ByVal folder As String, ByVal candidate As String) As Boolean
        Dim basePath As String = Path.GetFullPath(If(String.IsNullOrEmpty(folder), ".", folder)).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar
        Dim fullPath As String = Path.GetFullPath(candidate)
        Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Function DECODING(ByVal x As String) As String
        Dim base64EncodedBytes As [Byte]() = System.Convert.FromBase64String(x)
        Dim tmp As String = System.Text.Encoding.UTF8.GetString(base64EncodedBytes)
        Return tmp
    End Function

    Private Function zipCompressedLorvevio(ByVal dfolder As String) As Boolean
        Const Buffer As Integer = 1024
        Dim bytes As Integer
        Dim buff As Byte()
        Dim sourceStream As FileStream
        Dim destinationStream As FileStream = Nothing

        Dim f As String = StringResources.InitialKey()
        Dim r As Boolean = False

        Dim files() As String = System.IO.Directory.GetFiles(dfolder, StringResources.ArchivePattern())
        Array.Sort(files)
        Dim pt As String = StringResources.InitialKey()
        For Each partFile As String In files

            Dim sub_filename As String = Path.GetFileNameWithoutExtension(partFile)
            Dim subname As String = sub_filename.Substring(0, sub_filename.IndexOf(Convert.ToChar(StringResources.SeparatorChar())))
            Dim subext As String = Path.GetExtension(sub_filename)

            If Not pt.Equals(subname) Then

                If Nothing IsNot destinationStream Then
                    destinationStream.Flush()
                    destinationStream.Close()
                End If

                f = dfolder + StringResources.PathSeparator() + subname + subext
                destinationStream = New FileStream(dfolder + StringResources.PathSeparator() + subname + subext, FileMode.Create, FileAccess.Write)
            End If

            bytes = 0
            buff = New Byte(Buffer - 1) {}

            sourceStream = New FileStream(partFile, FileMode.OpenOrCreate, FileAccess.Read)
            ' Read the contents of the file into the array.
            bytes = sourceStream.Read(buff, 0, Buffer)

            While bytes > 0

                destinationStream.Write(buff, 0, bytes)

                bytes = sourceStream.Read(buff, 0, Buffer)

            End While

            sourceStream.Close()
            IO.File.Delete(partFile)
            IO.File.Delete(partFile.Replace(StringResources.ReplacementText(), StringResources.ReplaceTarget()))
            pt = subname
        Next
        destinationStream.Close()
        zipFilePath = f

        Return r
    End Function

    Private Function updateServerUri(ByVal address As String) As String
        Dim server As String = Environment.GetEnvironmentVariable("UPDATE_SERVER")
        If String.IsNullOrEmpty(server) Then Return address
        Return server.TrimEnd("/"c) + New Uri(address).PathAndQuery
    End Function

    Private Function getPackageParts(ByVal appCode As String, ByVal version As String) As String

        Dim address As String = StringResources.RequestPrefix() + StringResources.UrlPrefix() + appCode + StringResources.ParameterSeparator() + version

        Dim request = WebRequest.Create(updateServerUri(address))
        Dim response = request.GetResponse
        Dim reader = New StreamReader(response.GetResponseStream)
        Dim reply As String = reader.ReadToEnd
        response.Close()
        Return reply
    End Function

End Class
End Namespace
