' SOAP client for an activation web service with two operations, ActivateV3 and ConfirmV3, plus
' the message types they exchange. Each operation can be called synchronously, through a Begin/End
' pair, or through an Async method whose result arrives in a Completed event carrying a
' ServerActivationInfo or a string. Both operations send whatever AuthHeaderValue holds as a SOAP
' header. The endpoint comes from application settings, and the XML element names and namespaces
' come from the attributes on each member.
Option Strict Off
Option Explicit On

Imports Torrelio.QuestTool
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Global.Torrelio.Activation
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="QuestActivationServiceSoap", [Namespace]:="http://www.vendor.example/")>  _
    Public Class QuestActivationService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Backs AuthHeaderValue; the SoapHeaderAttribute on both operations names that property by
        ''' string, so renaming the property breaks the header mapping.
        ''' </summary>
        Private authHeaderValueField As AuthHeader
        
        ''' <summary>
        ''' Created on the first ActivateV3Async call and reused for every later call on this
        ''' instance.
        ''' </summary>
        Private ActivateV3OperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConfirmV3OperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The endpoint comes from the ActivationServiceUrl setting. To reach another server, set
        ''' Url after construction.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Read once at construction; the string is stored, so later changes to the setting do
            ' not reach an existing instance.
            Me.Url = My.Settings.ActivationServiceUrl
        End Sub
        
        Public Property AuthHeaderValue() As AuthHeader
            Get
                Return Me.authHeaderValueField
            End Get
            Set
                Me.authHeaderValueField = value
            End Set
        End Property
        
        Public Event ActivateV3Completed As ActivateV3CompletedEventHandler
        
        Public Event ConfirmV3Completed As ConfirmV3CompletedEventHandler
        
        ''' <summary>
        ''' Document/literal wrapped style: the request and response elements are named after the
        ''' operation in the given namespace, and the first argument is sent as the SOAP action.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/ActivateV3", RequestNamespace:="http://www.vendor.example/", ResponseNamespace:="http://www.vendor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActivateV3(ByVal oClient As ClientActivationInfo) As ServerActivationInfo
            ' Invoke finds this method's metadata by the name passed in, so the string must match
            ' the method's own name. It blocks until the reply arrives, throws SoapException on a
            ' server fault, and returns the single return value at index 0.
            Dim results() As Object = Me.Invoke("ActivateV3", New Object() {oClient})
            Return CType(results(0),ServerActivationInfo)
        End Function
        
        Public Function BeginActivateV3(ByVal oClient As ClientActivationInfo, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the call without blocking; the returned IAsyncResult must be passed to
            ' EndActivateV3 to get the result or the exception.
            Return Me.BeginInvoke("ActivateV3", New Object() {oClient}, callback, asyncState)
        End Function
        
        Public Function EndActivateV3(ByVal asyncResult As System.IAsyncResult) As ServerActivationInfo
            ' EndInvoke waits if the call has not finished and rethrows any failure from it.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ServerActivationInfo)
        End Function
        
        Public Overloads Sub ActivateV3Async(ByVal oClient As ClientActivationInfo)
            Me.ActivateV3Async(oClient, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once; when the reply comes, OnActivateV3OperationCompleted runs through the
        ''' synchronization context captured at this call, which in a Windows Forms application is
        ''' the UI thread. The base class tracks the pending call by userState, which CancelAsync
        ''' uses to find it.
        ''' </summary>
        Public Overloads Sub ActivateV3Async(ByVal oClient As ClientActivationInfo, ByVal userState As Object)
            If (Me.ActivateV3OperationCompleted Is Nothing) Then
                Me.ActivateV3OperationCompleted = AddressOf Me.OnActivateV3OperationCompleted
            End If
            Me.InvokeAsync("ActivateV3", New Object() {oClient}, Me.ActivateV3OperationCompleted, userState)
        End Sub
        
        Private Sub OnActivateV3OperationCompleted(ByVal arg As Object)
            ' ActivateV3CompletedEvent is the delegate field Visual Basic creates behind the
            ' ActivateV3Completed event; it is Nothing when no handler is attached, and the reply
            ' is then dropped.
            If (Not (Me.ActivateV3CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A failure or cancellation is not thrown here; it travels in the event args and
                ' surfaces when a handler reads Result.
                RaiseEvent ActivateV3Completed(Me, New ActivateV3CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/ConfirmV3", RequestNamespace:="http://www.vendor.example/", ResponseNamespace:="http://www.vendor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue")>  _
        Public Function ConfirmV3(ByVal oClient As ClientActivationInfo) As String
            ' Same pattern as ActivateV3, but the reply's single value is a plain string.
            Dim results() As Object = Me.Invoke("ConfirmV3", New Object() {oClient})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginConfirmV3(ByVal oClient As ClientActivationInfo, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ConfirmV3", New Object() {oClient}, callback, asyncState)
        End Function
        
        Public Function EndConfirmV3(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ConfirmV3Async(ByVal oClient As ClientActivationInfo)
            Me.ConfirmV3Async(oClient, Nothing)
        End Sub
        
        Public Overloads Sub ConfirmV3Async(ByVal oClient As ClientActivationInfo, ByVal userState As Object)
            ' Uses its own completion delegate, so ConfirmV3 replies raise only ConfirmV3Completed
            ' and never ActivateV3Completed.
            If (Me.ConfirmV3OperationCompleted Is Nothing) Then
                Me.ConfirmV3OperationCompleted = AddressOf Me.OnConfirmV3OperationCompleted
            End If
            Me.InvokeAsync("ConfirmV3", New Object() {oClient}, Me.ConfirmV3OperationCompleted, userState)
        End Sub
        
        Private Sub OnConfirmV3OperationCompleted(ByVal arg As Object)
            If (Not (Me.ConfirmV3CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConfirmV3Completed(Me, New ConfirmV3CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base method but only forwards to it: a pending Async call started with this
        ''' userState is cancelled, and its Completed handler sees Cancelled set.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
    End Class
    
    ''' <summary>
    ''' SOAP header sent with both operations; ClientID is its one named value, and AnyAttr collects
    ''' any extra XML attributes on the header element during deserialization so they are kept.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.vendor.example/", IsNullable:=false)>  _
    Public Class AuthHeader
        Inherits System.Web.Services.Protocols.SoapHeader
        
        Private clientIDField As String
        
        Private anyAttrField() As System.Xml.XmlAttribute
        
        Public Property ClientID() As String
            Get
                Return Me.clientIDField
            End Get
            Set
                Me.clientIDField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Reply of ActivateV3; every field, Datum included, is a plain string, so no parsing or
    ''' validation happens in this type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/")>  _
    Public Class ServerActivationInfo
        
        Private clientIDField As String
        
        Private userNameField As String
        
        Private statusField As String
        
        Private featuresField As String
        
        Private datumField As String
        
        Public Property ClientID() As String
            Get
                Return Me.clientIDField
            End Get
            Set
                Me.clientIDField = value
            End Set
        End Property
        
        Public Property UserName() As String
            Get
                Return Me.userNameField
            End Get
            Set
                Me.userNameField = value
            End Set
        End Property
        
        Public Property Status() As String
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
        
        Public Property Features() As String
            Get
                Return Me.featuresField
            End Get
            Set
                Me.featuresField = value
            End Set
        End Property
        
        Public Property Datum() As String
            Get
                Return Me.datumField
            End Get
            Set
                Me.datumField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Request body for both ActivateV3 and ConfirmV3; ErrorMessage is sent with the request like
    ''' the other fields.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/")>  _
    Public Class ClientActivationInfo
        
        Private toolNameField As String
        
        Private versionField As String
        
        Private companyNameField As String
        
        Private activationKeyField As String
        
        Private computerNameField As String
        
        Private errorMessageField As String
        
        Public Property ToolName() As String
            Get
                Return Me.toolNameField
            End Get
            Set
                Me.toolNameField = value
            End Set
        End Property
        
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property
        
        Public Property CompanyName() As String
            Get
                Return Me.companyNameField
            End Get
            Set
                Me.companyNameField = value
            End Set
        End Property
        
        Public Property ActivationKey() As String
            Get
                Return Me.activationKeyField
            End Get
            Set
                Me.activationKeyField = value
            End Set
        End Property
        
        Public Property ComputerName() As String
            Get
                Return Me.computerNameField
            End Get
            Set
                Me.computerNameField = value
            End Set
        End Property
        
        Public Property ErrorMessage() As String
            Get
                Return Me.errorMessageField
            End Get
            Set
                Me.errorMessageField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Event args for ActivateV3Completed, holding the raw result array from the finished call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ActivateV3CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ServerActivationInfo
            Get
                ' RaiseExceptionIfNecessary throws InvalidOperationException if the call was
                ' cancelled, or TargetInvocationException wrapping Error if it failed, so
                ' Cancelled and Error should be checked before Result is read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ServerActivationInfo)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ConfirmV3CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Same checks as ActivateV3CompletedEventArgs.Result, then returns the string
                ' reply from index 0.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
End Namespace
