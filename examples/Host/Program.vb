Imports System.Threading

''' <summary>
''' The start: does the host's part. Usage: Host.exe configuration.xml branding.xml [switches]. It loads
''' the device, prints every event as one XML line and runs `Member arg1 arg2 …` commands from stdin,
''' printing what each returns. An argument that begins with "&lt;" is read as a packet.
''' </summary>
Public Module Program
    Public Device As devEquipment.Device
    Public MainForm As Form
    ''' <summary>
    ''' Guards Console output, since device events can be printed from threads other than the one
    ''' running commands.
    ''' </summary>
    Private ReadOnly syncOut As New Object

    Public Sub Main(args As String())
        MainForm = New Form With {.Text = "Host", .ShowInTaskbar = False}
        ' Reading Handle creates the form's window, which Invoke from the reader thread needs,
        ' while the form itself is never shown.
        Dim h As IntPtr = MainForm.Handle
        UCClientUi.gfrmDial = MainForm
        Device = Wire(args(0), args(1))
        Print(Device.Load())
        ' As a background thread the reader does not keep the process alive, and Application.Run
        ' with no form pumps messages until Application.Exit.
        Dim reader As New Thread(AddressOf ReadCommands) With {.IsBackground = True}
        reader.Start()
        Application.Run()
    End Sub

    ' Creates the device as the host does: translation, brandings, configuration.
    Public Function Wire(sConfigFile As String, sBrandingFile As String) As devEquipment.Device
        Dim oBranding As New Branding(sBrandingFile)
        Dim oDevice As New devEquipment.Device
        ' The handlers are attached before InitializeBase, so events raised while the device
        ' initializes are printed too.
        AddHandler oDevice.DeviceEvent, Sub(p) Print("<DeviceEvent>" & p.OuterXml & "</DeviceEvent>")
        AddHandler oDevice.PeerEvent, Sub(p) Print("<PeerEvent>" & p.OuterXml & "</PeerEvent>")
        AddHandler oDevice.PendingEvent, Sub(r) Print("<PendingEvent>" & ResultXml(r) & "</PendingEvent>")
        gAppDisplayName = oBranding.GetText("ApplicationDisplayName", "Host")
        oDevice.SetProperty("TRANSLATION", New Translation)
        oDevice.SetProperty("BRANDING", oBranding)
        oDevice.SetProperty("BRANDING2", oBranding)
        CType(oDevice, Interfaces.IDeviceAll).InitializeBase(UCDatabase.StringToPacket(IO.File.ReadAllText(sConfigFile)))
        Return oDevice
    End Function

    Private Sub ReadCommands()
        Dim sLine As String = Console.ReadLine()
        While sLine IsNot Nothing
            Dim sCommand As String = sLine
            ' Invoke runs each command on the form's thread and waits for it, so commands execute
            ' one at a time in input order.
            If Trim(sCommand) <> "" Then MainForm.Invoke(Sub() Print(Run(sCommand)))
            sLine = Console.ReadLine()
        End While
        ' End of standard input stops the message loop and so ends Main.
        MainForm.Invoke(Sub() Application.Exit())
    End Sub

    ' Calls the device member named first on the line with the arguments that follow.
    Public Function Run(sLine As String) As Object
        Dim args As New List(Of Object)
        Dim sRest As String = sLine.Trim()
        ' The member is the text before the first space, and the trimmed rest holds the arguments.
        Dim sMember As String = Split(sRest, " ")(0)
        sRest = Mid(sRest, Len(sMember) + 1).TrimStart()
        While sRest <> ""
            Dim n As Integer
            If sRest.StartsWith("<") Then
                n = sRest.IndexOf(">")
                ' A packet may contain '>' inside it, so the candidate is widened to each next '>'
                ' until the prefix parses as a valid packet, and running out of '>' ends the
                ' command with an error.
                While UCDatabase.StringToPacket(sRest.Substring(0, n + 1)).Valid = False
                    n = sRest.IndexOf(">", n + 1)
                    If n < 0 Then Return "Error: the packet does not close"
                End While
                args.Add(UCDatabase.StringToPacket(sRest.Substring(0, n + 1)))
            ElseIf sRest.StartsWith("""") Then
                n = sRest.IndexOf("""", 1)
                ' A quoted argument is the text between the quotes, without them.
                args.Add(sRest.Substring(1, n - 1))
            Else
                ' The appended space guarantees a match, so n is the index of the word's last
                ' character: for "abc def", IndexOf gives 3 and n is 2.
                n = (sRest & " ").IndexOf(" ") - 1
                args.Add(sRest.Substring(0, n + 1))
            End If
            sRest = sRest.Substring(n + 1).TrimStart()
        End While
        Try
            Dim oResult As Object
            Try
                ' A method of that name is tried first, and only when none exists is a property
                ' getter read with the same arguments.
                oResult = CallByName(Device, sMember, CallType.Method, args.ToArray())
            Catch ex As MissingMemberException
                oResult = CallByName(Device, sMember, CallType.Get, args.ToArray())
            End Try
            ' A control result opens a non-modal HostDialog, and its type name is printed instead
            ' of the object.
            If TypeOf oResult Is UserControl Then
                Dim f As New HostDialog(oResult, Device)
                f.Show()
                Return "Dialog " & oResult.GetType().Name
            End If
            Return oResult
        Catch ex As Exception
            Return "Error: " & ex.Message
        End Try
    End Function

    Public Function ResultXml(r As dbResult) As String
        Dim x As New Xml.XmlDocument
        Dim e As Xml.XmlElement = x.CreateElement("Result")
        ' Success is checked before Pending, so a result flagged as both prints SUCCESS.
        e.SetAttribute("Result", If(r.Success, "SUCCESS", If(r.Pending, "PENDING", "FAILURE")))
        e.SetAttribute("ErrorCode", r.ErrorCode)
        e.SetAttribute("ErrorText", r.ErrorText)
        e.InnerXml = r.Packet.OuterXml
        Return e.OuterXml
    End Function

    ' Writes a value as one line: results and packets as XML, other values as text.
    Public Sub Print(o As Object)
        Dim s As String
        If o Is Nothing Then
            s = "Nothing"
        ElseIf TypeOf o Is dbResult Then
            s = ResultXml(o)
        ElseIf TypeOf o Is dbPacket Then
            s = CType(o, dbPacket).OuterXml
        ElseIf TypeOf o Is Image Then
            s = "Image " & CType(o, Image).Width & "x" & CType(o, Image).Height
        Else
            s = o.ToString()
        End If
        SyncLock syncOut
            ' Removing CR and turning LF into a space keeps each value on one output line: "a" CR
            ' LF "b" prints as "a b".
            Console.WriteLine(s.Replace(vbCr, "").Replace(vbLf, " "))
        End SyncLock
    End Sub
End Module
