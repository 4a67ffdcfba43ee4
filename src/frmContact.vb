Imports System.Web
Imports UCClient
Imports UCClient.Interfaces

''' <summary>
''' Edits one contact record held in a dbPacket: Load fetches or accepts the record, fills and shows
''' fields by its Source, and the button handlers dial, open links, save or delete it through
''' m_device.
''' </summary>
Public Class frmContact
    ''' <summary>
    ''' When non-empty, Load fetches the record by this Id from m_device and replaces Packet; empty
    ''' means a new contact or one passed in through Packet.
    ''' </summary>
    Public Id As String = ""
    ''' <summary>
    ''' Record shown by the form; Load creates an empty one if none was given or fetched, and
    ''' btnSave writes the edited fields back into its XmlElement.
    ''' </summary>
    Public Packet As dbPacket = Nothing
    ''' <summary>
    ''' Must be assigned before Load runs: fetching, type-name translation, dialling, saving and
    ''' deleting all go through it.
    ''' </summary>
    Public m_device As Device

    ''' <summary>
    ''' Optional; when set, Load passes the whole form to it before any values are filled in.
    ''' </summary>
    Friend m_Translate As Translation = Nothing

    Private Sub frmContact_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Every handler routes errors to PROC_ERR, which reports and resumes at the next
        ' statement, so one failing step does not stop the rest of the load.
        On Error GoTo PROC_ERR

        Me.Icon = System.Drawing.Icon.FromHandle(My.Resources.Contact3.GetHicon)
        btnDial1.Image = My.Resources.MakeCall3
        btnDial2.Image = My.Resources.MakeCall3
        btnDial3.Image = My.Resources.MakeCall3
        btnZip.Image = My.Resources.Locate3
        btnEmail.Image = My.Resources.Email3
        btnWeb.Image = My.Resources.Web3

        If Len(Me.Id) > 0 Then
            Dim result As dbResult

            result = m_device.GetContactData("Contact", Id)
            Packet = result.Packet
        End If

        If Me.Packet Is Nothing Then Me.Packet = New dbPacket

        ' Source picks the category, case-insensitively: "group" becomes "GROUP", so Enterprise is
        ' true and Individual false. An empty Source leaves all four false, so a new contact
        ' counts as Individual.
        Dim Common As Boolean = UCase(Packet.Value("Source")) = "COMMON"
        Dim Enterprise As Boolean = UCase(Packet.Value("Source")) = "ENTERPRISE" Or UCase(Packet.Value("Source")) = "GROUP"
        Dim suiteGroup As Boolean = UCase(Packet.Value("Source")) = "UC9000"
        Dim Personal As Boolean = UCase(Packet.Value("Source")) = "PERSONAL"
        Dim cloudHost As Boolean = My.Application.Info.Version.Major >= "3"
        Dim Individual As Boolean = Not (Common Or Enterprise Or Personal Or suiteGroup)

        ' Cleared first so a repeated load does not add the types twice.
        inpType.Items.Clear()
        If m_Translate IsNot Nothing Then m_Translate.TranslateComponent(Me)

        Dim s As String = "Company,Contact,Individual"
        ' A Types value on the packet replaces the three default types. Split always yields at
        ' least one item, so Items(0) below exists.
        s = Packet.Value("Types", s)
        ' Each type becomes a packet whose Id is the raw token and whose display text, via
        ' ToStringName, is the translated name, so the list shows translated labels while
        ' SetComboId and Save use the Id.
        For Each item As String In s.Split(",")
            Dim typePacket As New dbPacket
            typePacket.Value("Id") = item
            typePacket.ToStringName = "Name"
            typePacket.Value("Name") = m_device.QT(item)
            inpType.Items.Add(typePacket)
        Next

        ' A valid, undeleted record enables Delete only when it was fetched by Id. An Id whose
        ' record is invalid or deleted gets a placeholder packet whose Contact is "#" followed by
        ' the translated word Deleted.
        If Packet IsNot Nothing AndAlso Packet.Valid() And IsFalse(Packet.Value("Deleted", "0")) Then
            btnDelete.Enabled = Len(Me.Id) > 0
        Else
            If Len(Me.Id) > 0 Then
                Packet = New dbPacket("Values")
                Packet.Value("Id") = Id
                Packet.Value("Contact") = "#" & m_device.QT("Deleted")
            Else
                If Packet Is Nothing Then Packet = New dbPacket
            End If
        End If

        ' The root is named "Values", the same name the placeholder and btnSave use.
        Packet.Rename("Values")
        ' With no Type on the record, the first list item is selected, which is "Company" for the
        ' default types.
        SetComboId(inpType, Packet.Value("Type", inpType.Items(0).Id))
        txtName.Text = Me.Packet.Value("Contact")
        txtCompany.Text = Me.Packet.Value("Company")
        txtDepartment.Text = Me.Packet.Value("Department")
        txtPhone1.Text = Me.Packet.Value("Telephone\#1")
        If suiteGroup Then
            ' Labels become "&" plus the phone entry's name plus ":", making the name an
            ' accelerator key. Label6 is renamed only for UC9000 sources.
            Label6.Text = "&" & QT(Me.Packet.SubPacket("Telephone\#1").Name) & ":"
        End If
        txtPhone2.Text = Me.Packet.Value("Telephone\#2")
        Label8.Text = "&" & QT(Me.Packet.SubPacket("Telephone\#2").Name) & ":"
        txtPhone3.Text = Me.Packet.Value("Telephone\#3")
        Label14.Text = "&" & QT(Me.Packet.SubPacket("Telephone\#3").Name) & ":"
        ' An empty name leaves just "&:", two characters, so the label is cleared instead.
        If Len(Label8.Text) <= 2 Then Label8.Text = ""
        If Len(Label14.Text) <= 2 Then Label14.Text = ""
        txtLocation.Text = Me.Packet.Value("Location")
        txtAddress.Text = Me.Packet.Value("Address\Main\Street")
        txtTown.Text = Me.Packet.Value("Address\Main\Town")
        txtZip.Text = Me.Packet.Value("Address\Main\Postalcode")
        txtWeb.Text = Me.Packet.Value("Web")
        txtEmail.Text = Me.Packet.Value("Email")
        txtNotes.Text = Me.Packet.Value("Notes")

        ' Individual shows address and notes and allows a type change. Enterprise shows
        ' department, extra phones, email and location. UC9000 shows address, extra phones and
        ' email. The type handler decides the Web, Name and Company panels.
        pnlAddress.Visible = (Individual Or suiteGroup)
        pnlDepartment.Visible = Enterprise
        pnlNotes.Visible = Individual
        pnlPhone2.Visible = Enterprise Or suiteGroup
        pnlPhone3.Visible = Enterprise Or suiteGroup
        pnlPostcode.Visible = (Individual Or suiteGroup)
        pnlTown.Visible = (Individual Or suiteGroup)
        pnlWeb.Visible = False
        pnlEmail.Visible = Enterprise Or suiteGroup
        inpType.Enabled = Individual
        pnlLocation.Visible = Enterprise

        ' The form height follows BottomLabel, 100 units below it, so hidden panels shrink the
        ' form. The type handler repeats this.
        pnlDock.Height = BottomLabel.Top
        Me.Height = pnlDock.Height + 100

        ' Only Individual and Personal records are editable. Any other source hides Save and
        ' Delete, turns Cancel into Close and sets ReadOnly on each control one level inside
        ' pnlDock's children that has that property.
        If Not (Individual Or Personal) Then
            btnSave.Visible = False
            btnDelete.Visible = False
            btnCancel.Text = m_device.QT("&Close", True)
            ' Controls that reject the late-bound assignment are skipped rather than reported, and
            ' normal handling is restored after the loop.
            On Error Resume Next
            For Each ctl As Object In pnlDock.Controls
                For Each child As Object In ctl.Controls
                    If Not child.GetType.GetProperty("ReadOnly") Is Nothing Then
                        child.readonly = True
                    End If
                Next
            Next
            On Error GoTo PROC_ERR
        End If

PROC_EXIT:
        Exit Sub

PROC_ERR:
        DealError(Err.Description & "  @  frmContact.Load")
        Resume Next
    End Sub

    Private Sub btnDial_Click(sender As System.Object, e As System.EventArgs) Handles btnDial1.Click, btnDial2.Click, btnDial3.Click
        On Error GoTo PROC_ERR

        Dim st As String = ""
        ' The sender's Name picks the number, and an empty field does nothing.
        Select Case UCase(sender.name)
            Case "BTNDIAL1"
                st = txtPhone1.Text
            Case "BTNDIAL2"
                st = txtPhone2.Text
            Case "BTNDIAL3"
                st = txtPhone3.Text
        End Select

        If Len(st) = 0 Then Exit Sub

        ' The device state is replaced by OFFHOOK when a CONNECTED connection exists, then by HELD
        ' when a HELDXFER connection exists. HELD wins if both exist.
        Dim state As String = m_device.State
        If Len(m_device.GetConnectionId("CONNECTED")) > 0 Then
            state = "OFFHOOK"
        End If
        If Len(m_device.GetConnectionId("HELDXFER")) > 0 Then
            state = "HELD"
        End If

        ' The device's m_DevTelephony is used when present, otherwise the device itself.
        Dim telephony As IDeviceTelephony = m_device
        If Not m_device.m_DevTelephony Is Nothing Then telephony = m_device.m_DevTelephony
        ' While off hook the number is passed to SetupTransfer with "*", so it becomes a transfer
        ' target. In any other state, including HELD, a new call is made.
        If state = "OFFHOOK" Then
            telephony.SetupTransfer("*", st)
        Else
            telephony.MakeCall(st)
        End If


PROC_EXIT:
        Exit Sub

PROC_ERR:
        DealError(Err.Description & "  @  frmCloudContact.btnDial1_Click")
        Resume Next
    End Sub


    ''' <summary>
    ''' The categories are recomputed without the UC9000 case, so a UC9000 source counts as
    ''' Individual here. Example: a Personal source on major version 3 with type Contact shows Name
    ''' and Company and hides Web and Email. An unknown type Id changes only the height.
    ''' </summary>
    Private Sub inpType_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles inpType.SelectedIndexChanged
        On Error GoTo PROC_ERR

        Dim Common As Boolean = UCase(Packet.Value("Source")) = "COMMON"
        Dim Enterprise As Boolean = UCase(Packet.Value("Source")) = "ENTERPRISE" Or UCase(Packet.Value("Source")) = "GROUP"
        Dim Personal As Boolean = UCase(Packet.Value("Source")) = "PERSONAL"
        Dim cloudHost As Boolean = Personal And My.Application.Info.Version.Major >= "3"
        Dim Individual As Boolean = Not (Common Or Enterprise Or Personal)

        Select Case UCase(CType(inpType.SelectedItem, dbPacket).Id)
            Case "COMPANY"
                pnlName.Visible = False
                pnlCompany.Visible = Individual Or cloudHost
                pnlWeb.Visible = Individual
                pnlEmail.Visible = False
            Case "CONTACT"
                pnlName.Visible = True
                pnlCompany.Visible = Individual Or cloudHost
                pnlWeb.Visible = Individual
                pnlEmail.Visible = Individual Or Enterprise
            Case "INDIVIDUAL"
                pnlName.Visible = True
                pnlCompany.Visible = False
                pnlEmail.Visible = Individual Or Enterprise
                pnlWeb.Visible = False
        End Select

        pnlDock.Height = BottomLabel.Top
        Me.Height = pnlDock.Height + 100

PROC_EXIT:
        Exit Sub

PROC_ERR:
        DealError(Err.Description & "  @  frmContact.inpType_SelectedIndexChanged")
        Resume Next
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        On Error GoTo PROC_ERR

        Me.Close()

PROC_EXIT:
        Exit Sub

PROC_ERR:
        DealError(Err.Description & "  @  frmContact.btnCancel_Click")
        Resume Next
    End Sub

    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        On Error GoTo PROC_ERR

        Dim result As dbResult

        ' The form fields go into the packet's own XmlElement. Id and DisplayName are cleared, and
        ' the form's Id is passed to Save separately.
        Dim values As dbValues = CType(Packet.XmlElement, dbValues)
        values.Value("Id") = ""
        values.Value("Type", True) = inpType.SelectedItem.Id
        values.Value("Contact", True) = txtName.Text
        values.Value("Company", True) = txtCompany.Text
        values.Value("Telephone\Phone1", True) = txtPhone1.Text
        values.Value("Address\Main\Street", True) = txtAddress.Text
        values.Value("Address\Main\Town", True) = txtTown.Text
        values.Value("Address\Main\PostalCode", True) = txtZip.Text
        values.Value("Web", True) = txtWeb.Text
        values.Value("Email", True) = txtEmail.Text
        values.Value("Notes", True) = txtNotes.Text
        values.Value("DisplayName") = ""

        values.Rename("Values")
        result = m_device.Save("Contact", Id, values)
        ' On success the returned Id is stored and the form closes. On failure a translated
        ' message appears and the form stays open for another try.
        If result.Success Then
            values.Value("Id") = result.Packet.Id
            Me.Close()
        Else
            MsgBox(m_device.QT("Could not save contact") & ": " & m_device.QT(result.ErrorText), MsgBoxStyle.Exclamation, m_device.QT("Contact"))
        End If

PROC_EXIT:
        Exit Sub

PROC_ERR:
        DealError(Err.Description & "  @  frmContact.btnSave_Click")
        Resume Next
    End Sub

    Private Sub btnDelete_Click(sender As System.Object, e As System.EventArgs) Handles btnDelete.Click
        On Error GoTo PROC_ERR

        ' DefaultButton2 makes No the default, so pressing Enter does not delete. Only Yes deletes
        ' by Id and closes.
        If MsgBox(m_device.QT("Are you sure you want to delete?"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, m_device.QT("Contact")) = vbYes Then
            m_device.Delete("Contact", Id)
            Close()
        End If

PROC_EXIT:
        Exit Sub

PROC_ERR:
        DealError(Err.Description & "  @  frmContact.btnDelete_Click")
        Resume Next
    End Sub

    Private Sub btnWeb_Click(sender As System.Object, e As System.EventArgs) Handles btnWeb.Click, btnEmail.Click, btnZip.Click
        On Error GoTo PROC_ERR

        Dim st As String = ""
        ' One handler serves three buttons, and the sender's Name picks the field.
        Select Case UCase(sender.name)
            Case "BTNWEB"
                st = txtWeb.Text
                If Len(st) > 0 And UCase(Mid(st, 1, 7)) <> "HTTP://" And UCase(Mid(st, 1, 8)) <> "HTTPS://" Then st = "HTTP://" & st
            Case "BTNEMAIL"
                st = txtEmail.Text
                If Len(st) > 0 Then st = "mailto:" & st
            Case "BTNZIP"
                st = txtZip.Text
                ' The postcode is URL-encoded into a map search query, so "AB1 2CD" becomes
                ' "AB1+2CD".
                If Len(st) > 0 Then st = "http://maps.yahoo.com/#mvt=m&zoom=17&q1=" & HttpUtility.UrlEncode(st)
        End Select

        ' Process.Start passes the string to the shell, which opens it in its default handler. An
        ' empty result launches nothing.
        If Len(st) > 0 Then System.Diagnostics.Process.Start(st)

PROC_EXIT:
        Exit Sub

PROC_ERR:
        DealError(Err.Description & "  @  frmContact.btnWeb_Click")
        Resume Next
    End Sub

End Class
