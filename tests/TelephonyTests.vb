<TestFixture>
Public Class TelephonyTests
    Private Const Config As String = "<Equipment>equDemo</Equipment><Device>201</Device><DeviceName>Ann</DeviceName><Extensions>" &
        "<Extension><ShortName>202</ShortName><Name>Bob</Name></Extension><Extension><ShortName>203</ShortName><Name>Carol</Name></Extension></Extensions>"
    Private t As TestDevice

    ' A device on extension 201 loaded to READY.
    Private Sub Ready(Optional sBranding As String = "", Optional sConfig As String = "")
        t = New TestDevice(Config & sConfig, sBranding)
        t.LoadReady()
    End Sub

    <TearDown>
    Public Sub Unload()
        If t IsNot Nothing Then t.Device.Unload()
        t = Nothing
    End Sub

    ' The equipment's id of the call a command made.
    Private Function HostId(r As dbResult) As String
        Assert.IsTrue(r.Success, r.ErrorCode)
        Return r.Value("Connection")
    End Function

    ' Waits for the call to reach the state ("" gone); gives its connection id.
    Private Function Reach(sHostId As String, sState As String) As String
        Dim c As Connection = t.WaitState(sHostId, sState)
        Assert.AreEqual(sState, c.State, "call " & sHostId)
        Return c.Id
    End Function

    ' The texts of the call's actions, or the action of one text.
    Private Function Actions(sHostId As String, Optional sText As String = "") As String
        Dim l As List(Of dbPacket) = t.Device.GetConnectionFromHostId(sHostId).SubPacket("Actions").SubPackets.FindAll(Function(x) x.Name = "Action")
        If sText <> "" Then Return l.Find(Function(x) x.Value("Text") = sText)?.Value("Action")
        Return String.Join(";", l.ConvertAll(Function(x) CStr(x.Value("Text"))))
    End Function

    ' MakeCall dials the number as ExternalNo gives it; Pickup takes the call ringing at another extension.
    <Test>
    Public Sub MakeCallAndPickup()
        Ready()
        Dim a As String = HostId(t.Device.MakeCall("555-1234"))
        Reach(a, "CONNECTED")
        Assert.AreEqual("5551234", t.Device.GetConnectionFromHostId(a).Value("CalledTel"))
        t.Device.Feature("Ring", "5550001 202")
        Dim b As String = HostId(t.Device.Pickup("202"))
        Reach(b, "CONNECTED")
        Assert.AreEqual("5550001", t.Device.GetConnectionFromHostId(b).Value("CallerTel"))
    End Sub

    ' An incoming call answered, sent digits, held, taken back and hung up (then gone: NOENTITY);
    ' another deflected, ringing the monitored 203.
    <Test>
    Public Sub CallControl()
        Ready()
        Dim a As String = HostId(t.Device.Feature("Ring", "5550001"))
        Dim id As String = Reach(a, "RINGING")
        Assert.IsTrue(t.Device.Answer(id).Success)
        Reach(a, "CONNECTED")
        Assert.IsTrue(t.Device.SendDTMF(id, "12#").Success)
        Assert.IsTrue(t.WaitFor(Function() t.Device.GetConnection(id).Value("Digits") = "12#"))
        Assert.IsTrue(t.Device.Hold(id).Success)
        Reach(a, "HELD")
        Assert.IsTrue(t.Device.Unhold(id).Success)
        Reach(a, "CONNECTED")
        Assert.IsTrue(t.Device.Hangup(id).Success)
        Reach(a, "")
        Assert.AreEqual("NOENTITY", t.Device.Hangup(id).ErrorCode)
        Dim b As String = HostId(t.Device.Feature("Ring", "5550002"))
        t.Device.MonitorPeer("203")
        Assert.IsTrue(t.Device.Deflect(Reach(b, "RINGING"), "203").Success)
        Reach(b, "")
        Assert.IsTrue(t.WaitFor(Function() t.Device.GetPeer("203").Value("State") = "RINGING"))
    End Sub

    ' A call held while another is made, then the two transferred together; a consultation set up
    ' and cancelled, from the consult leg and from the held leg's Cancel action; a blind transfer, ringing
    ' the monitored 203.
    <Test>
    Public Sub Transfers()
        Ready()
        Dim a As String = HostId(t.Device.MakeCall("202"))
        Dim idA As String = Reach(a, "CONNECTED")
        Assert.IsTrue(t.Device.Hold(idA).Success)
        Reach(a, "HELD")
        Dim b As String = HostId(t.Device.MakeCall("203"))
        Assert.IsTrue(t.Device.TransferComplete(idA, Reach(b, "CONNECTED")).Success)
        Reach(a, "")
        Reach(b, "")
        Dim c As String = HostId(t.Device.MakeCall("202"))
        Dim idC As String = Reach(c, "CONNECTED")
        Dim d As String = HostId(t.Device.SetupTransfer(idC, "203"))
        Reach(c, "HELDXFER")
        Assert.IsTrue(t.Device.TransferCancel(idC, Reach(d, "CONNECTED")).Success)
        Reach(d, "")
        Reach(c, "CONNECTED")
        Dim e As String = HostId(t.Device.SetupTransfer(idC, "203"))
        Reach(c, "HELDXFER")
        Reach(e, "CONNECTED")
        t.Device.ConnectionCommand(Actions(c, "Cancel"), "")
        Reach(e, "")
        Reach(c, "CONNECTED")
        t.Device.MonitorPeer("203")
        Assert.IsTrue(t.Device.TransferBlind(idC, "203").Success)
        Reach(c, "")
        Assert.IsTrue(t.WaitFor(Function() t.Device.GetPeer("203").Value("State") = "RINGING"))
    End Sub

    ' A consultation set up as a conference and joined.
    <Test>
    Public Sub Conference()
        Ready()
        Dim a As String = HostId(t.Device.MakeCall("202"))
        Dim idA As String = Reach(a, "CONNECTED")
        Dim b As String = HostId(t.Device.SetupConference(idA, "203"))
        Reach(a, "HELDXFER")
        Assert.IsTrue(t.Device.ConferenceComplete(idA, Reach(b, "CONNECTED")).Success)
        Reach(a, "CONFERENCED")
        Reach(b, "CONFERENCED")
    End Sub

    ' The actions each connection packet carries, run back through ConnectionCommand: Hold, Make call
    ' from the held call, Conference of the two, Hangup.
    <Test>
    Public Sub CallActionsRunThroughConnectionCommand()
        Ready()
        Dim a As String = HostId(t.Device.MakeCall("202"))
        Reach(a, "CONNECTED")
        Assert.IsTrue(t.Device.ConnectionCommand(Actions(a, "Hold"), "").Pending)
        Reach(a, "HELD")
        Assert.AreEqual("Unhold;Make call", Actions(a))
        t.Device.ConnectionCommand(Actions(a, "Make call"), "203")
        Assert.IsTrue(t.WaitFor(Function() t.Device.ConnectedConnectionId <> ""))
        Dim b As String = t.Device.GetConnection(t.Device.ConnectedConnectionId).HostId
        Assert.AreEqual("Complete;Conference;Cancel;Send digits", Actions(b))
        t.Device.ConnectionCommand(Actions(b, "Conference"), "")
        Reach(a, "CONFERENCED")
        Reach(b, "CONFERENCED")
        t.Device.ConnectionCommand(Actions(b, "Hangup"), "")
        Reach(b, "")
    End Sub

    ' The connection queries, and the CONNECTIONUPDATE, CONNECTIONREMOVE and STATEUPDATE events; the
    ' equipment's number update for a ringing call names the caller.
    <Test>
    Public Sub ConnectionQueriesAndEvents()
        Ready()
        Dim a As String = HostId(t.Device.MakeCall("202"))
        Dim idA As String = Reach(a, "CONNECTED")
        Assert.AreEqual(idA, t.LastEvent("CONNECTIONUPDATE").Id)
        Assert.AreEqual("OFFHOOK", t.LastEvent("STATEUPDATE").Value("State"))
        Dim b As String = HostId(t.Device.MakeCall("203"))
        Dim idB As String = Reach(b, "CONNECTED")
        Assert.AreEqual(2, t.Device.ConnectionsCount)
        Assert.AreEqual(2, t.Device.ConnectionIndex(idB))
        Assert.AreEqual(idB, t.Device.GetConnection(2).Id)
        Assert.AreEqual(b, t.Device.GetConnection(idB).HostId)
        Assert.AreEqual(2, t.Device.GetProperty("CONNECTIONS").Count)
        Assert.IsTrue(t.Device.Hangup(idB).Success)
        Reach(b, "")
        Assert.AreEqual(idB, t.LastEvent("CONNECTIONREMOVE").Id)
        Assert.AreEqual(1, t.Device.ConnectionsCount)
        Assert.IsTrue(t.Device.Hangup(idA).Success)
        Assert.IsTrue(t.WaitFor(Function() t.LastEvent("STATEUPDATE").Value("State") = "ONHOOK"))
        Dim c As String = HostId(t.Device.Feature("Ring", "5550001"))
        Reach(c, "RINGING")
        GetType(devEquipment.Device).GetMethod("m_Equipment_EquipmentEvent", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(t.Device,
            {UCDatabase.StringToPacket("<Packet><Entity>CONNECTION</Entity><Event>UPDATE</Event><Connection>" & c & "</Connection><Device>201</Device><State>UPDATE</State><Number>5559999</Number></Packet>")})
        Assert.AreEqual("5559999", t.Device.GetConnectionFromHostId(c).Value("Call\CallerTel"))
    End Sub

    ' Recording paused and resumed on a connected call; the equipment's events pass up.
    <Test>
    Public Sub RecordSuspendAndResume()
        Ready()
        Dim a As String = HostId(t.Device.MakeCall("202"))
        Dim id As String = Reach(a, "CONNECTED")
        Assert.IsTrue(t.Device.RecordSuspend(id).Success)
        Assert.AreEqual(a, t.LastEvent("RECORDINGPAUSED").Value("Connection"))
        Assert.IsTrue(t.Device.RecordResume(id).Success)
        Assert.AreEqual(a, t.LastEvent("RECORDINGRESUMED").Value("Connection"))
    End Sub

    ' Peers from the equipment's directory and AddDirectory; a monitored peer's state comes as
    ' PEERUPDATE until it is unmonitored.
    <Test>
    Public Sub PeersAndTheirMonitoring()
        Ready()
        AddHandler t.Device.PeerEvent, Sub(p)
                                           SyncLock t.Events
                                               t.Events.Add(p.Clone())
                                           End SyncLock
                                       End Sub
        Assert.AreEqual("Bob", t.Device.GetPeer("202").Value("Name"))
        Assert.AreEqual(3, t.Device.GetPeers().Count)
        Assert.AreEqual("Dev203", t.Device.GetPeers(New dbFilter("Condition.Or\ShortName", "carol")).Value("#1\Id"))
        t.Device.AddDirectory(UCDatabase.StringToPacket("<Extensions><Extension><ShortName>202</ShortName><Name>Robert</Name></Extension></Extensions>"))
        Assert.AreEqual("Robert", t.LastEvent("PEERUPDATE").Value("Name"))
        Assert.IsTrue(t.Device.MonitorPeer("202").Success)
        t.Device.Feature("Ring", "5550001 202")
        Assert.IsTrue(t.WaitFor(Function() PeerState("202") = "RINGING"))
        Assert.IsTrue(t.Device.UnmonitorPeer("202").Success)
        Assert.IsTrue(t.WaitFor(Function() PeerState("202") = "OFFLINE"))
        Assert.AreEqual("NOENTITY", t.Device.MonitorPeer("299").ErrorCode)
    End Sub

    Private Function PeerState(sShortName As String) As String
        SyncLock t.Events
            Return t.Events.FindLast(Function(x) x.Value("Event") = "PEERUPDATE" And x.Value("ShortName") = sShortName)?.Value("State")
        End SyncLock
    End Function

    ' Availability set through the equipment, feature codes passed through to it, and the
    ' presence properties read back.
    <Test>
    Public Sub PresenceAndFeatures()
        Ready(, "<AvailabilityText><BUSY>In a meeting</BUSY></AvailabilityText><LockedStates><BUSY>DND</BUSY></LockedStates>")
        t.Device.SetProperty("AVAILABILITY", "BUSY")
        Assert.IsTrue(t.WaitFor(Function() t.Device.GetProperty("AVAILABILITY") = "BUSY"))
        Assert.AreEqual("1", t.Device.Feature("Dnd", "1").Value("State"))
        Assert.IsTrue(t.WaitFor(Function() t.Device.GetProperty("DNDSTATE") = "1"))
        t.Device.Feature("User", "AWAY")
        Assert.IsTrue(t.WaitFor(Function() t.Device.GetProperty("USERSTATE") = "AWAY"))
        Assert.AreEqual("Ann", t.Device.GetProperty("DISPLAYNAME"))
        Assert.AreEqual("ONHOOK", t.Device.GetProperty("DATA").Value("State"))
        Assert.AreEqual("CONNECTED", t.Device.GetProperty("LOCALINFORMATION").Value("Status"))
        Assert.AreEqual("In a meeting", t.Device.GetProperty("AVAILABILITYTEXT:BUSY"))
        Assert.AreEqual("DND", t.Device.GetProperty("LOCKEDSTATES:BUSY"))
    End Sub

    ' With branding Acd, agent login, state change and logout through the equipment; its ACD groups.
    <Test>
    Public Sub AgentCommandsAndAcdGroups()
        Ready("<Text Key=""Acd"">1</Text>", "<AcdGroups><AcdGroup><Id>G1</Id><Name>Sales</Name></AcdGroup></AcdGroups>")
        Dim AgentState As Func(Of String) = Function() t.Device.GetProperty("DATA").Value("AgentState")
        Assert.AreEqual("Yes", t.Device.GetProperty("CAPABILITIES").Value("Agents"))
        Assert.AreEqual("Sales", t.Device.GetProperty("ACDGROUPS").Value("AcdGroup\Name"))
        Assert.IsTrue(t.Device.AgentLogin("201", "G1", "1234").Success)
        Assert.IsTrue(t.WaitFor(Function() AgentState() = "LOGGEDIN"))
        Assert.IsTrue(t.Device.AgentChangeState("201", "READY").Success)
        Assert.IsTrue(t.WaitFor(Function() AgentState() = "READY"))
        Assert.IsTrue(t.Device.AgentLogout("201", "G1").Success)
        Assert.IsTrue(t.WaitFor(Function() AgentState() = "LOGGEDOUT"))
    End Sub

    ' With branding DeviceAb: contacts saved, found, read, shown and deleted in the equipment.
    <Test>
    Public Sub ContactsThroughTheEquipment()
        ' No migration dialog at READY, whatever local contacts other tests left.
        Const sKey As String = "HKEY_CURRENT_USER\Software\UC"
        Dim oMigration As Object = My.Computer.Registry.GetValue(sKey, "Migration", Nothing)
        My.Computer.Registry.SetValue(sKey, "Migration", "1")
        Try
            Ready("<Text Key=""DeviceAb"">1</Text>")
            Dim sId As String = t.Device.Save("Contact", "", UCDatabase.StringToPacket("<Values><DisplayName>Dan Day</DisplayName><Telephone>5559876</Telephone><Source>Personal</Source><Type>Contact</Type></Values>")).Value("Id")
            Assert.AreEqual(sId, t.LastEvent("CONTACTUPDATE").Value("Id"))
            Assert.AreEqual(sId, t.Device.Search("Contact", New dbFilter("Who", "dan")).FirstEntity.Value("Id"))
            Assert.AreEqual("Dan Day", t.Device.GetContactData("Contact", sId).Value("DisplayName"))
            Assert.IsTrue(t.Device.DoAction("SHOWCONTACT", sId).Success)
            Dim f As Form = Application.OpenForms.OfType(Of devEquipment.frmContact).Last()
            Assert.AreEqual("Contact", Ctl(f, "inpType").Text)
            f.Close()
            Assert.IsTrue(t.Device.Delete("Contact", sId).Success)
            Assert.IsFalse(t.Device.Search("Contact", New dbFilter("Who", "dan")).Success)
        Finally
            If oMigration Is Nothing Then
                My.Computer.Registry.CurrentUser.OpenSubKey("Software\UC", True).DeleteValue("Migration")
            Else
                My.Computer.Registry.SetValue(sKey, "Migration", oMigration)
            End If
        End Try
    End Sub

    ' With branding PbxCallHistory: the call history comes from the equipment, named from the directory.
    <Test>
    Public Sub CallHistoryFromTheEquipment()
        Ready("<Text Key=""PbxCallHistory"">1</Text>")
        Dim a As String = HostId(t.Device.MakeCall("202"))
        Assert.IsTrue(t.Device.Hangup(Reach(a, "CONNECTED")).Success)
        Reach(a, "")
        Dim x As dbPacket = t.Device.GetCalls(New dbPacket("Filter"), 10, 1).FirstEntity
        Assert.AreEqual("OUT", x.Value("Direction"))
        Assert.AreEqual("Bob", x.Value("CalledContact\Name"))
    End Sub

    ' With no id ("*") a command takes the leg in the state it needs: Hangup a connected one, Unhold a
    ' held one, Answer a ringing one; a lookup by state takes only a state listed whole. A call in the
    ' place an ended one left has its start time.
    <Test>
    Public Sub StateFiltersPickTheLeg()
        Ready()
        Dim a As String = HostId(t.Device.Feature("Ring", "5550001"))
        Reach(a, "RINGING")
        Assert.AreEqual("NOENTITY", t.Device.Hangup("*").ErrorCode)
        Assert.AreEqual("NOENTITY", t.Device.Unhold("*").ErrorCode)
        Assert.IsTrue(t.Device.Answer("*").Success)
        Reach(a, "CONNECTED")
        Assert.IsNull(t.Device.GetConnection("", "DISCONNECTED"))
        Reach(HostId(t.Device.Feature("Ring", "5550002")), "RINGING")
        Assert.IsTrue(t.Device.Hangup("*").Success)
        Reach(a, "")
        Dim c As String = HostId(t.Device.Feature("Ring", "5550003"))
        Reach(c, "RINGING")
        Assert.AreNotEqual("", t.Device.GetConnectionFromHostId(c).Value("Start"))
    End Sub

    ' Branding CanAnswer=0 takes Answer from a ringing call's actions; with the Hangup capability off, a
    ' dialling call offers no Hangup.
    <Test>
    Public Sub CapabilitiesFilterTheActions()
        Ready("<Text Key=""CanAnswer"">0</Text>", "<Capabilities><Hangup>No</Hangup></Capabilities>")
        Dim a As String = HostId(t.Device.Feature("Ring", "5550001"))
        Reach(a, "RINGING")
        Assert.AreEqual("Deflect", Actions(a))
        HostId(t.Device.MakeCall("5551234"))
        StringAssert.DoesNotContain("<Text>Hangup</Text>", t.WaitEvent(Function(x) x.Value("State") = "RINGBACK").OuterXml)
    End Sub
End Class
