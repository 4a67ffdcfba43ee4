' Wraps three registration operations of a remote SOAP service as a client proxy. Each operation
' can be called as a blocking call or as a call that returns at once and reports its outcome
' through an event. Blocking methods hand their arguments, in parameter order, to the inherited
' Invoke and cast the first returned element. Async methods pass the same array to InvokeAsync
' with a cached callback, which wraps the completion data in a typed event-args object and raises
' the matching event. The endpoint comes from application settings at construction, and the Url
' and UseDefaultCredentials properties share a flag that decides whether leaving a localhost
' endpoint switches default credentials off.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace GalnotecReg
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="GalnotecRegSoap", [Namespace]:="http://www.galnotec.com/GalnotecRegistrationService")>  _
    Partial Public Class GalnotecReg
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for RegisterUCAsync, created on first use and reused by every later
        ''' call on this instance.
        ''' </summary>
        Private RegisterUCOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for RegisterUC1Async, created on first use and reused afterwards.
        ''' </summary>
        Private RegisterUC1OperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for RegisterAsync, created on first use and reused afterwards.
        ''' </summary>
        Private RegisterOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the credential choice counts as deliberate, either set by the caller through
        ''' UseDefaultCredentials or fixed by the constructor for a non-local endpoint; only while
        ''' it is false may the Url setter switch default credentials off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' Assigns through the shadowing Url property below, so its setter check runs even
            ' during construction.
            Me.Url = Global.devEquipment.My.MySettings.Default.devEquipment_GalnotecReg_GalnotecReg
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowing setter, which sets the flag to true, so the flag
                ' must be reset on the next line; swapping the two lines would leave default
                ' credentials on when the endpoint later moves to a remote host.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local starting endpoint counts as an explicit choice, so later Url changes
                ' leave UseDefaultCredentials alone.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Credentials are cleared only when moving from a local URL to a non-local one
                ' while no explicit choice was made; for example, going from localhost port 8080
                ' to a remote host clears them, while going from localhost port 8080 to localhost
                ' port 9090 keeps them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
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
                ' Every assignment, even one that repeats the current value, marks the choice as
                ' explicit, so the Url setter stops adjusting it.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised once for each RegisterUCAsync call when it completes, fails or is cancelled;
        ''' reading Result on the event args throws in the last two cases.
        ''' </summary>
        Public Event RegisterUCCompleted As RegisterUCCompletedEventHandler
        
        Public Event RegisterUC1Completed As RegisterUC1CompletedEventHandler
        
        Public Event RegisterCompleted As RegisterCompletedEventHandler
        
        ''' <summary>
        ''' Sends the thirteen-argument request whose SOAP action and wrapper element end in
        ''' RegisterUC_Site; the reply array element RegisterUC_SiteResult comes back as a string
        ''' array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galnotec.com/GalnotecRegistrationService/RegisterUC_Site", RequestElementName:="RegisterUC_Site", RequestNamespace:="http://www.galnotec.com/GalnotecRegistrationService", ResponseElementName:="RegisterUC_SiteResponse", ResponseNamespace:="http://www.galnotec.com/GalnotecRegistrationService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegisterUC(ByVal serial As String, ByVal company As String, ByVal name As String, ByVal addr1 As String, ByVal addr2 As String, ByVal town As String, ByVal zip As String, ByVal country As String, ByVal tel As String, ByVal email As String, ByVal engineer As String, ByVal siteid As String, ByVal partnerid As String) As <System.Xml.Serialization.XmlArrayAttribute("RegisterUC_SiteResult")> String()
            ' Invoke finds the operation by this method's message name, and the array order must
            ' match the parameter order of the wire message; a SOAP fault from the service
            ' surfaces here as an exception.
            Dim results() As Object = Me.Invoke("RegisterUC", New Object() {serial, company, name, addr1, addr2, town, zip, country, tel, email, engineer, siteid, partnerid})
            ' Invoke puts the return value first in the results, ahead of any out values.
            Return CType(results(0),String())
        End Function
        
        Public Overloads Sub RegisterUCAsync(ByVal serial As String, ByVal company As String, ByVal name As String, ByVal addr1 As String, ByVal addr2 As String, ByVal town As String, ByVal zip As String, ByVal country As String, ByVal tel As String, ByVal email As String, ByVal engineer As String, ByVal siteid As String, ByVal partnerid As String)
            ' Passes Nothing as userState, so the completed event gets no key for telling this
            ' call apart from others.
            Me.RegisterUCAsync(serial, company, name, addr1, addr2, town, zip, country, tel, email, engineer, siteid, partnerid, Nothing)
        End Sub
        
        Public Overloads Sub RegisterUCAsync(ByVal serial As String, ByVal company As String, ByVal name As String, ByVal addr1 As String, ByVal addr2 As String, ByVal town As String, ByVal zip As String, ByVal country As String, ByVal tel As String, ByVal email As String, ByVal engineer As String, ByVal siteid As String, ByVal partnerid As String, ByVal userState As Object)
            ' Built lazily, so each instance allocates the delegate only once.
            If (Me.RegisterUCOperationCompleted Is Nothing) Then
                Me.RegisterUCOperationCompleted = AddressOf Me.OnRegisterUCOperationCompleted
            End If
            ' Returns at once; the base class sends the request and later calls the callback with
            ' InvokeCompletedEventArgs on the synchronization context that was current at this
            ' call.
            Me.InvokeAsync("RegisterUC", New Object() {serial, company, name, addr1, addr2, town, zip, country, tel, email, engineer, siteid, partnerid}, Me.RegisterUCOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegisterUCOperationCompleted(ByVal arg As Object)
            ' RegisterUCCompletedEvent is the hidden field behind the event and is Nothing when no
            ' handler is attached; in that case the outcome, including any error, is dropped
            ' silently.
            If (Not (Me.RegisterUCCompletedEvent) Is Nothing) Then
                ' The cast relies on the base class always handing InvokeCompletedEventArgs to
                ' this callback.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegisterUCCompleted(Me, New RegisterUCCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Second overload of RegisterUC, chosen when siteid and partnerid are not passed;
        ''' MessageName RegisterUC1 gives it a distinct name for Invoke, while on the wire it sends
        ''' the eleven-argument RegisterUC element.
        ''' </summary>
        <System.Web.Services.WebMethodAttribute(MessageName:="RegisterUC1"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galnotec.com/GalnotecRegistrationService/RegisterUC", RequestElementName:="RegisterUC", RequestNamespace:="http://www.galnotec.com/GalnotecRegistrationService", ResponseElementName:="RegisterUCResponse", ResponseNamespace:="http://www.galnotec.com/GalnotecRegistrationService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegisterUC(ByVal serial As String, ByVal company As String, ByVal name As String, ByVal addr1 As String, ByVal addr2 As String, ByVal town As String, ByVal zip As String, ByVal country As String, ByVal tel As String, ByVal email As String, ByVal engineer As String) As <System.Xml.Serialization.XmlArrayAttribute("RegisterUCResult")> String()
            ' Must name RegisterUC1 rather than RegisterUC, because that message name is what
            ' separates this overload from the thirteen-argument one.
            Dim results() As Object = Me.Invoke("RegisterUC1", New Object() {serial, company, name, addr1, addr2, town, zip, country, tel, email, engineer})
            Return CType(results(0),String())
        End Function
        
        Public Overloads Sub RegisterUC1Async(ByVal serial As String, ByVal company As String, ByVal name As String, ByVal addr1 As String, ByVal addr2 As String, ByVal town As String, ByVal zip As String, ByVal country As String, ByVal tel As String, ByVal email As String, ByVal engineer As String)
            ' Passes Nothing as userState, so the completed event cannot tell concurrent calls
            ' apart.
            Me.RegisterUC1Async(serial, company, name, addr1, addr2, town, zip, country, tel, email, engineer, Nothing)
        End Sub
        
        Public Overloads Sub RegisterUC1Async(ByVal serial As String, ByVal company As String, ByVal name As String, ByVal addr1 As String, ByVal addr2 As String, ByVal town As String, ByVal zip As String, ByVal country As String, ByVal tel As String, ByVal email As String, ByVal engineer As String, ByVal userState As Object)
            If (Me.RegisterUC1OperationCompleted Is Nothing) Then
                Me.RegisterUC1OperationCompleted = AddressOf Me.OnRegisterUC1OperationCompleted
            End If
            ' The operation name RegisterUC1 selects the eleven-argument overload; completion goes
            ' through the cached callback.
            Me.InvokeAsync("RegisterUC1", New Object() {serial, company, name, addr1, addr2, town, zip, country, tel, email, engineer}, Me.RegisterUC1OperationCompleted, userState)
        End Sub
        
        Private Sub OnRegisterUC1OperationCompleted(ByVal arg As Object)
            ' Does nothing when no handler is attached to RegisterUC1Completed.
            If (Not (Me.RegisterUC1CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegisterUC1Completed(Me, New RegisterUC1CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Register uses the default wrapper element names, derived from the method name, and
        ''' returns a single string rather than an array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galnotec.com/GalnotecRegistrationService/Register", RequestNamespace:="http://www.galnotec.com/GalnotecRegistrationService", ResponseNamespace:="http://www.galnotec.com/GalnotecRegistrationService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Register(ByVal serial As String, ByVal custName As String, ByVal custAddr1 As String, ByVal custAddr2 As String, ByVal custTown As String, ByVal custZip As String, ByVal custCountry As String, ByVal custEmail As String, ByVal custTel As String, ByVal custFax As String) As String
            Dim results() As Object = Me.Invoke("Register", New Object() {serial, custName, custAddr1, custAddr2, custTown, custZip, custCountry, custEmail, custTel, custFax})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub RegisterAsync(ByVal serial As String, ByVal custName As String, ByVal custAddr1 As String, ByVal custAddr2 As String, ByVal custTown As String, ByVal custZip As String, ByVal custCountry As String, ByVal custEmail As String, ByVal custTel As String, ByVal custFax As String)
            ' Passes Nothing as userState.
            Me.RegisterAsync(serial, custName, custAddr1, custAddr2, custTown, custZip, custCountry, custEmail, custTel, custFax, Nothing)
        End Sub
        
        Public Overloads Sub RegisterAsync(ByVal serial As String, ByVal custName As String, ByVal custAddr1 As String, ByVal custAddr2 As String, ByVal custTown As String, ByVal custZip As String, ByVal custCountry As String, ByVal custEmail As String, ByVal custTel As String, ByVal custFax As String, ByVal userState As Object)
            If (Me.RegisterOperationCompleted Is Nothing) Then
                Me.RegisterOperationCompleted = AddressOf Me.OnRegisterOperationCompleted
            End If
            ' Returns at once; the outcome arrives only through RegisterCompleted.
            Me.InvokeAsync("Register", New Object() {serial, custName, custAddr1, custAddr2, custTown, custZip, custCountry, custEmail, custTel, custFax}, Me.RegisterOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegisterOperationCompleted(ByVal arg As Object)
            ' Does nothing when no handler is attached to RegisterCompleted.
            If (Not (Me.RegisterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegisterCompleted(Me, New RegisterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending async call started with this same userState; its completed event
            ' then reports Cancelled, and reading Result throws.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' A missing URL counts as non-local, so the constructor and the Url setter treat
                ' it like a remote endpoint.
                Return false
            End If
            ' The Uri constructor throws for a relative or malformed string, so the settings value
            ' and any URL assigned later must be absolute.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Handler signature for RegisterUCCompleted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
    Public Delegate Sub RegisterUCCompletedEventHandler(ByVal sender As Object, ByVal e As RegisterUCCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class RegisterUCCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Results array from the completed call; element 0 holds the return value.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly, here the proxy's completion callback, creates
        ''' these.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String()
            Get
                ' Throws if the call failed, with the error wrapped in a
                ' TargetInvocationException, or if it was cancelled, as InvalidOperationException;
                ' handlers should check Error and Cancelled before reading Result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for RegisterUC1Completed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
    Public Delegate Sub RegisterUC1CompletedEventHandler(ByVal sender As Object, ByVal e As RegisterUC1CompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class RegisterUC1CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String()
            Get
                ' Throws on error or cancellation, so Error and Cancelled should be checked first.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for RegisterCompleted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
    Public Delegate Sub RegisterCompletedEventHandler(ByVal sender As Object, ByVal e As RegisterCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class RegisterCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws on error or cancellation; otherwise returns the single string reply.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace
