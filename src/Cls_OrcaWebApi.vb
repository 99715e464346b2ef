''' <summary>
''' Provides small lookups and string builders for web API requests: a dash-separated task key, the
''' mapping from a task type to an API request type, the mapping from that request type to a
''' relative API path, and a query string built from a patient ID. The methods keep no state between
''' calls. A request URL can be put together by taking the path for a task's request type and
''' appending the patient option string.
''' </summary>
Public Class Cls_OrcaWebApi

    Private strOwaOnErrMsgText As String = ""

    Private strOwaGetXmlText As String = ""
    Private intOwaApiGetErrCode As Integer = 0
    Private strOwaApiGetErrMsg As String = ""

    '【機能】     RenveLinの識別に用いるタスクキーを作成する関数
    '【引数】     (Input) lngTsLgID          : タスクのAhisOrcaWebApi接続情報ID(Not Null)
    '【引数】     (Input) intTsTaskType      : タスクの処理種別(Not Null)
    '【引数】     (Input) intTsMsType        : タスクのイベント発生種別(Not Null)
    '【引数】     (Input) lngTsMsCode        : タスクのイベント発生時データID(Not Null)
    '【戻り値】   String                     : RenveLinの識別に用いるタスクキー
    Public Function Get_TaskInfoKeyToTaskUeqId(lngTsLgID As Long, intTsTaskType As Integer, intTsMsType As Integer, lngTsMsCode As Long, lngTsPaCode As Long, strTsMsDate As String) As String
        Dim strMsCode_Pre As String = ""

        On Error GoTo ErrorHandler
        ' A value that IsDate accepts is normalized to yyyyMMdd. Anything else, including the
        ' literal "00000000", becomes "00000000", so the key always ends with an eight-character
        ' date segment.
        If (IsDate(strTsMsDate) = True AndAlso strTsMsDate <> "00000000") Then
            strMsCode_Pre = Format(DateTime.Parse(strTsMsDate), "yyyyMMdd")
        Else
            strMsCode_Pre = "00000000"  '使用されていない予定項目
        End If

        ' Each number is zero-padded to a minimum width of 5, 3, 3, 8 and 8 digits. Wider values
        ' are not cut, so that segment just grows. Example: IDs 12, 1, 2, 345 and 6789 with an
        ' unusable date give "00012-001-002-00000345-00006789-00000000".
        Get_TaskInfoKeyToTaskUeqId = lngTsLgID.ToString("00000") & "-" & intTsTaskType.ToString("000") & "-" & intTsMsType.ToString("000") & "-" & lngTsMsCode.ToString("00000000") & "-" & lngTsPaCode.ToString("00000000") & "-" & strMsCode_Pre
        Exit Function

' An error, such as one from DateTime.Parse, lands here and the function ends with no key
' assigned, so the caller receives Nothing.
ErrorHandler:

    End Function

    '【機能】     タスク処理種別と対応している“RenveLinイベントと紐づくAPI要求種別”を取得する関数
    '【引数】     (Input) intTaskType        : タスクの処理種別(Not Null)
    '【戻り値】   Integer                    : タスク処理種別に対応している“RenveLinイベントと紐づくAPI要求種別”
    Public Function Get_LinkTaskTypeToApiRequestType(ByVal intTaskType As Integer) As Integer
        Dim LintRetApiRequestType As Integer = 0


        On Error GoTo ErrorHandler


        ' Only the single-patient push task maps to a request type. Every other task type falls
        ' through Case Else and returns 0.
        Select Case intTaskType
            Case enTASKTRAN_TYPE.ttORCA_PUSH_API_PATIENT_INFORMATION     '患者情報取得(1件)
                LintRetApiRequestType = enORCA_API_REQUEST_TYPE.rqtGET_PATIENT_INFO     '道療治実績連携(患者番号取得) 要求電文(type=01rv2)
            Case Else
        End Select

        Get_LinkTaskTypeToApiRequestType = LintRetApiRequestType
        Exit Function

' The function result is not assigned here, but an Integer function defaults to 0, so an error
' also yields 0.
ErrorHandler:
        LintRetApiRequestType = 0


    End Function

    '【機能】     BellatraOrcaWebApiの“API要求種別”に対応するURLを返却する関数
    '【引数】     (Input) intReqType        : BellatraOrcaWebApiのAPI要求種別(Not Null)
    '【戻り値】   String                    : BellatraOrcaWebApi要求種別に対応するURL
    Public Function Get_ApiRequestTypeToApiUrl(ByVal intReqType As Integer) As String
        Dim LstrRetReqTypeApiUrl As String = ""


        On Error GoTo ErrorHandler


        ' Only the patient-info request type has a path, and it is relative with no host. Any
        ' other value returns an empty string.
        Select Case intReqType
            Case enORCA_API_REQUEST_TYPE.rqtGET_PATIENT_INFO
                LstrRetReqTypeApiUrl = "/api01rv2/patientgetv2"    '道療治実績連携(患者番号取得) 要求電文(type=01rv2)
            Case Else
        End Select

        Get_ApiRequestTypeToApiUrl = LstrRetReqTypeApiUrl
        Exit Function

ErrorHandler:
        LstrRetReqTypeApiUrl = ""
        Get_ApiRequestTypeToApiUrl = LstrRetReqTypeApiUrl

    End Function

    '【機能】     患者IDからAPI要求URLのオプション文字列を作成する関数
    '【引数】     (Input) strPaId            : 患者ID(Not Null)
    '【戻り値】   String                     : API要求URLのオプション文字列
    Public Function Get_ApiGetData_PatientIdToUrlOpt(ByVal strPaId As String) As String
        Dim LstrRetReqUrlOpt As String = ""


        On Error GoTo ErrorHandler


        ' The ID is appended exactly as given. For example, "123" gives "?id=123", which starts
        ' with "?" so it can follow a path from Get_ApiRequestTypeToApiUrl.
        LstrRetReqUrlOpt = "?id=" & strPaId

        Get_ApiGetData_PatientIdToUrlOpt = LstrRetReqUrlOpt
        Exit Function

ErrorHandler:
        LstrRetReqUrlOpt = ""
        Get_ApiGetData_PatientIdToUrlOpt = LstrRetReqUrlOpt

    End Function

End Class
