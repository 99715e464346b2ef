' Stand-in, built on Mono only (not on Windows), for two members of Visual Basic's run-time that fail
' there: Network.DownloadFile with showUI True throws a NullReferenceException in Mono's progress
' dialog, and Shell cannot start a program from the C:\ program folder that MONO_IOMAP maps. Both hand
' on to the real member: the download without the progress dialog, the program by a path with "/".
Namespace My
    Partial Friend Class MyComputer
        Public Shadows ReadOnly Property Network As New MonoNetwork
    End Class

    Friend Class MonoNetwork
        Inherits Devices.Network

        Public Shadows Sub DownloadFile(address As String, destinationFileName As String, userName As String, password As String,
                                        showUI As Boolean, connectionTimeout As Integer, overwrite As Boolean, onUserCancel As FileIO.UICancelOption)
            MyBase.DownloadFile(address, destinationFileName, userName, password, False, connectionTimeout, overwrite, onUserCancel)
        End Sub
    End Class
End Namespace

Friend Module MonoInteraction
    Public Function Shell(PathName As String, Style As AppWinStyle, Wait As Boolean, Timeout As Integer) As Integer
        Return Interaction.Shell(PathName.Replace("\", "/"), Style, Wait, Timeout)
    End Function
End Module
