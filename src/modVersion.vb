Public Module modVersion

    Public Const Major As String = "3.0"
    Public Const Minor As Integer = 13
    Public Const Revision As Integer = 18195

    Public Function GetVersion() As String
        Return "3.0." & Minor
    End Function

    ''' <summary>
    ''' Gives "3.0.13.18195". The "3.0" is a literal, not Major, so update both together.
    ''' </summary>
    Public Function GetVersionFull() As String
        Return "3.0." & Minor & "." & Revision
    End Function
End Module
