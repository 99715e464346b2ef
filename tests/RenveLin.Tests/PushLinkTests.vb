''' <summary>
''' Runs Cls_OrcaPushClient end to end against StubServer, which plays the ORCA push server and the
''' AHIS server on a loopback port, and checks the link log rows the client leaves. Method types
''' follow the order the client writes them: 1 start, 2 connect, 7 subscribe request, 8 subscribed,
''' 10 event received and 15 API request, plus 3 for a disconnect and 4 for stop. API status 2 is
''' success and 9 is error, and the waits treat 0 as still pending. Each server test uses its own
''' port.
''' </summary>
<Collection("Options")>
Public Class PushLinkTests

    <Fact>
    Public Sub MainFormLinksPushEventsToAhisServerAndStopsOnClose()
        Dim svrStub As New StubServer(18911, ".")
        Dim regKey = cnORCA_PUSHER_REGISTRY_KEY_NAME_MY_APP
        My.Computer.Registry.SetValue(regKey, "opOrcaOperationType", "1")
        My.Computer.Registry.SetValue(regKey, "opOrcaPushUrl", "ws://127.0.0.1:18911/ws")
        My.Computer.Registry.SetValue(regKey, "opBellatraSvrHostUrl", "http://127.0.0.1:18911/BELLATRA/")
        My.Computer.Registry.SetValue(regKey, "opBellatraLoginComputerId", "7")
        My.Computer.Registry.SetValue(regKey, "opRecconectIntervalSec", "30")
        Try
            Using frmMain As New Frm_Main
                frmMain.Show()
                ' The test expects showing Frm_Main to start the link from the registry options
                ' above. Row 8 means the stub has confirmed the subscription, so a push now
                ' reaches the client.
                Assert.True(Wait_Until(Function() Find_Logs(8).Count = 1))

                Push_Patient(18911, "00012", "山田 太郎")
                ' The request row exists before the AHIS answer arrives, so the wait also requires
                ' its status to leave 0.
                Assert.True(Wait_Until(Function() Find_Logs(15).Count = 1 AndAlso clsOrcaPusherLinkLogs.dtLog_ApiMethodStatus(Find_Logs(15)(0)) <> 0))

                With clsOrcaPusherLinkLogs
                    Dim lngEvent = Find_Logs(10).Single()
                    Assert.Equal(1, .dtLog_EventType(lngEvent))
                    Assert.Equal("00012", .dtLog_PaNo(lngEvent))

                    Dim lngNotify = Find_Logs(15).Single()
                    Assert.Equal(2, .dtLog_ApiMethodStatus(lngNotify))
                    Assert.Equal("処理終了", .dtLog_ApiResultMessage(lngNotify))
                    Assert.Equal("00", .dtLog_ApiResultCode(lngNotify))
                    Assert.Equal(200, .dtLog_ApiStatusCode(lngNotify))
                    Assert.Contains("山田 太郎", .dtLog_ApiResultData(lngNotify))
                    Assert.Equal("GET", .dtLog_ApiMethod(lngNotify))
                    Assert.Equal("http://127.0.0.1:18911/BELLATRA/api01rv2/patientgetv2", .dtLog_ApiCmdUrl(lngNotify))
                    Assert.Equal("?id=00012", .dtLog_ApiCmdOpt(lngNotify))
                    ' This is built from login computer ID 7, event id 1 (the first event of this
                    ' new stub) and patient 00012 read as 12, ending in today's date.
                    Assert.Equal("00007-051-001-00000001-00000012-" & Format(Now, "yyyyMMdd"), .dtLog_TaskUeqId(lngNotify))
                    Assert.Equal({1, 2, 7, 8, 10, 15}, Enumerable.Range(0, 6).Select(Function(i) .dtLog_LogMethodType(i)))
                End With

                frmMain.Close()
                ' Closing the form stops the client. Row 6 is the stop row, and no disconnect row
                ' precedes it because a cancelled run skips that row.
                Assert.Equal(4, clsOrcaPusherLinkLogs.dtLog_LogMethodType(6))
            End Using
        Finally
            svrStub.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' Clears the log before starting, so row indexes begin at 0. The start task is not awaited,
    ''' and callers end the run with StopAsync.
    ''' </summary>
    Private Function Start_Client(strPushUrl As String, strAhisUrl As String, intReconnectSec As Integer, Optional intOrcaType As Integer = 1) As Cls_OrcaPushClient
        Dim clsClient As New Cls_OrcaPushClient With {.pmOpOrcaType = intOrcaType, .pmOpOrcaPushUrl = strPushUrl, .pmOpReconnectIntervalSec = intReconnectSec}
        udtOnshiLinkOption.strBellatraSvrHostUrl = strAhisUrl
        udtOnshiLinkOption.strBellatraLoginComputerId = "7"
        clsOrcaPusherLinkLogs.Clear_LinkLogs()
        Dim tskRun = clsClient.StartAsync()
        Return clsClient
    End Function

    <Fact>
    Public Sub PatientUnknownToAhisServerEndsInError()
        Dim svrPush As New StubServer(18912, ".")
        ' A separate AHIS stub holds none of the push stub's patients, so every pushed patient is
        ' unknown to it and gets Api_Result 10, status 9 with its message as error text.
        Dim svrAhis As New StubServer(18913, ".")
        Dim clsClient = Start_Client("ws://127.0.0.1:18912/ws", "http://127.0.0.1:18913/BELLATRA", 30)
        Try
            Assert.True(Wait_Until(Function() Find_Logs(8).Count = 1))
            Push_Patient(18912, "00099", "未登録 患者")
            Assert.True(Wait_Until(Function() Find_Logs(15).Count = 1 AndAlso clsOrcaPusherLinkLogs.dtLog_ApiMethodStatus(Find_Logs(15)(0)) <> 0))

            Dim lngNotify = Find_Logs(15).Single()
            Assert.Equal(9, clsOrcaPusherLinkLogs.dtLog_ApiMethodStatus(lngNotify))
            Assert.Equal("10", clsOrcaPusherLinkLogs.dtLog_ApiResultCode(lngNotify))
            Assert.Equal(clsOrcaPusherLinkLogs.dtLog_ApiResultMessage(lngNotify), clsOrcaPusherLinkLogs.dtLog_ErrMsgText(lngNotify))
            Assert.Equal("http://127.0.0.1:18913/BELLATRA/api01rv2/patientgetv2", clsOrcaPusherLinkLogs.dtLog_ApiCmdUrl(lngNotify))

            ' AHIS server gone: the request itself fails.
            svrAhis.Stop()
            Push_Patient(18912, "00012", "山田 太郎")
            ' With the AHIS stub stopped, the GET itself fails, so the error text is the exception
            ' message and no result code is parsed.
            Assert.True(Wait_Until(Function() Find_Logs(15).Count = 2 AndAlso clsOrcaPusherLinkLogs.dtLog_ApiMethodStatus(Find_Logs(15)(1)) <> 0))
            Assert.Equal(9, clsOrcaPusherLinkLogs.dtLog_ApiMethodStatus(Find_Logs(15)(1)))
            Assert.NotEqual("", clsOrcaPusherLinkLogs.dtLog_ErrMsgText(Find_Logs(15)(1)))
        Finally
            clsClient.StopAsync()
            svrPush.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub NoServerLogsDisconnectThenReconnects()
        ' Nothing listens on 18914 yet, so each connect fails. With a 1-second interval, a
        ' disconnect row carrying the exception message follows about every second until the
        ' server starts.
        Dim clsClient = Start_Client("ws://127.0.0.1:18914/ws", "http://127.0.0.1:18914/BELLATRA/", 1)
        Dim svrStub As StubServer = Nothing
        Try
            Assert.True(Wait_Until(Function() Find_Logs(3).Count >= 1))
            Assert.NotEqual("", clsOrcaPusherLinkLogs.dtLog_ErrMsgText(Find_Logs(3)(0)))
            Assert.Empty(Find_Logs(2))

            svrStub = New StubServer(18914, ".")
            Assert.True(Wait_Until(Function() Find_Logs(8).Count = 1))
            Assert.True(Find_Logs(2).Single() > Find_Logs(3)(0))
        Finally
            clsClient.StopAsync()
            If svrStub IsNot Nothing Then svrStub.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub NotificationWaitsWhileLinkIsStopped()
        Dim svrStub As New StubServer(18915, ".")
        Dim clsClient = Start_Client("ws://127.0.0.1:18915/ws", "http://127.0.0.1:18915/BELLATRA/", 30)
        Try
            Assert.True(Wait_Until(Function() Find_Logs(8).Count = 1))
            ' The flag is set after subscribing, so only the notification waits. The event row is
            ' written, but the one-second polling loop holds back the request row.
            renveLinLinkStopFlag = True
            Push_Patient(18915, "00012", "山田 太郎")
            Assert.True(Wait_Until(Function() Find_Logs(10).Count = 1))
            Threading.Thread.Sleep(1500)
            Assert.Empty(Find_Logs(15))

            renveLinLinkStopFlag = False
            Assert.True(Wait_Until(Function() Find_Logs(15).Count = 1 AndAlso clsOrcaPusherLinkLogs.dtLog_ApiMethodStatus(Find_Logs(15)(0)) = 2))
        Finally
            renveLinLinkStopFlag = False
            clsClient.StopAsync()
            svrStub.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub CloudLinkWithCertificateOptionLoadsTheCertificateFile()
        Dim svrStub As New StubServer(18916, ".")
        Dim regKey = cnORCA_PUSHER_REGISTRY_KEY_NAME_MY_APP
        My.Computer.Registry.SetValue(regKey, "opOrcaCloudSslAuthMode", "1")
        My.Computer.Registry.SetValue(regKey, "opOrcaCloudSslCertFileName", "/nonexistent/client.p12")
        My.Computer.Registry.SetValue(regKey, "opOrcaCloudSslCertFilePasswd", "secret")
        ' Type 2 with auth mode 1 makes the client load the missing certificate file before
        ' connecting. Interval 0 allows exactly one attempt, hence one disconnect row naming the
        ' file and no connect row.
        Dim clsClient = Start_Client("ws://127.0.0.1:18916/ws", "http://127.0.0.1:18916/BELLATRA/", 0, 2)
        Try
            Assert.True(Wait_Until(Function() Find_Logs(3).Count = 1))
            Assert.Contains("client.p12", clsOrcaPusherLinkLogs.dtLog_ErrMsgText(Find_Logs(3)(0)))
            Assert.Empty(Find_Logs(2))
        Finally
            My.Computer.Registry.SetValue(regKey, "opOrcaCloudSslAuthMode", "0")
            clsClient.StopAsync()
            svrStub.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub FullLogTakesNoMoreEntries()
        clsOrcaPusherLinkLogs.Clear_LinkLogs()
        For lngIdx As Long = 0 To cnLINK_LOGS_DATA_MAX_COUNT
            clsOrcaPusherLinkLogs.dtLog_LogMethodType(lngIdx) = 99
        Next
        Dim clsClient As New Cls_OrcaPushClient
        ' StopAsync on a never-started client still calls Write_Log, but the full log refuses the
        ' stop row, so the count stays at max+1.
        clsClient.StopAsync().Wait()
        Assert.Equal(cnLINK_LOGS_DATA_MAX_COUNT + 1, clsOrcaPusherLinkLogs.Get_LinkLogDataCount())
    End Sub

End Class
