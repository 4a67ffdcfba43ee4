Imports UCClient.Interfaces

''' <summary>
''' The host's branding, read from a plain XML file: &lt;Branding Id="…"&gt;&lt;Text Key="…"&gt;value&lt;/Text&gt;…&lt;/Branding&gt;.
''' </summary>
Public Class Branding
    Implements IBranding

    Private m_Id As String
    ''' <summary>
    ''' Keys match regardless of case, so GetText("title") finds a Text element keyed "Title".
    ''' </summary>
    Private m_Texts As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(sFile As String)
        Dim x As New Xml.XmlDocument
        x.Load(sFile)
        m_Id = x.DocumentElement.GetAttribute("Id")
        For Each e As Xml.XmlElement In x.DocumentElement.SelectNodes("Text")
            ' A repeated Key keeps the last element's text, and an element without a Key attribute
            ' is stored under an empty key.
            m_Texts(e.GetAttribute("Key")) = e.InnerText
        Next
    End Sub

    Public ReadOnly Property Id As String Implements IBranding.Id
        Get
            Return m_Id
        End Get
    End Property

    Public Function GetText(sKey As String, Optional sDefault As String = "") As String Implements IBranding.GetText
        Return If(m_Texts.ContainsKey(sKey), m_Texts(sKey), sDefault)
    End Function

    Public Function GetInteger(sKey As String, iDefault As Integer) As Integer Implements IBranding.GetInteger
        ' Val reads only the leading number and CInt rounds half to even: "12px" gives 12, "2.5"
        ' gives 2, "abc" gives 0, so a present but non-numeric value yields 0 rather than
        ' iDefault.
        Return If(m_Texts.ContainsKey(sKey), CInt(Val(m_Texts(sKey))), iDefault)
    End Function
End Class
