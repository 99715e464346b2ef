' Stand-in for the update download server, not part of the product: GET /download/orcapusher/NAME
' answers the file NAME of the download folder, and for NAME.zip with no such file, the zip of
' the folder NAME in it.
Partial Public Class StubServer

    Private Function Get_DownloadFile(strName As String) As Byte()
        Dim strPath = IO.Path.Combine(strDownloadFolder, strName)
        If IO.File.Exists(strPath) Then Return IO.File.ReadAllBytes(strPath)

        Dim strFolder = IO.Path.ChangeExtension(strPath, Nothing)
        If strName.EndsWith(".zip") AndAlso IO.Directory.Exists(strFolder) Then
            Dim strZip = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".zip")
            IO.Compression.ZipFile.CreateFromDirectory(strFolder, strZip)
            Dim bytZip = IO.File.ReadAllBytes(strZip)
            IO.File.Delete(strZip)
            Return bytZip
        End If
        Return Nothing
    End Function

End Class
