' Stand-in for two servers that are not to be had, in memory and on 127.0.0.1 only:
' - the BroadWorks XSI-Actions server that frmFeatures talks to: the services it reads and writes under
'   /<actions path>/v2.0/user/<user>/, with Basic credentials, errors as an ErrorInfo summary; as the real
'   server's schema, a boolean is only true/false/1/0, so a body with a capitalised True or False is refused;
' - the cloud contacts API that the Device's Cloud* members call (JSON): under <base>/<key>/contacts,
'   GET ?Id=|Who=&Where=&What=&Telephone= answers the matching contacts, PUT /<id> stores one, DELETE /<id>
'   removes one. Only the keys given on the command line are held.
' Usage: Server.exe <port> <xsiUser> <xsiPassword> [<cloudKey> ...]
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Xml.Linq
Imports Newtonsoft.Json.Linq

Module Server
    ReadOnly Xsi As XNamespace = "http://schema.broadsoft.com/xsi"
    ' Each service and the document it has before any PUT: the service switched off.
    ReadOnly Services As String() = {"CallForwardingAlways|<active>false</active>", "CallForwardingBusy|<active>false</active>",
        "CallForwardingNoAnswer|<active>false</active>", "CallForwardingNotReachable|<active>false</active>",
        "BroadWorksAnywhere|<alertAllLocationsForClickToDialCalls>false</alertAllLocationsForClickToDialCalls>",
        "CallCenter|<makeOutgoingCallsAsCallCenter>false</makeOutgoingCallsAsCallCenter>", "RemoteOffice|<active>false</active>",
        "DoNotDisturb|<active>false</active>", "CallingLineIDDeliveryBlocking|<active>false</active>",
        "CommPilotExpress/AvailableInOffice|", "CommPilotExpress/AvailableOutOfOffice|<incomingCallNotify><sendEmail>false</sendEmail></incomingCallNotify>",
        "CommPilotExpress/Busy|<incomingCalls><sendCallsToVoiceMailExceptExcludedAddresses>false</sendCallsToVoiceMailExceptExcludedAddresses></incomingCalls>",
        "CommPilotExpress/Unavailable|<incomingCalls><sendCallsToVoiceMailExceptExcludedAddresses>false</sendCallsToVoiceMailExceptExcludedAddresses></incomingCalls>"}
    Dim m_User, m_Password As String
    ReadOnly m_Docs As New Dictionary(Of String, XElement)        ' by "services/<name>" in lower case
    ReadOnly m_Locations As New Dictionary(Of String, XElement)   ' Anywhere locations by number
    ReadOnly m_Contacts As New Dictionary(Of String, Dictionary(Of String, JObject))  ' per key, by id

    Sub Main(args As String())
        m_User = args(1)
        m_Password = args(2)
        For Each sKey As String In args.Skip(3)
            m_Contacts(sKey) = New Dictionary(Of String, JObject)
        Next
        For Each s As String In Services
            Dim p As String() = s.Split("|"c)
            m_Docs(LCase("services/" & p(0))) = XElement.Parse("<" & p(0).Split("/"c).Last & " xmlns='" & Xsi.NamespaceName & "'>" & p(1) & "</" & p(0).Split("/"c).Last & ">")
        Next
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("Listening on http://127.0.0.1:" & args(0) & "/")
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Dim sMethod As String = ctx.Request.HttpMethod
            Dim sPath As String = Uri.UnescapeDataString(ctx.Request.Url.AbsolutePath)
            Dim sBody As String = New IO.StreamReader(ctx.Request.InputStream, Text.Encoding.UTF8).ReadToEnd()
            Dim iStatus As Integer = 200
            Dim sOut As String
            Try
                Dim m As Match = Regex.Match(sPath, "/v2\.0/user/([^/]+)/(.+)$")
                If m.Success Then
                    sOut = XsiAnswer(sMethod, m.Groups(1).Value, LCase(m.Groups(2).Value), ctx.Request.Headers("Authorization"), sBody, iStatus)
                Else
                    m = Regex.Match(sPath, "/([^/]+)/contacts(?:/([^/]+))?$")
                    If m.Success Then
                        sOut = CloudAnswer(sMethod, m.Groups(1).Value, m.Groups(2).Value, ctx.Request.QueryString, sBody, iStatus)
                    Else
                        sOut = ErrorInfo(404, "Not found", iStatus)
                    End If
                End If
            Catch ex As Exception
                sOut = ErrorInfo(400, ex.Message, iStatus)
            End Try
            Console.WriteLine(sMethod & " " & sPath & " " & iStatus)
            Dim b As Byte() = Text.Encoding.UTF8.GetBytes(sOut)
            ctx.Response.StatusCode = iStatus
            ctx.Response.ContentType = If(sOut.StartsWith("<"), "application/xml", "application/json")
            ctx.Response.ContentLength64 = b.Length
            ctx.Response.OutputStream.Write(b, 0, b.Length)
            ctx.Response.Close()
        Loop
    End Sub

    Function ErrorInfo(iCode As Integer, sSummary As String, ByRef iStatus As Integer) As String
        iStatus = iCode
        Return New XElement(Xsi + "ErrorInfo", New XElement(Xsi + "summary", sSummary), New XElement(Xsi + "summaryEnglish", sSummary)).ToString()
    End Function

    Function XsiAnswer(sMethod As String, sUser As String, sPath As String, sAuth As String, sBody As String, ByRef iStatus As Integer) As String
        If sUser <> m_User OrElse sAuth <> "Basic " & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(m_User & ":" & m_Password)) Then
            Return ErrorInfo(401, "Authentication failed", iStatus)
        End If
        Dim xBody As XElement = If(sBody = "", Nothing, XDocument.Parse(sBody).Root)
        If xBody IsNot Nothing AndAlso xBody.Descendants().Any(Function(e) Not e.HasElements AndAlso (e.Value = "True" Or e.Value = "False")) Then Return ErrorInfo(400, "Invalid boolean", iStatus)
        Dim m As Match = Regex.Match(sPath, "^services/broadworksanywhere/location/(.+)$")
        If sMethod = "GET" AndAlso sPath = "services" Then
            Return New XElement(Xsi + "Services", Services.Select(Function(s) s.Split("/"c, "|"c)(0)).Distinct().Select(
                Function(s) New XElement(Xsi + "service", New XElement(Xsi + "name", s)))).ToString()
        ElseIf sMethod = "PUT" AndAlso sPath = "profile/password/portal" Then
            If CStr(xBody.Element(Xsi + "oldPassword")) <> m_Password Then Return ErrorInfo(400, "The old password is wrong", iStatus)
            m_Password = CStr(xBody.Element(Xsi + "newPassword"))
        ElseIf m.Success Then
            Dim sNumber As String = m.Groups(1).Value
            If sMethod = "POST" Then
                If m_Locations.ContainsKey(sNumber) Then Return ErrorInfo(400, "The location " & sNumber & " exists already", iStatus)
                m_Locations(sNumber) = xBody
            ElseIf Not m_Locations.ContainsKey(sNumber) Then
                Return ErrorInfo(404, "No location " & sNumber, iStatus)
            ElseIf sMethod = "GET" Then
                Return m_Locations(sNumber).ToString()
            ElseIf sMethod = "DELETE" Then
                m_Locations.Remove(sNumber)
            ElseIf sMethod = "PUT" Then
                ' Only the fields sent change; a new phoneNumber moves the location.
                Dim xLocation As XElement = m_Locations(sNumber)
                For Each e As XElement In xBody.Elements()
                    If xLocation.Element(e.Name) Is Nothing Then xLocation.Add(e) Else xLocation.Element(e.Name).ReplaceWith(e)
                Next
                m_Locations.Remove(sNumber)
                m_Locations(CStr(xLocation.Element(Xsi + "phoneNumber"))) = xLocation
            End If
        ElseIf m_Docs.ContainsKey(sPath) AndAlso sMethod = "GET" Then
            Dim xDoc As New XElement(m_Docs(sPath))
            If sPath = "services/broadworksanywhere" Then
                xDoc.Add(New XElement(Xsi + "locations", m_Locations.Values.Select(Function(l) New XElement(Xsi + "location", l.Elements()))))
            End If
            Return xDoc.ToString()
        ElseIf m_Docs.ContainsKey(sPath) AndAlso sMethod = "PUT" Then
            m_Docs(sPath) = xBody
        Else
            Return ErrorInfo(404, sMethod & " " & sPath & " is not served", iStatus)
        End If
        Return ""
    End Function

    Function CloudAnswer(sMethod As String, sKey As String, sId As String, q As Specialized.NameValueCollection, sBody As String, ByRef iStatus As Integer) As String
        If Not m_Contacts.ContainsKey(sKey) Then
            iStatus = 403
            Return "{""error"":""Unknown key""}"
        End If
        Dim xContacts As Dictionary(Of String, JObject) = m_Contacts(sKey)
        If sMethod = "GET" Then
            Return New JArray(xContacts.Values.Where(Function(c) Found(c, q))).ToString()
        ElseIf sMethod = "PUT" AndAlso sId <> "" Then
            Dim xContact As JObject = JObject.Parse(sBody)
            xContact("Id") = sId
            xContacts(sId) = xContact
            Return xContact.ToString()
        ElseIf sMethod = "DELETE" AndAlso sId <> "" Then
            xContacts.Remove(sId)
            Return "{}"
        End If
        iStatus = 405
        Return "{""error"":""Not allowed""}"
    End Function

    ' As the device's local search: every word in the contact's words or numbers, the number whole.
    Function Found(c As JObject, q As Specialized.NameValueCollection) As Boolean
        If q("Id") <> "" Then Return CStr(c("Id")) = Mid(q("Id"), InStr(q("Id"), ":") + 1)
        Dim sTels As String = "," & String.Join(",", c.SelectTokens("Telephone.*").Select(Function(t) Regex.Replace(t.ToString(), "[^0-9*#]", ""))) & ","
        Dim sWords As String = String.Join(",", {"Contact", "Company", "Address.Main.Street", "Address.Main.Town", "Address.Main.PostalCode", "Notes"}.Select(Function(f) c.SelectToken(f)?.ToString()))
        For Each sWord As String In (q("Who") & "," & q("Where") & "," & q("What")).Split(","c)
            If InStr(sWords & "," & sTels, sWord, CompareMethod.Text) = 0 Then Return False
        Next
        Return q("Telephone") = "" OrElse InStr(sTels, "," & q("Telephone") & ",") > 0
    End Function
End Module
