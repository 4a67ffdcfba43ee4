' Exposes the device's state and collaborators through a string-keyed property interface.
' GetProperty upper-cases the part of the key before the first colon to pick a case and treats any
' text after that colon as an argument. It returns resources, configuration and capability
' packets, snapshots of the connection list, configuration dialog controls, license results, and
' country or area lists read from Areas.lib. SetProperty stores the branding, license and
' telephony objects that GetProperty later reads, and forwards availability changes to the
' equipment. Both methods report errors through Common.DealError and then continue with the next
' statement.
Imports UCClient

Partial Public Class Device
    Implements UCClient.Interfaces.IDevice
    Implements UCClient.Interfaces.IDeviceAll

#Region "Constructors,Destructors,Initialization"
#End Region

#Region "Interface"

#Region "Private"
#End Region

#Region "Exposed"
    Public Function GetProperty(ByVal sProperty As String) As Object Implements UCClient.Interfaces.IDevice.GetProperty
        On Error GoTo Err_

        ' Appending ":" makes InStr always find a colon, so a key with no colon is used whole. For
        ' "Area:44" the case key is "AREA" and the argument is "44". For "Area", InStr("Area:",
        ' ":") is 5, so the key is "Area" and the later Mid$ from position 6 gives "".
        Select Case UCase$(Left$(sProperty, InStr(sProperty & ":", ":") - 1))
            Case "ICON16"
                Return My.Resources.telephone16
            Case "ICON32"
                Return My.Resources.telephone32
            Case "ACTIONPICTURE"
                Return "Contact16"

            Case "CONFIGURATION"
                If m_Config Is Nothing Then
                    Return New UCClient.dbPacket("Configuration")
                End If
                m_Config.Value("Id") = m_Id
                Return m_Config

            Case "SETTINGS"
                Return New dbPacket("Settings")

            Case "LOCALINFORMATION"
                Dim p As dbPacket = m_Location
                p.Value("Status") = m_Equipment.GetProperty("Status")
                Return p

            Case "AREA"
                ' The argument after the colon goes to Areas.GetLocation together with the stored
                ' location id.
                Return Areas.GetLocation(Mid$(sProperty, InStr(sProperty & ":", ":") + 1), m_LocationId, False)

            Case "FEATURES"
                Return New dbPacket("Features")

            Case "CAPABILITIES"
                If m_Equipment Is Nothing Then
                    Return New UCClient.dbPacket("Capabilities")
                End If
                Dim p As dbPacket = m_Equipment.GetProperty("Capabilities")
                If p Is Nothing Then p = New UCClient.dbPacket("Capabilities")

                p.Value("Configuration") = "Yes"
                p.Value("FirstParty") = "Yes"
                p.Value("LocalInfo") = "Yes"
                p.Value("Extensions") = "Yes"
                p.Value("Contact") = "Yes"
                ' The capabilities packet comes from the equipment when it has one, and these
                ' fixed flags are then written over it. Agents follows the configured ACD setting.
                p.Value("Agents") = IIf(IsTrue(m_Config.Value("ACD")), "Yes", "No")
                p.Value("Recording") = "No"
                p.Value("Time") = "No"
                p.Value("History") = "Yes"
                p.Value("Messages") = "No"
                ' The GetText default of "1" means Answer is forced to "0" only when the branding
                ' explicitly turns answering off.
                If m_Branding2 IsNot Nothing AndAlso IsFalse(m_Branding2.GetText("CanAnswer", "1")) Then
                    p.Value("Answer") = "0"
                End If
                Return p

            Case "LOCKEDSTATES", "AVAILABILITYTEXT"
                If m_Equipment Is Nothing Then
                    ' With no equipment, the text after the colon is returned as a fallback, so
                    ' "AvailabilityText:Busy" gives "Busy". Otherwise the full key, argument
                    ' included, goes to the equipment, and & "" turns Nothing into "".
                    Return Mid$(sProperty, InStr(sProperty & ":", ":") + 1)
                End If
                Return m_Equipment.GetProperty(sProperty) & ""

            Case "PEERTYPES"
                Dim p As New dbPacket("PeerTypes")
                p.Value("PeerType1\ShortName") = "Extension"
                p.Value("PeerType1\Name") = "Extension"
                Return p

            Case "LOG"
                Return m_Log

            Case "BRANDING"
                Return m_Branding2

            Case "CONNECTIONS"
                Dim p As New dbPacket("Connections")
                ' Holding the collection's SyncRoot keeps the list stable while it is enumerated.
                ' Entries with no Id are skipped, and call actions are added to the packet that
                ' Clone returns.
                SyncLock Connections.SyncRoot
                    For Each c As Connection In Connections
                        If c IsNot Nothing AndAlso Len(c.Id) > 0 Then
                            Dim pC As dbPacket = c.Clone("")
                            AddCallActions(pC)
                            p.Append(pC)
                        End If
                    Next
                End SyncLock
                Return p

            Case "OUTGOINGS"
                If m_Equipment Is Nothing Then Return Nothing
                Return m_Equipment.GetProperty("Outgoings")

            Case "USERSTATE"
                Return m_Data.Value("UserState", "OFFLINE")

            Case "AVAILABILITY"
                Return m_Data.Value("Availability", "AVAILABLE")

            Case "SHORTNAME"
                Return "devEquipment.Device"

            Case "TYPE"
                Return "Device"

            Case "NAME"
                UCase$(m_Config.Value("Equipment"))
                Return "Telephony device"

            Case "ABNAME"
                Return QT("Contacts", False, "", "")

            Case "DISPLAYNAME"
                If Len(m_Config.Value("PairedDeviceId")) > 0 Then
                    Return QT("Deskphone", False, "", "")
                End If
                Return m_Data.Value("Name", "Unknown")

            Case "ERROR"
                Return m_Error

            Case "CONFIGURATIONCONTROLS" ' 1st DIALOG PAGE
                Dim p As dbPacket = New dbPacket("ConfigurationControls")
                ' The page Id names one of the CONFIGURATION1/2/3 cases below: "Configuration2"
                ' when an EWS value is configured, otherwise "Configuration1". The -Demo1
                ' command-line switch, matched case-insensitively, overrides both with
                ' "Configuration3".
                p.Value("Page1\Id") = IIf(Len(m_Config.Value("EWS")) > 0, "Configuration2", "Configuration1")
                p.Value("Page1\Name") = "Configuration"
                If InStr(Command(), "-Demo1", vbTextCompare) > 0 Then
                    p.Value("Page1\Id") = "Configuration3"
                End If
                Return p

            Case "CONFIGURATION1"
                Return New devEquipment.ConfigControl

            Case "CONFIGURATION2"
                Return New devEquipment.ConfigControl2

            Case "CONFIGURATION3"
                Return New devEquipment.ConfigControl3

            Case "CONFIGURATIONCONTROL"
                ' The single-control choice uses different tests from the page list. The demo
                ' switch selects control 3, a non-empty Licensing branding text selects control 2,
                ' and anything else gets control 1.
                If InStr(Command(), "-Demo1", vbTextCompare) > 0 Then
                    Return New devEquipment.ConfigControl3
                End If
                If Len(m_Branding2.GetText("Licensing", "")) > 0 Then
                    Return New devEquipment.ConfigControl2
                End If
                Return New devEquipment.ConfigControl

            Case "EQUIPMENT.DOMAIN", "EQUIPMENT.IP", "EQUIPMENT.PUBLICIP", "EQUIPMENT.TRUNKACCESS"
                Return ""

            Case "LICENSE"
                ' The registry value is read each time, and m_License (set through SetProperty
                ' "LICENSE") is the default when the value is absent.
                Return My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Classes\Evtavan", "Mode", m_License)

            Case "SOFTPHONELICENSE"
                ' A true m_SoftphoneLicense flag skips every check below.
                If m_SoftphoneLicense Then
                    Return New dbResult("SUCCESS")
                End If
                ' Licensing defaults to SERVICECHECK when the branding has no such text. Any value
                ' other than the two handled here falls through to the failure result.
                Select Case m_Branding2.GetText("Licensing", "SERVICECHECK")
                    Case "SERVICECHECK"
                        ' LicenseRequired is set to "SOFTPHONE" only for the duration of
                        ' ServiceCheck and then put back. If ServiceCheck raises an error, Resume
                        ' Next still reaches the restore line.
                        Dim pwLicensed As String = m_Config.Value("LicenseRequired")
                        m_Config.Value("LicenseRequired") = "SOFTPHONE"
                        Dim rs As dbResult = ServiceCheck()
                        m_Config.Value("LicenseRequired") = pwLicensed
                        Return rs

                    Case "SERVICEPACK"
                        Dim rs As UCClient.dbResult = m_Equipment.GetProperty("SoftphoneLicense")
                        ' The license name, "Softphone" unless PbxLicenseSoftphone is configured,
                        ' fills the <1> placeholder in the equipment's description, as in the
                        ' failure message below.
                        rs.Packet.Value("Description") = QT(rs.Packet.Value("Description"), False, m_Config.Value("PbxLicenseSoftphone", "Softphone"), "")
                        Return rs

                End Select
                Return New dbResult("FAILURE", "NOPERMISSION", QT("The '<1>' license is required for this feature.", False, m_Config.Value("PbxLicenseSoftphone", "Softphone"), ""))

            Case "PROFILE"
                Return m_Equipment.GetProperty("Profile")

            Case "DATA"
                ' State is copied into the data packet just before returning, so callers see the
                ' current m_State.
                m_Data.Value("State") = m_State
                Return m_Data

            Case "COUNTRIES"
                Dim pM As New UCClient.dbPacket("Countries")
                Dim sLocDirectory As String = My.Application.Info.DirectoryPath & "\"
                Dim oConn As New System.Data.OleDb.OleDbConnection

                ' A 64-bit process uses the ACE 12.0 provider and a 32-bit process uses Jet 4.0,
                ' because Jet exists only for 32-bit processes. In both cases Areas.lib is opened
                ' read-only from the application folder.
                If Environment.Is64BitProcess Then
                    oConn.ConnectionString = "Provider=Microsoft.Ace.Oledb.12.0;Mode=Read;Data source=" & sLocDirectory & "Areas.lib"
                Else
                    oConn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Mode=Read;Data source=" & sLocDirectory & "Areas.lib"
                End If
                oConn.Open()

                Dim xCommand As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand("SELECT * FROM Country order by name", oConn)
                Dim xReader As System.Data.OleDb.OleDbDataReader = xCommand.ExecuteReader
                If xReader IsNot Nothing Then
                    While xReader.Read()
                        ' Each country row becomes a packet with its Id and a "Code - Name" label,
                        ' sorted by name.
                        Dim p As New dbPacket
                        p.Value("Id") = xReader("Id")
                        p.Value("Name") = xReader("Code") & " - " & xReader("Name")
                        pM.Append(p)
                    End While
                Else
                    PostEventError("Areas.lib not available")
                End If
                oConn.Close()
                Return pM

            Case "AREAS"
                Dim pM As New UCClient.dbPacket("Areas")
                Dim sLocDirectory As String = My.Application.Info.DirectoryPath & "\"
                Dim oConn As New System.Data.OleDb.OleDbConnection
                ' Val reads the argument as the country id, so "Areas:44" gives 44. With no
                ' argument the id is 0.
                Dim nCountry As Int32 = Val(Mid(sProperty, InStr(sProperty & ":", ":") + 1))

                If Environment.Is64BitProcess Then
                    oConn.ConnectionString = "Provider=Microsoft.Ace.Oledb.12.0;Mode=Read;Data source=" & sLocDirectory & "Areas.lib"
                Else
                    oConn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Mode=Read;Data source=" & sLocDirectory & "Areas.lib"
                End If
                oConn.Open()

                ' OleDb binds "?" parameters by position, so the name passed to AddWithValue is
                ' not used for matching. Non-geographic areas are left out.
                Dim xCommand As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand("SELECT Area.* FROM Area inner join Country on Area.CountryId=Country.Id where Country.Id=? and not NonGeographic order by Area.Name", oConn)
                xCommand.Parameters.AddWithValue("CountryId", nCountry)
                Dim xReader As System.Data.OleDb.OleDbDataReader = xCommand.ExecuteReader
                If xReader IsNot Nothing Then
                    While xReader.Read()
                        Dim p As New dbPacket
                        p.Value("Id") = xReader("Id")
                        p.Value("Name") = xReader("Code") & " - " & xReader("Name")
                        pM.Append(p)
                    End While
                Else
                    PostEventError("Areas.lib not available")
                End If
                oConn.Close()
                Return pM

            Case "ACDGROUPS"
                Return m_Equipment.GetProperty("AcdGroups")

            Case "SERVICES"
                Return m_Equipment.GetProperty("Services")

            Case "MESSAGESTATE",
                "DNDSTATE",
                "FORWARDSTATE"
                ' The lookup uses the caller's original string as the key, not the upper-cased
                ' case key, and any colon argument is included.
                Return m_Data.Value(sProperty)

            Case "LOCATION"
                ' Unlike LOCALINFORMATION, which writes Status into m_Location itself and returns
                ' it, this returns the result of Clone under the name "Location".
                Return m_Location.Clone("Location")

            Case "EQUIPMENT.LOCATIONID"
                Return m_LocationId

            Case "EQUIPMENT.SHORTNAME"
                Return m_Data.Value("ShortName")

            Case "EQUIPMENT.NAME"
                Return m_Data.Value("Name")

            Case "DEVICE"
                Return QT("Deskphone", False, "", "")

        End Select
        ' A key that matches no case returns Nothing. So can a case whose Return statement raised
        ' an error, once Resume Next reaches this line.
        Exit Function

Err_:
        ' The error is reported with the method name, and execution resumes at the statement after
        ' the one that failed.
        Common.DealError(Err.Description & " @ GetProperty")
        Resume Next
    End Function

    Public Sub SetProperty(ByVal sProperty As String, ByVal value As Object) Implements UCClient.Interfaces.IDevice.SetProperty
        On Error GoTo Err_

        ' Unlike GetProperty, the whole key is upper-cased with no colon split, and unknown keys
        ' are ignored.
        Select Case UCase$(sProperty)
            Case "STATE"
                Exit Sub

            Case "TRANSLATION"
                m_Translate = value

            Case "BRANDING"
                m_Branding = DirectCast(value, UCClient.Interfaces.IBranding)

            Case "BRANDING2"
                ' A Nothing value, or a branding whose Id is "BRANDNONE", falls back to
                ' m_Branding. "BRANDING" therefore has to be set first for the fallback to take
                ' effect.
                m_Branding2 = IIf(value Is Nothing, m_Branding, value)
                If m_Branding2 Is Nothing Then Exit Sub
                If UCase$(m_Branding2.Id) = "BRANDNONE" Then
                    m_Branding2 = m_Branding
                End If

            Case "LICENSE"
                m_License = value

            Case "AVAILABILITY"
                ' Availability is not stored here. It is sent to the equipment as a feature
                ' command for m_Device and is ignored when there is no equipment.
                If m_Equipment Is Nothing Then Exit Sub
                Dim p As New UCClient.dbPacket
                p.Value("Device") = m_Device
                p.Value("Feature") = "Availability"
                p.Value("Availability") = value
                m_Equipment.FeatureCommand(p)

            Case "ADUSER"
                If value IsNot Nothing Then
                    ' The value is cloned through a late-bound call, and a Nothing value leaves
                    ' gAdUser unchanged.
                    gAdUser = value.clone
                End If

            Case "TELEPHONYDEVICE"
                m_DevTelephony = DirectCast(value, UCClient.Interfaces.IDeviceTelephony)

        End Select
        Exit Sub

Err_:
        ' As in GetProperty, the error is reported and execution continues with the next
        ' statement.
        Common.DealError(Err.Description & " @ SetProperty")
        Resume Next
    End Sub

#End Region

#End Region

#Region "Telephony Interface"

#End Region

#Region "Private"
#End Region

End Class
