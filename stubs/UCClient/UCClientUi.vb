' Stand-in for the host's UI library (UCClientUi): the host application is not to be had.
Imports System.Windows.Forms

Namespace UCClientUi

    Public Module UCClientUi
        Public gfrmDial As Form
    End Module

    Public Class Resources
        ' The host's files, embedded in this assembly under their names ("ContactCache": the empty call-history database).
        Public Shared Function GetFile(sName As String) As Byte()
            Using s As IO.Stream = GetType(Resources).Assembly.GetManifestResourceStream(sName)
                If s Is Nothing Then Return Nothing
                Dim b(CInt(s.Length) - 1) As Byte
                s.Read(b, 0, b.Length)
                Return b
            End Using
        End Function
    End Class

End Namespace
