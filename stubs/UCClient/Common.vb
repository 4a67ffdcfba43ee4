' Stand-in for the host library's modules (Common, UCDatabase, the utility functions) and its Translation:
' the host application is not to be had.
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Text
Imports System.Windows.Forms

Namespace UCClient

    Public Module Common
        ' Logs the error; never throws.
        Public Sub DealError(sError As String)
            Console.Error.WriteLine(Format(Now, "HH:mm:ss") & " " & sError)
        End Sub

        Public Function IsTrue(v As Object) As Boolean
            If v Is Nothing OrElse IsDBNull(v) Then Return False
            If TypeOf v Is Boolean Then Return CBool(v)
            Dim s As String = Trim(CStr(v)).ToLowerInvariant()
            If IsNumeric(s) Then Return Val(s) <> 0
            Return s = "yes" OrElse s = "true"
        End Function

        Public Function IsFalse(v As Object) As Boolean
            Return Not IsTrue(v)
        End Function

        Public Function Exist(sPath As String) As Boolean
            Return IO.File.Exists(sPath)
        End Function

        Public Function EncodeText(s As String) As String
            Return Convert.ToBase64String(Encoding.UTF8.GetBytes(s & ""))
        End Function

        Public Function DecodeText(s As String) As String
            Try
                Return Encoding.UTF8.GetString(Convert.FromBase64String(s & ""))
            Catch
                Return s
            End Try
        End Function

        ' Selects the item whose Id equals vId, ignoring case; none gives SelectedIndex -1.
        Public Sub SetComboId(cbo As ComboBox, vId As Object)
            For i As Integer = 0 To cbo.Items.Count - 1
                If String.Equals(CStr(CObj(cbo.Items(i)).Id), CStr(vId), StringComparison.OrdinalIgnoreCase) Then
                    cbo.SelectedIndex = i
                    Exit Sub
                End If
            Next
            cbo.SelectedIndex = -1
        End Sub

        ' Selects the item whose text is sText or begins with sText and a space ("44" finds "44 - United Kingdom").
        Public Sub SetComboText(cbo As ComboBox, sText As String)
            For i As Integer = 0 To cbo.Items.Count - 1
                Dim s As String = cbo.Items(i).ToString()
                If String.Equals(s, sText, StringComparison.OrdinalIgnoreCase) OrElse s.StartsWith(sText & " ", StringComparison.OrdinalIgnoreCase) Then
                    cbo.SelectedIndex = i
                    Exit Sub
                End If
            Next
            cbo.SelectedIndex = -1
        End Sub
    End Module

    Public Module UCDatabase
        ' An empty or unreadable text gives an invalid packet.
        Public Function StringToPacket(sXml As String) As dbPacket
            Try
                Dim d As New Xml.XmlDocument
                d.LoadXml(sXml)
                Return New dbPacket(d.DocumentElement, False)
            Catch
                Return New dbPacket
            End Try
        End Function
    End Module

    Public Module UCFunctions
        Public gAppDisplayName As String = ""

        Public Function GetGuid(Optional bFlag As Boolean = True) As String
            Return Guid.NewGuid().ToString()
        End Function

        Public Function EncodeHash(s As String) As String
            Using h As SHA256 = SHA256.Create()
                Return BitConverter.ToString(h.ComputeHash(Encoding.UTF8.GetBytes(s & ""))).Replace("-", "")
            End Using
        End Function

        ' Loads the assembly and creates the type; Nothing on failure.
        Public Function CreateNetObjectFrom(sAssemblyPath As String, sTypeName As String) As Object
            Try
                Return Assembly.LoadFrom(sAssemblyPath.Replace("\"c, IO.Path.DirectorySeparatorChar)).CreateInstance(sTypeName, True)
            Catch ex As Exception
                DealError(ex.Message & " @ CreateNetObjectFrom")
                Return Nothing
            End Try
        End Function

        Public Function Proper(s As String, b As Boolean) As String
            Return StrConv(s, VbStrConv.ProperCase)
        End Function

        Public Sub DiagnosticsOutput(s1 As String, s2 As String, s3 As String, s4 As String)
            Debug.WriteLine(s1 & s2 & s3 & s4)
        End Sub
    End Module

    ' Without a dictionary the text stays as it is, less a "Location:" or "TimeZone:" context; <1> and <2> are filled in.
    Public Class Translation
        Public Function Translate(sText As String, Optional bAccelerator As Boolean = False, Optional sP1 As String = "", Optional sP2 As String = "") As String
            If sText Like "Location:*" Or sText Like "TimeZone:*" Then sText = Mid(sText, 10)
            Return Replace(Replace(sText, "<1>", sP1), "<2>", sP2)
        End Function

        Public Sub TranslateComponent(c As Control)
            ' Only a changed text is set, so a control raises no TextChanged for a text it already has.
            Dim sText As String = Translate(c.Text)
            If sText <> c.Text Then c.Text = sText
            For Each child As Control In c.Controls
                TranslateComponent(child)
            Next
        End Sub

        Public ReadOnly Property RightToLeft As RightToLeft
            Get
                Return RightToLeft.No
            End Get
        End Property
    End Class

End Namespace
