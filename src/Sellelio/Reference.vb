' Calls one SOAP operation that sends a subscriber phone number and password and gets back a
' SubscriberInformation record holding a license type, a SIP password and a subscriber id. The
' proxy offers this as a blocking call that returns the record, or as an async call whose record
' arrives in the Result of the processRequestCompleted event. The endpoint is read from
' application settings at construction. A flag shared by Url and UseDefaultCredentials lets moving
' away from a localhost endpoint turn default credentials off, unless the caller set them.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Sellelio
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="BasicHttpBinding_IClientAuthentication", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class ServiceProcess
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for processRequestAsync, created on first use and reused by every
        ''' later call on this instance.
        ''' </summary>
        Private processRequestOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the credential choice counts as deliberate; only while it is false may the Url
        ''' setter clear default credentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.Url = Global.devEquipment.My.MySettings.Default.devEquipment_Sellelio_ServiceProcess
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' The shadowing setter sets the flag to true, so the next line must reset it
                ' afterwards.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Clears default credentials only when moving from a local URL to a non-local one
                ' with no explicit choice; for example, from localhost port 8080 to a remote host.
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
                MyBase.UseDefaultCredentials = value
                ' Any assignment marks the choice as explicit, so Url changes stop adjusting it.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised once for each processRequestAsync call when it completes, fails or is cancelled.
        ''' </summary>
        Public Event processRequestCompleted As processRequestCompletedEventHandler
        
        ''' <summary>
        ''' With IsNullable set, a Nothing argument is sent as a nil element instead of being left
        ''' out, and a nil reply element comes back as Nothing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IClientAuthentication/processRequest", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function processRequest(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal subPhoneNumber As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal password As String) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> SubscriberInformation
            ' The argument order must match the wire message; a SOAP fault surfaces here as an
            ' exception.
            Dim results() As Object = Me.Invoke("processRequest", New Object() {subPhoneNumber, password})
            Return CType(results(0),SubscriberInformation)
        End Function
        
        Public Overloads Sub processRequestAsync(ByVal subPhoneNumber As String, ByVal password As String)
            ' Passes Nothing as userState, so the completed event cannot tell concurrent calls
            ' apart.
            Me.processRequestAsync(subPhoneNumber, password, Nothing)
        End Sub
        
        Public Overloads Sub processRequestAsync(ByVal subPhoneNumber As String, ByVal password As String, ByVal userState As Object)
            If (Me.processRequestOperationCompleted Is Nothing) Then
                Me.processRequestOperationCompleted = AddressOf Me.OnprocessRequestOperationCompleted
            End If
            ' Returns at once; the callback later runs on the synchronization context that was
            ' current at this call.
            Me.InvokeAsync("processRequest", New Object() {subPhoneNumber, password}, Me.processRequestOperationCompleted, userState)
        End Sub
        
        Private Sub OnprocessRequestOperationCompleted(ByVal arg As Object)
            ' Does nothing when no handler is attached, so the outcome, including any error, is
            ' then lost.
            If (Not (Me.processRequestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent processRequestCompleted(Me, New processRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending call started with this same userState; its event then reports
            ' Cancelled.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' True only for an absolute URL with host localhost, in any letter case, on port 1024 or
        ''' above; localhost on port 80 gives false.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Throws for a relative or malformed URL, so the configured endpoint must be absolute.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/")>  _
    Partial Public Class SubscriberInformation
        
        ''' <summary>
        ''' Holds the value exactly as deserialized from the reply; none of these fields is checked
        ''' or changed.
        ''' </summary>
        Private licenseTypeField As String
        
        Private sipPasswordField As String
        
        Private subscriberIdField As String
        
        ''' <summary>
        ''' IsNullable makes a Nothing value serialize as a nil element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property licenseType() As String
            Get
                Return Me.licenseTypeField
            End Get
            Set
                Me.licenseTypeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sipPassword() As String
            Get
                Return Me.sipPasswordField
            End Get
            Set
                Me.sipPasswordField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property subscriberId() As String
            Get
                Return Me.subscriberIdField
            End Get
            Set
                Me.subscriberIdField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub processRequestCompletedEventHandler(ByVal sender As Object, ByVal e As processRequestCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class processRequestCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 holds the deserialized SubscriberInformation.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As SubscriberInformation
            Get
                ' Throws if the call failed or was cancelled, so Error and Cancelled should be
                ' checked before reading Result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),SubscriberInformation)
            End Get
        End Property
    End Class
End Namespace
