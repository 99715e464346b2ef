Imports Microsoft.VisualBasic.CompilerServices

Module Mod_Common
    '連携オプションの基本情報
    Public Structure tpONSHI_LINK_OPTION
        Public intOrcaOperationType As Integer                  'Orca側連携区分（1:WEBORCA現場設置, 2:WEBORCAクラウド）
        Public strOrcaPushUrl As String                         'ORCA 接続エンドポイントURL
        Public strBellatraSvrHostUrl As String                      'Ahis側受信エンドポイントURL
        Public strBellatraLoginComputerId As String                 'Ahis側連携用コンピュータID
        Public intOpReconnectIntervalSec As Integer             '再接続秒数(無効:0)
    End Structure
    ''' <summary>
    ''' Value-type structure: fields stay Nothing or 0 until set, and a local copy does not write
    ''' back.
    ''' </summary>
    Public udtOnshiLinkOption As tpONSHI_LINK_OPTION

    Public clsOrcaPusherLinkLogs As New Cls_LinkLogs                'PUSHER連携用 LOGクラス

    ''' <summary>
    ''' Empty until Main passes the single-instance check.
    ''' </summary>
    Public renveLinAppPath As String = ""                     'Ahis系アプリ格納フォルダパス
    Public renveLinLinkStopFlag As Boolean = False            'RenveLin 停止フラグ


    '■PUSHER連携 定数
    Public Const cnORCA_PUSHER_SYSTEM_VER_NO As String = "1.00.01"                                '本システムのバージョン番号
    ''' <summary>
    ''' Frm_Version parses this with Date.Parse under the current culture, so keep a format that
    ''' culture reads.
    ''' </summary>
    Public Const cnORCA_PUSHER_SYSTEM_VER_UPDATE As String = "2026/02/04"                         '本システム最終バージョン更新日付

    Public Const cnORCA_PUSHER_FOLDER_PATH As String = "C:\Quarirel\RenveLin\"                  'RenveLin基準パス

    Public Const cnORCA_PUSHER_REGISTRY_KEY_NAME_MY_APP As String = "HKEY_CURRENT_USER\Software\RenveLin"
    '                                                                   'RenveLin用レジストリキー

    Public Const cnLINK_LOGS_DATA_MAX_COUNT As Integer = 99999                                    '連携ログデータ最大行数

#Region " 列挙定数 "
    'Orcaオペレーション区分 Enumeration
    Public Enum enORCA_OPERATION_TYPE
        ootWEB_ORCA_ONPRE = 1          'WEBORCA 現場設置
        ootWEB_ORCA_CLOUD = 2          'WEBORCA クラウド

        ''' <summary>
        ''' Shares value 2 with ootWEB_ORCA_CLOUD, so converting 2 to text may yield either name.
        ''' </summary>
        ootMAX_INDEX = 2
    End Enum

    'Orca Push APIメソッド状態コード Enumeration
    Public Enum enORCA_PUSHER_LINK_LOG_API_METHOD_STATUS_CODE
        ''' <summary>
        ''' Zero is the default of an unset field of this type, so unset statuses read as mscWAIT.
        ''' </summary>
        mscWAIT = 0
        oscRESPONSE = 1
        oscSUCCESS = 2             '成功
        oscERROR = 9              'エラー
    End Enum

    'Orca Push連携ログメソッド分類 Enumeration
    Public Enum enORCA_PUSHER_LINK_LOG_METHOD_TYPE
        algPUSHER_START = 1
        algPUSHER_CONNECT = 2
        algPUSHER_DISCONNECT = 3
        algPUSHER_STOP = 4
        algSUBSCRIBE_REQUEST = 7
        algSUBSCRIBED = 8
        algEVENT_RECIEVE = 10
        algREQUEST_API = 15
        algETC = 99
    End Enum

    'Orcaオペレーション設定項目 Enumeration
    Public Enum enORCA_PUSHER_LINK_OPTION_ITEM_ID
        oiiORCA_OPERATION_TYPE = 1                              'Orcaオペレーション区分
        oiiORCA_PUSH_URL = 2                                    'ORCA 接続エンドポイント
        oiiORCA_CLOUD_SSL_AUTH_MODE = 11                        'ORCA クラウド用SSL証明書の認証モード
        oiiORCA_CLOUD_SSL_AUTH_CERT_FILE_NAME = 12              'ORCA クラウド用SSL証明書ファイル名
        oiiORCA_CLOUD_SSL_AUTH_CERT_FILE_PASSWD = 13            'ORCA クラウド用SSL証明書パスワード

        oiiBELLATRA_SVR_HOST_URL = 21                               'AHIS受信側エンドポイント
        oiiBELLATRA_LOGIN_COMPUTER_ID = 22                          'AHIS受信側コンピュータID

        oiiOP_RECONNECT_INTERVAL_SEC = 51                       '再接続秒数(無効:0)

        oiiMAX_INDEX = 99
    End Enum

    'Orca Push通知タスクトラン区分(EventLink用)
    Public Enum enTASKTRAN_TYPE
        ttORCA_PUSH_API_PATIENT_INFORMATION = 51              'WebORCAPushによる患者情報変更連絡(患者IDあり)
    End Enum

    'Pusher連携_EndPoint(Webclient)関連タイプ
    Public Enum enORCA_API_REQUEST_TYPE
        rqtGET_PATIENT_INFO = 1
    End Enum
    Public Enum enORCA_API_METHOD_TYPE
        amtGET = 0
        amtPOST = 1
    End Enum

    '文字変換用 判別のための定数
    Public Enum enCHG_CHAR_PARA
        ''' <summary>
        ''' Mode and data-type members reuse 1 and 2, so compare a member only with others of its
        ''' own group.
        ''' </summary>
        dpMODE_TOCTL = 1
        dpMODE_TOREC = 2
        dpDTYPE_STRING = 1
        dpDTYPE_NUM = 2
    End Enum

    'WebORCA 通知情報 種別
    Public Enum enORCA_PUSH_EVENT_TYPE
        opetPATIENT_INFOMATION = 1        '患者情報(Event_ORCA_PatientInformation)
        opetPATIENT_ACCOUNT = 2         '会計               (Event_ORCA_PatientAccount)
    End Enum
#End Region

#Region " ■本体メイン処理 "
    Public Sub Main()

        ' エラートラップ設定
        On Error GoTo ERR_PROC

        ' 既に起動している場合、終了する
        Dim cntBellatraOnshiLink As Integer = Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).Length
        ' Counts every process with this executable name, including this one, so a second instance
        ' exits silently.
        If cntBellatraOnshiLink > 1 Then
            Exit Sub
        End If

        'RenveLin格納フォルダパスセット
        renveLinAppPath = cnORCA_PUSHER_FOLDER_PATH

        'メインフォーム 起動
        Dim startForm As New Frm_Main()
        startForm.Visible = False
        startForm.ShowDialog()
        ' ShowDialog blocks until the main form closes; Application.Run then runs a formless
        ' message loop until Application.Exit or ExitThread. When Application.Exit closed the form,
        ' it is disposed and no loop is run: under Mono that loop would never end.
        If Not startForm.IsDisposed Then Application.Run()

SUB_EXIT:
        Exit Sub

ERR_PROC:
        Call ShowMsg_OnError(Err.Number, Err.Description, "main")
        GoTo SUB_EXIT
    End Sub
#End Region

#Region " Public Function(Public処理) "
    ''' <summary>
    ''' Returns the message box result; if showing the box fails, the error is swallowed and 0 is
    ''' returned.
    ''' </summary>
    Public Function ShowMsg_OnError(ByVal intErNo As Integer, ByVal strErText As String, ByVal strErrEvtName As String) As Integer
        'エラートラップ設定
        On Error GoTo ErrorHandler

        ShowMsg_OnError = MsgBox("エラー番号：" & CStr(intErNo) & vbCr & "エラー内容：" & strErText & vbCr & "エラー箇所：" & strErrEvtName, MsgBoxStyle.Exclamation, "予期しないエラー(bellatraOnShiLink)")
        Exit Function

ErrorHandler:
    End Function
#End Region

End Module
