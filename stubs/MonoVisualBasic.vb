' Stand-in, built on Mono only (not on Windows), for members that fail there. Two of Visual Basic's
' run-time: Network.DownloadFile with showUI True throws a NullReferenceException in Mono's progress
' dialog, and Shell cannot start a program from the C:\ program folder that MONO_IOMAP maps. Both hand
' on to the real member: the download without the progress dialog, the program by a path with "/".
' And Process.GetProcessesByName, which Main's single-instance check calls: Mono names the current
' process after its program but every other Mono process after the runtime, so it counts the Mono
' processes whose command line (/proc/<pid>/cmdline) runs the program.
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

Friend Class Process
    Inherits System.Diagnostics.Process

    Public Shared Shadows Function GetProcessesByName(processName As String) As System.Diagnostics.Process()
        Dim strRuntimeName = IO.Path.GetFileNameWithoutExtension(GetCurrentProcess.MainModule.FileName)
        Dim prcMonos = System.Diagnostics.Process.GetProcessesByName(strRuntimeName).Where(Function(prcMono) Runs_Program(prcMono.Id, processName & ".exe"))
        Return System.Diagnostics.Process.GetProcessesByName(processName).Concat(prcMonos).ToArray()
    End Function

    ' The program is the runtime's first argument that is not an option.
    Private Shared Function Runs_Program(intPid As Integer, strExeName As String) As Boolean
        Dim strArgs = IO.File.ReadAllText("/proc/" & intPid & "/cmdline").Split(ChrW(0))
        Dim strProgram = strArgs.Skip(1).FirstOrDefault(Function(strArg) Not strArg.StartsWith("-"))
        Return String.Equals(IO.Path.GetFileName(strProgram), strExeName, StringComparison.OrdinalIgnoreCase)
    End Function
End Class
