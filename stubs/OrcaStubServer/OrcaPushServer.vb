' Stand-in for the ORCA push server, not part of the product: a WebSocket that answers
' {"command":"subscribe"} with {"command":"subscribed"}, and its input, GET /push?id=..&name=..,
' which records the patient (for AhisServer.vb) and sends a patient_infomation event to every
' subscriber of that event.
Partial Public Class StubServer

    Private Const cnEVENT_PATIENT_INFOMATION As String = "patient_infomation"

    ' Patient_ID -> name, as sent to /push.
    Private ReadOnly dicPatients As New Concurrent.ConcurrentDictionary(Of String, String)
    ' (socket, sub.id, event) of each subscription; also the lock for sending on the sockets.
    Private ReadOnly lstSubscribers As New List(Of Tuple(Of WebSocket, String, String))
    Private lngEventId As Long = 0

    Private Async Function Serve_Subscriber(nsStream As NetworkStream, strWsKey As String) As Task
        Dim strAccept = Convert.ToBase64String(Security.Cryptography.SHA1.Create().ComputeHash(
                                               Text.Encoding.ASCII.GetBytes(strWsKey & "258EAFA5-E914-47DA-95CA-C5AB0DC85B11")))
        ' The 101 answer goes to any request carrying a Sec-WebSocket-Key. It skips the checks of
        ' Upgrade, Connection and Sec-WebSocket-Version that RFC 6455 requires of a server before
        ' switching protocols.
        Dim bytHead = Text.Encoding.ASCII.GetBytes("HTTP/1.1 101 Switching Protocols" & vbCrLf & "Upgrade: websocket" & vbCrLf &
                                                   "Connection: Upgrade" & vbCrLf & "Sec-WebSocket-Accept: " & strAccept & vbCrLf & vbCrLf)
        nsStream.Write(bytHead, 0, bytHead.Length)

        Dim wsSocket = WebSocketProtocol.CreateFromStream(nsStream, True, Nothing, TimeSpan.FromSeconds(30))
        Dim bytBuffer(8191) As Byte
        Try
            Do
                Dim wsrResult = Await wsSocket.ReceiveAsync(New ArraySegment(Of Byte)(bytBuffer), Threading.CancellationToken.None)
                If wsrResult.MessageType = WebSocketMessageType.Close Then Exit Do
                Dim jsnRequest = JObject.Parse(Text.Encoding.UTF8.GetString(bytBuffer, 0, wsrResult.Count))
                If CStr(jsnRequest("command")) = "subscribe" Then
                    SyncLock lstSubscribers
                        Dim strSubId = Guid.NewGuid().ToString()
                        Send_Json(wsSocket, New JObject From {{"command", "subscribed"}, {"req.id", jsnRequest("req.id")}, {"sub.id", strSubId}})
                        lstSubscribers.Add(Tuple.Create(wsSocket, strSubId, CStr(jsnRequest("event"))))
                    End SyncLock
                End If
            Loop
        Catch ex As Exception
        End Try
        SyncLock lstSubscribers
            lstSubscribers.RemoveAll(Function(tplSub) tplSub.Item1 Is wsSocket)
        End SyncLock
    End Function

    Private Function Push_Patient(strId As String, strName As String) As String
        Dim strMode = If(dicPatients.ContainsKey(strId), "modify", "add")
        Dim intSent As Integer = 0
        dicPatients(strId) = strName
        Dim lngId = Threading.Interlocked.Increment(lngEventId)
        SyncLock lstSubscribers
            For Each tplSub In lstSubscribers.Where(Function(tplItem) tplItem.Item3 = cnEVENT_PATIENT_INFOMATION).ToList()
                Try
                    Send_Json(tplSub.Item1, New JObject From {
                        {"command", "event"}, {"sub.id", tplSub.Item2},
                        {"data", New JObject From {
                            {"id", lngId}, {"event", cnEVENT_PATIENT_INFOMATION},
                            {"body", New JObject From {{"Patient_Mode", strMode}, {"Patient_ID", strId}}},
                            {"time", Now.ToString("yyyy-MM-dd HH:mm:ss")}}}})
                    intSent += 1
                Catch ex As Exception
                    lstSubscribers.Remove(tplSub)
                End Try
            Next
        End SyncLock
        Return "event " & lngId & " sent to " & intSent & " subscriber(s)"
    End Function

    ' Callers hold the lstSubscribers lock, so one message is sent at a time.
    Private Shared Sub Send_Json(wsSocket As WebSocket, jsnMessage As JObject)
        wsSocket.SendAsync(New ArraySegment(Of Byte)(Text.Encoding.UTF8.GetBytes(jsnMessage.ToString(Newtonsoft.Json.Formatting.None))),
                           WebSocketMessageType.Text, True, Threading.CancellationToken.None).Wait()
    End Sub

End Class
