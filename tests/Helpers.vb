''' <summary>
''' Wires a device as the start does, from a configuration and a branding written to temporary files,
''' and keeps the events it raises.
''' </summary>
Public Class TestDevice
    Public ReadOnly Device As devEquipment.Device
    Public ReadOnly Events As New List(Of dbPacket)

    Public Sub New(sConfig As String, sBranding As String)
        Dim sConfigFile As String = IO.Path.GetTempFileName()
        Dim sBrandingFile As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(sConfigFile, "<Configuration>" & sConfig & "</Configuration>")
        IO.File.WriteAllText(sBrandingFile, "<Branding Id=""TEST"">" & sBranding & "</Branding>")
        Device = Host.Program.Wire(sConfigFile, sBrandingFile)
        AddHandler Device.DeviceEvent, Sub(p)
                                           SyncLock Events
                                               Events.Add(p.Clone())
                                           End SyncLock
                                       End Sub
    End Sub

    ' The last event of that name, waiting up to 10 s for one; Nothing if none came.
    Public Function LastEvent(sEvent As String) As dbPacket
        For i As Integer = 1 To 100
            SyncLock Events
                Dim p As dbPacket = Events.FindLast(Function(x) x.Value("Event") = sEvent)
                If p IsNot Nothing Then Return p
            End SyncLock
            Threading.Thread.Sleep(100)
            Application.DoEvents()
        Next
        Return Nothing
    End Function
End Class
