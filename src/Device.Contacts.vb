' Contact storage and call history for the Device class: each entry point first checks m_Cloud and
' hands off to its Cloud counterpart, and otherwise works on the in-memory m_Contacts packet,
' which Save1 and Delete1 write back whole to m_ContactFile. Save1 builds the TelSearch and
' WordSearch index fields that Search1 matches against, and FirstGetCalls calls Search1 with a
' Telephone filter to put contact names on call records. FirstDoAction opens a contact form to
' show or create an entry, and FirstAddContact fills caller or called contact details into a call
' packet. Every method sends errors to DealError and then Resume Next continues at the statement
' after the one that failed.
Imports UCClient
Imports UCClient.Interfaces
Imports UCClientUi.frmContact
Imports System.IO
Imports Newtonsoft.Json.Linq
Imports devEquipment.Areas
Imports System.Data.OleDb


Partial Public Class Device
	Implements IDevice, IDeviceAll

	''' <summary>
	''' Builds one page of call history from one of two sources. When PbxCallHistory branding passes
	''' IsTrue, the records come from Feature("CallHistory"). Otherwise the Calls table is read
	''' through gContactCache. Both paths add directory and contact names to each record.
	''' </summary>
	Private Function FirstGetCalls(	Filter As dbPacket,
						iMaxRows As Integer,
						iPageNo As Integer) As dbResult
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		'' Get call history.
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		On Error GoTo ErrHandler

		Dim xEntity As dbPacket
		Dim xDirectorySearch As dbPacket
		Dim sXTel As String

		If Not m_Branding2 Is Nothing AndAlso IsTrue(m_Branding2.GetInteger("PbxCallHistory", 0)) Then
			If Filter Is Nothing Then Filter = New dbPacket("Filter")
			Filter.Value("Rows") = iMaxRows
			Filter.Value("Page") = iPageNo
			' Only a PbxCallHistory value of exactly 2 asks for the enhanced form, so a value of 1
			' sends "0".
			Filter.Value("Enhanced") = IIf(m_Branding2.GetInteger("PbxCallHistory", 0) = 2, "1", "0")
			Filter.Value("CountryCallingCode") = m_Location.Value("Country\Code")
			Filter.Value("CountryCode") = m_Location.Value("Country\CountryCode")
			Filter.Value("LanguageCode") = m_Location.Value("Country\LanguageCode")
			Filter.Value("InternationalAccess") = m_Location.Value("Country\InternationalAccess")
			Filter.Value("StdAccess") = m_Location.Value("Country\StdAccess")
			Dim xResult As dbResult = Feature("CallHistory", Filter.OuterXml)
			' For each record, the Direction sets which side is the device's own number, and the
			' other number is looked up. A Direction other than IN or OUT leaves the record with
			' only noshow set.
			For Each FwdEntity As dbPacket In xResult.Entities
				FwdEntity.Value("noshow") = "1"
				Select Case FwdEntity.Value("Direction")
					Case "IN"
						FwdEntity.Value("CallHistory\CalledTel") = m_Device
						sXTel = FwdEntity.Value("CallHistory\CallerTel")
						If Len(sXTel) > 0 Then
							xDirectorySearch = m_Directory.SubPacket("Dev" & sXTel)
							If xDirectorySearch.Valid Then FwdEntity.Value("CallerContact\Name") = xDirectorySearch.Value("Name")

							'' Check if contact.
							If Not m_Cloud Then
								' This finds a contact only when sXTel exactly matches one of the
								' comma-bounded numbers that Save1 stored in TelSearch. A contact
								' match overwrites any directory name set just above.
								Dim xContactResult As dbResult = Search1("Contact", New dbFilter("Telephone", sXTel))
								If xContactResult.Success Then
									FwdEntity.Value("CallerContact\Name") = xContactResult.FirstEntity.Value("DisplayName")
									FwdEntity.Value("CallerContact\ForeignId") = xContactResult.FirstEntity.Id
								End If
							End If

						End If

					' OUT is the mirror of IN: the device is the caller and the called number is
					' looked up.
					Case "OUT"
						FwdEntity.Value("CallHistory\CallerTel") = m_Device
						sXTel = FwdEntity.Value("CallHistory\CalledTel")
						If Len(sXTel) > 0 Then
							xDirectorySearch = m_Directory.SubPacket("Dev" & sXTel)
							If xDirectorySearch.Valid Then FwdEntity.Value("CalledContact\Name") = xDirectorySearch.Value("Name")

							'' Check if contact.
							If Not m_Cloud Then
								Dim xContactResult As dbResult = Search1("Contact", New dbFilter("Telephone", sXTel))
								If xContactResult.Success Then
									FwdEntity.Value("CalledContact\Name") = xContactResult.FirstEntity.Value("DisplayName")
									FwdEntity.Value("CalledContact\ForeignId") = xContactResult.FirstEntity.Id
								End If
							End If

						End If
				End Select
			Next


			Return xResult
		End If


		Dim I As Integer = 0

		' Without the cache connection the local path cannot run, so it returns NOSESSION before
		' any query.
		If gContactCache Is Nothing Then
			Return New dbResult("FAILURE", "NOSESSION")
		End If


		Dim ThisResponse As New dbPacket("Packet")
		Dim ThisEntities As dbPacket = ThisResponse.SubPacket("Entities", True)

		' The query reads the whole table, newest first. Paging happens in the read loop below,
		' not in SQL.
		Dim sSQL As String = "select * from [Calls] order by start desc"
		Dim xCommand As New OleDbCommand(sSQL, gContactCache)

		Dim dataReader As OleDbDataReader = xCommand.ExecuteReader()

		If dataReader Is Nothing Then
			xCommand.Dispose()
			Return New dbResult("FAILURE", "NOROWS")
		End If

		If iMaxRows <= 0 Then
			iMaxRows = 50
		End If
		' This turns the page number into the count of rows to skip, iMaxRows per page (50 when
		' none is given). For example, page 3 of 50 skips 100 rows. Page 1, 0 or less skips none.
		iPageNo = (iPageNo - 1) * iMaxRows
		While dataReader.Read

			' Rows before the wanted page are read and thrown away by counting iPageNo down. The
			' loop stops once iMaxRows records are appended or the reader runs out.
			If iPageNo > 0 Then
				iPageNo = iPageNo - 1
			Else
				I = I + 1
				xEntity = New dbPacket("ConnectionHistory")
				xEntity.Value("NoShow") = "1"
				xEntity.Value("Start") = dataReader("Start")
				xEntity.Value("DurationTotal") = dataReader("Duration")
				xEntity.Value("Direction") = dataReader("Direction")

				xEntity.Value("CallHistory\CallerTel") = dataReader("CallerTel")
				' Unlike the branded path, both numbers are looked up here whatever the direction,
				' and the directory name is assigned without the Valid check used above.
				xDirectorySearch = m_Directory.SubPacket("Dev" & dataReader("CallerTel"))
				xEntity.Value("CallerContact\Name") = xDirectorySearch.Value("Name")
				Dim xContactResult As dbResult = Search1("Contact", New dbFilter("Telephone", dataReader("CallerTel")))
				If xContactResult.Success Then
					xEntity.Value("CallerContact\Name") = xContactResult.FirstEntity.Value("DisplayName")
					xEntity.Value("CallerContact\ForeignId") = xContactResult.FirstEntity.Id
				End If

				xEntity.Value("CallHistory\CalledTel") = dataReader("CalledTel")
				xDirectorySearch = m_Directory.SubPacket("Dev" & dataReader("CalledTel"))
				xEntity.Value("CalledContact\Name") = xDirectorySearch.Value("Name")
				xContactResult = Search1("Contact", New dbFilter("Telephone", dataReader("CalledTel")))
				If xContactResult.Success Then
					xEntity.Value("CalledContact\Name") = xContactResult.FirstEntity.Value("DisplayName")
					xEntity.Value("CalledContact\ForeignId") = xContactResult.FirstEntity.Id
				End If

				xEntity.Value("CallHistory\Missed") = dataReader("Missed")
				xEntity.Value("CallHistory\Recorded") = dataReader("Recorded")
				ThisEntities.Append(xEntity)

				' iMaxRows is reused as the count of rows still wanted on this page.
				iMaxRows = iMaxRows - 1
				If iMaxRows <= 0 Then
					Exit While
				End If
			End If

		End While

		dataReader.Close()
		xCommand.Dispose()

		Return New dbResult("SUCCESS", ThisResponse)
' Because of Resume Next, a failed ExecuteReader leaves dataReader as Nothing, so the check after
' it returns NOROWS rather than the method stopping.
ErrHandler:
		DealError(Err.Description & "  @  FirstGetCalls")
		Resume Next
	End Function

	''' <summary>
	''' Opens the local frmContact for SHOWCONTACT, which needs an id, or for CREATECONTACT, which
	''' fills in values from xValues. The action name is case-insensitive, and any other action
	''' returns COMMANDNOTSUPPORTED.
	''' </summary>
	Public Function FirstDoAction(	sAction As String,
						sContactId As String,
						xValues As dbPacket) As dbResult Implements IDeviceAll.FirstDoAction
		'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		'' Interface to the Sip devices.
		'' DoAction is a request to execute Sip commands what are not otherwise handled by the Cti.
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		On Error GoTo ErrHandler

		If m_Cloud Then
			Return CloudDoAction(sAction, sContactId, xValues)
		End If

		Dim ThisForm As New frmContact
		ThisForm.m_Translate = m_Translate
		Select Case UCase(sAction)
			Case "SHOWCONTACT"
				If Len(sContactId) = 0 Then Return New dbResult("FAILURE", "MISSINGPARAMETER")
				ThisForm.m_device = Me
				ThisForm.Id = sContactId
				ThisForm.Packet = xValues
			Case "CREATECONTACT"
				ThisForm.Packet = xValues
				' The phone prefers DisplayTel and falls back to Tel. The town is used only for
				' geographic areas, and the area Name falls back to the Town value.
				If Not xValues Is Nothing Then
					'' A chance to clean the number.
					ThisForm.Packet.Value("Telephone\Phone1") = xValues.Value("DisplayTel", xValues.Value("Tel"))

					If IsFalse(xValues.Value("Location\Area\NonGeographic")) Then
						ThisForm.Packet.Value("Address\Main\Town") = xValues.Value("Location\Area\Name", xValues.Value("Town"))
					End If
				End If
				ThisForm.m_device = Me
			Case Else
				Return New dbResult("FAILURE", "COMMANDNOTSUPPORTED")
		End Select
		ThisForm.Show()
		' Setting TopMost to True and then False lifts the form above other windows without
		' leaving it pinned on top.
		ThisForm.TopMost = True
		ThisForm.TopMost = False
		ThisForm.BringToFront()

Done:
		Return New dbResult("SUCCESS")

ErrHandler:
		DealError(Err.Description & "  @  FirstDoAction")
		Resume Next
	End Function

	''' <summary>
	''' Returns either the one contact named by Filter Id or every contact that matches the Who,
	''' Where and What words and an optional Telephone. A search with no match returns NODATA.
	''' </summary>
	Private Function Search1(sType As String, Filter As dbPacket) As dbResult
		'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		'' returns directory of extension numbers.
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		On Error GoTo ErrHandler

		If m_Cloud Then
			Return CloudSearch(sType, Filter)
		End If

		'' currently ignored.
		Dim nMaxRows As Integer = Filter.Value("MaxRows", 0)

		Dim sId As String = Filter.Value("Id")
		' Empty Who, Where or What fields become empty words, and InStr finds an empty word at
		' position 1, so they never reject a contact. For example, Who="smith" with the rest empty
		' filters only on "smith".
		Dim sWhoWhereWhat As String = Filter.Value("Who") & "," & Filter.Value("Where") & "," & Filter.Value("What")

		Dim sTel As String = Filter.Value("Telephone")

		Dim ThisSearch As New dbPacket("Result")

		Dim ThisDetails As dbPacket = Nothing

		Dim ThisEntities As dbPacket = ThisSearch.SubPacket("Entities", True)

		If Len(sId) > 0 Then
			'' specific contact.
			Dim iPos As Integer = InStr(sId, ":")
			' Only the text after the first colon is kept, so an id of "abc:123" looks up "Id123".
			If iPos > 0 Then
				sId = Mid(sId, InStr(sId & ":", ":") + 1)
			End If
			ThisEntities.Append(m_Contacts.SubPacket("Id" & sId).Clone(""))
			Return New dbResult("SUCCESS", ThisSearch)
		End If

		''
		'' Else begin a search.
		''
		Dim bSearchOkay As Boolean

		' A contact is kept only if every word appears, ignoring case, somewhere in its WordSearch
		' plus TelSearch text.
		For Each xContact As dbPacket In m_Contacts.SubPackets
			Dim WordsInSearch() As String = sWhoWhereWhat.Split(",")

			'' found any bad words.
			bSearchOkay = True
			For Each sWord As String In WordsInSearch

				If InStr(xContact.Value("WordSearch") & "," & xContact.Value("TelSearch"), sWord, vbTextCompare) = 0 Then
					bSearchOkay = False
					Exit For

				End If
			Next

			If Not bSearchOkay Then
				Continue For
			End If
			' The telephone must equal a whole entry. With TelSearch ",123,456,", a search for
			' "456" finds ",456," but a search for "45" does not.
			If Len(sTel) > 0 AndAlso InStr(xContact.Value("TelSearch"), "," & sTel & ",", vbTextCompare) = 0 Then Continue For
			' ShowText and DisplayName are set on the clone, not on the stored contact in
			' m_Contacts.
			ThisDetails = xContact.Clone("")
			ThisDetails.Value("ShowText") = QT("Show contact", False)
			ThisDetails.Value("DisplayName") = GetDisplayName(ThisDetails)
			ThisEntities.Append(ThisDetails)
		Next xContact

		If ThisEntities.Count = 0 Then
			Return New dbResult("FAILURE", "NODATA")
		End If

		' Results are sorted by DisplayName, so the first entity that FirstGetCalls reads is the
		' first match by name.
		ThisEntities.Sort("DisplayName", True)
		Return New dbResult("SUCCESS", ThisSearch)
ErrHandler:
		DealError(Err.Description & "  @  Search1")
		Resume Next
	End Function
	Private Function Delete1(	sType As String,
						sEntityId As String) As dbResult
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		'' Delete the entity.
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		On Error GoTo ErrHandler

		If m_Cloud Then
			Return CloudDelete(sType, sEntityId)
		End If

		' This removes the entry and then rewrites the whole contact file.
		m_Contacts.Remove("Id" & sEntityId)
		My.Computer.FileSystem.WriteAllText(m_ContactFile, m_Contacts.OuterXml, False)
		' The CONTACTREMOVE event is posted only after the file has been rewritten.
		PostEvent("CONTACTREMOVE", New dbPacket("Packet", "Id=" & sEntityId))
		Return New dbResult("SUCCESS")
ErrHandler:
		DealError(Err.Description & " @ Delete1")
		Resume Next
	End Function
	''' <summary>
	''' The cloud version of FirstDoAction uses frmCloudContact and always starts a new contact from
	''' an empty packet. Actions other than SHOWCONTACT and CREATECONTACT go to DoAction1Custom
	''' instead of failing.
	''' </summary>
	Private Function CloudDoAction(	sAction As String,
						sContactId As String,
						xValues As dbPacket) As dbResult
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		'' Interface to the Sip devices.
		'' DoAction is a request to execute Sip commands what are not otherwise handled by the Cti.
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		Dim sPhone As String
		On Error GoTo ErrHandler

		Dim ThisForm As New frmCloudContact
		ThisForm.m_Translate = m_Translate
		Select Case UCase(sAction)
			Case "SHOWCONTACT"
				If Len(sContactId) = 0 Then Return New dbResult("FAILURE", "MISSINGPARAMETER")
				ThisForm.m_device = Me
				ThisForm.Id = sContactId
				ThisForm.Packet = xValues
			Case "CREATECONTACT"
				ThisForm.m_device = Me
				ThisForm.Packet = New dbPacket
				If Not xValues Is Nothing Then
					sPhone = Trim(xValues.Value("DisplayTel"))
					' A DisplayTel that is empty or contains "+", such as "+12 345", is replaced
					' by the raw Tel value. The town has no fallback to a Town field here.
					If InStr(sPhone, "+") > 0 Or Len(sPhone) = 0 Then
						sPhone = xValues.Value("Tel")
					End If
					ThisForm.Packet.Value("Telephone\Phone1") = sPhone
					If IsFalse(xValues.Value("Location\Area\NonGeographic")) Then
						ThisForm.Packet.Value("Address\Main\Town") = xValues.Value("Location\Area\Name")
					End If
				End If
			Case Else
				Return DoAction1Custom(sAction, sContactId, xValues)
		End Select
		ThisForm.Show()
		ThisForm.TopMost = True
		ThisForm.TopMost = False
		ThisForm.BringToFront()
		Return New dbResult("SUCCESS")
ErrHandler:
		DealError(Err.Description & " @ CloudDoAction")
		Resume Next

	End Function
	''' <summary>
	''' Stores a contact and its search index. The CONTACT type check runs before the cloud branch,
	''' so it applies to both paths.
	''' </summary>
	Private Function Save1(	sType As String,
						sEntityId As String,
						xValues As dbPacket) As Object
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		'' Save contact
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		Dim sTels As String = ","
		On Error GoTo ErrHandler

		If UCase(sType) <> "CONTACT" Then
			Return New dbResult("FAILURE", "WRONGTYPE")
		End If

		If m_Cloud Then
			Return CloudSave(sType, sEntityId, xValues)
		End If

		For Each xTelephone As dbPacket In xValues.SubPacket("Telephone").SubPackets
			' Each phone is passed through DigitsOnly and the results are joined with commas
			' before, between and after them. Two phones A and B give ",A,B,", which is the form
			' Search1 relies on for exact matches.
			sTels = sTels & DigitsOnly(xTelephone.InnerText, False) & ","
		Next
		xValues.Value("TelSearch") = sTels
		xValues.Value("WordSearch") = WordsOnly(xValues.Value("Contact") & "," & xValues.Value("Company") & "," & xValues.Value("Address\Main\Street") & "," _
										  & xValues.Value("Address\Main\Town") & "," & xValues.Value("Address\Main\PostalCode") & "," & xValues.Value("Notes"), True)
		' An empty id means a new contact, which gets a fresh id from GetGuid. An existing id
		' replaces the stored entry under the same "Id" key.
		If Len(sEntityId) = 0 Then
			sEntityId = GetGuid(False)
		End If
		xValues.Value("Id") = sEntityId
		m_Contacts.SubPacket("Id" & sEntityId, True) = xValues.Clone("")
		My.Computer.FileSystem.WriteAllText(m_ContactFile, m_Contacts.OuterXml, False)
		xValues.Value("Id") = sEntityId
		PostEvent("CONTACTUPDATE", xValues)

		'Refresh all panels after edit contact
		SyncLock Connections.SyncRoot
			For Each xConnection As Connection In Connections
				If Not xConnection Is Nothing Then
					PostConnectionEvent(xConnection.Value("HostId"), xConnection.Value("State"), New dbPacket("", "Refresh=1"))
				End If
			Next
		End SyncLock

		Return New dbResult("SUCCESS", xValues)
ErrHandler:
		DealError(Err.Description & " @ Save1")
		Resume Next
	End Function
	''' <summary>
	''' Returns a clone of the stored contact, or NODATA when the id is not found or the entry is
	''' empty.
	''' </summary>
	Private Function GetContactData1(	sType As String,
								sContactId As String) As dbResult
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		'' returns contact data
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		On Error GoTo ErrHandler

		If m_Cloud Then
			Return CloudGetContactData(sType, sContactId)
		End If

		Dim ThisDetails As dbPacket
		Dim ThisResult As dbResult

		ThisDetails = m_Contacts.SubPacket("Id" & sContactId).Clone("")

		If ThisDetails Is Nothing OrElse ThisDetails.Count = 0 Then
			ThisResult = New dbResult("FAILURE", "NODATA")
		Else
			ThisResult = New dbResult("SUCCESS", ThisDetails)
		End If

		Return ThisResult
ErrHandler:
		DealError(Err.Description & " @ GetContactData1")
		Resume Next
	End Function
	''' <summary>
	''' Fills the caller or called contact inside xPacket itself, chosen by the sType prefix; for
	''' example, sType "Caller" reads CallerTel and CallerName. Packets that carry CallHistory keep
	''' the contact at the top level, and others keep it under Call. When no number is found, the
	''' method exits and leaves xPacket unchanged.
	''' </summary>
	Private Sub FirstAddContact(	xPacket As dbPacket,
							sType As String)
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		'' This will create a contact from the type and xPacket.
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		Dim sDialTel, sName As String
		Dim xContact As dbPacket
		On Error GoTo ErrHandler

		sDialTel = xPacket.Value(sType & "Tel")
		sName = xPacket.Value(sType & "Name")

		If xPacket.HasSubPacket("CallHistory") Then
			If Len(sDialTel) = 0 Then
				sDialTel = xPacket.Value("CallHistory\" & sType & "Tel")
			End If

			If Len(sName) = 0 Then
				sName = xPacket.Value(sType & "Contact\Name")
			End If

			If Len(sDialTel) = 0 Then Exit Sub
			xContact = xPacket.SubPacket(sType & "Contact", True)
		Else
			If Len(sDialTel) = 0 Then
				sDialTel = xPacket.Value("Call\" & sType & "Contact\Tel")
			End If

			If Len(sName) = 0 Then
				sName = xPacket.Value("Call\" & sType & "Contact\Name")
			End If

			If Len(sDialTel) = 0 Then Exit Sub
			xContact = xPacket.SubPacket("Call\" & sType & "Contact", True)
		End If

		' Numbers longer than m_MaxExtLength are treated as external. For example, with a limit of
		' 4, "12345" is marked External and gets a Location, and a missing name becomes the
		' location name in brackets.
		If Len(sDialTel) > m_MaxExtLength Then
			xContact.Value("External") = "1"
			xContact.SubPacket("Location", True) = GetLocation(sDialTel, m_LocationId, True)
			If Len(sName) = 0 Then
				sName = "(" & xContact.Value("Location\DisplayName") & ")"
			End If
		End If

		xContact.Value("Tel") = sDialTel
		xContact.Value("Name") = sName
		' DisplayTel falls back to the dialled number when there is no Location, which is the case
		' for internal numbers.
		xContact.Value("DisplayTel") = xContact.Value("Location\DisplayTel", sDialTel)
		If Len(sName) > 0 Then
			xContact.Value("DisplayName") = sName
		Else
			' Only internal numbers without a name reach here, because external numbers were given
			' a bracketed name above.
			xContact.Value("DisplayName") = xContact.Value("Location\DisplayName")
		End If

		Exit Sub
ErrHandler:
		DealError(Err.Description & " @ FirstAddContact")
		Resume Next
	End Sub
End Class
