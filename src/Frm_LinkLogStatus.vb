''' <summary>
''' Shows recent link log entries from clsOrcaPusherLinkLogs in a list view, in a topmost window
''' placed at the bottom-right of the screen's working area. On load it positions the form, builds
''' the seven column headers, fills the list unconditionally and starts Tmr_Refresh. Each tick
''' rebuilds the list only when some entry's update time is later than datLlsLastCreateListDateTime,
''' the time of the previous build. Rows are coloured by API status and capped at
''' cnLLS_STATUS_LIST_LOGS_MAX_DATA_COUNT. The column enum, the header array and the row array must
''' stay in the same order.
''' </summary>
Public Class Frm_LinkLogStatus

    '定数
    Public Const cnLLS_STATUS_LIST_LOGS_MAX_DATA_COUNT As Integer = 250

    '列ID列挙体
    Private Enum enLOG_STATUS_LIST_COL As Integer
        cNO = 0
        cLOG_METHOD_TYPE = 1
        cLOG_STATUS = 2
        cLOG_EVENT_TYPE = 3
        cLOG_PATIENT_ID = 4
        cLOG_MESSAGE = 5
        cUP_DATETIME = 6
        cMAX_INDEX = 6
    End Enum

    '状況表示用構造体
    Private Structure tpLOG_STATUS_DATA

        Dim intLogMethodType As Integer

        Dim strMethodTypeName As String

        Dim intApiMethodStatus As Integer
        Dim strApiMethodStatusName As String

        Dim intEventType As Integer
        Dim strEventTypeName As String

        Dim intApiReqType As Integer
        Dim strApiReqTypeName As String
        Dim intApiStatusCode As Integer

        Dim datApiUpDateTime As Date
        Dim strApiResultCode As String
        Dim strApiResultMessage As String
        Dim strApiResultData As String

        Dim strLogErrMsgText As String

        Dim strApiPaNo As String
        Dim strApiPaName As String
    End Structure

    '↓20200108 追加
    '最終連携ログリスト作成日時
    Private datLlsLastCreateListDateTime As Date = Now()

    Private Sub Frm_LinkLogStatus_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        On Error GoTo ErrorHandler

        ' Order matters: the headers must exist before rows are added so that sub-items line up
        ' with columns, and the first build is forced with True so the list fills even if no entry
        ' is newer than form creation.
        Set_StartupFormPosition()

        'リストヘッダの初期化
        Init_ListHeader()

        '↓20200108 追加
        '連携ログリスト作成
        Call CreateList_LogStatus(True)
        '↑20200108 追加

        Resize_FormControl()

        '更新タイマー起動
        Tmr_Refresh.Enabled = True

        Exit Sub
ErrorHandler:

    End Sub

    Private Sub Set_StartupFormPosition()

        On Error GoTo ErrorHandler

        Dim intDeskH As Integer
        Dim intDeskW As Integer

        ' Setting the location to working-area size minus form size puts the form's lower-right
        ' corner on the working area's corner. For example, a 1920x1040 area and a 600x300 form
        ' give location (1320, 740).
        intDeskH = Screen.GetWorkingArea(Me).Height
        intDeskW = Screen.GetWorkingArea(Me).Width

        Dim intFmH As Integer
        Dim intFmW As Integer

        intFmH = Me.Size.Height
        intFmW = Me.Size.Width

        Dim intShowPointW As Integer
        Dim intShowPointH As Integer

        intShowPointW = intDeskW - intFmW
        intShowPointH = intDeskH - intFmH

        Me.SetDesktopLocation(intShowPointW, intShowPointH)
        Me.TopMost = True

        Exit Sub
ErrorHandler:
    End Sub

    '機能     リストヘッダーを設定する関数
    '引数     (Void)
    '戻り値   (Void)
    Private Sub Init_ListHeader()

        On Error GoTo ErrorHandler

        Dim clmLLS_NO As ColumnHeader = New System.Windows.Forms.ColumnHeader()
        Dim clmLLS_METHOD_TYPE As System.Windows.Forms.ColumnHeader = New System.Windows.Forms.ColumnHeader()
        Dim clmLLS_STATUS As ColumnHeader = New System.Windows.Forms.ColumnHeader()
        Dim clmLLS_EVENT_TYPE As ColumnHeader = New System.Windows.Forms.ColumnHeader()
        Dim clmLLS_PATIENT_ID As ColumnHeader = New System.Windows.Forms.ColumnHeader()
        Dim clmLLS_MESSAGE As System.Windows.Forms.ColumnHeader = New System.Windows.Forms.ColumnHeader()
        Dim clmLLS_UP_DATE_TIME As System.Windows.Forms.ColumnHeader = New System.Windows.Forms.ColumnHeader()

        Dim LintWkCol As Integer = 0

        ' Clearing first keeps repeated calls from adding duplicate columns.
        Lstv_LogStatus.Columns.Clear()
        ' Each case only configures the header object for that index. The headers are added
        ' afterwards in the fixed array order, not by this loop.
        For LintWkCol = 0 To enLOG_STATUS_LIST_COL.cMAX_INDEX

            Select Case LintWkCol
                Case enLOG_STATUS_LIST_COL.cNO
                    '“連番”
                    clmLLS_NO.Text = "No"
                    clmLLS_NO.Width = 50
                    clmLLS_NO.TextAlign = HorizontalAlignment.Right
                Case enLOG_STATUS_LIST_COL.cLOG_METHOD_TYPE
                    clmLLS_METHOD_TYPE.Text = "処理種別"
                    clmLLS_METHOD_TYPE.Width = 120
                    clmLLS_METHOD_TYPE.TextAlign = HorizontalAlignment.Center
                Case enLOG_STATUS_LIST_COL.cLOG_STATUS
                    '“ステータス”
                    clmLLS_STATUS.Text = "状況"
                    clmLLS_STATUS.Width = 70
                    clmLLS_STATUS.TextAlign = HorizontalAlignment.Center
                Case enLOG_STATUS_LIST_COL.cLOG_EVENT_TYPE
                    clmLLS_EVENT_TYPE.Text = "イベント"
                    clmLLS_EVENT_TYPE.Width = 90
                    clmLLS_EVENT_TYPE.TextAlign = HorizontalAlignment.Center

                Case enLOG_STATUS_LIST_COL.cLOG_PATIENT_ID
                    '“患者ID”
                    clmLLS_PATIENT_ID.Text = "患者ID"
                    clmLLS_PATIENT_ID.Width = 70
                    clmLLS_PATIENT_ID.TextAlign = HorizontalAlignment.Center
                Case enLOG_STATUS_LIST_COL.cLOG_MESSAGE
                    '“メッセージ”
                    clmLLS_MESSAGE.Text = "処理内容"
                    clmLLS_MESSAGE.Width = 320
                Case enLOG_STATUS_LIST_COL.cUP_DATETIME
                    '“更新日時”
                    clmLLS_UP_DATE_TIME.Text = "処理日時"
                    clmLLS_UP_DATE_TIME.Width = 150
                Case Else
            End Select


        Next

        Dim arrHeaderCol() As ColumnHeader = {
        clmLLS_NO,
        clmLLS_METHOD_TYPE,
        clmLLS_STATUS,
        clmLLS_EVENT_TYPE,
        clmLLS_PATIENT_ID,
        clmLLS_MESSAGE,
        clmLLS_UP_DATE_TIME}


        Lstv_LogStatus.Columns.AddRange(arrHeaderCol)

        Exit Sub

ErrorHandler:
        Call ShowMsg_OnError(Err.Number, Err.Description, "Init_ListHeader")

    End Sub

    Private Sub Resize_FormControl()

        On Error GoTo ErrorHandler

        With Lstv_LogStatus
            ' Leaves a 30 px horizontal and 60 px vertical margin inside the outer form size,
            ' which includes the borders and title bar.
            .Width = Me.Width - 30
            .Height = Me.Height - 60
        End With

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Frm_LinkLogStatus_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize

        On Error GoTo ErrorHandler

        Call Resize_FormControl()

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Works in two passes. The first copies every entry into LarrtpLogStatusData and notes whether
    ''' any update time is newer than the last build. Unless bolFmLoadFlag is True or such an entry
    ''' exists, it returns False and leaves the list untouched. Otherwise it clears the list,
    ''' records the build time and adds up to 250 rows.
    ''' </summary>
    Private Function CreateList_LogStatus(ByVal bolFmLoadFlag As Boolean) As Boolean

        On Error GoTo ErrorHandler

        Dim LlngLogDtCnt As Long = 0
        Dim LintLogDtNow As Integer = 0

        '連携ログデータクラスから取得する
        Dim LintLogMeth As Integer = 0
        Dim LstrLogMeth As String = ""

        Dim LintEveTy As Integer = 0
        Dim LstrEveTy As String = ""

        Dim LintOrStat As Integer = 0
        Dim LstrOrStat As String = ""

        Dim LintOrReq As Integer = 0
        Dim LstrOrReq As String = ""

        Dim LintOrStatus As Integer = 0
        Dim LdatOrUpDt As Date = Now()

        Dim LstrOrResCode As String = ""
        Dim LstrOrResMsg As String = ""
        Dim LstrOrResData As String = ""
        Dim LstrLogErrMsgText As String = ""
        Dim LstrPaNo As String = ""
        Dim LstrPaName As String = ""

        Dim LctrSltStatCol As System.Drawing.Color = Drawing.Color.White
        Dim LintAddListCnt As Integer = 0

        Dim LstrReNo As String = ""

        ' Declared with upper bound cnLINK_LOGS_DATA_MAX_COUNT, so it holds that count plus one
        ' entry. A larger log count raises an index error and ends in ErrorHandler.
        Dim LarrtpLogStatusData(cnLINK_LOGS_DATA_MAX_COUNT) As tpLOG_STATUS_DATA

        Dim LstrWkMessage As String = ""
        Dim LstrLogOpeStatName As String = ""

        Dim LbolLoadFlag As Boolean = False

        With clsOrcaPusherLinkLogs

            LlngLogDtCnt = .Get_LinkLogDataCount()

            For LintLogDtNow = 0 To LlngLogDtCnt - 1

                LintLogMeth = .dtLog_LogMethodType(LintLogDtNow)
                LintOrStatus = .dtLog_ApiMethodStatus(LintLogDtNow)
                LintEveTy = .dtLog_EventType(LintLogDtNow)
                LintOrStat = .dtLog_ApiStatusCode(LintLogDtNow)

                LdatOrUpDt = .dtLog_ApiUpDateTime(LintLogDtNow)

                LstrOrResCode = .dtLog_ApiResultCode(LintLogDtNow)
                LstrOrResMsg = .dtLog_ApiResultMessage(LintLogDtNow)
                LstrOrResData = .dtLog_ApiResultData(LintLogDtNow)
                LstrLogErrMsgText = .dtLog_ErrMsgText(LintLogDtNow)
                LstrPaNo = .dtLog_PaNo(LintLogDtNow)

                LstrLogMeth = .Get_LogMethodTypeToTypeName(LintLogMeth)

                LstrOrStat = .Get_ApiMethodStatusCodeToName(LintOrStatus)

                ' An event type of 0 or below has no name, so the column is left blank.
                If LintEveTy > 0 Then
                    LstrEveTy = .Get_EventTypeToTypeName(LintEveTy)
                Else
                    LstrEveTy = ""
                End If

                With LarrtpLogStatusData(LintLogDtNow)
                    .intLogMethodType = LintLogMeth
                    .strMethodTypeName = LstrLogMeth

                    .intApiMethodStatus = LintOrStatus
                    .strApiMethodStatusName = LstrOrStat
                    .intEventType = LintEveTy
                    .strEventTypeName = LstrEveTy
                    .intApiReqType = LintOrReq
                    .strApiReqTypeName = LstrOrReq
                    .intApiStatusCode = LintOrStat

                    .datApiUpDateTime = LdatOrUpDt
                    .strApiResultCode = LstrOrResCode
                    .strApiResultMessage = LstrOrResMsg
                    .strApiResultData = LstrOrResData

                    .strApiPaNo = LstrPaNo
                    .strApiPaName = LstrPaName
                    .strLogErrMsgText = LstrLogErrMsgText


                End With

                If LdatOrUpDt > datLlsLastCreateListDateTime Then
                    LbolLoadFlag = True
                End If

            Next

        End With

        If bolFmLoadFlag = False AndAlso LbolLoadFlag = False Then
            Return False

        End If

        Lstv_LogStatus.Items.Clear()

        ' Stamped before the rows are added. The next tick compares entry times against this
        ' moment.
        datLlsLastCreateListDateTime = Now()

        For LintLogDtNow = 0 To LlngLogDtCnt - 1

            ' Stops at 250 rows, taking entries in the order the log object returns them.
            If LintLogDtNow >= cnLLS_STATUS_LIST_LOGS_MAX_DATA_COUNT Then
                Exit For
            End If

            With LarrtpLogStatusData(LintLogDtNow)

                LintLogMeth = .intLogMethodType
                LstrLogMeth = .strMethodTypeName
                LintOrStatus = .intApiMethodStatus
                LstrOrStat = .strApiMethodStatusName
                LintEveTy = .intEventType
                LstrEveTy = .strEventTypeName
                LintOrReq = .intApiReqType
                LstrOrReq = .strApiReqTypeName
                LintOrStat = .intApiStatusCode

                LdatOrUpDt = .datApiUpDateTime

                LstrOrResCode = .strApiResultCode
                LstrOrResMsg = .strApiResultMessage
                LstrOrResData = .strApiResultData
                LstrPaNo = .strApiPaNo
                LstrPaName = .strApiPaName
                LstrLogErrMsgText = .strLogErrMsgText

            End With

            ' Reset for each row so that an unmatched status keeps a white background.
            LctrSltStatCol = Drawing.Color.White

            ' Success rows are light gray, responding rows light pink and error rows light yellow;
            ' other statuses stay white.
            Select Case LintOrStatus
                Case enORCA_PUSHER_LINK_LOG_API_METHOD_STATUS_CODE.oscSUCCESS  '正常終了
                    LctrSltStatCol = Drawing.Color.LightGray

                Case enORCA_PUSHER_LINK_LOG_API_METHOD_STATUS_CODE.oscRESPONSE  '応答中
                    LctrSltStatCol = Drawing.Color.LightPink

                Case enORCA_PUSHER_LINK_LOG_API_METHOD_STATUS_CODE.oscERROR  'システム中断
                    LctrSltStatCol = Drawing.Color.LightYellow

                Case Else 'case -, 0, 未処理
            End Select

            LstrWkMessage = ""

            ' Only success shows the API result message, and only error shows the log error text;
            ' other statuses leave the column empty. The leading space is part of the shown text.
            Select Case LintOrStatus
                Case enORCA_PUSHER_LINK_LOG_API_METHOD_STATUS_CODE.oscSUCCESS  '正常終了
                    LstrWkMessage = LstrWkMessage & " " & LstrOrResMsg

                Case enORCA_PUSHER_LINK_LOG_API_METHOD_STATUS_CODE.oscERROR  'システム中断
                    LstrWkMessage = LstrWkMessage & " " & LstrLogErrMsgText

            End Select

            ' Shows the month and day with Japanese markers, then a 24-hour time, with no year.
            LstrLogOpeStatName = Format(LdatOrUpDt, "MM月dd日 HH:mm:ss")

            ' One-based and padded to four digits, so index 0 gives "0001" and text order matches
            ' numeric order up to 9999.
            LstrReNo = (LintLogDtNow + 1).ToString("0000")

            ' Element order must follow enLOG_STATUS_LIST_COL. The first element becomes the item
            ' text and the rest become sub-items.
            Dim arrLstWkListData() As String = {
                LstrReNo,
                LstrLogMeth,
                LstrOrStat,
                LstrEveTy,
                LstrPaNo,
                LstrWkMessage,
                LstrLogOpeStatName}

            Dim WlstvLogStatus As ListViewItem = New ListViewItem(arrLstWkListData)

            WlstvLogStatus.BackColor = LctrSltStatCol
            Lstv_LogStatus.Items.Add(WlstvLogStatus)

            LintAddListCnt = LintAddListCnt + 1

        Next

        ' Sort applies the list view's own Sorting or ListViewItemSorter settings. The zero-padded
        ' No column keeps text order equal to row order.
        Lstv_LogStatus.Sort()

        Return True

ErrorHandler:
        ' The function result is not set here, so an error returns False.
        Call ShowMsg_OnError(Err.Number, Err.Description, "CreateList_LogStatus")

    End Function

    Private Sub Tmr_Refresh_Tick(sender As Object, e As EventArgs) Handles Tmr_Refresh.Tick
        On Error GoTo ErrorHandler

        ' Passing False makes the rebuild conditional, so an unchanged log leaves the list and its
        ' selection untouched.
        Call CreateList_LogStatus(False)

        Exit Sub
ErrorHandler:

    End Sub
End Class
