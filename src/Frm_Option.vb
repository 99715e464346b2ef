''' <summary>
''' Options dialog for the link settings. On load it fills the operation-type combo first, because
''' the load step then selects entries by list position. It then reads each option through
''' clsGetRegOption, one item number at a time, and puts the values into the controls. OK runs
''' Check_InputData, then writes each item under cnORCA_PUSHER_REGISTRY_KEY_NAME_MY_APP, copies some
''' values into udtOnshiLinkOption, and closes. The certificate checkbox controls whether the
''' certificate path, browse button and password are enabled, both on load and on each click.
''' </summary>
Public Class Frm_Option
    Dim clsGetRegOption As New Cls_GetRegistOption

    Private Sub Frm_Option_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrorHandler

        ' The combo must be bound before LoadRegData_Option runs. Setting SelectedIndex on an
        ' empty list raises an error, which jumps to the handler and leaves all later items
        ' unloaded.
        Init_ComboBox()
        LoadRegData_Option()

        Exit Sub
ErrorHandler:
        ShowMsg_OnError(Err.Number, Err.Description, "Frm_Option_Load")
    End Sub

    ''' <summary>
    ''' Closes without saving, so edits are dropped and the registry stays as it was loaded.
    ''' </summary>
    Private Sub Cmd_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_Cancel.Click
        On Error GoTo ErrorHandler

        Me.Close()

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Init_ComboBox()
        On Error GoTo ErrorHandler

        '運用形態コンボを初期化
        AddCmb_OrcaOperationType()


        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Rebuilds the combo as a bound DataTable. Row 0 is a placeholder with id 0, followed by one
    ''' row for each operation type the loop recognises.
    ''' </summary>
    Private Sub AddCmb_OrcaOperationType()
        On Error GoTo ErrorHandler

        Dim intIdxL As Integer
        Dim intCntAdd As Integer
        Dim intWorkId As Integer
        Dim strWorkCaption As String
        Dim dt As DataTable
        Dim row As DataRow

        dt = New DataTable
        ' Columns added by name only are String columns, so ids are held as text and SelectedValue
        ' comes back as a string such as "1".
        dt.Columns.Add("id")
        dt.Columns.Add("name")

        'アイテムをクリア
        With Cmb_OrcaOperationType
            .Items.Clear()
        End With

        '空データ追加
        row = dt.NewRow()
        row("id") = 0
        row("name") = "(未選択)"
        dt.Rows.Add(row)

        intCntAdd = 0

        ' Every index from 1 to ootMAX_INDEX is visited, but only the two matched cases add a row.
        ' Any other index leaves intWorkId at 0 and is skipped.
        For intIdxL = 1 To enORCA_OPERATION_TYPE.ootMAX_INDEX Step 1

            intWorkId = 0
            strWorkCaption = ""
            Select Case intIdxL
                Case enORCA_OPERATION_TYPE.ootWEB_ORCA_ONPRE
                    intWorkId = enORCA_OPERATION_TYPE.ootWEB_ORCA_ONPRE
                    strWorkCaption = "webORCA（オンプレ）"
                Case enORCA_OPERATION_TYPE.ootWEB_ORCA_CLOUD
                    intWorkId = enORCA_OPERATION_TYPE.ootWEB_ORCA_CLOUD
                    strWorkCaption = "webORCA（クラウド）"
            End Select

            If intWorkId <> 0 Then

                row = dt.NewRow()
                row("id") = intWorkId
                row("name") = strWorkCaption
                dt.Rows.Add(row)

                'アイテムの加算
                intCntAdd += 1

            End If

        Next

        'デフォルト選択値をセット
        With Cmb_OrcaOperationType
            ' データソースにDataTableを設定
            .DataSource = dt
            ' 表示するカラム名を指定
            .DisplayMember = "name"
            ' 値のカラム名を指定
            .ValueMember = "id"
            '初期選択の設定
            .SelectedIndex = 0

        End With

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Loads the stored options into the controls by walking every item id in ascending order, so a
    ''' value loaded early can affect how later items are handled.
    ''' </summary>
    Private Sub LoadRegData_Option()
        On Error GoTo ErrorHandler

        Dim strGetValue As String
        Dim intIdxL As Integer
        Dim blnSetValue As Boolean

        '初期値を設定
        Me.Txt_ReconnectIntervalSec.Text = "30"

        '各項目の読み込み
        For intIdxL = 1 To enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiMAX_INDEX Step 1

            '値を取得
            strGetValue = clsGetRegOption.Get_OptionItemRegData(intIdxL)

            'フォームにロード
            Select Case intIdxL

                Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiORCA_OPERATION_TYPE
                    '運用形態

                    If IsNumeric(strGetValue) = True Then
                        ' The stored number is used as a list position, not matched against the id
                        ' column. A number outside 0 to the row count raises an error, which stops
                        ' the load at this item.
                        Me.Cmb_OrcaOperationType.SelectedIndex = CInt(strGetValue)
                    End If

                Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiORCA_PUSH_URL
                    '連携サーバーURL
                    Me.Txt_OrcaPushUrl.Text = strGetValue

                Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiBELLATRA_SVR_HOST_URL

                    If strGetValue = "" Then
                        strGetValue = "https://"
                    End If

                    '本システムの接続先URL
                    Me.Txt_BellatraSvrHostUrl.Text = strGetValue


                Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiBELLATRA_LOGIN_COMPUTER_ID

                    '本システムのログインに使用する端末ID
                    Me.Txt_BellatraLoginComputerId.Text = strGetValue

                Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiORCA_CLOUD_SSL_AUTH_MODE

                    If IsNumeric(strGetValue) = True Then

                        ' Only the value 1 checks the box; 0, any other number or non-numeric text
                        ' leaves it unchecked.
                        blnSetValue = (CInt(strGetValue) = 1)

                    Else
                        blnSetValue = False

                    End If

                    '証明書ファイルを使用
                    Me.Chk_CloudSslAuthFlag.Checked = blnSetValue

                    ' Sets the enabled state of the certificate controls here, because assigning
                    ' Checked in code does not raise the Click handler that normally does this.
                    ChkedOnOff_CloudSslAuth()

                Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiORCA_CLOUD_SSL_AUTH_CERT_FILE_NAME

                    '証明書ファイルパス
                    If Me.Chk_CloudSslAuthFlag.Checked = True Then
                        ' Uses whatever checkbox state an earlier iteration left. If the auth-mode
                        ' item's number were higher than this one, the box would still be
                        ' unchecked and the path would not be loaded.
                        Me.Txt_SslCertFile.Text = strGetValue
                    End If

                Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiORCA_CLOUD_SSL_AUTH_CERT_FILE_PASSWD

                    '証明書ファイルパスワード
                    If Me.Chk_CloudSslAuthFlag.Checked = True Then
                        Me.Txt_SslCertFilePasswd.Text = strGetValue
                    End If


                Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiOP_RECONNECT_INTERVAL_SEC
                    If IsNumeric(strGetValue) = True Then
                        ' A missing or non-numeric stored value keeps the default of "30" set
                        ' before the loop.
                        Me.Txt_ReconnectIntervalSec.Text = strGetValue
                    End If

            End Select

        Next

        Exit Sub
ErrorHandler:
        ShowMsg_OnError(Err.Number, Err.Description, "LoadRegData_Option")
    End Sub

    ''' <summary>
    ''' Each recognised item sets strRegValue in its Case and then falls through to the registry
    ''' write. Items that map to no registry name, or that reach Case Else, are not written.
    ''' </summary>
    Private Sub SaveRegData_Option()
        On Error GoTo ErrorHandler

        Dim regTgtPath As String
        Dim strRegName As String
        Dim strRegValue As String
        Dim intIdxL As Integer

        'レジストリパス設定
        regTgtPath = cnORCA_PUSHER_REGISTRY_KEY_NAME_MY_APP

        '各項目の読み込み
        For intIdxL = 1 To enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiMAX_INDEX Step 1

            'フォームから値を取得
            Select Case intIdxL

                Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiORCA_OPERATION_TYPE
                    '運用形態
                    strRegValue = CType(Me.Cmb_OrcaOperationType.SelectedValue, String)

                    '構造体に値をセット
                    udtOnshiLinkOption.intOrcaOperationType = CInt(strRegValue)

                Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiORCA_PUSH_URL
                    '連携サーバーURL
                    strRegValue = Me.Txt_OrcaPushUrl.Text

                    '構造体に値をセット
                    udtOnshiLinkOption.strOrcaPushUrl = strRegValue

                ' The auth mode, certificate path and password are written to the registry only;
                ' they are not copied into udtOnshiLinkOption.
                Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiORCA_CLOUD_SSL_AUTH_MODE
                    '証明書ファイルを使用(1:使用, 0:未使用)
                    strRegValue = IIf(Me.Chk_CloudSslAuthFlag.Checked, "1", "0")

                Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiORCA_CLOUD_SSL_AUTH_CERT_FILE_NAME
                    '証明書ファイルパス
                    strRegValue = Me.Txt_SslCertFile.Text

                Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiORCA_CLOUD_SSL_AUTH_CERT_FILE_PASSWD
                    '証明書ファイルパスワード
                    strRegValue = Me.Txt_SslCertFilePasswd.Text

                Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiBELLATRA_SVR_HOST_URL
                    '本システムの接続先URL
                    strRegValue = Me.Txt_BellatraSvrHostUrl.Text

                    '構造体に値をセット
                    udtOnshiLinkOption.strBellatraSvrHostUrl = strRegValue


                Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiBELLATRA_LOGIN_COMPUTER_ID
                    '本システムのログインに使用する端末ID
                    strRegValue = Me.Txt_BellatraLoginComputerId.Text

                    '構造体に値をセット
                    udtOnshiLinkOption.strBellatraLoginComputerId = strRegValue


                ' Check_InputData has already rejected non-numeric text, so this skip only matters
                ' if the method is called without validating first.
                Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiOP_RECONNECT_INTERVAL_SEC
                    '数値でない場合はスキップ
                    If IsNumeric(Me.Txt_ReconnectIntervalSec.Text) = False Then Continue For

                    strRegValue = Me.Txt_ReconnectIntervalSec.Text

                    '構造体に値をセット
                    udtOnshiLinkOption.intOpReconnectIntervalSec = CInt(strRegValue)


                ' Skipping here keeps a strRegValue left over from a previous item from being
                ' written under this item's name.
                Case Else
                    '設定項目でないのでスキップ
                    Continue For

            End Select

            'CASEから抜けた場合のみ処理実行(CASE抜け実行文)

            'レジストリ名を取得
            strRegName = clsGetRegOption.Get_OptionItemIdToRegValName(intIdxL)

            'レジストリ名が取得できた場合のみ処理実行
            If strRegName <> "" Then

                '値が取得できた場合はレジストリに保存する
                My.Computer.Registry.SetValue(regTgtPath, strRegName, strRegValue)

            End If

        Next

        Exit Sub
ErrorHandler:
        ShowMsg_OnError(Err.Number, Err.Description, "SaveRegData_Option")
    End Sub

    Private Sub Cmd_Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_Ok.Click
        On Error GoTo ErrorHandler

        ' On failure Check_InputData has already shown its own message, so the form simply stays
        ' open for correction.
        If Check_InputData() = True Then

            'データを登録する
            SaveRegData_Option()

            ' The saved values take effect only after a restart; this form does not reload them
            ' into running code.
            MsgBox("設定を有効にするには今すぐプログラムを再起動する必要があります", vbInformation, "確認メッセージ")

            'フォームを閉じる
            Me.Close()
        End If

        Exit Sub
ErrorHandler:
    End Sub


    ''' <summary>
    ''' Returns True only if every check passes. Each failure shows its message and returns False at
    ''' the first failed check, so the user sees only one problem at a time.
    ''' </summary>
    Private Function Check_InputData() As Boolean
        On Error GoTo ErrorHandler


        'サーバーURL(基本)が必須
        If Me.Txt_BellatraSvrHostUrl.Text = "" Then
            MsgBox("[AHISサーバーURL]が設定されていません", vbOKOnly + vbExclamation, "エラーメッセージ")
            Return False
        End If

        'サーバーURL(基本)末尾は「/BELLATRA/」でないとNG
        If Microsoft.VisualBasic.Right(Me.Txt_BellatraSvrHostUrl.Text, 10) <> "/BELLATRA/" Then
            MsgBox("[AHISサーバーURL]の最後は必ず「/BELLATRA/」を設定する必要があります。", vbOKOnly + vbExclamation, "エラーメッセージ")
            Return False
        End If


        If IsNumeric(Me.Txt_BellatraLoginComputerId.Text) = False Then
            ' Empty text is not numeric, so a blank terminal id fails here as well.
            MsgBox("[AHISログイン端末ID]が設定されていません", vbOKOnly + vbExclamation, "エラーメッセージ")
            Return False
        End If


        If IsNumeric(Me.Txt_ReconnectIntervalSec.Text) = False Then
            MsgBox("[再接続までの間隔]が設定されていません", vbOKOnly + vbExclamation, "エラーメッセージ")
            Return False
        End If

        ' CInt rounds before comparing, so "9.6" becomes 10 and passes. A numeric value too large
        ' for Integer makes CInt fail, and the function then shows the error and returns False.
        If CInt(Me.Txt_ReconnectIntervalSec.Text) < 10 Then
            MsgBox("[再接続までの間隔]に10秒以下の数値は設定できません", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラーメッセージ")
            Return False
        End If

        Return True

        Exit Function
ErrorHandler:
        ' After the handler the function ends without a Return, so it yields False and the OK
        ' handler does not save.
        ShowMsg_OnError(Err.Number, Err.Description, "Check_InputData")
    End Function

    ''' <summary>
    ''' The three certificate controls follow the checkbox, so they are usable only while
    ''' certificate authentication is checked.
    ''' </summary>
    Private Sub ChkedOnOff_CloudSslAuth()
        On Error GoTo ErrorHandler

        Dim blnTgtStatus As Boolean

        blnTgtStatus = Me.Chk_CloudSslAuthFlag.Checked

        Me.Txt_SslCertFile.Enabled = blnTgtStatus
        Me.Cmd_OpenFile_SslCertFile.Enabled = blnTgtStatus
        Me.Txt_SslCertFilePasswd.Enabled = blnTgtStatus

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Cmd_OpenFile_SslCertFile_Click(sender As Object, e As EventArgs) Handles Cmd_OpenFile_SslCertFile.Click
        On Error GoTo ErrorHandler

        Dim dlgOpenFile As New OpenFileDialog

        '証明書ファイルを選択する
        If dlgOpenFile.ShowDialog(Me) = DialogResult.OK Then
            ' Only a confirmed choice replaces the path; cancelling keeps the current text.
            Me.Txt_SslCertFile.Text = dlgOpenFile.FileName
        End If
        dlgOpenFile.Dispose()

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Chk_CloudSslAuthFlag_Click(sender As Object, e As EventArgs) Handles Chk_CloudSslAuthFlag.Click
        On Error GoTo ErrorHandler

        ' Click fires after the checkbox has toggled, so the helper reads the new state.
        ChkedOnOff_CloudSslAuth()

        Exit Sub
ErrorHandler:
    End Sub


End Class
