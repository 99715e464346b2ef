''' <summary>
''' Tests update-patch detection and the menu's update path against a stub web server that serves a
''' temporary download folder. Each test builds that folder with Serve_Patch and stops the server in
''' Finally. Serve_Patch also points the shared renveLinAppPath at a fresh empty folder.
''' </summary>
<Collection("Options")>
Public Class UpdatePatchTests

    Private Const cnPORT As Integer = 18921     ' App.config points the download folder here

    ''' <summary>
    ''' Serves a download folder whose patch file has the given row, and makes an empty program folder.
    ''' </summary>
    Private Shared Function Serve_Patch(strRow As String) As StubServer
        ' A new GUID gives each test its own folder, so files left by one test never reach
        ' another.
        Dim strRoot = IO.Path.Combine(IO.Path.GetTempPath(), "renvelin-" & Guid.NewGuid().ToString())
        IO.Directory.CreateDirectory(IO.Path.Combine(strRoot, "download", "ahorcapsuheruppatch"))
        ' A header row comes first. Tests pass rows both with and without quotes.
        IO.File.WriteAllText(IO.Path.Combine(strRoot, "download", "ahorcapsuheruppatch.txt"), "バージョン,更新日付" & vbCrLf & strRow & vbCrLf)
        IO.File.WriteAllText(IO.Path.Combine(strRoot, "download", "ahorcapsuheruppatch", "PatchNote.txt"), "patch")
        ' The trailing slash is needed because callers append file names directly, as in
        ' PatchArchives/PatchNote.txt.
        renveLinAppPath = IO.Path.Combine(strRoot, "app") & "/"
        IO.Directory.CreateDirectory(renveLinAppPath)
        Return New StubServer(cnPORT, IO.Path.Combine(strRoot, "download"))
    End Function

    <Fact>
    Public Sub NewerVersionIsFoundWithItsVersionAndDate()
        ' The fields are quoted here, yet the assertions expect the values with the quotes
        ' stripped.
        Dim svrStub = Serve_Patch("""1.00.02"",""2026/03/01""")
        Dim clsUpdPatch As New Cls_UpdatePatch
        Dim blnFound As Boolean
        Try
            Assert.Empty(Answer_MessageBoxes(Sub() blnFound = clsUpdPatch.Check_NewUpdatePatch()))
            Assert.True(blnFound)
            Assert.Equal("1.00.02", clsUpdPatch.pmPatchVerNo)
            Assert.Equal("2026/03/01", clsUpdPatch.pmPatchUpDateTime)
        Finally
            svrStub.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub EqualVersionIsNoUpdate()
        ' 1.00.01 matches the version the version window shows, so no update is found, though the
        ' date is still read.
        Dim svrStub = Serve_Patch("1.00.01,2026/02/04")
        Dim clsUpdPatch As New Cls_UpdatePatch
        Dim blnFound As Boolean = True
        Try
            Assert.Empty(Answer_MessageBoxes(Sub() blnFound = clsUpdPatch.Check_NewUpdatePatch()))
            Assert.False(blnFound)
            Assert.Equal("2026/02/04", clsUpdPatch.pmPatchUpDateTime)
        Finally
            svrStub.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub MenuUpdateUnpacksStartsThePatchProgramAndExits()
        Dim svrStub = Serve_Patch("1.00.02,2026/03/01")
        Dim strPatchExe = renveLinAppPath & "RenveLinPatchUpdate.exe"
        ' The copy goes into the temporary app folder and needs execute permission before it can
        ' be started.
        IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RenveLinPatchUpdate.exe"), strPatchExe)
        Process.Start("chmod", "755 " & strPatchExe).WaitForExit()
        ' Points the stored push URL at the stub server's port.
        My.Computer.Registry.SetValue(cnORCA_PUSHER_REGISTRY_KEY_NAME_MY_APP, "opOrcaPushUrl", "ws://127.0.0.1:" & cnPORT & "/ws")
        Try
            Using frmMain As New Frm_Main
                frmMain.Show()
                Assert.Equal({"[Ver.1.00.02(2026/03/01)]版の更新プログラムが見つかりました" & vbCrLf & "今すぐプログラムの更新を実行しますか?"},
                             Answer_MessageBoxes(Sub() frmMain.MnuTool_CheckUpdatePatch.PerformClick(), DialogResult.Yes))
                ' Takes the quit message of Application.Exit off the queue, so later dialogs stay open.
                Application.DoEvents()
                ' The patch archive has already been unpacked into PatchArchives by the time the
                ' click returns.
                Assert.True(IO.File.Exists(renveLinAppPath & "PatchArchives/PatchNote.txt"))
                ' The copy in the app folder itself appears later, so the test polls for it.
                Assert.True(Wait_Until(Function() IO.File.Exists(renveLinAppPath & "PatchNote.txt")))
                ' After answering Yes, the main form has closed itself, and the link stop flag is
                ' left false.
                Assert.True(frmMain.IsDisposed)
                Assert.False(renveLinLinkStopFlag)
            End Using
        Finally
            svrStub.Stop()
        End Try
    End Sub

End Class
