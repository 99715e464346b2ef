' Stand-in servers for RenveLin's runs and tests, not part of the product: one HTTP port on
' 127.0.0.1 that plays the ORCA push server (OrcaPushServer.vb), the AHIS server (AhisServer.vb)
' and the update download server (UpdateServer.vb).
' Usage: OrcaStubServer.exe <port> [download folder]
Partial Public Class StubServer

    Private ReadOnly tlListener As TcpListener
    Private ReadOnly strDownloadFolder As String

    Public Shared Sub Main(args As String())
        Dim svrStub As New StubServer(CInt(args(0)), If(args.Length > 1, args(1), "download"))
        Console.WriteLine("stand-in servers on http://127.0.0.1:" & args(0) & "/")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    Public Sub New(intPort As Integer, strFolder As String)
        strDownloadFolder = strFolder
        tlListener = New TcpListener(IPAddress.Loopback, intPort)
        tlListener.Start()
        Task.Run(AddressOf Accept_Clients)
    End Sub

    Public Sub [Stop]()
        tlListener.Stop()
    End Sub

    Private Async Function Accept_Clients() As Task
        Dim tcClient As TcpClient
        Do
            Try
                tcClient = Await tlListener.AcceptTcpClientAsync()
            Catch ex As Exception
                Exit Do
            End Try
            Dim tcAccepted = tcClient
            Dim tskClient = Task.Run(Function() Handle_Client(tcAccepted))
        Loop
    End Function

    Private Async Function Handle_Client(tcClient As TcpClient) As Task
        Using tcClient
            Dim nsStream = tcClient.GetStream()
            Dim strLines = Read_Head(nsStream).Split({vbCrLf}, StringSplitOptions.None)
            Dim uriTarget As New Uri(New Uri("http://127.0.0.1/"), strLines(0).Split(" "c)(1))
            Dim nvcQuery As New Specialized.NameValueCollection
            For Each strPair In uriTarget.Query.TrimStart("?"c).Split({"&"c}, StringSplitOptions.RemoveEmptyEntries)
                Dim strKv = strPair.Split({"="c}, 2)
                nvcQuery(strKv(0)) = Uri.UnescapeDataString(strKv.Last().Replace("+", " "))
            Next
            Dim strWsKey = (From strLine In strLines
                            Where strLine.StartsWith("Sec-WebSocket-Key:", StringComparison.OrdinalIgnoreCase)
                            Select strLine.Substring(18).Trim()).FirstOrDefault()

            If strWsKey IsNot Nothing Then
                Await Serve_Subscriber(nsStream, strWsKey)
            ElseIf uriTarget.AbsolutePath = "/push" Then
                Write_Response(nsStream, 200, "text/plain; charset=utf-8", Push_Patient(nvcQuery("id"), nvcQuery("name")))
            ElseIf uriTarget.AbsolutePath = "/BELLATRA/api01rv2/patientgetv2" Then
                Write_Response(nsStream, 200, "application/xml; charset=utf-8", Get_Patient(nvcQuery("id")))
            ElseIf uriTarget.AbsolutePath.StartsWith("/download/orcapusher/") Then
                Dim bytFile = Get_DownloadFile(uriTarget.AbsolutePath.Substring(21))
                If bytFile Is Nothing Then
                    Write_Response(nsStream, 404, "text/plain", "not found")
                Else
                    Write_Response(nsStream, 200, "application/octet-stream", bytFile)
                End If
            Else
                Write_Response(nsStream, 404, "text/plain", "not found")
            End If
        End Using
    End Function

    ' Reads the request line and headers, up to the empty line, and nothing after it.
    Private Shared Function Read_Head(nsStream As NetworkStream) As String
        Dim msHead As New IO.MemoryStream
        Dim intByte As Integer
        Do
            intByte = nsStream.ReadByte()
            If intByte < 0 Then Exit Do
            msHead.WriteByte(CByte(intByte))
        Loop Until msHead.Length >= 4 AndAlso Text.Encoding.ASCII.GetString(msHead.ToArray(), CInt(msHead.Length) - 4, 4) = vbCrLf & vbCrLf
        Return Text.Encoding.UTF8.GetString(msHead.ToArray())
    End Function

    Private Shared Sub Write_Response(nsStream As NetworkStream, intStatus As Integer, strType As String, objBody As Object)
        Dim bytBody As Byte() = If(TypeOf objBody Is String, Text.Encoding.UTF8.GetBytes(CStr(objBody)), objBody)
        ' Every status except 200 gets the reason phrase Not Found, whereas HTTP gives each status
        ' its own phrase; only 200 and 404 are passed here.
        Dim bytHead = Text.Encoding.ASCII.GetBytes("HTTP/1.1 " & intStatus & If(intStatus = 200, " OK", " Not Found") & vbCrLf &
                                                   "Content-Type: " & strType & vbCrLf &
                                                   "Content-Length: " & bytBody.Length & vbCrLf &
                                                   "Connection: close" & vbCrLf & vbCrLf)
        nsStream.Write(bytHead, 0, bytHead.Length)
        nsStream.Write(bytBody, 0, bytBody.Length)
    End Sub

End Class
