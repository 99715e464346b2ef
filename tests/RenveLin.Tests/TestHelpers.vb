<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: the program's log and options are module-wide, so tests run one at a time.
''' </summary>
Module TestHelpers

    ''' <summary>
    ''' Lets the window messages and the awaits posted to them run until the condition holds (10 s at most).
    ''' </summary>
    Public Function Wait_Until(blnCondition As Func(Of Boolean)) As Boolean
        Dim datLimit = Now.AddSeconds(10)
        Do Until blnCondition()
            If Now > datLimit Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Indexes of the log entries of one method type, in order.
    ''' </summary>
    Public Function Find_Logs(intMethodType As Integer) As List(Of Long)
        Dim lstIdx As New List(Of Long)
        For lngIdx As Long = 0 To clsOrcaPusherLinkLogs.Get_LinkLogDataCount() - 1
            If clsOrcaPusherLinkLogs.dtLog_LogMethodType(lngIdx) = intMethodType Then lstIdx.Add(lngIdx)
        Next
        Return lstIdx
    End Function

    ''' <summary>
    ''' Runs the action, answering each message box that it shows; returns their texts.
    ''' </summary>
    Public Function Answer_MessageBoxes(actShow As Action, Optional dlgAnswer As DialogResult = DialogResult.OK) As List(Of String)
        Dim lstTexts As New List(Of String)
        Using tmrAnswer As New Timer With {.Interval = 100}
            AddHandler tmrAnswer.Tick, Sub()
                                           For Each frmBox In Application.OpenForms.Cast(Of Form).Where(Function(frmOpen) frmOpen.GetType().Name = "MessageBoxForm").ToList()
                                               lstTexts.Add(CStr(frmBox.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frmBox)))
                                               frmBox.DialogResult = dlgAnswer
                                           Next
                                       End Sub
            tmrAnswer.Start()
            actShow()
        End Using
        Return lstTexts
    End Function

    Public Function Push_Patient(intPort As Integer, strId As String, strName As String) As String
        Using wcClient As New Net.WebClient With {.Encoding = Text.Encoding.UTF8}
            Return wcClient.DownloadString("http://127.0.0.1:" & intPort & "/push?id=" & strId & "&name=" & Uri.EscapeDataString(strName))
        End Using
    End Function

End Module

''' <summary>
''' Leaves HKEY_CURRENT_USER\Software\RenveLin as the tests found it: its values are taken before the first
''' test that writes options and put back when those tests are done; a key that was absent is removed.
''' </summary>
Public Class RegistryOptionsFixture
    Implements IDisposable

    Private Const cnSUB_KEY As String = "Software\RenveLin"
    Private ReadOnly lstValues As List(Of Tuple(Of String, Object, Microsoft.Win32.RegistryValueKind))

    Public Sub New()
        Using regKey = My.Computer.Registry.CurrentUser.OpenSubKey(cnSUB_KEY)
            If regKey Is Nothing Then Return
            lstValues = regKey.GetValueNames().Select(Function(strName) Tuple.Create(strName, regKey.GetValue(strName, Nothing, Microsoft.Win32.RegistryValueOptions.DoNotExpandEnvironmentNames), regKey.GetValueKind(strName))).ToList()
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        My.Computer.Registry.CurrentUser.DeleteSubKeyTree(cnSUB_KEY, False)
        If lstValues Is Nothing Then Return
        Using regKey = My.Computer.Registry.CurrentUser.CreateSubKey(cnSUB_KEY)
            For Each tplValue In lstValues
                regKey.SetValue(tplValue.Item1, tplValue.Item2, tplValue.Item3)
            Next
            regKey.Flush()
        End Using
    End Sub

End Class

<CollectionDefinition("Options")>
Public Class OptionsCollection
    Implements ICollectionFixture(Of RegistryOptionsFixture)
End Class
