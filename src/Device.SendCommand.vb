' Classifies a destination string by its shape, and forwards device commands as a named packet to
' the equipment object held in m_Equipment. Both methods send runtime errors to DealError and then
' resume at the statement after the one that failed.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports UCClient.Interfaces

Partial Public Class Device
  Implements IDevice, IDeviceAll

  Public Function ValidateDestination(sDestination As String, bStyleOnly As Boolean) As ValidationResult
    On Error GoTo ErrorHandler
    GoTo Body
ErrorHandler:
    DealError(Err.Description & "  @  basDevice.ValidateDestination")
    Resume Next
Body:
    If bStyleOnly Then
      If Len(sDestination) = 0 Then
        ValidateDestination = ValidationResult.eEmpty
      ElseIf DigitsOnly(sDestination, False) = sDestination Then
        If Len(sDestination) > 2 And Len(sDestination) < 6 Then
          ValidateDestination = ValidationResult.eExt
        Else
          ValidateDestination = ValidationResult.eValid
        End If
      Else
        ValidateDestination = ValidationResult.eValid
      End If
    Else
      ' With bStyleOnly False, no check is made and the result is eInvalid.
      ValidateDestination = ValidationResult.eInvalid
    End If
  End Function

  ''' <summary>
  ''' Sends the command.
  ''' </summary>
  ''' <param name="sDevice">The s device.</param>
  ''' <param name="sCommand">The s command.</param>
  ''' <param name="sConnId">The s conn ID.</param>
  ''' <param name="sConsultId">The s consult ID.</param>
  ''' <param name="sDest">The s dest.</param>
  ''' <returns></returns>
  Public Overloads Function SendCommand(sDevice As String, sCommand As String, sConnId As String, sConsultId As String, sDest As String) As UCClient.dbResult Implements IDeviceAll.SendCommand
    On Error GoTo ErrorHandler
    GoTo Body
ErrorHandler:
    DealError(Err.Description & "  @  SendCommand")
    Resume Next
Body:
    ' The five arguments go into the packet under fixed field names, and the equipment's reply
    ' becomes the return value.
    Dim oPacket As UCClient.dbPacket = New UCClient.dbPacket("Packet")
    oPacket.Value("Device", Nothing) = sDevice
    oPacket.Value("Command", Nothing) = sCommand
    oPacket.Value("Connection", Nothing) = sConnId
    oPacket.Value("Consultation", Nothing) = sConsultId
    oPacket.Value("Destination", Nothing) = sDest
    SendCommand = m_Equipment.ConnectionCommand(oPacket)
  End Function


End Class
