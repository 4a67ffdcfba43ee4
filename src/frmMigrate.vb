''' <summary>
''' Offers to move contacts from a Contacts.dat file into m_device. Load reads the packet from the
''' file, where the roaming AppData copy wins over the local one, and sets the total. Yes switches
''' to the progress panel and runs DoImport on a pool thread. DoImport saves each contact through
''' ImportContact, posts progress to ShowStatus on the form's thread and rewrites the roaming file
''' with only the failures. No, Close and Later instead store a Migration registry value and close
''' the form.
''' </summary>
Public Class frmMigrate
    ''' <summary>
    ''' iTotal comes from xContacts.Count in Load; iSuccess counts successful saves and is
    ''' incremented on the worker thread.
    ''' </summary>
    Private iTotal As Integer
    Private iSuccess As Integer
    Private xContacts As UCClient.dbPacket

    Friend frmInvoke As Form
    Public Delegate Sub Delegate_ShowDialogInvoke()

    Friend m_device As Device = Nothing

    Public Sub ShowDialogInvoke()
        On Error GoTo Err_

        ' When called from another thread, the call is repeated on frmInvoke's thread; Invoke
        ' waits until the modal dialog closes.
        If frmInvoke Is Nothing = False Then
            If frmInvoke.InvokeRequired Then
                frmInvoke.Invoke(New Delegate_ShowDialogInvoke(AddressOf ShowDialogInvoke))
                Exit Sub
            End If
        End If

        Panel1.BringToFront()
        ShowDialog()

        Exit Sub
Err_:
        DealError(Err.Description + " @ devEquipment.ShowDialogInvoke")
        Resume Next
    End Sub
    Private Sub btnYesNo_Click(sender As Object, e As EventArgs) Handles btnYes.Click, btnNo.Click, btnClose.Click, btnLater.Click
        On Error GoTo Err_

        Panel1.Visible = False

        If sender Is btnNo Then
            ' No stores "-1", Close stores "1" and Later stores an empty string, all in the same
            ' Migration value.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\UC", "Migration", "-1")
            Close()
        ElseIf sender Is btnClose Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\UC", "Migration", "1")
            Close()
        ElseIf sender Is btnLater Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\UC", "Migration", "")
            Close()
        Else
            ' Queued so the form stays responsive; DoImport reports back only through BeginInvoke.
            Panel2.BringToFront()
            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf DoImport)
        End If

        Exit Sub
Err_:
        DealError(Err.Description + " @ devEquipment.btnYesNo_Click")
        Resume Next
    End Sub
    Public Delegate Sub Delegate_ShowStatus(iProgress As Integer)
    Public Sub DoImport(state As Object)
        On Error GoTo Err_

        Dim iProgress As Integer = 0
        Dim xFailed As New UCClient.dbPacket("Contacts")
        For Each xChild As UCClient.dbPacket In xContacts.SubPackets
            ' Holds only when iProgress is a multiple of 10, and the count is taken before the
            ' increment, so posts go out at 0, 10, 20 and so on.
            If iProgress / 10 = Int(iProgress / 10) Then
                Me.BeginInvoke(New Delegate_ShowStatus(AddressOf ShowStatus), iProgress)
            End If
            iProgress += 1

            If ImportContact(xChild) Then
                iSuccess += 1
            Else
                xFailed.Append(xChild)
            End If
        Next

        ' Overwrites the roaming file with the failed contacts alone, so the next Load offers only
        ' those; if all succeed, the packet has no children.
        Dim sFileName As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\Contacts.dat"
        My.Computer.FileSystem.WriteAllText(sFileName, xFailed.OuterXml, False)

        ' This final post sends iTotal, so the result panel appears even when the total is not a
        ' multiple of 10.
        Me.BeginInvoke(New Delegate_ShowStatus(AddressOf ShowStatus), iTotal)

        Exit Sub
Err_:
        DealError(Err.Description + " @ devEquipment.DoImport")
        Resume Next
    End Sub
    Public Function ImportContact(xContact As UCClient.dbPacket) As Boolean
        On Error GoTo Err_

        ' The company is folded into the name of a copy, e.g. "Ann" + "Acme" gives "Ann, Acme", so a
        ' failed contact is kept as it was read. An empty name gives "Acme".
        xContact = xContact.Clone
        ' Any non-zero length counts as True here.
        If Len(xContact.Value("Company")) Then
            If Len(xContact.Value("Contact")) > 0 Then
                xContact.Value("Contact") = xContact.Value("Contact") & ", " & xContact.Value("Company")
            Else
                xContact.Value("Contact") = xContact.Value("Company")
            End If
        End If

        Return m_device.Save("Contact", "", xContact).Success

Err_:
        DealError(Err.Description + " @ devEquipment.ImportContact")
        Resume Next
    End Function

    Public Sub ShowStatus(iProgress As Integer)
        On Error GoTo Err_

        ' Shows progress such as "30/125"; the bar's Maximum was set to iTotal in Load, so the
        ' value stays within range.
        lProgress.Text = CStr(iProgress) + "/" + CStr(iTotal)
        ProgressBar1.Value = iProgress

        ' With zero contacts, the very first post of 0 already matches and shows the result.
        If iProgress = iTotal Then
            Panel3.BringToFront()
            lResult.Text = QT("Contacts migrated:") + " " + CStr(iSuccess)
        End If

        Exit Sub
Err_:
        DealError(Err.Description + " @ devEquipment.ShowStatus")
        Resume Next
    End Sub
    Private Sub frmMigrate_HelpButtonClicked(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        ' Cancelling stops the default help action.
        e.Cancel = True
    End Sub
    Private Sub frmMigrate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error GoTo Err_

        Dim sFileName As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\Contacts.dat"

        ' Both files are read when present, and the roaming one is read second, so it replaces the
        ' local one; with neither file, xContacts stays Nothing and reading Count goes to the
        ' error path.
        If Exist(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\Contacts.dat") Then
            xContacts = UCClient.UCDatabase.StringToPacket(My.Computer.FileSystem.ReadAllText(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\Contacts.dat"))
        End If
        If Exist(sFileName) Then
            xContacts = UCClient.UCDatabase.StringToPacket(My.Computer.FileSystem.ReadAllText(sFileName))
        End If

        iTotal = xContacts.Count
        ProgressBar1.Maximum = iTotal

        Exit Sub
Err_:
        DealError(Err.Description + " @ devEquipment.frmMigrate_Load")
        Resume Next
    End Sub
End Class
