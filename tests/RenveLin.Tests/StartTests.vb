''' <summary>
''' Starts the built program twice under Mono against a stub push server. The second instance must
''' end within ten seconds, while the first stays subscribed and still gets pushes. Registry options
''' are written first, so the test shares the Options collection.
''' </summary>
<Collection("Options")>
Public Class StartTests

    <Fact>
    Public Sub SecondStartEndsWhileTheFirstKeepsItsLink()
        Dim svrStub As New StubServer(18931, ".")
        ' Flushed at once: Mono writes the registry to disk a few seconds after a change, and RenveLin reads it there.
        Using regKey = My.Computer.Registry.CurrentUser.CreateSubKey("Software\RenveLin")
            regKey.SetValue("opOrcaOperationType", "1")
            regKey.SetValue("opOrcaPushUrl", "ws://127.0.0.1:18931/ws")
            regKey.Flush()
        End Using
        Dim strStart = """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RenveLin.exe") & """"
        Dim prcFirst = Process.Start("mono", strStart)
        Try
            ' A reply of one subscriber means the first instance has connected to the URL written
            ' above.
            Assert.True(Wait_Until(Function() Push_Patient(18931, "00012", "山田 太郎").EndsWith(" 1 subscriber(s)")))

            Dim prcSecond = Process.Start("mono", strStart)
            Dim blnEnded = prcSecond.WaitForExit(10000)
            ' A second instance that did not quit is killed so it is not left running.
            If Not blnEnded Then prcSecond.Kill()
            Assert.True(blnEnded)
            Assert.False(prcFirst.HasExited)
            Assert.EndsWith(" 1 subscriber(s)", Push_Patient(18931, "00013", "山田 花子"))
        Finally
            prcFirst.Kill()
            svrStub.Stop()
        End Try
    End Sub

End Class
