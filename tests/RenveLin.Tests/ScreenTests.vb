''' <summary>
''' Shows two windows and checks their controls. The version window's label must show its version
''' text. The link-log window must list entries that the test writes straight into the module-wide
''' log arrays.
''' </summary>
Public Class ScreenTests

    <Fact>
    Public Sub VersionWindowShowsVersionAndDate()
        Using frmVersion As New Frm_Version
            frmVersion.Show()
            Assert.Equal("Ver.1.00.01 ( 2026年02月04日 )", frmVersion.Lbl_AppVerNo.Text)
        End Using
    End Sub

    <Fact>
    Public Sub LinkLogWindowListsEntriesWithNamesAndColours()
        With clsOrcaPusherLinkLogs
            .Clear_LinkLogs()
            ' Index 0 gets only a method type, so its other columns stay blank after the clear.
            .dtLog_LogMethodType(0) = 1
            .dtLog_LogMethodType(1) = 15
            .dtLog_EventType(1) = 1
            .dtLog_PaNo(1) = "00012"
            .dtLog_ApiMethodStatus(1) = 2
            .dtLog_ApiResultMessage(1) = "処理終了"
            .dtLog_LogMethodType(2) = 15
            .dtLog_ApiMethodStatus(2) = 9
            .dtLog_ErrMsgText(2) = "接続できません"
        End With

        Using frmLog As New Frm_LinkLogStatus
            frmLog.Show()
            Dim lstItems = frmLog.Lstv_LogStatus.Items.Cast(Of ListViewItem).Select(
                Function(lviItem) String.Join("|", lviItem.SubItems.Cast(Of ListViewItem.ListViewSubItem).Take(6).Select(Function(lvsItem) lvsItem.Text)) & "|" & lviItem.BackColor.Name).ToList()
            ' Rows run newest first, and each is numbered index plus one, so index 2 heads the
            ' list as 0003. Status 9 shows the error text on a light-yellow row, and status 2
            ' shows the result message on a light-gray row.
            Assert.Equal({"0003|サーバー通知|エラー||| 接続できません|LightYellow",
                          "0002|サーバー通知|処理済み|患者登録|00012| 処理終了|LightGray",
                          "0001|Pusher起動|処理待ち||||White"}, lstItems)
        End Using
    End Sub

End Class
