' Shows one contact record held by the device so it can be viewed, edited, saved or deleted, and
' dials its numbers or opens its web, email and map links. Load fetches the record by Id through
' m_device, or uses a Packet set by the caller. It fills the type list with three translated types
' and copies the packet's fields into the text boxes. Save writes the boxes back into the packet's
' values and passes them to m_device.Save under the same Id. Every handler sends errors to
' DealError and resumes at the next statement.
Imports System.Windows.Forms
Imports UCClient

Public Class frmCloudContact
    ''' <summary>
    ''' An empty Id means no stored record is fetched. A non-empty Id loads that record and can
    ''' enable Delete.
    ''' </summary>
    Public Id As String = ""
    ''' <summary>
    ''' The caller may set this before Load. When Id is set, the fetched record replaces it.
    ''' </summary>
    Public Packet As dbPacket = Nothing
    Public m_device As Device
    ''' <summary>
    ''' When Nothing, the form's text and the type names stay untranslated.
    ''' </summary>
    Friend m_Translate As Translation = Nothing

    Private Sub frmCloudContact_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrorHandler
        Icon = Icon.FromHandle(My.Resources.Contact3.GetHicon)
        btnDial1.Image = My.Resources.MakeCall3
        btnDial2.Image = My.Resources.MakeCall3
        btnDial3.Image = My.Resources.MakeCall3
        btnZip.Image = My.Resources.Locate3
        btnEmail.Image = My.Resources.Email3
        btnWeb.Image = My.Resources.Web3

        Dim res As dbResult
        ' A fetched record overrides any Packet the caller supplied.
        If Len(Id) > 0 Then
            res = m_device.GetContactData("Contact", Id)
            Packet = res.Packet
        End If
        If Packet Is Nothing Then
            Packet = New dbPacket
        End If
        inpType.Items.Clear()

        If m_Translate IsNot Nothing Then
            m_Translate.TranslateComponent(Me)
        End If

        ' Contact types
        Dim p As dbPacket
        For Each n As String In "Contact,Company,Individual".Split(",")
            p = New dbPacket
            p.Value("Id") = n
            p.ToStringName = "Name"
            If m_Translate IsNot Nothing Then
                p.Value("Name") = m_Translate.Translate(n)
            Else
                p.Value("Name") = n
            End If
            inpType.Items.Add(p)
        Next

        ' A valid packet means the record was found, and Delete is enabled only for an existing
        ' Id. An Id with no valid record gets a placeholder whose Contact name is "#" plus the
        ' translated word for deleted.
        If Packet IsNot Nothing AndAlso Packet.Valid = True Then
            btnDelete.Enabled = Len(Id) > 0
        ElseIf Len(Id) > 0 Then
            Packet = New dbPacket("Values")
            Packet.Value("Id") = Id
            Packet.Value("Contact") = "#" + m_device.QT("Deleted")
        ElseIf Packet Is Nothing Then
            Packet = New dbPacket
        End If
        ' The root is named "Values", the same name the saved packet gets in btnSave_Click.
        Packet.Rename("Values")

        ' Type defaults to "Contact". A type not in the list leaves the index at -1, so the first
        ' item is selected.
        SetComboId(inpType, Packet.Value("Type", "Contact"))
        If inpType.SelectedIndex = -1 Then
            inpType.SelectedIndex = 0
        End If
        ' A Device contact gets a one-item list, so its type cannot be switched to another.
        If Packet.Value("Type") = "Device" Then
            p = New dbPacket
            p.Value("Id") = "Device"
            p.ToStringName = "Name"
            p.Value("Name") = m_device.QT("Device")
            inpType.Items.Clear()
            inpType.Items.Add(p)
            inpType.SelectedIndex = 0
        End If

        txtName.Text = Packet.Value("Contact")
        txtCompany.Text = Packet.Value("Company")
        txtPhone1.Text = Packet.Value("Telephone\Phone1")
        txtPhone2.Text = Packet.Value("Telephone\Phone2")
        txtPhone3.Text = Packet.Value("Telephone\Phone3")
        txtAddress.Text = Packet.Value("Address\Main\Street")
        ' Falls back to a top-level Town value when the nested address town is absent.
        txtTown.Text = Packet.Value("Address\Main\Town", Packet.Value("Town"))
        txtZip.Text = Packet.Value("Address\Main\Postalcode")
        txtWeb.Text = Packet.Value("Web")
        txtEmail.Text = Packet.Value("Email")
        txtNotes.Text = Packet.Value("Notes")
        Exit Sub
ErrorHandler:
        ' Resume Next continues after the failing statement, so a partly filled form is still
        ' shown.
        DealError(Err.Description & "  @  frmCloudContact.Load")
        Resume Next
    End Sub

    Private Sub btnDial_Click(sender As System.Object, e As System.EventArgs) Handles btnDial1.Click, btnDial2.Click, btnDial3.Click, Button2.Click, Button3.Click, Button4.Click
        On Error GoTo ErrorHandler
        Dim strNumber As String
        strNumber = ""
        ' The sender's control name picks the phone box. The other buttons in Handles leave the
        ' number empty and return below.
        Select Case UCase(CStr(sender.name))
            Case "BTNDIAL1"
                strNumber = txtPhone1.Text
            Case "BTNDIAL2"
                strNumber = txtPhone2.Text
            Case "BTNDIAL3"
                strNumber = txtPhone3.Text
        End Select

        If Len(strNumber) = 0 Then
            Exit Sub
        End If

        ' The state starts as the device state. A connected call makes it OFFHOOK, and a held
        ' transfer call makes it HELD. HELD is checked last, so it wins when both exist.
        Dim strState As String = m_device.State
        If Len(m_device.GetConnectionId("CONNECTED")) > 0 Then
            strState = "OFFHOOK"
        End If
        If Len(m_device.GetConnectionId("HELDXFER")) > 0 Then
            strState = "HELD"
        End If

        ' m_DevTelephony, when present, is used instead of the device's own telephony.
        Dim objTel As UCClient.Interfaces.IDeviceTelephony
        objTel = m_device
        If m_device.m_DevTelephony IsNot Nothing Then
            objTel = m_device.m_DevTelephony
        End If
        ' When OFFHOOK, a transfer to the number is set up. Any other state, HELD included, places
        ' a new call.
        Select Case strState
            Case "OFFHOOK"
                objTel.SetupTransfer("*", strNumber)
            Case Else
                objTel.MakeCall(strNumber, "")
        End Select
        Exit Sub
ErrorHandler:
        DealError(Err.Description & "  @  frmCloudContact.btnDial1_Click")
        Resume Next
    End Sub

    Private Sub inpType_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles inpType.SelectedIndexChanged
        On Error GoTo ErrorHandler
        ' Company hides name and email, and Individual hides company and web. A Device type
        ' matches no case, so the panels keep their previous visibility.
        Select Case UCase(CType(inpType.SelectedItem, dbPacket).Id)
            Case "COMPANY"
                pnlName.Visible = False
                pnlCompany.Visible = True
                pnlWeb.Visible = True
                pnEmail.Visible = False
            Case "CONTACT"
                pnlName.Visible = True
                pnlCompany.Visible = True
                pnlWeb.Visible = True
                pnEmail.Visible = True
            Case "INDIVIDUAL"
                pnlName.Visible = True
                pnlCompany.Visible = False
                pnEmail.Visible = True
                pnlWeb.Visible = False
        End Select
        Exit Sub
ErrorHandler:
        DealError(Err.Description & "  @  frmCloudContact.inpType_SelectedIndexChanged")
        Resume Next
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As System.EventArgs) Handles btnCancel.Click
        On Error GoTo ErrorHandler
        Me.Close()
        Exit Sub
ErrorHandler:
        DealError(Err.Description & "  @  frmCloudContact.btnCancel_Click")
        Resume Next
    End Sub

    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        On Error GoTo ErrorHandler
        ' A button tagged "Close" just closes the form without saving.
        If btnSave.Tag = "Close" Then
            Me.Close()
            Exit Sub
        End If

        Dim res As dbResult
        Dim values As dbValues
        ' Building on the loaded packet keeps fields that are not on the form. Id is cleared here
        ' because it goes to Save as a separate argument, and DisplayName is blanked.
        values = Me.Packet.XmlElement("")
        values.Value("Id") = ""
        values.Value("Type", True) = inpType.SelectedItem.Id
        values.Value("Contact", True) = txtName.Text
        values.Value("Company", True) = txtCompany.Text
        values.Value("Telephone\Phone1", True) = txtPhone1.Text
        values.Value("Telephone\Phone2", True) = txtPhone2.Text
        values.Value("Telephone\Phone3", True) = txtPhone3.Text
        values.Value("Address\Main\Street", True) = txtAddress.Text
        values.Value("Address\Main\Town", True) = txtTown.Text
        values.Value("Address\Main\PostalCode", True) = txtZip.Text
        values.Value("Web", True) = txtWeb.Text
        values.Value("Email", True) = txtEmail.Text
        values.Value("Notes", True) = txtNotes.Text
        values.Value("DisplayName") = ""
        values.Rename("Values")

        ' On failure the form stays open with the device's error text shown, so edits are not
        ' lost.
        res = m_device.Save("Contact", Id, values)
        If res.Success = True Then
            values.Value("Id") = res.Packet.Id
            Me.Close()
        Else
            MsgBox(m_device.QT("Could not save contact") + ": " + vbCrLf + res.ErrorText, MsgBoxStyle.Exclamation, m_device.QT("Contact"))
        End If
        Exit Sub
ErrorHandler:
        DealError(Err.Description & "  @  frmCloudContact.btnSave_Click")
        Resume Next
    End Sub

    Private Sub btnDelete_Click(sender As System.Object, e As System.EventArgs) Handles btnDelete.Click
        On Error GoTo ErrorHandler
        ' DefaultButton2 makes No the default, so pressing Enter does not delete.
        If MsgBox(m_device.QT("Are you sure you want to delete?"), MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo, m_device.QT("Contact")) = MsgBoxResult.Yes Then
            m_device.Delete("Contact", Id)
            Me.Close()
        End If
        Exit Sub
ErrorHandler:
        DealError(Err.Description & "  @  frmCloudContact.btnDelete_Click")
        Resume Next
    End Sub

    Private Sub btnWeb_Click(sender As System.Object, e As System.EventArgs) Handles btnWeb.Click, btnEmail.Click, btnZip.Click, Button6.Click, Button5.Click
        On Error GoTo ErrorHandler
        Dim str As String = ""
        ' Both the Web and Email branches add a scheme only to a non-empty value, so an empty box
        ' opens nothing.
        Select Case UCase(sender.name)
            Case "BTNWEB"
                str = txtWeb.Text
                If Len(str) > 0 And UCase(Mid(str, 1, 7)) <> "HTTP://" And UCase(Mid(str, 1, 8)) <> "HTTPS://" Then str = "HTTP://" & str
            Case "BTNEMAIL"
                str = txtEmail.Text
                If Len(str) > 0 Then str = "mailto:" & str
            Case "BTNZIP"
                If Len(txtZip.Text) > 0 Then
                    ' The map domain comes from the device's Location country code. With no
                    ' Location the domain is "com". A Location without a code defaults to "uk",
                    ' which becomes "co.uk".
                    Dim p As dbPacket = m_device.GetProperty("Location")
                    str = "com"
                    If p IsNot Nothing Then
                        str = LCase(p.Value("Country\CountryCode", "uk"))
                        Select Case str
                            Case "us"
                                str = "com"
                            ' These codes use a "co." second level, for example "jp" gives
                            ' maps.google.co.jp.
                            Case "bw", "ck", "cr", "id", "il", "in", "jp", "ke", "kr", "ls", "ma", "nz", "th", "ug", "uk", "uz", "ve", "vi", _
                                "za", "zm", "zw"
                                str = "co." + str
                            Case "af", "ag", "ai", "ar", "au", "bd", "bh", "bn", "bo", "br", "bz", "co", "cu", "do", "ec", "eg", _
                                 "et", "fj", "gh", "gi", "gt", "gy", "hk", "jm", "ly", "mx", "my", "na", "nf", "ng", "ni", "np", _
                                 "om", "pa", "pe", "ph", "pk", "pr", "py", "qa", "sa", "sb", "sg", "sv", "tj", "uy", "vc", "vn"
                                ' These codes use "com.", for example "au" gives
                                ' maps.google.com.au. An unlisted code such as "de" stays as
                                ' maps.google.de.
                                str = "com." + str
                        End Select
                    End If
                    str = "http://maps.google." + str
                    ' The postal code is URL-encoded, so "SW1A 1AA" becomes "SW1A+1AA".
                    str = str + "/maps?q=" & System.Web.HttpUtility.UrlEncode(txtZip.Text)
                End If
        End Select

        If Len(str) > 0 Then
            ' Process.Start hands the URL or mailto link to the shell's default handler.
            Process.Start(str)
        End If
        Exit Sub
ErrorHandler:
        DealError(Err.Description & "  @  frmCloudContact.btnWeb_Click")
        Resume Next
    End Sub
End Class
