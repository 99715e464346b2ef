''' <summary>
''' Main window: on load it reads the stored option values into the shared udtOnshiLinkOption
''' structure, then starts the push client with them, or offers the option dialog when no push URL
''' is stored. Menu handlers open the option, log and version windows, run the update patch check,
''' and exit. The shared renveLinLinkStopFlag is set True while the option dialog or the update
''' check runs, and each of their exit paths, error handlers included, sets it back to False.
''' Closing the form hides the tray icon and awaits the push client's stop.
''' </summary>
Public Class Frm_Main

    ''' <summary>
    ''' Lives as long as the form: StartPusher configures and starts it, and FormClosing stops it.
    ''' </summary>
    Private clsOrcaPushClient As New Cls_OrcaPushClient
    Private clsGetRegOption As New Cls_GetRegistOption
    Private clsUpdPatch As New Cls_UpdatePatch

    Private Sub Frm_Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error GoTo catch_err_exception

        ' Options must be loaded first, because startLink tests strOrcaPushUrl and StartPusher
        ' copies the loaded values.
        Call LoadRegData_Option()
        Call startLink()
        Exit Sub
catch_err_exception:
        Call ShowMsg_OnError(Err.Number, Err.Description, "Frm_Main_Load")
    End Sub

    Private Sub MnuTool_Option_Click(sender As Object, e As EventArgs) Handles MnuTool_Option.Click
        On Error GoTo catch_err_exception

        Call OpenDialog_Option()
        Exit Sub
catch_err_exception:
        renveLinLinkStopFlag = False
        Call ShowMsg_OnError(Err.Number, Err.Description, "MnuTool_Option_Click")
    End Sub

    Private Sub OpenDialog_Option()
        On Error GoTo catch_err_exception

        renveLinLinkStopFlag = True
        Frm_Option.ShowDialog()
        renveLinLinkStopFlag = False
        Exit Sub
catch_err_exception:
        renveLinLinkStopFlag = False
        Call ShowMsg_OnError(Err.Number, Err.Description, "OpenDialog_Option")
    End Sub

    Private Sub LoadRegData_Option()
        On Error GoTo catch_err_exception
        Dim strWork As String = ""
        Dim i As Integer = 1

        With udtOnshiLinkOption
            ' The 30-second default is set before the loop, so it stays when the stored interval
            ' is missing or not numeric.
            .intOpReconnectIntervalSec = 30
        End With

        ' Each item ID from 1 to oiiMAX_INDEX fills its matching field. Numeric items are taken
        ' only when IsNumeric passes: "abc" leaves the interval at 30, and "12.5" passes but CInt
        ' rounds it to 12. A value too large for Integer raises an error, so the loop stops and
        ' later items stay unread.
        For i = 1 To enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiMAX_INDEX
            strWork = clsGetRegOption.Get_OptionItemRegData(i)

            Select Case i
                Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiORCA_OPERATION_TYPE  ' ORCAの操作タイプ番号
                    If IsNumeric(strWork) Then
                        udtOnshiLinkOption.intOrcaOperationType = CInt(strWork)
                    End If
                Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiORCA_PUSH_URL  ' ORCAプッシュ通信URL
                    udtOnshiLinkOption.strOrcaPushUrl = strWork
                Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiBELLATRA_SVR_HOST_URL  ' 歯科支援システムサーバーのホスト名
                    udtOnshiLinkOption.strBellatraSvrHostUrl = strWork
                Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiBELLATRA_LOGIN_COMPUTER_ID  ' 歯科支援システムへログインするユーザーのコンピュータID
                    udtOnshiLinkOption.strBellatraLoginComputerId = strWork
                Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiOP_RECONNECT_INTERVAL_SEC  ' プッシュ通信の再接続間隔(秒)
                    If IsNumeric(strWork) Then
                        udtOnshiLinkOption.intOpReconnectIntervalSec = CInt(strWork)
                    End If
            End Select
        Next
        Exit Sub
catch_err_exception:
        Call ShowMsg_OnError(Err.Number, Err.Description, "LoadRegData_Option")
    End Sub

    Private Sub startLink()
        On Error GoTo catch_err_exception

        ' Logs are cleared on each start, before the URL check.
        Call clsOrcaPusherLinkLogs.Clear_LinkLogs()
        ' With no URL, answering Yes only opens the dialog. The pusher is not started from here
        ' afterwards.
        If udtOnshiLinkOption.strOrcaPushUrl = "" Then
            If MsgBox("[オプション設定]を今すぐ設定しますか?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "確認メッセージ") <> MsgBoxResult.Yes Then
                Exit Sub
            End If
            Call OpenDialog_Option()
        Else
            ' ORCAプッシュ通信
            Call StartPusher()
        End If
        Exit Sub
catch_err_exception:
        Call ShowMsg_OnError(Err.Number, Err.Description, "startLink")
    End Sub


    Private Sub MnuTool_LogStatus_Click(sender As Object, e As EventArgs) Handles MnuTool_LogStatus.Click

        On Error GoTo catch_err_exception

        Frm_LinkLogStatus.Show()
        Exit Sub
catch_err_exception:
        Call ShowMsg_OnError(Err.Number, Err.Description, "MnuTool_LogStatus_Click")
    End Sub

    Private Sub MnuTool_Exit_Click(sender As Object, e As EventArgs) Handles MnuTool_Exit.Click
        On Error GoTo catch_err_exception

        ' Application.Exit raises FormClosing, which stops the push client.
        Application.Exit()
        Exit Sub
catch_err_exception:
    End Sub

    Private Sub MnuTool_Version_Click(sender As Object, e As EventArgs) Handles MnuTool_Version.Click
        On Error GoTo catch_err_exception

        Frm_Version.Show()
        Exit Sub
catch_err_exception:
        Call ShowMsg_OnError(Err.Number, Err.Description, "MnuTool_Version_Click")

    End Sub

    Private Sub MnuTool_CheckUpdatePatch_Click(sender As Object, e As EventArgs) Handles MnuTool_CheckUpdatePatch.Click
        On Error GoTo catch_err_exception
        Dim strVerInfo As String = ""

        ' The flag stays True through the update check and the confirmation prompt, and each
        ' return path below resets it.
        renveLinLinkStopFlag = True
        With clsUpdPatch
            If Not .Check_NewUpdatePatch() Then
                renveLinLinkStopFlag = False
                MsgBox("新しい更新プログラムは見つかりませんでした", MsgBoxStyle.Exclamation, "エラーメッセージ")
                Exit Sub
            End If
            strVerInfo = "Ver." & .pmPatchVerNo & "(" & .pmPatchUpDateTime & ")"

            If MsgBoxResult.No = MsgBox("[" & strVerInfo & "]版の更新プログラムが見つかりました" & vbCrLf & "今すぐプログラムの更新を実行しますか?",
                              MsgBoxStyle.Question Or MsgBoxStyle.YesNo,
                              "更新確認") Then
                renveLinLinkStopFlag = False
                Exit Sub
            End If
            .UpdateStart_NewPatch()
        End With
        renveLinLinkStopFlag = False
        Exit Sub
catch_err_exception:
        renveLinLinkStopFlag = False
        Call ShowMsg_OnError(Err.Number, Err.Description, "MnuTool_CheckUpdatePatch_Click")
    End Sub

    ''' <summary>
    ''' As an Async Sub, StartPusher returns to startLink at its first incomplete await. Exceptions
    ''' from StartAsync surface on the UI synchronization context, not in startLink's error handler.
    ''' </summary>
    Private Async Sub StartPusher()
        With clsOrcaPushClient
            .pmOpOrcaType = udtOnshiLinkOption.intOrcaOperationType
            .pmOpOrcaPushUrl = udtOnshiLinkOption.strOrcaPushUrl
            .pmOpReconnectIntervalSec = udtOnshiLinkOption.intOpReconnectIntervalSec
            Await .StartAsync()
        End With

    End Sub

    ''' <summary>
    ''' Async Sub: the close is not held back while StopAsync completes, so the form can finish
    ''' closing before the client has stopped.
    ''' </summary>
    Private Async Sub Frm_Main_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Mono finalizes the tray icon even after Dispose; a visible one then blocks the exit.
        NotifyIcon1.Visible = False
        Await clsOrcaPushClient.StopAsync()
    End Sub
End Class
