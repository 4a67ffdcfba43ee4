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

    ' Loads the device and waits for READY.
    Public Sub LoadReady()
        Device.Load()
        Assert.IsNotNull(LastEvent("READY"))
    End Sub

    ' The last event of that name, waiting up to 10 s for one; Nothing if none came.
    Public Function LastEvent(sEvent As String) As dbPacket
        Return WaitEvent(Function(x) x.Value("Event") = sEvent)
    End Function

    ' The last event that f accepts, waiting up to 10 s for one; Nothing if none came.
    Public Function WaitEvent(f As Predicate(Of dbPacket)) As dbPacket
        Dim p As dbPacket = Nothing
        WaitFor(Function()
                    SyncLock Events
                        p = Events.FindLast(f)
                    End SyncLock
                    Return p IsNot Nothing
                End Function)
        Return p
    End Function

    ' The names a contact search finds, or its error code.
    Public Function Found(sFilter As String) As String
        Dim r As dbResult = Device.Search("Contact", UCDatabase.StringToPacket("<Filter>" & sFilter & "</Filter>"))
        If Not r.Success Then Return r.ErrorCode
        Return String.Join(";", r.Entities.ConvertAll(Function(x) CStr(x.Value("Contact"))))
    End Function

    ' Whether the condition came true within 10 s.
    Public Function WaitFor(f As Func(Of Boolean)) As Boolean
        For i As Integer = 1 To 100
            If f() Then Return True
            Threading.Thread.Sleep(100)
            Application.DoEvents()
        Next
        Return False
    End Function

    ' The connection of that host id once it is in that state (State "" once it is gone), waiting up to 10 s.
    Public Function WaitState(sHostId As String, sState As String) As Connection
        Dim c As Connection = Nothing
        WaitFor(Function()
                    c = Device.GetConnectionFromHostId(sHostId)
                    Return c.State = sState
                End Function)
        Return c
    End Function
End Class

''' <summary>
''' The stand-in server (Server.exe of the build folder) on a free port, keeping the line it prints for
''' each request. Dispose stops it.
''' </summary>
Public Class TestServer
    Implements IDisposable
    Public ReadOnly Url As String
    Private ReadOnly m_Lines As New List(Of String)
    Private ReadOnly m_Process As Process

    Public Sub New(sArgs As String)
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim iPort As Integer = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Url = "http://127.0.0.1:" & iPort
        m_Process = Process.Start(New ProcessStartInfo(IO.Path.GetFullPath("Server.exe"), iPort & " " & sArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        AddHandler m_Process.OutputDataReceived, Sub(s, e)
                                                     SyncLock m_Lines
                                                         If e.Data IsNot Nothing Then m_Lines.Add(e.Data)
                                                     End SyncLock
                                                 End Sub
        m_Process.BeginOutputReadLine()
        For i As Integer = 1 To 100
            SyncLock m_Lines
                If m_Lines.Count > 0 Then Exit For
            End SyncLock
            Threading.Thread.Sleep(100)
        Next
    End Sub

    ' The lines printed for requests so far, one each ("PUT /path 200"); the first line only says it listens.
    Public Function Requests() As List(Of String)
        SyncLock m_Lines
            Return m_Lines.Skip(1).ToList()
        End SyncLock
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_Process.HasExited Then m_Process.Kill()
        m_Process.WaitForExit()
    End Sub
End Class

Public Module TestControls
    ' The control of that name inside c.
    Public Function Ctl(c As Control, sName As String) As Object
        Return c.Controls.Find(sName, True)(0)
    End Function
End Module
