''' <summary>
''' Keeps link log records in memory in a fixed array, and turns code values into Japanese display
''' names. A slot counts as used when its intLogMethodType is not zero. The record count, the next
''' free index and the task ID lookup all scan from index 0 and stop at the first zero slot, so
''' records have to be filled without gaps. The array is allocated only in Clear_LinkLogs, which
''' must therefore run before any indexed member. Each indexed dtLog_ property reads or writes one
''' field of one slot, and setting dtLog_LogMethodType to a nonzero value is what makes a slot
''' visible to the scans.
''' </summary>
Public Class Cls_LinkLogs
  Private Structure tpLINK_LOGS_DATA
    Public intLogMethodType As Integer       '処理動作種別
    '1=Pusher起動、2=Pusher接続、3=Pusher切断、4=Pusher停止、5=購買要求受信
    '6=Pusher臨時停止、7=購買依頼　、8=購買済み、9=購買エラー
    '10=ORCAイベント受信、11=Pusher再接続、12=参照データ反映
    '13=その他ステータス、14=購買準備不足、15=サーバー通知
    Public strErrMsgText As String          'ログエラーテキスト
    ''' <summary>
    ''' Holds the values that Get_EventTypeToTypeName names. Only two event types have names there.
    ''' </summary>
    Public intEventType As Integer          'ORCAイベント種別
    Public strTaskUeqId As String           'タスクID
    '----------------------------------------------
    Public intApiMethodStatus As Integer    '連携処理ステータス
    Public strApiReqType As String          'API要求種別
    Public strApiMethod As String           'REST API手順名
    Public strApiCmdUrl As String           'REST API用ベースURL
    Public strApiCmdOpt As String           'REST APIコマンドオプション
    Public strApiPostData As String         'REST API用送信JSONデータ
    Public strApiXmlUpFile As String        '添付XMLファイルデータ
    Public strApiGetXmlFileEncode As String 'XMLファイル文字コード（Big5,UTF-8など)
    Public intApiStatusCode As Integer      'http処理ステータス
    Public datApiUpDateTime As Date         'データ送信日時
    'ApiResultCode要素
    Public strApiResultCode As String       'リザルトコード
    Public strApiResultMessage As String    'リザルトメッセージ
    Public strApiResultData As String       'REST API戻りデータ（生）
    Public strHttpResponseStatusCode As String 'Httpステータスコード

    Public strPaNo As String                '患者No.
  End Structure
  ''' <summary>
  ''' Stays Nothing until Clear_LinkLogs runs. The upper bound is cnLINK_LOGS_DATA_MAX_COUNT,
  ''' inclusive.
  ''' </summary>
  Private udtLnlLinkLogData() As tpLINK_LOGS_DATA

  Public Sub Clear_LinkLogs()
    On Error GoTo PROC_ERR

    ' ReDim without Preserve drops every record and resets each slot to its defaults. Every
    ' intLogMethodType becomes 0, so all slots read as unused. Because VB bounds are inclusive, a
    ' constant of 3 would give four slots, indices 0 to 3.
    ReDim udtLnlLinkLogData(cnLINK_LOGS_DATA_MAX_COUNT)

    Exit Sub
PROC_ERR:
  End Sub
  ''' <summary>
  ''' Returns the index of the first slot whose method type is 0, which equals the number of
  ''' contiguous used slots. For example, types 1, 2, 0 give 2. If every slot is used, the loop runs
  ''' out and returns cnLINK_LOGS_DATA_MAX_COUNT + 1, which is not a valid index for the properties.
  ''' </summary>
  Public Function Get_NewLogIdx() As Long
    On Error GoTo PROC_ERR
    Dim lngCnt As Long
    Dim lngNewIdx As Long

    lngNewIdx = 0
    For lngCnt = 0 To cnLINK_LOGS_DATA_MAX_COUNT
      If udtLnlLinkLogData(lngCnt).intLogMethodType = 0 Then
        Exit For
      End If
      lngNewIdx = lngNewIdx + 1
    Next
    Get_NewLogIdx = lngNewIdx
    Exit Function
PROC_ERR:
  End Function
  ''' <summary>
  ''' Runs the same scan as Get_NewLogIdx, so the count always equals the next free index. Any used
  ''' slot placed after a zero slot is not counted.
  ''' </summary>
  Public Function Get_LinkLogDataCount() As Long
    On Error GoTo PROC_ERR
    Dim lngCnt As Long
    Dim lngNewIdx As Long

    lngNewIdx = 0
    For lngCnt = 0 To cnLINK_LOGS_DATA_MAX_COUNT
      If udtLnlLinkLogData(lngCnt).intLogMethodType = 0 Then
        Exit For
      End If
      lngNewIdx = lngNewIdx + 1
    Next
    Get_LinkLogDataCount = lngNewIdx
    Exit Function
PROC_ERR:
  End Function
  ''' <summary>
  ''' Gives the display name for a log method type. Types with no Case here, including several
  ''' listed in the field comment above, return an empty string.
  ''' </summary>
  Public Function Get_LogMethodTypeToTypeName(intMethodType As Integer) As String
    On Error GoTo PROC_ERR
    Dim strTypeName As String    '動作種別名称

    strTypeName = ""
    Select Case intMethodType
      Case enORCA_PUSHER_LINK_LOG_METHOD_TYPE.algPUSHER_START
        strTypeName = "Pusher起動"
      Case enORCA_PUSHER_LINK_LOG_METHOD_TYPE.algPUSHER_CONNECT
        strTypeName = "Pusher接続"
      Case enORCA_PUSHER_LINK_LOG_METHOD_TYPE.algPUSHER_DISCONNECT
        strTypeName = "Pusher切断"
      Case enORCA_PUSHER_LINK_LOG_METHOD_TYPE.algPUSHER_STOP
        strTypeName = "Pusher停止"
      Case enORCA_PUSHER_LINK_LOG_METHOD_TYPE.algSUBSCRIBE_REQUEST
        strTypeName = "購買依頼"
      Case enORCA_PUSHER_LINK_LOG_METHOD_TYPE.algSUBSCRIBED
        strTypeName = "購買済み"
      Case enORCA_PUSHER_LINK_LOG_METHOD_TYPE.algEVENT_RECIEVE
        strTypeName = "ORCAイベント受信"
      Case enORCA_PUSHER_LINK_LOG_METHOD_TYPE.algREQUEST_API
        strTypeName = "サーバー通知"
      Case enORCA_PUSHER_LINK_LOG_METHOD_TYPE.algETC
        strTypeName = "その他"
    End Select
    Get_LogMethodTypeToTypeName = strTypeName
    Exit Function
PROC_ERR:
  End Function
  ''' <summary>
  ''' As the default property, this lets a caller write logs(i) to read or set slot i's task ID. The
  ''' index is not range-checked and there is no error handler, so an index outside 0 to
  ''' cnLINK_LOGS_DATA_MAX_COUNT throws to the caller. Indexing the array element directly changes
  ''' the stored structure in place, not a copy.
  ''' </summary>
  Default Public Property dtLog_TaskUeqId(lngLogIdx As Long) As String
    Get
      dtLog_TaskUeqId = udtLnlLinkLogData(lngLogIdx).strTaskUeqId
    End Get
    Set(value As String)
      udtLnlLinkLogData(lngLogIdx).strTaskUeqId = value
    End Set
  End Property

  ''' <summary>
  ''' Writing a nonzero value marks the slot as used. Writing 0 ends every scan at this slot, which
  ''' hides all records after it from the count, the next index and the task lookup.
  ''' </summary>
  Public Property dtLog_LogMethodType(lngLogIdx As Long) As Integer
    Get
      dtLog_LogMethodType = udtLnlLinkLogData(lngLogIdx).intLogMethodType
    End Get
    Set(value As Integer)
      udtLnlLinkLogData(lngLogIdx).intLogMethodType = value
    End Set
  End Property

  Public Property dtLog_ApiMethodStatus(lngLogIdx As Long) As Integer
    Get
      dtLog_ApiMethodStatus = udtLnlLinkLogData(lngLogIdx).intApiMethodStatus
    End Get
    Set(value As Integer)
      udtLnlLinkLogData(lngLogIdx).intApiMethodStatus = value
    End Set
  End Property

  Public Property dtLog_ApiMethod(lngLogIdx As Long) As String
    Get
      dtLog_ApiMethod = udtLnlLinkLogData(lngLogIdx).strApiMethod
    End Get
    Set(value As String)
      udtLnlLinkLogData(lngLogIdx).strApiMethod = value
    End Set
  End Property

  Public Property dtLog_EventType(lngLogIdx As Long) As Integer
    Get
      dtLog_EventType = udtLnlLinkLogData(lngLogIdx).intEventType
    End Get
    Set(value As Integer)
      udtLnlLinkLogData(lngLogIdx).intEventType = value
    End Set
  End Property

  Public Property dtLog_ApiCmdUrl(lngLogIdx As Long) As String
    Get
      dtLog_ApiCmdUrl = udtLnlLinkLogData(lngLogIdx).strApiCmdUrl
    End Get
    Set(value As String)
      udtLnlLinkLogData(lngLogIdx).strApiCmdUrl = value
    End Set
  End Property

  Public Property dtLog_ApiCmdOpt(lngLogIdx As Long) As String
    Get
      dtLog_ApiCmdOpt = udtLnlLinkLogData(lngLogIdx).strApiCmdOpt
    End Get
    Set(value As String)
      udtLnlLinkLogData(lngLogIdx).strApiCmdOpt = value
    End Set
  End Property

  Public Property dtLog_ApiPostData(lngLogIdx As Long) As String
    Get
      dtLog_ApiPostData = udtLnlLinkLogData(lngLogIdx).strApiPostData
    End Get
    Set(value As String)
      udtLnlLinkLogData(lngLogIdx).strApiPostData = value
    End Set
  End Property

  Public Property dtLog_ApiXmlUpFile(lngLogIdx As Long) As String
    Get
      dtLog_ApiXmlUpFile = udtLnlLinkLogData(lngLogIdx).strApiXmlUpFile
    End Get
    Set(value As String)
      udtLnlLinkLogData(lngLogIdx).strApiXmlUpFile = value
    End Set
  End Property

  Public Property dtLog_ApiGetXmlFileEncode(lngLogIdx As Long) As String
    Get
      dtLog_ApiGetXmlFileEncode = udtLnlLinkLogData(lngLogIdx).strApiGetXmlFileEncode
    End Get
    Set(value As String)
      udtLnlLinkLogData(lngLogIdx).strApiGetXmlFileEncode = value
    End Set
  End Property

  Public Property dtLog_ApiStatusCode(lngLogIdx As Long) As Integer
    Get
      dtLog_ApiStatusCode = udtLnlLinkLogData(lngLogIdx).intApiStatusCode
    End Get
    Set(value As Integer)
      udtLnlLinkLogData(lngLogIdx).intApiStatusCode = value
    End Set
  End Property

  Public Property dtLog_ApiUpDateTime(lngLogIdx As Long) As Date
    Get
      dtLog_ApiUpDateTime = udtLnlLinkLogData(lngLogIdx).datApiUpDateTime
    End Get
    Set(value As Date)
      udtLnlLinkLogData(lngLogIdx).datApiUpDateTime = value
    End Set
  End Property

  Public Property dtLog_ApiResultCode(lngLogIdx As Long) As String
    Get
      dtLog_ApiResultCode = udtLnlLinkLogData(lngLogIdx).strApiResultCode
    End Get
    Set(value As String)
      udtLnlLinkLogData(lngLogIdx).strApiResultCode = value
    End Set
  End Property

  Public Property dtLog_ApiResultMessage(lngLogIdx As Long) As String
    Get
      dtLog_ApiResultMessage = udtLnlLinkLogData(lngLogIdx).strApiResultMessage
    End Get
    Set(value As String)
      udtLnlLinkLogData(lngLogIdx).strApiResultMessage = value
    End Set
  End Property

  Public Property dtLog_ApiResultData(lngLogIdx As Long) As String
    Get
      dtLog_ApiResultData = udtLnlLinkLogData(lngLogIdx).strApiResultData
    End Get
    Set(value As String)
      udtLnlLinkLogData(lngLogIdx).strApiResultData = value
    End Set
  End Property

  Public Property dtLog_ErrMsgText(lngLogIdx As Long) As String
    Get
      dtLog_ErrMsgText = udtLnlLinkLogData(lngLogIdx).strErrMsgText
    End Get
    Set(value As String)
      udtLnlLinkLogData(lngLogIdx).strErrMsgText = value
    End Set
  End Property

  Public Property dtLog_PaNo(lngLogIdx As Long) As String
    Get
      dtLog_PaNo = udtLnlLinkLogData(lngLogIdx).strPaNo
    End Get
    Set(value As String)
      udtLnlLinkLogData(lngLogIdx).strPaNo = value
    End Set
  End Property

  Public Property dtLog_HttpResponseStatusCode(lngLogIdx As Long) As String
    Get
      dtLog_HttpResponseStatusCode = udtLnlLinkLogData(lngLogIdx).strHttpResponseStatusCode
    End Get
    Set(value As String)
      udtLnlLinkLogData(lngLogIdx).strHttpResponseStatusCode = value
    End Set
  End Property

  ''' <summary>
  ''' Gives the display name for a link processing status. Any status without a Case returns an
  ''' empty string.
  ''' </summary>
  Public Function Get_ApiMethodStatusCodeToName(intStatusCode As Integer) As String
    On Error GoTo PROC_ERR
    Dim strTmp As String    '動作種別名称

    strTmp = ""
    Select Case intStatusCode
      Case enORCA_PUSHER_LINK_LOG_API_METHOD_STATUS_CODE.mscWAIT
        strTmp = "処理待ち"
      Case enORCA_PUSHER_LINK_LOG_API_METHOD_STATUS_CODE.oscRESPONSE
        strTmp = "応答中"
      Case enORCA_PUSHER_LINK_LOG_API_METHOD_STATUS_CODE.oscSUCCESS
        strTmp = "処理済み"
      Case enORCA_PUSHER_LINK_LOG_API_METHOD_STATUS_CODE.oscERROR
        strTmp = "エラー"
    End Select
    Get_ApiMethodStatusCodeToName = strTmp
    Exit Function
PROC_ERR:
  End Function
  ''' <summary>
  ''' Does a linear search for a task ID over the contiguous used slots. It returns the first
  ''' matching index, or -1 when nothing matches. With duplicate IDs the earliest slot wins: for IDs
  ''' "A", "B", "A", searching for "A" returns 0. VB string equality treats Nothing and "" as equal,
  ''' so searching for "" also matches a slot whose task ID was never set.
  ''' </summary>
  Public Function Get_LinkLogTaskUIDToFileIdx(strPmTaskUid As String) As Long
    On Error GoTo PROC_ERR
    Dim lngCnt As Long
    Dim lngNewIdx As Long
    Dim strCmpUid As String

    lngNewIdx = -1
    strCmpUid = ""
    For lngCnt = 0 To cnLINK_LOGS_DATA_MAX_COUNT
      With udtLnlLinkLogData(lngCnt)
        ' An unused slot marks the end of the records, so slots after it are never compared.
        If .intLogMethodType = 0 Then
          Exit For
        End If
        strCmpUid = .strTaskUeqId
        If strPmTaskUid = strCmpUid Then
          lngNewIdx = lngCnt
          Exit For
        End If
      End With
    Next
    Get_LinkLogTaskUIDToFileIdx = lngNewIdx
    Exit Function
PROC_ERR:
  End Function
  ''' <summary>
  ''' Gives the display name for an ORCA push event type. Only the patient information and patient
  ''' account events are named, and any other type returns an empty string.
  ''' </summary>
  Public Function Get_EventTypeToTypeName(intPmEventType As Integer) As String
    On Error GoTo PROC_ERR
    Dim strTmp As String    'ORCAイベント種別名称

    strTmp = ""
    Select Case intPmEventType
      Case enORCA_PUSH_EVENT_TYPE.opetPATIENT_INFOMATION
        strTmp = "患者登録"
      Case enORCA_PUSH_EVENT_TYPE.opetPATIENT_ACCOUNT
        strTmp = "診療行為"
    End Select
    Get_EventTypeToTypeName = strTmp
    Exit Function
PROC_ERR:
  End Function
End Class
