Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Net
Imports System.Management
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Localization

Namespace cumulusgate
''' <summary>
''' Downloads an application update from an HTTP server and rebuilds it as a file in a local folder.
''' The constructor fetches the version list for the given code and caches the last version it
''' finds. downloadUpdate then fetches that version's parts, writes them as files, base64-decodes
''' their content and joins the decoded pieces. The joined file's path is stored in zipFilePath,
''' which is set only at the end of a successful download and can be read through returnZipFilePath.
''' Progress text goes to an optional label, and the form is refreshed so it repaints during the
''' synchronous work.
''' </summary>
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

    ''' <summary>
    ''' Makes a network request inside the constructor, so any web or parsing error is thrown from
    ''' New. getWebVersion receives the code as a parameter, so it does not matter that
    ''' applicationCode is set afterwards.
    ''' </summary>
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

    ''' <summary>
    ''' A label and form are created when none are passed, so later steps can set status text
    ''' without null checks. If the cached version or the code is empty, it returns the ready status
    ''' plus a suffix without downloading. Exceptions from the download are caught and returned as
    ''' the error prefix plus the exception text, not rethrown.
    ''' </summary>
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
                returnStatus = downloadLorvevioPackage(applicationCode, webVersion, destinationFolder, lblStatus, frm)
            Catch ex As Exception
                returnStatus = StringResources.ErrorPrefix() + ex.ToString
            End Try

            Return returnStatus

        End If

    End Function

    ''' <summary>
    ''' The reply is split on '@' into rows. Each row containing the key separator is split on '*'
    ''' into file name, key and version, and it must have at least three fields. Repeated key and
    ''' version pairs are skipped. The result is the version of the last unique row, so it relies on
    ''' the server's row order. For example, rows giving k/1 then k/2 yield "2". Replies of five
    ''' characters or fewer yield the initial empty value.
    ''' </summary>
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

    ''' <summary>
    ''' Sends a GET request to base, prefix and code, routed through updateServerUri. It returns the
    ''' whole body as text. Any web failure throws to the caller.
    ''' </summary>
    Private Function getVersionList(ByVal appCode As String) As String

        Dim address As String = StringResources.RequestBase() + StringResources.UrlPrefix() + appCode
        Dim request = WebRequest.Create(updateServerUri(address))
        Dim response = request.GetResponse
        Dim reader = New StreamReader(response.GetResponseStream)
        Dim reply As String = reader.ReadToEnd
        response.Close()
        Return reply

    End Function

    Private Function downloadLorvevioPackage(ByVal appCode As String, ByVal version As String, ByVal destinationFolder As String, Optional ByRef lblStatus As Label = Nothing, Optional ByRef frm As Form = Nothing) As String

        If lblStatus Is Nothing Then lblStatus = New Label()
        If frm Is Nothing Then frm = New Form()

        Dim destination As String

        ' Removes files left from an earlier run that match the script pattern, so stale parts are
        ' not decoded or joined again.
        For Each oldFile As String In System.IO.Directory.GetFiles(destinationFolder, StringResources.ScriptFilePattern())
            FileIO.FileSystem.DeleteFile(oldFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        Next

        Dim packageParts As String = getPackageParts(appCode, version)

        Dim entries() As String = packageParts.Split("@"c)

        Dim partNumber As Integer = 1
        ' For each entry containing the marker, the text before the first '*' is written out
        ' whole. The file name is the third comma-separated item of that text's first '|' segment.
        ' The progress total counts every entry, including unmarked ones.
        For Each entry As String In entries
            If entry.Contains(StringResources.EntryMarker()) Then

                If Not lblStatus Is Nothing Then
                    lblStatus.Text = StringResources.ApplyingProgressPrefix() + CStr(partNumber) + StringResources.ProgressSeparator() + CStr(entries.Count())
                    frm.Refresh()
                End If

                Dim entryFields() As String = entry.Split("*"c)
                Dim entryParts() As String = entryFields(0).Split("|"c)
                Dim partHeader() As String = entryParts(0).Split(","c)

                destination = destinationFolder + StringResources.PathSeparator() + partHeader(2)
                ' Names that resolve outside the destination folder are skipped, and the part
                ' counter is not advanced for them.
                If Not IsInsideFolder(destinationFolder, destination) Then Continue For
                File.WriteAllText(destination, entryFields(0))
                partNumber += 1

            End If
        Next

        ' In this second pass, each content file keeps only its text after the first '|',
        ' rewritten in place as UTF-8. That text is then base64-decoded into a sibling file whose
        ' name has the target text replaced.
        Dim contentFiles As String() = System.IO.Directory.GetFiles(destinationFolder, StringResources.ContentFilePattern())
        Dim fileNumber As Integer = 1

        For Each contentFile As String In contentFiles
            If Not lblStatus Is Nothing Then
                lblStatus.Text = StringResources.ReadingProgressPrefix() + CStr(fileNumber) + StringResources.ProgressSeparator() + CStr(contentFiles.Count())
                frm.Refresh()
            End If
            Dim contentParts() As String = System.IO.File.ReadAllText(contentFile).Split("|"c)
            System.IO.File.WriteAllText(contentFile, contentParts(1), Encoding.UTF8)
            Dim decodedFile As String = contentFile.Replace(StringResources.ReplaceTarget(), StringResources.ReplacementText())

            ' The decoded UTF-8 text is turned back into bytes with the system default encoding
            ' before it is written.
            Dim decodedBytes As Byte() = System.Text.Encoding.Default.GetBytes(decodeBase64Text(System.IO.File.ReadAllText(contentFile)))
            File.WriteAllBytes(decodedFile, decodedBytes)

            fileNumber += 1
        Next

        If Not lblStatus Is Nothing Then
            lblStatus.Text = StringResources.StatusDone()
            frm.Refresh()
        End If

        ' Runs only after every content file has been decoded, because joining reads the decoded
        ' files.
        joinLorvevioParts(destinationFolder)
        Return StringResources.ResultOk()

    End Function

    Private Function IsInsideFolder(ByVal folder As String, ByVal candidate As String) As Boolean
        Dim basePath As String = Path.GetFullPath(If(String.IsNullOrEmpty(folder), ".", folder)).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar
        Dim fullPath As String = Path.GetFullPath(candidate)
        Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Function decodeBase64Text(ByVal encoded As String) As String
        Dim base64EncodedBytes As Byte() = System.Convert.FromBase64String(encoded)
        Return System.Text.Encoding.UTF8.GetString(base64EncodedBytes)
    End Function

    ''' <summary>
    ''' Sorting keeps parts that share a base name next to each other and in name order, so each
    ''' group is appended in sequence. A part named a.zip.x takes its extension from a.zip, giving
    ''' .zip.
    ''' </summary>
    Private Function joinLorvevioParts(ByVal folder As String) As Boolean
        Const BufferSize As Integer = 1024
        Dim bytes As Integer
        Dim buffer As Byte()
        Dim sourceStream As FileStream
        Dim destinationStream As FileStream = Nothing

        Dim joinedFile As String = StringResources.InitialKey()

        Dim files() As String = System.IO.Directory.GetFiles(folder, StringResources.ArchivePattern())
        Array.Sort(files)
        Dim previousName As String = StringResources.InitialKey()
        For Each partFile As String In files

            Dim partName As String = Path.GetFileNameWithoutExtension(partFile)
            ' The group name is the part name up to the first separator character. A name without
            ' that character makes Substring throw.
            Dim joinedName As String = partName.Substring(0, partName.IndexOf(Convert.ToChar(StringResources.SeparatorChar())))
            Dim joinedExtension As String = Path.GetExtension(partName)

            ' When the group name changes, the previous output is flushed and closed, and a new
            ' file is created, overwriting any existing one.
            If Not previousName.Equals(joinedName) Then

                If destinationStream IsNot Nothing Then
                    destinationStream.Flush()
                    destinationStream.Close()
                End If

                joinedFile = folder + StringResources.PathSeparator() + joinedName + joinedExtension
                destinationStream = New FileStream(joinedFile, FileMode.Create, FileAccess.Write)
            End If

            buffer = New Byte(BufferSize - 1) {}

            sourceStream = New FileStream(partFile, FileMode.OpenOrCreate, FileAccess.Read)
            ' Read the contents of the file into the array.
            bytes = sourceStream.Read(buffer, 0, BufferSize)

            ' Copies in 1024-byte chunks until Read returns 0 at the end of the part.
            While bytes > 0

                destinationStream.Write(buffer, 0, bytes)

                bytes = sourceStream.Read(buffer, 0, BufferSize)

            End While

            sourceStream.Close()
            ' Deletes both the decoded part and the encoded text file it came from, found by
            ' reversing the name replacement.
            IO.File.Delete(partFile)
            IO.File.Delete(partFile.Replace(StringResources.ReplacementText(), StringResources.ReplaceTarget()))
            previousName = joinedName
        Next
        destinationStream.Close()
        ' When there are several groups, only the last joined file is recorded.
        zipFilePath = joinedFile

        Return False
    End Function

    Private Function updateServerUri(ByVal address As String) As String
        Dim server As String = Environment.GetEnvironmentVariable("UPDATE_SERVER")
        If String.IsNullOrEmpty(server) Then Return address
        Return server.TrimEnd("/"c) + New Uri(address).PathAndQuery
    End Function

    ''' <summary>
    ''' Works like getVersionList, with the separator and version added so the reply lists the parts
    ''' of that one version.
    ''' </summary>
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
