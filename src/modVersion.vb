''' <summary>
''' Builds version text from constants, as a short form or as a full form with the revision
''' appended.
''' </summary>
Public Module modVersion

    Public Const Major As String = "3.0"
    Public Const Minor As Integer = 13
    Public Const Revision As Integer = 18195

    Public Function GetVersion() As String
        ' Major already holds two dot-separated parts, so this returns three, for example
        ' "3.0.13".
        Return Major & "." & Minor
    End Function

    ''' <summary>
    ''' Gives "3.0.13.18195".
    ''' </summary>
    Public Function GetVersionFull() As String
        Return Major & "." & Minor & "." & Revision
    End Function
End Module
