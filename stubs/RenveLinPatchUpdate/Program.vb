' Stand-in for RenveLin's patch program RenveLinPatchUpdate.exe, not part of the product: the
' update check unpacks the patch into PatchArchives in the program folder and starts this from
' there; it copies those files into the program folder, its own folder.
Module Program
    Sub Main()
        Dim strAppPath As String = AppDomain.CurrentDomain.BaseDirectory
        My.Computer.FileSystem.CopyDirectory(IO.Path.Combine(strAppPath, "PatchArchives"), strAppPath, True)
        Console.WriteLine("patch copied into " & strAppPath)
    End Sub
End Module
