' Stand-in for the AHIS (Bellatra) server, not part of the product:
' GET /BELLATRA/api01rv2/patientgetv2?id=N answers Api_Result 00 with the patient's ID and name
' for a patient recorded through /push, and Api_Result 10 for any other ID.
Partial Public Class StubServer

    Private Function Get_Patient(strId As String) As String
        Dim strName As String = Nothing
        Dim blnFound = strId IsNot Nothing AndAlso dicPatients.TryGetValue(strId, strName)
        Dim xmlAnswer = <xmlio2>
                            <patientinfores type="record">
                                <Api_Result type="string"><%= If(blnFound, "00", "10") %></Api_Result>
                                <Api_Result_Message type="string"><%= If(blnFound, "処理終了", "該当する患者が存在しません") %></Api_Result_Message>
                                <%= If(blnFound, <Patient_Information type="record">
                                                     <Patient_ID type="string"><%= strId %></Patient_ID>
                                                     <WholeName type="string"><%= strName %></WholeName>
                                                 </Patient_Information>, Nothing) %>
                            </patientinfores>
                        </xmlio2>
        Return "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbLf & xmlAnswer.ToString()
    End Function

End Class
