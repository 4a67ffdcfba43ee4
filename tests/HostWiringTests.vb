Imports UCClient.Interfaces

<TestFixture>
Public Class HostWiringTests
    ' What the host hands in and reads back.
    <Test>
    Public Sub PropertiesAnswerFromWhatTheHostHandedIn()
        ' The first string is the device's configuration and the second the branding texts the
        ' host hands in; the properties below are read without a Load.
        Dim t As New TestDevice("<Equipment>equDemo</Equipment><Device>201</Device><EWS>x</EWS>", "<Text Key=""ApplicationDisplayName"">Demo</Text>")
        Dim d As devEquipment.Device = t.Device
        Assert.AreEqual("Telephony device", d.GetProperty("NAME"))
        Assert.AreEqual("Device", d.GetProperty("TYPE"))
        Assert.AreEqual("devEquipment.Device", d.GetProperty("SHORTNAME"))
        Assert.AreEqual("Configuration2", d.GetProperty("CONFIGURATIONCONTROLS").Value("Page1\Id"))
        Assert.AreEqual("201", d.GetProperty("CONFIGURATION").Value("Device"))
        Assert.AreEqual("TEST", CType(d.GetProperty("BRANDING"), IBranding).Id)
        Assert.IsInstanceOf(Of Drawing.Image)(d.GetProperty("ICON16"))
        ' Neither a branding read from a file nor Nothing set as BRANDING2 changes the Id that
        ' BRANDING answers.
        d.SetProperty("BRANDING2", New Host.Branding(WriteBranding("BRANDNONE")))
        Assert.AreEqual("TEST", CType(d.GetProperty("BRANDING"), IBranding).Id)
        d.SetProperty("BRANDING2", Nothing)
        Assert.AreEqual("TEST", CType(d.GetProperty("BRANDING"), IBranding).Id)
    End Sub

    ''' <summary>
    ''' Writes a branding holding only an Id to a new temporary file and gives its path, which
    ''' Host.Branding is built from here.
    ''' </summary>
    Private Function WriteBranding(sId As String) As String
        Dim s As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(s, "<Branding Id=""" & sId & """/>")
        Return s
    End Function
End Class
