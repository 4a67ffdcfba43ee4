''' <summary>
''' Drives one device through Load, Unload and a second Load against the demo equipment, checking
''' which error each command gets while no session exists and that READY follows each pending Load.
''' </summary>
<TestFixture>
Public Class LifecycleTests
    ' Load connects through the equipment and READY follows; Unload disconnects, and a second Load
    ' connects again.
    <Test>
    Public Sub LoadReachesReadyAndUnloadDisconnects()
        Dim t As New TestDevice("<Equipment>equDemo</Equipment><Device>201</Device>", "")
        Assert.AreEqual("NOSESSION", t.Device.MakeCall("202").ErrorCode)
        Assert.IsTrue(t.Device.Load().Pending)
        Assert.IsNotNull(t.LastEvent("READY"))
        Assert.AreEqual("ONHOOK", t.Device.GetProperty("DATA").Value("State"))
        Assert.IsTrue(t.Device.Unload().Success)
        Assert.AreEqual("NOENTITY", t.Device.Hangup("x").ErrorCode)
        ' Cleared so that the READY found next can only come from the second Load.
        t.Events.Clear()
        Assert.IsTrue(t.Device.Load().Pending)
        Assert.IsNotNull(t.LastEvent("READY"))
        Assert.IsTrue(t.Device.MakeCall("202").Success)
        t.Device.Unload()
    End Sub
End Class
