' Stand-in for the host library's packet types (dbPacket, dbValues, dbFilter, Connection, dbResult):
' the host application is not to be had. A packet is an XML element; paths use "\" and "#n" picks the
' n-th child.
Imports System.Xml

Namespace UCClient

    Public Class dbPacket
        Protected m_Element As XmlElement
        Private m_Named As Boolean
        Private m_Missing As Boolean
        Private m_ToStringName As String = ""

        Public Sub New()
            m_Element = NewElement("Packet")
        End Sub

        Public Sub New(sName As String)
            m_Element = NewElement(If(sName = "", "Packet", sName))
            m_Named = True
        End Sub

        Public Sub New(sName As String, sValues As String)
            Me.New(sName)
            Dim i As Integer = InStr(sValues, "=")
            If i > 0 Then Value(Left(sValues, i - 1)) = Mid(sValues, i + 1)
        End Sub

        Protected Friend Sub New(e As XmlElement, bMissing As Boolean)
            m_Element = e
            m_Named = True
            m_Missing = bMissing
        End Sub

        Private Shared Function NewElement(sName As String) As XmlElement
            Return New XmlDocument().CreateElement(XmlConvert.EncodeLocalName(sName))
        End Function

        Private Shared Function SameName(e As XmlElement, sName As String) As Boolean
            Return String.Equals(XmlConvert.DecodeName(e.LocalName), sName, StringComparison.OrdinalIgnoreCase)
        End Function

        Private Shared Function Children(e As XmlElement) As List(Of XmlElement)
            Dim l As New List(Of XmlElement)
            For Each n As XmlNode In e.ChildNodes
                If TypeOf n Is XmlElement Then l.Add(n)
            Next
            Return l
        End Function

        ' Finds the element at a "\" path; creates the missing steps when bCreate is set.
        Private Function Find(sPath As String, bCreate As Boolean) As XmlElement
            Dim e As XmlElement = m_Element
            For Each sPart As String In sPath.Split("\"c)
                If sPart = "" Then Continue For
                Dim found As XmlElement = Nothing
                Dim l As List(Of XmlElement) = Children(e)
                If sPart.StartsWith("#") AndAlso IsNumeric(sPart.Substring(1)) Then
                    Dim n As Integer = CInt(sPart.Substring(1))
                    If n >= 1 AndAlso n <= l.Count Then found = l(n - 1)
                Else
                    found = l.Find(Function(c) SameName(c, sPart))
                End If
                If found Is Nothing Then
                    If Not bCreate Then Return Nothing
                    If e.ChildNodes.Count > 0 AndAlso Children(e).Count = 0 Then e.InnerText = ""
                    found = e.OwnerDocument.CreateElement(XmlConvert.EncodeLocalName(sPart))
                    e.AppendChild(found)
                End If
                e = found
            Next
            Return e
        End Function

        Private Shared Function ToText(v As Object) As String
            If v Is Nothing OrElse IsDBNull(v) Then Return ""
            If TypeOf v Is Date Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss")
            Return CStr(v)
        End Function

        Default Public Property Value(sName As String, Optional vDefault As Object = "") As Object
            Get
                Dim e As XmlElement = Find(sName, False)
                If e Is Nothing OrElse e.InnerText = "" Then Return vDefault
                Return e.InnerText
            End Get
            Set(v As Object)
                Dim e As XmlElement = Find(sName, True)
                e.InnerText = ToText(v)
            End Set
        End Property

        Public Function HasValue(sPath As String) As Boolean
            Dim e As XmlElement = Find(sPath, False)
            Return e IsNot Nothing AndAlso (e.InnerText <> "" OrElse Children(e).Count > 0)
        End Function

        Public Function HasSubPacket(sPath As String) As Boolean
            Return Find(sPath, False) IsNot Nothing
        End Function

        Public Property SubPacket(sPath As String, Optional bCreate As Boolean = False) As dbPacket
            Get
                Dim e As XmlElement = Find(sPath, bCreate)
                If e Is Nothing Then Return New dbPacket(NewElement("Packet"), True)
                Return New dbPacket(e, False)
            End Get
            Set(v As dbPacket)
                Dim e As XmlElement = Find(sPath, True)
                Dim n As XmlElement = e.OwnerDocument.CreateElement(e.Name)
                If v IsNot Nothing Then
                    For Each c As XmlNode In v.m_Element.ChildNodes
                        n.AppendChild(e.OwnerDocument.ImportNode(c, True))
                    Next
                End If
                e.ParentNode.ReplaceChild(n, e)
            End Set
        End Property

        Public ReadOnly Property SubPackets As List(Of dbPacket)
            Get
                Return Children(m_Element).ConvertAll(Function(c) New dbPacket(c, False))
            End Get
        End Property

        Public Function Clone(Optional sNewName As String = Nothing) As dbPacket
            Dim p As New dbPacket(CType(New XmlDocument().ImportNode(m_Element, True), XmlElement), m_Missing)
            p.m_Element.OwnerDocument.AppendChild(p.m_Element)
            p.m_Named = m_Named
            If Len(sNewName) > 0 Then p.Rename(sNewName)
            Return p
        End Function

        Public Sub Append(xChild As dbPacket)
            m_Element.AppendChild(m_Element.OwnerDocument.ImportNode(xChild.m_Element, True))
        End Sub

        ' The source overwrites; fields it lacks stay.
        Public Sub Merge(xFrom As dbPacket, Optional bFlag As Boolean = False)
            MergeElement(m_Element, xFrom.m_Element)
        End Sub

        Private Shared Sub MergeElement(eTo As XmlElement, eFrom As XmlElement)
            For Each c As XmlElement In Children(eFrom)
                Dim t As XmlElement = Children(eTo).Find(Function(x) x.LocalName = c.LocalName)
                If t Is Nothing Then
                    eTo.AppendChild(eTo.OwnerDocument.ImportNode(c, True))
                ElseIf Children(c).Count = 0 Then
                    t.InnerText = c.InnerText
                Else
                    MergeElement(t, c)
                End If
            Next
        End Sub

        Public Sub Remove(sName As String)
            Dim e As XmlElement = Find(sName, False)
            If e IsNot Nothing Then e.ParentNode.RemoveChild(e)
        End Sub

        Public Sub Rename(sNewName As String)
            Dim n As XmlElement = m_Element.OwnerDocument.CreateElement(XmlConvert.EncodeLocalName(sNewName))
            While m_Element.HasChildNodes
                n.AppendChild(m_Element.FirstChild)
            End While
            If m_Element.ParentNode IsNot Nothing Then m_Element.ParentNode.ReplaceChild(n, m_Element)
            m_Element = n
            m_Named = True
        End Sub

        Public Sub Sort(sField As String, bFlag As Boolean)
            Dim l As List(Of XmlElement) = Children(m_Element)
            Dim keys As List(Of String) = l.ConvertAll(Function(c) CStr(New dbPacket(c, False).Value(sField)))
            Dim order As List(Of Integer) = Enumerable.Range(0, l.Count).ToList()
            order.Sort(Function(a, b) If(String.Compare(keys(a), keys(b), StringComparison.CurrentCultureIgnoreCase) <> 0, String.Compare(keys(a), keys(b), StringComparison.CurrentCultureIgnoreCase), a.CompareTo(b)))
            For Each i As Integer In order
                m_Element.AppendChild(l(i))
            Next
        End Sub

        Public ReadOnly Property Valid As Boolean
            Get
                Return Not m_Missing AndAlso (m_Named OrElse m_Element.HasChildNodes)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Children(m_Element).Count
            End Get
        End Property

        Public ReadOnly Property Id As String
            Get
                Return Value("Id")
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                If m_Missing Then Return ""
                Return XmlConvert.DecodeName(m_Element.LocalName)
            End Get
        End Property

        Public Property ToStringName As String
            Get
                Return m_ToStringName
            End Get
            Set(v As String)
                m_ToStringName = v
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return Value(m_ToStringName)
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is dbPacket AndAlso CType(obj, dbPacket).OuterXml = OuterXml
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return OuterXml.GetHashCode()
        End Function

        Public ReadOnly Property OuterXml As String
            Get
                Return m_Element.OuterXml
            End Get
        End Property

        Public ReadOnly Property InnerXml As String
            Get
                Return m_Element.InnerXml
            End Get
        End Property

        Public ReadOnly Property InnerText As String
            Get
                Return m_Element.InnerText
            End Get
        End Property

        ' Get gives the element itself; set takes a copy of the given element.
        Public Property XmlElement(Optional sName As String = "") As XmlElement
            Get
                Return m_Element
            End Get
            Set(v As XmlElement)
                Dim n As XmlElement = m_Element.OwnerDocument.ImportNode(v, True)
                If m_Element.ParentNode IsNot Nothing Then m_Element.ParentNode.ReplaceChild(n, m_Element)
                m_Element = n
            End Set
        End Property
    End Class

    Public Class dbValues
        Inherits dbPacket

        Public Sub New()
            MyBase.New()
        End Sub

        Private Sub New(e As XmlElement)
            MyBase.New(e, False)
        End Sub

        Public Shared Widening Operator CType(e As XmlElement) As dbValues
            Return New dbValues(e)
        End Operator
    End Class

    Public Class dbFilter
        Inherits dbPacket

        Public Sub New(sField As String, vValue As Object)
            MyBase.New("Filter")
            Value(sField) = vValue
        End Sub
    End Class

    Public Class Connection
        Inherits dbPacket

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(p As dbPacket)
            MyBase.New()
            XmlElement = p.XmlElement
        End Sub

        Public Property HostId As String
            Get
                Return Value("HostId")
            End Get
            Set(v As String)
                Value("HostId") = v
            End Set
        End Property

        Public ReadOnly Property State As String
            Get
                Return Value("State")
            End Get
        End Property
    End Class

    Public Class dbResult
        Private m_Result As String
        Private m_ErrorCode As String = ""
        Private m_ErrorText As String = ""
        Private m_Packet As dbPacket

        ' vData is either an error code or the result's packet.
        Public Sub New(Optional sResult As String = "SUCCESS", Optional vData As Object = Nothing, Optional sErrorText As String = "")
            m_Result = sResult
            m_ErrorText = sErrorText
            If TypeOf vData Is dbPacket Then
                m_Packet = vData
            Else
                m_ErrorCode = CStr(vData)
                m_Packet = New dbPacket
            End If
        End Sub

        Public ReadOnly Property Packet As dbPacket
            Get
                Return m_Packet
            End Get
        End Property

        Public ReadOnly Property Success As Boolean
            Get
                Return UCase(m_Result) = "SUCCESS"
            End Get
        End Property

        Public ReadOnly Property Pending As Boolean
            Get
                Return UCase(m_Result) = "PENDING"
            End Get
        End Property

        Public ReadOnly Property ErrorCode As String
            Get
                Return If(m_ErrorCode = "", CStr(m_Packet.Value("ErrorCode")), m_ErrorCode)
            End Get
        End Property

        Public ReadOnly Property ErrorText As String
            Get
                Return If(m_ErrorText = "", CStr(m_Packet.Value("Description")), m_ErrorText)
            End Get
        End Property

        Public ReadOnly Property Entities As List(Of dbPacket)
            Get
                Return m_Packet.SubPacket("Entities").SubPackets
            End Get
        End Property

        Public ReadOnly Property FirstEntity As dbPacket
            Get
                Dim l As List(Of dbPacket) = Entities
                If l.Count = 0 Then Return New dbPacket
                Return l(0)
            End Get
        End Property

        Public ReadOnly Property Value(sName As String, Optional vDefault As Object = "") As Object
            Get
                Return m_Packet.Value(sName, vDefault)
            End Get
        End Property
    End Class

End Namespace
