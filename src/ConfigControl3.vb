' Edits the demo equipment settings held in a dbPacket: a device text box plus a country combo and
' an area combo filled from a local location database file. SetValues keeps the given packet,
' fills the countries through InitLocation and selects the saved ids; each country change queues a
' reload of the areas over the same shared connection. GetValues writes the edited values back
' into that same packet and returns it. Every routine sends errors to DealError and then resumes
' at the next statement.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports UCClient
Imports UCClientUi
Public Class ConfigControl3

    ' configuration form: demo (control)
    Public m_Device As Device = Nothing
    Private m_Config As New dbPacket

    Public Function GetValues() As dbPacket
        On Error GoTo L_Error
        m_Config("Device", True) = Trim(txtDevice.Text)
        m_Config("Equipment") = "equDemo"
        If locCountry.SelectedItem IsNot Nothing Then
            m_Config("LocationCountryId", True) = locCountry.SelectedItem.Id
            ' The appended space makes InStr always find a space, so this keeps the text before
            ' the first space, or all of it if there is none; for the display "44 - Spain" it
            ' stores "44".
            m_Config("LocationCountry", True) = Mid(locCountry.Text, 1, InStr(locCountry.Text & " ", " ") - 1)
        End If
        If locArea.SelectedItem IsNot Nothing Then
            m_Config("LocationAreaId", True) = locArea.SelectedItem.Id
            m_Config("LocationArea", True) = Mid(locArea.Text, 1, InStr(locArea.Text & " ", " ") - 1)
        End If
        ' Location is written even when no area is selected, and then takes whatever text the area
        ' combo shows.
        m_Config("Location", True) = Mid(locArea.Text, 1, InStr(locArea.Text & " ", " ") - 1)
        Return m_Config
L_Error:
        DealError(Err.Description & " @ devEquipment.ConfigControl_GetValues")
        Resume Next
    End Function

    Public Sub SetValues(ByVal _Config As dbPacket)
        On Error GoTo L_Error
        m_Config = _Config
        If m_Config Is Nothing Then
            m_Config = New dbPacket
        End If
        ' m_Device must be set before this call; otherwise the error goes to DealError and the
        ' remaining steps still run.
        ELabel.Text = m_Device.QT("E&xtension:", True, "", "")
        txtDevice.Text = m_Config("Device")
        InitLocation()
        Dim v As String = m_Config("LocationCountryId")
        If Len(v) > 0 Then
            SetComboId(locCountry, v)
        End If
        ' Falls back to country id 221 when no id was saved or the saved id matched no item.
        If locCountry.SelectedIndex = -1 Then
            SetComboId(locCountry, 221)
        End If
        v = m_Config("LocationAreaId")
        If Len(v) > 0 Then
            SetComboId(locArea, v)
        End If
        Exit Sub
L_Error:
        DealError(Err.Description & " @ devEquipment.ConfigControl_SetValues")
        Resume Next
    End Sub

    ' location
    Private Sub locCountry_SelectedValueChanged(sender As Object, e As EventArgs) Handles locCountry.SelectedValueChanged
        On Error GoTo L_Error
        ' BeginInvoke defers the area reload until the selection change has finished.
        Me.BeginInvoke(New Delegate_locCountry_SelectedValueChanged2(AddressOf locCountry_SelectedValueChanged2))
        Exit Sub
L_Error:
        DealError(Err.Description & "  @  locCountry_SelectedValueChanged")
        Resume Next
    End Sub
    Public Delegate Sub Delegate_locCountry_SelectedValueChanged2()
    Public Sub locCountry_SelectedValueChanged2()
        Dim i As Integer
        On Error GoTo L_Error
        Dim oSel As New clsLocation
        oSel = locCountry.SelectedItem
        ' Areas flagged NonGeographic are left out of the list.
        Dim cmd As New OleDb.OleDbCommand("SELECT Area.* FROM Area inner join Country on Area.CountryId=Country.Id where Country.Id=" & oSel.Id & " and not NonGeographic order by Area.Name", gLocConn)
        Dim rdr As OleDb.OleDbDataReader = cmd.ExecuteReader
        If rdr Is Nothing Then Exit Sub
        locArea.Enabled = False
        locCountry.Enabled = False
        Dim oLocation As clsLocation
        Dim sOldSel As String = locArea.Text
        locArea.Text = "..."
        locArea.Text = m_Device.QT("Please wait", False, "", "") & "..."
        locArea.Items.Clear()
        Do While rdr.Read()
            oLocation = New clsLocation
            oLocation.Id = rdr("Id")
            ' Strips the country's code length from the area code and puts the country prefix in
            ' front; with country Code "44", Prefix "0" and area Code "44207", this gives "0207".
            oLocation.Code = oSel.Prefix & Mid(rdr("Code"), Len(oSel.Code) + 1)
            oLocation.Name = devEquipmentGlobal.QT("Location:" & rdr("Name"), False, "", "")
            locArea.Items.Add(oLocation)
            i = i + 1
            ' Every tenth row it checks m_Quit and pumps messages; both combos stay disabled
            ' during the load so they cannot be changed meanwhile.
            If (i Mod 10) = 0 Then
                If m_Quit Then Exit Do
                Application.DoEvents()
            End If
        Loop
        rdr.Close()
        locCountry.Enabled = True
        locArea.Enabled = True
        ' Tries the saved area id first, then the previous text, then the first item.
        Dim v As String = m_Config("LocationAreaId")
        If Len(v) > 0 Then
            SetComboId(locArea, v)
        End If
        If locArea.SelectedItem Is Nothing Then
            locArea.Text = sOldSel
        End If
        If locArea.Items.Count > 0 AndAlso locArea.SelectedIndex = -1 Then
            locArea.SelectedIndex = 0
        End If
        ' The area combo and its label are hidden when the country has one area or none.
        locArea.Visible = (locArea.Items.Count > 1)
        lLocArea.Visible = (locArea.Items.Count > 1)
        Exit Sub
L_Error:
        DealError(Err.Description & "  @  locCountry_SelectedValueChanged2")
        Resume Next
    End Sub

    Public Sub InitLocation()
        On Error GoTo L_Error
        gLocPath = My.Application.Info.DirectoryPath & "\"
        ' Any previous connection is closed before a new one is made, because the area reload uses
        ' this same field.
        gLocConn.Close()
        gLocConn = New OleDb.OleDbConnection
        ' The provider is chosen by process bitness, since the Jet provider is only loaded in
        ' 32-bit processes.
        If Environment.Is64BitProcess Then gLocConn.ConnectionString = "Provider=Microsoft.Ace.Oledb.12.0;Data source=" & gLocPath & "Areas.lib" Else gLocConn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data source=" & gLocPath & "Areas.lib"
        gLocConn.Open()
        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM Country order by name", gLocConn)
        Dim rdr As OleDb.OleDbDataReader = cmd.ExecuteReader
        If rdr Is Nothing Then Exit Sub
        Do While rdr.Read()
            Dim oLocation As New clsLocation
            oLocation.Id = rdr("Id")
            oLocation.Name = devEquipmentGlobal.QT("Location:" & rdr("Name"), False, "", "")
            oLocation.Code = rdr("Code") & ""
            ' A StdAccess value of "1" gives an empty prefix; any other value becomes the prefix.
            oLocation.Prefix = IIf((rdr("StdAccess") & "") <> "1", rdr("StdAccess") & "", "")
            locCountry.Items.Add(oLocation)
        Loop
        rdr.Close()
        Exit Sub
L_Error:
        DealError(Err.Description & "  @  InitLocation")
        Resume Next
    End Sub

    ' Location
    Public Class clsLocation
        Public Id As Integer
        Public Code As String
        Public Name As String
        Public Prefix As String ' standard access (ex: zone prefix)
        Public Overrides Function ToString() As String
            ' The combos display this string, and " - " appears only when there is a code.
            Return Code & IIf(Len(Code) > 0, " - ", "") & Name
        End Function
    End Class
    Dim gLocPath As String
    Dim gLocConn As OleDb.OleDbConnection = New OleDb.OleDbConnection
    Dim m_Quit As Boolean = False

End Class
