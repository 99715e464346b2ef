''' <summary>
''' Drives the options dialog Frm_Option against the program's registry key. Values confirmed with
''' OK must be saved there, loaded into udtOnshiLinkOption when Frm_Main is shown, and shown again
''' by a new dialog. Each invalid entry must show its own message, and Cancel must save nothing.
''' Each test seeds the registry values it relies on, and the Options collection keeps these tests
''' from running alongside PushLinkTests, which also change registry options and udtOnshiLinkOption.
''' </summary>
<Collection("Options")>
Public Class OptionsDialogTests

    Private Const cnREG_KEY As String = "HKEY_CURRENT_USER\Software\RenveLin"

    Private Shared Sub Click_CheckBox(chkBox As CheckBox)
        ' CheckBox has no PerformClick, so its protected OnClick is invoked through reflection.
        ' With AutoCheck on, that toggles Checked and raises Click as a user's click would.
        GetType(CheckBox).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(chkBox, {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub OkSavesEveryItemAndTheNextStartAndDialogReadThemBack()
        ' Auth mode 0 makes the dialog open with the certificate file box disabled, so the later
        ' click must enable it.
        My.Computer.Registry.SetValue(cnREG_KEY, "opOrcaCloudSslAuthMode", "0")
        Using frmOption As New Frm_Option
            frmOption.Show()
            Assert.False(frmOption.Txt_SslCertFile.Enabled)
            frmOption.Cmb_OrcaOperationType.SelectedIndex = 2
            frmOption.Txt_OrcaPushUrl.Text = "wss://cloud.example/ws"
            Click_CheckBox(frmOption.Chk_CloudSslAuthFlag)
            Assert.True(frmOption.Txt_SslCertFile.Enabled)
            frmOption.Txt_SslCertFile.Text = "/certs/client.p12"
            frmOption.Txt_SslCertFilePasswd.Text = "secret"
            frmOption.Txt_BellatraSvrHostUrl.Text = "http://127.0.0.1:18920/BELLATRA/"
            frmOption.Txt_BellatraLoginComputerId.Text = "12"
            frmOption.Txt_ReconnectIntervalSec.Text = "45"

            ' All entries are valid, so OK shows only the restart message, then closes and
            ' disposes the dialog.
            Assert.Equal({"設定を有効にするには今すぐプログラムを再起動する必要があります"}, Answer_MessageBoxes(Sub() frmOption.Cmd_Ok.PerformClick()))
            Assert.True(frmOption.IsDisposed)
        End Using

        ' The checked box is stored as 1 and the numbers as text, e.g. 45 as "45".
        Dim strSaved = {"opOrcaOperationType", "opOrcaPushUrl", "opOrcaCloudSslAuthMode", "opOrcaCloudSslCertFileName", "opOrcaCloudSslCertFilePasswd",
                        "opBellatraSvrHostUrl", "opBellatraLoginComputerId", "opRecconectIntervalSec"}.Select(Function(strName) CStr(My.Computer.Registry.GetValue(cnREG_KEY, strName, Nothing)))
        Assert.Equal({"2", "wss://cloud.example/ws", "1", "/certs/client.p12", "secret", "http://127.0.0.1:18920/BELLATRA/", "12", "45"}, strSaved)

        ' Resetting the structure first means the asserts below pass only if showing Frm_Main
        ' reloaded the saved options.
        udtOnshiLinkOption = New tpONSHI_LINK_OPTION
        Using frmMain As New Frm_Main
            frmMain.Show()
            frmMain.Close()
        End Using
        Assert.Equal(2, udtOnshiLinkOption.intOrcaOperationType)
        Assert.Equal("wss://cloud.example/ws", udtOnshiLinkOption.strOrcaPushUrl)
        Assert.Equal("http://127.0.0.1:18920/BELLATRA/", udtOnshiLinkOption.strBellatraSvrHostUrl)
        Assert.Equal("12", udtOnshiLinkOption.strBellatraLoginComputerId)
        Assert.Equal(45, udtOnshiLinkOption.intOpReconnectIntervalSec)

        Using frmOption As New Frm_Option
            frmOption.Show()
            Assert.Equal(2, frmOption.Cmb_OrcaOperationType.SelectedIndex)
            Assert.True(frmOption.Chk_CloudSslAuthFlag.Checked)
            Assert.True(frmOption.Txt_SslCertFile.Enabled)
            Assert.Equal("/certs/client.p12", frmOption.Txt_SslCertFile.Text)
            Assert.Equal("secret", frmOption.Txt_SslCertFilePasswd.Text)
            Assert.Equal("45", frmOption.Txt_ReconnectIntervalSec.Text)
            ' Unchecking the reloaded box disables the certificate fields again; the password box
            ' is checked here.
            Click_CheckBox(frmOption.Chk_CloudSslAuthFlag)
            Assert.False(frmOption.Txt_SslCertFilePasswd.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub BadEntriesShowTheirMessageAndCancelSavesNothing()
        My.Computer.Registry.SetValue(cnREG_KEY, "opBellatraSvrHostUrl", "http://saved/BELLATRA/")
        My.Computer.Registry.SetValue(cnREG_KEY, "opBellatraLoginComputerId", "3")
        My.Computer.Registry.SetValue(cnREG_KEY, "opRecconectIntervalSec", "30")
        ' Each case breaks one rule and keeps the other two fields valid: an empty URL, a URL not
        ' ending in /BELLATRA/, a non-numeric computer ID, an empty interval, and 9 seconds, which
        ' falls in the range the message refuses.
        Dim arrCases = {({"", "5", "30"}, "[AHISサーバーURL]が設定されていません"),
                        ({"http://h/BELLATRA", "5", "30"}, "[AHISサーバーURL]の最後は必ず「/BELLATRA/」を設定する必要があります。"),
                        ({"http://h/BELLATRA/", "端末", "30"}, "[AHISログイン端末ID]が設定されていません"),
                        ({"http://h/BELLATRA/", "5", ""}, "[再接続までの間隔]が設定されていません"),
                        ({"http://h/BELLATRA/", "5", "9"}, "[再接続までの間隔]に10秒以下の数値は設定できません")}

        Using frmOption As New Frm_Option
            frmOption.Show()
            For Each tplCase In arrCases
                frmOption.Txt_BellatraSvrHostUrl.Text = tplCase.Item1(0)
                frmOption.Txt_BellatraLoginComputerId.Text = tplCase.Item1(1)
                frmOption.Txt_ReconnectIntervalSec.Text = tplCase.Item1(2)
                Assert.Equal({tplCase.Item2}, Answer_MessageBoxes(Sub() frmOption.Cmd_Ok.PerformClick()))
                ' A refused OK leaves the dialog open, so each case reuses the same form.
                Assert.True(frmOption.Visible)
            Next
            frmOption.Cmd_Cancel.PerformClick()
            Assert.True(frmOption.IsDisposed)
        End Using

        Assert.Equal("http://saved/BELLATRA/", My.Computer.Registry.GetValue(cnREG_KEY, "opBellatraSvrHostUrl", Nothing))
        Assert.Equal("3", My.Computer.Registry.GetValue(cnREG_KEY, "opBellatraLoginComputerId", Nothing))
        Assert.Equal("30", My.Computer.Registry.GetValue(cnREG_KEY, "opRecconectIntervalSec", Nothing))
    End Sub

End Class
