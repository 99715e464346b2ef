''' <summary>
''' ORCA push notification link: keeps a WebSocket to the push server, subscribes to the patient
''' information event, logs every step to clsOrcaPusherLinkLogs and notifies the AHIS server of
''' each event.
''' </summary>
Public Class Cls_OrcaPushClient

    '定数定義
    Private Const cnORCA_PUSH_EVENT_PATIENT_INFOMATION As String = "patient_infomation"          '患者情報イベント名
    ''' <summary>
    ''' Only recorded in the log row; the request itself is always made with HttpClient.GetAsync.
    ''' </summary>
    Private Const cnAPI_METHOD_GET As String = "GET"                                              'REST API手順名
    ''' <summary>
    ''' An Api_Result equal to this gives success. Any other value, or no Api_Result at all, gives
    ''' error, as with the AHIS stub's 10 for an unknown patient.
    ''' </summary>
    Private Const cnAPI_RESULT_SUCCESS As String = "00"                                           'Api_Result 正常終了

    ''' <summary>
    ''' Read by StartAsync and Connect_ReceiveEvents, so set these three through the pm properties
    ''' before StartAsync. A reconnect interval of 0 or less ends StartAsync at the first
    ''' disconnect.
    ''' </summary>
    Private intPcOrcaType As Integer = 0
    Private strPcOrcaPushUrl As String = ""
    Private intPcReconnectIntervalSec As Integer = 0

    ''' <summary>
    ''' A new source is made by each StartAsync and cancelled by StopAsync. Before any start it is
    ''' Nothing, and StopAsync then only writes its log row.
    ''' </summary>
    Private ctsPcStop As Threading.CancellationTokenSource
    Private clsGetRegOption As New Cls_GetRegistOption
    Private clsWebApi As New Cls_OrcaWebApi
    Private Shared hcPcHttpClient As New System.Net.Http.HttpClient

    Public Property pmOpOrcaType As Integer
        Get
            Return (intPcOrcaType)
        End Get
        Set(value As Integer)
            intPcOrcaType = value
        End Set
    End Property

    Public Property pmOpOrcaPushUrl As String
        Get
            Return (strPcOrcaPushUrl)
        End Get
        Set(value As String)
            strPcOrcaPushUrl = value
        End Set
    End Property

    Public Property pmOpReconnectIntervalSec As Integer
        Get
            Return (intPcReconnectIntervalSec)
        End Get
        Set(value As Integer)
            intPcReconnectIntervalSec = value
        End Set
    End Property

    '【機能】     ORCAプッシュ通信を開始し、StopAsyncまで接続(切断時は再接続)を続ける関数
    '【戻り値】   Task
    Public Async Function StartAsync() As Task
        Dim ctToken As Threading.CancellationToken
        Dim strErrText As String

        ctsPcStop = New Threading.CancellationTokenSource
        ctToken = ctsPcStop.Token
        Write_Log(enORCA_PUSHER_LINK_LOG_METHOD_TYPE.algPUSHER_START)

        Do
            strErrText = ""
            Try
                ' The receive loop has no normal exit, so this returns only by an exception: a
                ' server close, a network or certificate error, a message it cannot handle, or the
                ' cancellation from StopAsync.
                Await Connect_ReceiveEvents(ctToken)
            Catch ex As Exception
                strErrText = ex.Message
            End Try
            ' A cancelled run exits before the disconnect row, so a stop leaves no disconnect row
            ' and no retry.
            If ctToken.IsCancellationRequested Then Exit Do

            Write_Log(enORCA_PUSHER_LINK_LOG_METHOD_TYPE.algPUSHER_DISCONNECT, strErrText)

            '再接続秒数が0なら再接続しない
            If intPcReconnectIntervalSec <= 0 Then Exit Do
            Try
                ' For example, 30 seconds waits 30000 ms, and StopAsync cuts the wait short
                ' through TaskCanceledException. Above 2147483 seconds the product overflows
                ' Integer, and that OverflowException is not caught here, so the returned task
                ' faults.
                Await Task.Delay(intPcReconnectIntervalSec * 1000, ctToken)
            Catch ex As TaskCanceledException
                Exit Do
            End Try
        Loop
    End Function

    '【機能】     ORCAプッシュ通信を停止する関数
    '【戻り値】   Task
    Public Function StopAsync() As Task
        ' The stop row is written first and the returned task is already complete, so the receive
        ' loop may still be unwinding when the caller continues.
        Write_Log(enORCA_PUSHER_LINK_LOG_METHOD_TYPE.algPUSHER_STOP)
        'キャンセルで受信中のWebSocketも中断される
        If ctsPcStop IsNot Nothing Then ctsPcStop.Cancel()
        Return Task.CompletedTask
    End Function

    '【機能】     プッシュサーバーへ接続・購読し、切断されるまでイベントを受信する関数
    Private Async Function Connect_ReceiveEvents(ctToken As Threading.CancellationToken) As Task
        Dim strMessage As String
        Dim jsnMessage As JObject
        Dim jsnData As JToken
        Dim strPaId As String

        Using wsSocket As New ClientWebSocket
            'クラウド接続で証明書ファイルを使用する場合
            If intPcOrcaType = enORCA_OPERATION_TYPE.ootWEB_ORCA_CLOUD AndAlso clsGetRegOption.Get_OptionItemRegData(enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiORCA_CLOUD_SSL_AUTH_MODE) = "1" Then
                ' The certificate is loaded before ConnectAsync. A missing file or wrong password
                ' therefore throws with no connect row, and StartAsync logs the message as a
                ' disconnect.
                wsSocket.Options.ClientCertificates.Add(New Security.Cryptography.X509Certificates.X509Certificate2(clsGetRegOption.Get_OptionItemRegData(enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiORCA_CLOUD_SSL_AUTH_CERT_FILE_NAME),
                                                                             clsGetRegOption.Get_OptionItemRegData(enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiORCA_CLOUD_SSL_AUTH_CERT_FILE_PASSWD)))
            End If

            Await wsSocket.ConnectAsync(New Uri(strPcOrcaPushUrl), ctToken)
            Write_Log(enORCA_PUSHER_LINK_LOG_METHOD_TYPE.algPUSHER_CONNECT)

            '患者情報イベントを購読する
            strMessage = New JObject From {{"command", "subscribe"}, {"req.id", Guid.NewGuid.ToString}, {"event", cnORCA_PUSH_EVENT_PATIENT_INFOMATION}}.ToString(Formatting.None)
            Await wsSocket.SendAsync(New ArraySegment(Of Byte)(Text.Encoding.UTF8.GetBytes(strMessage)), WebSocketMessageType.Text, True, ctToken)
            Write_Log(enORCA_PUSHER_LINK_LOG_METHOD_TYPE.algSUBSCRIBE_REQUEST)

            Do
                strMessage = Await Receive_Message(wsSocket, ctToken)
                ' DateParseHandling.None keeps data.time a string. Otherwise Json.NET would turn
                ' it into a DateTime, and CStr would reformat the time handed to the task UID.
                jsnMessage = JsonConvert.DeserializeObject(Of JObject)(strMessage, New JsonSerializerSettings With {.DateParseHandling = DateParseHandling.None})

                Select Case CStr(jsnMessage("command"))
                    Case "subscribed"
                        Write_Log(enORCA_PUSHER_LINK_LOG_METHOD_TYPE.algSUBSCRIBED)
                    Case "event"
                        jsnData = jsnMessage("data")
                        strPaId = CStr(jsnData("body")("Patient_ID"))
                        Write_Log(enORCA_PUSHER_LINK_LOG_METHOD_TYPE.algEVENT_RECIEVE, "", enORCA_PUSH_EVENT_TYPE.opetPATIENT_INFOMATION, strPaId)
                        ' This is awaited here, so no further message is read until the
                        ' notification, including any wait on renveLinLinkStopFlag, has finished.
                        Await Notify_BellatraServer(CStr(jsnData("id")), strPaId, CStr(jsnData("time")))
                End Select
            Loop
        End Using
    End Function

    '【機能】     WebSocketから1メッセージ分のテキストを受信する関数(切断時は例外)
    Private Async Function Receive_Message(wsSocket As ClientWebSocket, ctToken As Threading.CancellationToken) As Task(Of String)
        Dim bytBuffer(4095) As Byte
        Dim wsrResult As WebSocketReceiveResult

        Using msMessage As New IO.MemoryStream
            ' A message longer than 4096 bytes arrives over several receives, and the loop appends
            ' them until EndOfMessage.
            Do
                wsrResult = Await wsSocket.ReceiveAsync(New ArraySegment(Of Byte)(bytBuffer), ctToken)
                If wsrResult.MessageType = WebSocketMessageType.Close Then
                    Throw New WebSocketException("ORCAプッシュサーバーから切断されました " & wsrResult.CloseStatusDescription)
                End If
                msMessage.Write(bytBuffer, 0, wsrResult.Count)
            Loop Until wsrResult.EndOfMessage
            ' Decoding once, after the message is complete, keeps a multi-byte UTF-8 character
            ' that is split across two chunks intact.
            Return Text.Encoding.UTF8.GetString(msMessage.ToArray)
        End Using
    End Function

    '【機能】     患者情報イベントをAHISサーバーへ通知し、結果を連携ログに記録する関数
    Private Async Function Notify_BellatraServer(strEventId As String, strPaId As String, strEventTime As String) As Task
        Dim strTaskUid As String
        Dim strApiUrl As String
        Dim strApiOpt As String
        Dim lngIdx As Long
        Dim intHttpStatus As Integer = 0
        Dim strResultData As String = ""
        Dim strErrText As String = ""
        Dim xmlResult As XDocument = Nothing

        'オプション設定・更新確認の間は通知しない
        Do While renveLinLinkStopFlag
            ' The poll has no cancellation token, so a StopAsync during it takes effect only after
            ' the flag clears and this notification has run. By then the event row is already
            ' written, but the request row is not.
            Await Task.Delay(1000)
        Loop

        With clsWebApi
            ' Val then CLng turns the texts into numbers: patient 00012 gives 12, and a
            ' non-numeric computer ID gives 0.
            strTaskUid = .Get_TaskInfoKeyToTaskUeqId(CLng(Val(udtOnshiLinkOption.strBellatraLoginComputerId)), enTASKTRAN_TYPE.ttORCA_PUSH_API_PATIENT_INFORMATION,
                                                     enORCA_PUSH_EVENT_TYPE.opetPATIENT_INFOMATION, CLng(Val(strEventId)), CLng(Val(strPaId)), strEventTime)
            ' TrimEnd drops a trailing slash, so a host URL ending in /BELLATRA/ or in /BELLATRA
            ' yields the same API URL, .../BELLATRA/api01rv2/patientgetv2 in the tests.
            strApiUrl = udtOnshiLinkOption.strBellatraSvrHostUrl.TrimEnd("/"c) & .Get_ApiRequestTypeToApiUrl(.Get_LinkTaskTypeToApiRequestType(enTASKTRAN_TYPE.ttORCA_PUSH_API_PATIENT_INFORMATION))
            strApiOpt = .Get_ApiGetData_PatientIdToUrlOpt(strPaId)
        End With

        lngIdx = Write_Log(enORCA_PUSHER_LINK_LOG_METHOD_TYPE.algREQUEST_API, "", enORCA_PUSH_EVENT_TYPE.opetPATIENT_INFOMATION, strPaId)
        ' With the log full there is no row to track the request, so the event is dropped without
        ' calling the AHIS server.
        If lngIdx < 0 Then Exit Function
        With clsOrcaPusherLinkLogs
            .dtLog_TaskUeqId(lngIdx) = strTaskUid
            .dtLog_ApiCmdUrl(lngIdx) = strApiUrl
            .dtLog_ApiCmdOpt(lngIdx) = strApiOpt
            .dtLog_ApiMethod(lngIdx) = cnAPI_METHOD_GET
            .dtLog_ApiMethodStatus(lngIdx) = enORCA_PUSHER_LINK_LOG_API_METHOD_STATUS_CODE.mscWAIT
        End With

        Try
            ' GetAsync does not throw on an HTTP error status, so a 404 or 500 keeps its status
            ' and body. Only a failed request or a non-XML body reaches the Catch, and a failed
            ' request leaves the status at 0.
            Using hrmResponse = Await hcPcHttpClient.GetAsync(strApiUrl & strApiOpt)
                intHttpStatus = CInt(hrmResponse.StatusCode)
                strResultData = Await hrmResponse.Content.ReadAsStringAsync()
            End Using
            xmlResult = XDocument.Parse(strResultData)
        Catch ex As Exception
            strErrText = ex.Message
        End Try

        '応答結果を通知ログへ反映する
        SyncLock clsOrcaPusherLinkLogs
            With clsOrcaPusherLinkLogs
                lngIdx = .Get_LinkLogTaskUIDToFileIdx(strTaskUid)
                .dtLog_ApiStatusCode(lngIdx) = intHttpStatus
                .dtLog_HttpResponseStatusCode(lngIdx) = CStr(intHttpStatus)
                .dtLog_ApiResultData(lngIdx) = strResultData
                If xmlResult Is Nothing Then
                    .dtLog_ApiMethodStatus(lngIdx) = enORCA_PUSHER_LINK_LOG_API_METHOD_STATUS_CODE.oscERROR
                    .dtLog_ErrMsgText(lngIdx) = strErrText
                Else
                    ' The descendant axis takes the first Api_Result at any depth. When there is
                    ' none, Value is Nothing, which does not equal 00, so the row ends as error.
                    .dtLog_ApiResultCode(lngIdx) = xmlResult...<Api_Result>.Value
                    .dtLog_ApiResultMessage(lngIdx) = xmlResult...<Api_Result_Message>.Value
                    If .dtLog_ApiResultCode(lngIdx) = cnAPI_RESULT_SUCCESS Then
                        .dtLog_ApiMethodStatus(lngIdx) = enORCA_PUSHER_LINK_LOG_API_METHOD_STATUS_CODE.oscSUCCESS
                    Else
                        .dtLog_ApiMethodStatus(lngIdx) = enORCA_PUSHER_LINK_LOG_API_METHOD_STATUS_CODE.oscERROR
                        .dtLog_ErrMsgText(lngIdx) = .dtLog_ApiResultMessage(lngIdx)
                    End If
                End If
                .dtLog_ApiUpDateTime(lngIdx) = Now
            End With
        End SyncLock
    End Function

    '【機能】     連携ログに新しい行を追加する関数
    '【戻り値】   Long      : 追加した行番号(最大行数を超える場合は-1)
    Private Function Write_Log(intMethodType As Integer, Optional strErrText As String = "", Optional intEventType As Integer = 0, Optional strPaNo As String = "") As Long
        Dim lngIdx As Long

        SyncLock clsOrcaPusherLinkLogs
            With clsOrcaPusherLinkLogs
                ' Taking the index and filling the row under one lock keeps the receive loop and
                ' StopAsync, which can run on different threads, off the same row.
                lngIdx = .Get_NewLogIdx()
                ' Indexes 0 through cnLINK_LOGS_DATA_MAX_COUNT are filled, max+1 rows in all. Past
                ' that nothing is written and -1 is returned.
                If lngIdx > cnLINK_LOGS_DATA_MAX_COUNT Then Return -1
                .dtLog_LogMethodType(lngIdx) = intMethodType
                .dtLog_ErrMsgText(lngIdx) = strErrText
                .dtLog_EventType(lngIdx) = intEventType
                .dtLog_PaNo(lngIdx) = strPaNo
                .dtLog_ApiUpDateTime(lngIdx) = Now
            End With
        End SyncLock
        Return lngIdx
    End Function

End Class
