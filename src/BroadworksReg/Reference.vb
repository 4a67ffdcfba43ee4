Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace BroadworksReg
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="LicensingServiceSoap", [Namespace]:="http://uc.pelmetra.com/broadsoftlicensing/")>  _
    Partial Public Class LicensingService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Proxy for the licensing lookup service. The callback field stays empty until the first
        ''' asynchronous call.
        ''' </summary>
        Private GetDetailsXmlOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while the credentials in use are the ones the constructor picked for a local
        ''' endpoint; the Url setter checks this before clearing them.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The branch on the endpoint decides whether the Url setter may later adjust credentials
        ''' on its own.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' The endpoint comes from application settings. The assignment goes through the
            ' shadowed Url setter below.
            Me.Url = Global.devEquipment.My.MySettings.Default.devEquipment_BroadworksReg_LicensingService
            ' For a local endpoint, such as one on localhost at port 8080, default credentials are
            ' switched on, and the flag stays False so that a later move to a remote URL can undo
            ' this.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local endpoint counts as explicitly set, so later Url changes never touch
                ' credentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' The test reads MyBase.Url, which still holds the old address, so it must run
                ' before the assignment below.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Going through MyBase leaves the flag False, so the reset stays possible
                    ' after further Url changes.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any explicit assignment, even of False, stops the Url setter from changing
                ' credentials afterwards.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event GetDetailsXmlCompleted As GetDetailsXmlCompletedEventHandler
        
        ''' <summary>
        ''' A blocking SOAP call in which serial and siteid are sent in that order as the wrapped
        ''' request parameters.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://uc.pelmetra.com/broadsoftlicensing/GetDetailsXml", RequestNamespace:="http://uc.pelmetra.com/broadsoftlicensing/", ResponseNamespace:="http://uc.pelmetra.com/broadsoftlicensing/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDetailsXml(ByVal serial As String, ByVal siteid As String) As System.Xml.XmlElement
            Dim results() As Object = Me.Invoke("GetDetailsXml", New Object() {serial, siteid})
            ' The first element of the returned array holds the response element.
            Return CType(results(0),System.Xml.XmlElement)
        End Function
        
        ''' <summary>
        ''' Passes no user state, so this call cannot be singled out later through CancelAsync.
        ''' </summary>
        Public Overloads Sub GetDetailsXmlAsync(ByVal serial As String, ByVal siteid As String)
            Me.GetDetailsXmlAsync(serial, siteid, Nothing)
        End Sub
        
        Public Overloads Sub GetDetailsXmlAsync(ByVal serial As String, ByVal siteid As String, ByVal userState As Object)
            If (Me.GetDetailsXmlOperationCompleted Is Nothing) Then
                ' The callback is created once and reused for every later asynchronous call.
                Me.GetDetailsXmlOperationCompleted = AddressOf Me.OnGetDetailsXmlOperationCompleted
            End If
            ' userState travels with the request to the completion callback and is the key that
            ' CancelAsync matches on.
            Me.InvokeAsync("GetDetailsXml", New Object() {serial, siteid}, Me.GetDetailsXmlOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Invoked once the asynchronous request finishes; arg carries the results, any error, the
        ''' cancel state and the caller's userState.
        ''' </summary>
        Private Sub OnGetDetailsXmlOperationCompleted(ByVal arg As Object)
            ' With no subscriber the result is dropped, including any error.
            If (Not (Me.GetDetailsXmlCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw results array is handed over without checks; reading Result in the
                ' handler converts its first item.
                RaiseEvent GetDetailsXmlCompleted(Me, New GetDetailsXmlCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending call whose userState matches the one given to GetDetailsXmlAsync.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' The signature subscribers to GetDetailsXmlCompleted must match.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
    Public Delegate Sub GetDetailsXmlCompletedEventHandler(ByVal sender As Object, ByVal e As GetDetailsXmlCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetDetailsXmlCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Stores the array from the asynchronous invocation; only its first item is ever read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend access means only code in this assembly, such as the completion callback above,
        ''' creates these arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Xml.XmlElement
            Get
                ' This throws if the call failed or was cancelled, so read Error and Cancelled
                ' first.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlElement)
            End Get
        End Property
    End Class
End Namespace
