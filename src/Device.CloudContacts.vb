Imports Newtonsoft.Json
Imports UCClient
Imports UCClient.Interfaces

Partial Public Class Device
	Implements IDevice, IDeviceAll

	Private Sub CloudLoad()
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		'' Branding CloudContacts holds the key; CloudContactsUrl, when set, replaces the
		'' address of the contacts service (it ends in "/").
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		On Error GoTo ErrHandler
		m_CloudKey = m_Branding2.GetText("CloudContacts", "")
		' The current m_CloudUrl serves as the default, so a branding without CloudContactsUrl
		' keeps whatever address the field already holds.
		m_CloudUrl = m_Branding2.GetText("CloudContactsUrl", m_CloudUrl)
		Exit Sub
ErrHandler:
		DealError(Err.Description & " @ CloudLoad")
		Resume Next
	End Sub

	Private Function CloudRequest(	sMethod As String,
						sPath As String,
						Optional xBody As dbPacket = Nothing) As dbResult
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		'' One request to <m_CloudUrl><m_CloudKey>/<sPath>, the body as JSON. A GET answers a
		'' JSON array of contacts, returned as the Entities of the result.
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		Dim sError As String = ""
		' Nothing marks "no answer": when the download or upload fails, Resume Next continues past
		' it with sJson still Nothing and sError holding the message.
		Dim sJson As String = Nothing
		On Error GoTo ErrHandler

		Dim oWebClient As New System.Net.WebClient
		oWebClient.Encoding = System.Text.Encoding.UTF8
		' Only the key is escaped here, while sPath is appended as given, so callers escape the
		' values they put in it.
		Dim sUrl As String = m_CloudUrl & Uri.EscapeDataString(m_CloudKey) & "/" & sPath
		If sMethod = "GET" Then
			sJson = oWebClient.DownloadString(sUrl)
		Else
			oWebClient.Headers(System.Net.HttpRequestHeader.ContentType) = "application/json"
			' SerializeXmlNode with omitRootObject True drops the packet's root element, so the
			' body is the JSON object of its children.
			sJson = oWebClient.UploadString(sUrl, sMethod, If(xBody Is Nothing, "", JsonConvert.SerializeXmlNode(xBody.XmlElement, Formatting.None, True)))
		End If
		' A failed request resumes here with no answer.
		If sJson Is Nothing Then Return New dbResult("FAILURE", "NOSESSION", sError)

		Dim ThisResult As New dbPacket("Result")
		If sMethod = "GET" Then
			' Wrapping the array as the value of "Contact" makes Json.NET write one Contact
			' element per item under the Entities root: [{"Id":"1"},{"Id":"2"}] becomes two
			' Contact children.
			ThisResult.SubPacket("Entities") = UCDatabase.StringToPacket(JsonConvert.DeserializeXmlNode("{""Contact"":" & sJson & "}", "Entities").OuterXml)
		End If
		Return New dbResult("SUCCESS", ThisResult)
ErrHandler:
		' The message is kept for the NOSESSION failure that is returned once Resume Next reaches
		' the Nothing check.
		sError = Err.Description
		DealError(sError & " @ CloudRequest")
		Resume Next
	End Function

	Private Function CloudSearch(sType As String, Filter As dbPacket) As dbResult
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		'' Search1 on the cloud: the filter's values go as the query.
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		Dim sQuery As String = ""
		On Error GoTo ErrHandler

		For Each xField As dbPacket In Filter.SubPackets
			' Each field adds "&name=value" with only the value escaped, and Mid below drops the
			' leading "&": fields Name=Ann and City=Rome give "contacts?Name=Ann&City=Rome".
			sQuery = sQuery & "&" & xField.Name & "=" & Uri.EscapeDataString(xField.InnerText)
		Next
		Dim ThisResult As dbResult = CloudRequest("GET", "contacts?" & Mid(sQuery, 2))
		If Not ThisResult.Success Then Return ThisResult
		' An empty answer is reported as NODATA rather than as an empty success.
		If ThisResult.Entities.Count = 0 Then Return New dbResult("FAILURE", "NODATA")

		For Each xContact As dbPacket In ThisResult.Entities
			xContact.Value("ShowText") = QT("Show contact", False)
			xContact.Value("DisplayName") = GetDisplayName(xContact)
		Next
		' The sort key is the DisplayName set in the loop above, so the sort must run after that
		' loop.
		ThisResult.Packet.SubPacket("Entities").Sort("DisplayName", True)
		Return ThisResult
ErrHandler:
		DealError(Err.Description & " @ CloudSearch")
		Resume Next
	End Function

	Private Function CloudGetContactData(sType As String, sContactId As String) As dbResult
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		'' GetContactData1 on the cloud.
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		On Error GoTo ErrHandler

		' A single contact is fetched through the same search endpoint, filtered by Id, and only
		' the first returned entity is kept.
		Dim ThisResult As dbResult = CloudRequest("GET", "contacts?Id=" & Uri.EscapeDataString(sContactId))
		If Not ThisResult.Success Then Return ThisResult
		If ThisResult.Entities.Count = 0 Then Return New dbResult("FAILURE", "NODATA")
		Return New dbResult("SUCCESS", ThisResult.FirstEntity)
ErrHandler:
		DealError(Err.Description & " @ CloudGetContactData")
		Resume Next
	End Function

	Private Function CloudSave(	sType As String,
						sEntityId As String,
						xValues As dbPacket) As dbResult
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		'' Save1 on the cloud: a new contact gets a fresh id.
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		On Error GoTo ErrHandler

		If Len(sEntityId) = 0 Then
			' The id is written into the caller's xValues before the PUT, so that packet carries
			' it even when the request fails.
			sEntityId = GetGuid(False)
		End If
		xValues.Value("Id") = sEntityId
		Dim ThisResult As dbResult = CloudRequest("PUT", "contacts/" & Uri.EscapeDataString(sEntityId), xValues)
		If Not ThisResult.Success Then Return ThisResult
		' The update event and the refreshes go out only after the service accepted the PUT.
		PostEvent("CONTACTUPDATE", xValues)

		'Refresh all panels after edit contact
		SyncLock Connections.SyncRoot
			' Each non-empty connection slot is told to refresh while the lock on
			' Connections.SyncRoot is held.
			For Each xConnection As Connection In Connections
				If Not xConnection Is Nothing Then
					PostConnectionEvent(xConnection.Value("HostId"), xConnection.Value("State"), New dbPacket("", "Refresh=1"))
				End If
			Next
		End SyncLock

		Return New dbResult("SUCCESS", xValues)
ErrHandler:
		DealError(Err.Description & " @ CloudSave")
		Resume Next
	End Function

	Private Function CloudDelete(sType As String, sEntityId As String) As dbResult
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		'' Delete1 on the cloud.
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		On Error GoTo ErrHandler

		Dim ThisResult As dbResult = CloudRequest("DELETE", "contacts/" & Uri.EscapeDataString(sEntityId))
		If Not ThisResult.Success Then Return ThisResult
		' The remove event carries only the Id, since the deleted contact's values are never
		' fetched here.
		PostEvent("CONTACTREMOVE", New dbPacket("Packet", "Id=" & sEntityId))
		Return New dbResult("SUCCESS")
ErrHandler:
		DealError(Err.Description & " @ CloudDelete")
		Resume Next
	End Function
End Class
