' Holds program-wide state (application folder, user packet, active translator, configuration
' being edited) and the QT helper for display text.
Imports Newtonsoft.Json
Imports UCClient
Imports sys = System
Imports sysio = System.IO

Module devEquipmentGlobal
  Public gCurrPath As String = My.Application.Info.DirectoryPath & "\"
  Friend gAdUser As New dbPacket
  Friend m_Translate As Translation = Nothing
  ' The configuration that the Configure dialog edits.
  Friend ConfigTemp As dbPacket
  Friend Function QT(sText As String,
                     Optional bAccelerator As Boolean = False,
                     Optional sP1 As String = "",
                     Optional sP2 As String = "") As String
    ' Any error in QT goes to DealError, then execution resumes at the next statement; the GoTo
    ' skips the handler in normal flow.
    On Error GoTo PreserveError

    GoTo DoneError
PreserveError:
    Call DealError(Err.Description & "  @  basDevice.QT")
    Resume Next
DoneError:

    ' Without a translator, the text passes through unchanged.
    If Not (m_Translate Is Nothing) Then sText = m_Translate.Translate(sText, bAccelerator, sP1, sP2)
    ' Both prefix checks run in turn, so "Location:TimeZone:UTC" returns "UTC".
    If Left(sText, 9) = "Location:" Then sText = sText.Substring(9)
    If Left(sText, 9) = "TimeZone:" Then sText = sText.Substring(9)
    Return sText
  End Function

End Module
