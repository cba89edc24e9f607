' The library's example: prints an application's newest online version and downloads its package.
' Usage: Example <appCode> <folder>
Module Example

    Sub Main(ByVal args As String())
        Dim update As New cumulusgate.CumulusUpdate(args(0))
        Console.WriteLine("Newest version: " + update.returnCurrentWebVersion())

        Dim frm As New Form()
        Dim lblStatus As New Label()
        frm.Controls.Add(lblStatus)
        frm.Show()
        ' A full path: Mono maps the library's backslash paths only under a rooted folder.
        Dim result As String = update.downloadUpdate(IO.Path.GetFullPath(args(1)), lblStatus, frm)

        Console.WriteLine("Result: " + result)
        Console.WriteLine("Label: " + lblStatus.Text)
        Console.WriteLine("File: " + update.returnZipFilePath())
    End Sub

End Module
