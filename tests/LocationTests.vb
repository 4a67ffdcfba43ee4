Imports System.Reflection
Imports UCClient.Interfaces

<TestFixture>
Public Class LocationTests
    Private t As TestDevice

    ' A device whose location is that Areas.lib area, loaded to READY; sConfig adds to its configuration.
    Private Function Loaded(sAreaId As String, Optional sConfig As String = "", Optional sBranding As String = "") As devEquipment.Device
        Unload()
        t = New TestDevice("<Equipment>equDemo</Equipment><Device>201</Device><LocationAreaId>" & sAreaId & "</LocationAreaId>" & sConfig, sBranding)
        t.LoadReady()
        Return t.Device
    End Function

    <TearDown>
    Public Sub Unload()
        If t IsNot Nothing Then t.Device.Unload()
        t = Nothing
    End Sub

    ' Each number of s ("|" between them) as ExternalNo dials it, "|" between them.
    Private Function Dialled(d As devEquipment.Device, s As String) As String
        Return String.Join("|", s.Split("|"c).Select(Function(x) d.ExternalNo(x)))
    End Function

    ' The area names (or country, when no area) that AREA gives for each number of s.
    Private Function Located(d As devEquipment.Device, s As String) As String
        Return String.Join("|", s.Split("|"c).Select(Function(x)
                                                          Dim p As dbPacket = d.GetProperty("AREA:" & x)
                                                          Return CStr(p.Value("Area\Name", p.Value("Country\Name")))
                                                      End Function))
    End Function

    ' The countries and a country's geographic areas as "Code - Name", a number located, and the
    ' location Load takes from LocationAreaId alone.
    <Test>
    Public Sub ListsLookupAndLocation()
        Dim d As devEquipment.Device = Loaded("1")
        Dim c As dbPacket = d.GetProperty("COUNTRIES")
        Assert.AreEqual("33 - France;49 - Germany;39 - Italy;7 - Russia;44 - United Kingdom;1 - United States",
                        String.Join(";", c.SubPackets.Select(Function(x) CStr(x.Value("Name")))))
        Assert.AreEqual("220", c.SubPackets(4).Value("Id"))
        Assert.AreEqual("1907 - Alaska;1312 - Chicago;1213 - Los Angeles;1212 - New York;1646 - New York",
                        String.Join(";", CType(d.GetProperty("AREAS:221"), dbPacket).SubPackets.Select(Function(x) CStr(x.Value("Name")))))
        Assert.AreEqual("New York", Located(d, "(212) 555-1234"))
        Dim l As dbPacket = d.GetProperty("LOCATION")
        Assert.AreEqual("New York 1 212", l.Value("Area\Name") & " " & l.Value("Country\Code") & " " & l.Value("LocationArea"))
    End Sub

    ' Location rules: "+", the international and the national access code, a short local number, the
    ' longest matching prefix (non-geographic too), a country with no known area; in the US (no
    ' national access code) a number already in "1" + area form, and a national number that looks
    ' like another country's.
    <Test>
    Public Sub LookupReadsAccessCodesAndLongestPrefix()
        Assert.AreEqual("Birmingham|Birmingham|London|New York|Mobile|United States",
                        Located(Loaded("20"), "+44 121 496 0000|0121 496 0000|7946 0000|00 1 212 555 1234|07700 900123|+1 555 555 1234"))
        Assert.AreEqual("New York|United States", Located(Loaded("1"), "1 212 555 1234|331 234 5678"))
    End Sub

    ' At London (LocationAreaId only) a national and two international numbers as dialled, and
    ' an empty destination, an extension and a full number told apart.
    <Test>
    Public Sub DialledFormAndDestinationKind()
        Dim d As devEquipment.Device = Loaded("20")
        Assert.AreEqual("02079460000|02079460000|0012125551234", Dialled(d, "020 7946 0000|+44 20 7946 0000|+1 212-555-1234"))
        Assert.AreEqual(ValidationResult.eEmpty, d.ValidateDestination("", True))
        Assert.AreEqual(ValidationResult.eExt, d.ValidateDestination("1234", True))
        Assert.AreEqual(ValidationResult.eValid, d.ValidateDestination("02079460000", True))
    End Sub

    ' Dialling rules, London with trunk 9: "(0)" after the country code, the international access code
    ' typed, a trunk already typed, a number cut at "x"; extensions and star codes left alone.
    <Test>
    Public Sub TrunkAndInternationalForms()
        Assert.AreEqual("902079460000|902079460000|902079460000|902079460000|1234|*7202079460000",
                        Dialled(Loaded("20", "<TrunkAccess>9</TrunkAccess>"), "+44 (0)20 7946 0000|0044 20 7946 0000|9 020 7946 0000|020 7946 0000 x22|1234|*7202079460000"))
    End Sub

    ' US dialling rules: New York dials home and overlay codes as 10 digits, others "1" + 10; Alaska (rule
    ' "7", LocalAreas "907,2065", trunk 9) dials a local area code or number start as 7 digits and
    ' strips a typed trunk before adding it; so also when the area comes from the device's own number.
    <Test>
    Public Sub UsDialingRules()
        Assert.AreEqual("2125551234|6465551234|13125551234|13125551234|2125551234|011442079460000",
                        Dialled(Loaded("1"), "212 555 1234|646 555 1234|312 555 1234|+1 312 555 1234|+1 212 555 1234|+44 20 7946 0000"))
        Assert.AreEqual("95551234|95551234|912064441234|913125551234",
                        Dialled(Loaded("5", "<TrunkAccess>9</TrunkAccess>"), "907 555 1234|206 555 1234|206 444 1234|9 312 555 1234"))
        Assert.AreEqual("5551234|12064441234", Dialled(Loaded("", "<LocationNumber>+1 907 555 0000</LocationNumber>", "<Text Key=""DeviceLocation"">1</Text>"),
                        "206 555 1234|206 444 1234"))
    End Sub

    ' Russia and Italy: Moscow dials its own area as 7 digits and others with "8" (a typed "8"
    ' before an area code starting with 8 kept once); Italy keeps the 0 of its area codes.
    <Test>
    Public Sub RussiaAndItalyRules()
        Assert.AreEqual("1234567|88121234567|88121234567|810390612345678",
                        Dialled(Loaded("60"), "+7 495 123 4567|+7 812 123 4567|8 812 123 4567|+39 06 1234 5678"))
        Assert.AreEqual("0612345678", Dialled(Loaded("50"), "+39 06 1234 5678"))
    End Sub

    ' A call through the equipment that lasts 2 s or more leaves a history row, a shorter one none.
    <Test>
    Public Sub LongCallKeptShortCallNot()
        Dim d As devEquipment.Device = Loaded("1")
        For Each iMs As Integer In {2500, 0}
            Dim c As Connection = t.WaitState(d.MakeCall("212 555 1234").Value("Connection"), "CONNECTED")
            Threading.Thread.Sleep(iMs)
            Assert.IsTrue(d.Hangup(c.Id).Success)
        Next
        Assert.IsTrue(t.WaitFor(Function()
                                    SyncLock t.Events
                                        Return t.Events.FindAll(Function(x) x.Value("Event") = "CONNECTIONCOMPLETE").Count = 2
                                    End SyncLock
                                End Function))
        Dim l As List(Of dbPacket) = d.GetCalls(New dbPacket("Filter"), 10, 1).Entities
        Assert.AreEqual(1, l.Count)
        Assert.AreEqual("2125551234", l(0).Value("CallHistory\CalledTel"))
        Assert.GreaterOrEqual(CInt(l(0).Value("DurationTotal")), 2)
    End Sub

    ' Call history rules: kept from exactly 2 s (1 s is not), read back newest first, at most the rows asked,
    ' 50 rows to a page.
    <Test>
    Public Sub HistoryThresholdAndPages()
        Dim d As devEquipment.Device = Loaded("1")
        Dim w As MethodInfo = GetType(devEquipment.Device).GetMethod("FirstWriteCall", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim Write = Sub(dStart As Date, sTel As String)
                        Dim p As New dbPacket("Packet")
                        p.Value("_LocalStart") = dStart
                        p.Value("Call\CalledContact\Tel") = sTel
                        w.Invoke(d, {p})
                    End Sub
        t.WaitFor(Function() Now.Millisecond < 300)
        Write(Now.AddSeconds(-2), "2s")
        Write(Now.AddSeconds(-1), "1s")
        For i As Integer = 1 To 52
            Write(Now.AddMinutes(-i), "m" & i)
        Next
        Dim Tels = Function(iRows As Integer, iPage As Integer) String.Join(",", d.GetCalls(New dbPacket("Filter"), iRows, iPage).Entities.Select(Function(x) CStr(x.Value("CallHistory\CalledTel"))))
        Assert.AreEqual("2s,m1,m2", Tels(3, 1))
        Assert.AreEqual("m50,m51,m52", Tels(0, 2))
    End Sub
End Class
