''' <summary>
''' Maps option IDs to value names under the per-user RenveLin registry key. IDs are sparse (1, 2,
''' 11-13, 21, 22, 51), so callers must use these exact numbers.
''' </summary>
Public Class Cls_GetRegistOption
  ''' <summary>
  ''' Looks up the registry value name for an option ID. An ID with no matching Case gets an empty
  ''' string, so a caller that passes an unknown ID gets no error.
  ''' </summary>
  Public Function Get_OptionItemIdToRegValName(intOpID As Integer) As String
    On Error GoTo PROC_ERR

    Dim strRegValName As String

    strRegValName = ""
    Select Case intOpID
      Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiORCA_OPERATION_TYPE
        strRegValName = "opOrcaOperationType"
      Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiORCA_PUSH_URL
        strRegValName = "opOrcaPushUrl"
      Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiORCA_CLOUD_SSL_AUTH_MODE
        strRegValName = "opOrcaCloudSslAuthMode"
      Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiORCA_CLOUD_SSL_AUTH_CERT_FILE_NAME
        strRegValName = "opOrcaCloudSslCertFileName"
      Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiORCA_CLOUD_SSL_AUTH_CERT_FILE_PASSWD
        strRegValName = "opOrcaCloudSslCertFilePasswd"
      Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiBELLATRA_SVR_HOST_URL
        strRegValName = "opBellatraSvrHostUrl"
      Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiBELLATRA_LOGIN_COMPUTER_ID
        strRegValName = "opBellatraLoginComputerId"
      Case enORCA_PUSHER_LINK_OPTION_ITEM_ID.oiiOP_RECONNECT_INTERVAL_SEC
        strRegValName = "opRecconectIntervalSec"
    End Select
    Get_OptionItemIdToRegValName = strRegValName
    Exit Function
PROC_ERR:
  End Function
  ''' <summary>
  ''' Reads one option as text from the application key, with the value name resolved by
  ''' Get_OptionItemIdToRegValName. If the value is absent, the result is an empty string.
  ''' </summary>
  Public Function Get_OptionItemRegData(intOpID As Integer) As String
    On Error GoTo PROC_ERR
    Dim strKeyName As String
    Dim strValName As String
    Dim objData As Object
    Dim strTmp As String

    strKeyName = cnORCA_PUSHER_REGISTRY_KEY_NAME_MY_APP
    ' An unrecognised ID gives an empty value name. Registry.GetValue treats that as the key's
    ' unnamed default value, not as a miss.
    strValName = Get_OptionItemIdToRegValName(intOpID)

    strTmp = ""
    ' GetValue returns the Nothing default when the value name is missing under an existing key.
    ' It also returns Nothing when the key itself does not exist.
    objData = My.Computer.Registry.GetValue(strKeyName, strValName, Nothing)
    If IsNothing(objData) = False Then
      ' CStr turns non-string registry data, such as a DWORD, into text, so every option is handed
      ' back as a string.
      strTmp = CStr(objData)
    Else
      strTmp = ""
    End If
    Get_OptionItemRegData = strTmp
    Exit Function
PROC_ERR:
  End Function
End Class
