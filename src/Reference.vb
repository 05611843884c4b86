' Calls a SOAP service over HTTP and maps its XML messages to plain classes. A caller fills a
' request object and passes it to one of four operations on DorsarioAdapterService. The base
' SoapHttpClientProtocol then serializes the request as a wrapped, literal document element, posts
' it to Url, and reads the response element back into a typed object. In all four operations, the
' blocking, Begin/End and Async forms send the same one-element argument array under the same
' method name string. The Async forms each keep one lazily created callback field and turn the
' base class's completion into that operation's Completed event, while the remaining classes are
' only public fields whose attributes fix element names, nesting and date formats on the wire.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' Client proxy for the four SOAP operations at the dorsarioAdapterPortBinding endpoint. Each
''' operation comes in three forms: a blocking call, a Begin/End pair, and an Async method that
''' raises a Completed event. A blocking call made on the Windows Forms UI thread freezes the
''' form until the server answers. The XmlInclude entries let XmlSerializer write and read the
''' listed types wherever a base type is declared.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="dorsarioAdapterPortBinding", [Namespace]:="http://service.dorsario.example/"),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(baseRequestType)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(baseResponseType)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(basicFileListType))>  _
Public Class DorsarioAdapterService
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Holds the delegate that InvokeAsync calls when a getVehicleDataAsync request ends. It stays
    ''' Nothing until the first such call, which binds it to OngetVehicleDataOperationCompleted, so
    ''' later calls reuse that delegate instead of allocating a new one.
    ''' </summary>
    Private getVehicleDataOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' Completion callback for updateDorsarioDataAsync, created on first use like the one above.
    ''' </summary>
    Private updateDorsarioDataOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' Same lazily filled pattern for activateApplicationAsync: Nothing until the first call, then
    ''' bound to OnactivateApplicationOperationCompleted for the life of this proxy instance.
    ''' </summary>
    Private activateApplicationOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' Completion callback for downloadDorsarioDataAsync, created on first use like the one above.
    ''' </summary>
    Private downloadDorsarioDataOperationCompleted As System.Threading.SendOrPostCallback
    
    '''<remarks/>
    Public Sub New()
        ' Visual Basic requires the base constructor call to be the first statement, so Url below
        ' is only assigned after SoapHttpClientProtocol has set up its defaults.
        MyBase.New
        ' Every operation posts to this fixed address on port 80. To reach another server, assign
        ' Url on the instance after construction and before a call, since each request reads the
        ' value current at that moment.
        Me.Url = "http://dorsario-server.example:80/dorsario/services/DorsarioServiceAdapter"
    End Sub
    
    '''<remarks/>
    Public Event getVehicleDataCompleted As getVehicleDataCompletedEventHandler
    
    '''<remarks/>
    Public Event updateDorsarioDataCompleted As updateDorsarioDataCompletedEventHandler
    
    '''<remarks/>
    Public Event activateApplicationCompleted As activateApplicationCompletedEventHandler
    
    '''<remarks/>
    Public Event downloadDorsarioDataCompleted As downloadDorsarioDataCompletedEventHandler
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://service.dorsario.example/getVehicleData", RequestNamespace:="http://service.dorsario.example/", ResponseNamespace:="http://service.dorsario.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function getVehicleData(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal getVehicleDataRequest As getVehicleDataRequestType) As <System.Xml.Serialization.XmlElementAttribute("getVehicleDataResponse", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> getVehicleDataResponseType
        ' Invoke finds this method by the name string to read its SoapDocumentMethod settings, so
        ' the string has to stay equal to the method name. The request is wrapped in a
        ' getVehicleData element. A SOAP fault from the server surfaces here as a SoapException,
        ' and a transport failure as a WebException.
        Dim results() As Object = Me.Invoke("getVehicleData", New Object() {getVehicleDataRequest})
        ' The result array holds the return value first, followed by any out parameters. This
        ' operation has none, so index 0 is the whole deserialized getVehicleDataResponse element.
        Return CType(results(0),getVehicleDataResponseType)
    End Function
    
    '''<remarks/>
    Public Function BegingetVehicleData(ByVal getVehicleDataRequest As getVehicleDataRequestType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Returns at once without waiting for the reply. The callback is invoked when the request
        ' finishes, asyncState comes back through IAsyncResult.AsyncState, and any error is held
        ' until EndgetVehicleData is called.
        Return Me.BeginInvoke("getVehicleData", New Object() {getVehicleDataRequest}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndgetVehicleData(ByVal asyncResult As System.IAsyncResult) As getVehicleDataResponseType
        ' EndInvoke waits if the request is still running and rethrows any fault or transport
        ' error captured during the call. It must receive the IAsyncResult returned by
        ' BegingetVehicleData on this same proxy.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' Uses the same cast as the blocking form, so both paths yield the same kind of object for
        ' the same reply.
        Return CType(results(0),getVehicleDataResponseType)
    End Function
    
    '''<remarks/>
    Public Overloads Sub getVehicleDataAsync(ByVal getVehicleDataRequest As getVehicleDataRequestType)
        ' Forwards Nothing as userState, so the Completed event carries no state that could tell
        ' overlapping calls apart, and CancelAsync cannot single out this call by a state of its
        ' own.
        Me.getVehicleDataAsync(getVehicleDataRequest, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub getVehicleDataAsync(ByVal getVehicleDataRequest As getVehicleDataRequestType, ByVal userState As Object)
        ' Creating the delegate only once keeps a single callback instance shared by every
        ' getVehicleDataAsync call on this proxy.
        If (Me.getVehicleDataOperationCompleted Is Nothing) Then
            Me.getVehicleDataOperationCompleted = AddressOf Me.OngetVehicleDataOperationCompleted
        End If
        ' InvokeAsync returns immediately and captures the caller's synchronization context. The
        ' callback in the field therefore runs back on that context, for example the Windows Forms
        ' UI thread that started the call, where handlers may touch controls.
        Me.InvokeAsync("getVehicleData", New Object() {getVehicleDataRequest}, Me.getVehicleDataOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Receives the base class's completion data typed as Object, because SendOrPostCallback takes
    ''' a single Object argument.
    ''' </summary>
    Private Sub OngetVehicleDataOperationCompleted(ByVal arg As Object)
        ' getVehicleDataCompletedEvent is the hidden delegate field behind the Public Event. When
        ' nobody has subscribed it is Nothing, and the reply, including any error, is dropped
        ' without notice.
        If (Not (Me.getVehicleDataCompletedEvent) Is Nothing) Then
            ' For calls started by getVehicleDataAsync the base class passes an
            ' InvokeCompletedEventArgs here, which this cast relies on.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Results, Error, Cancelled and UserState are passed on unchanged. After a failure or
            ' cancellation, Error or Cancelled is set, so handlers need to check them before
            ' reading a result.
            RaiseEvent getVehicleDataCompleted(Me, New getVehicleDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://service.dorsario.example/updateDorsarioData", RequestNamespace:="http://service.dorsario.example/", ResponseNamespace:="http://service.dorsario.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function updateDorsarioData(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal updateDorsarioDataRequest As updateDorsarioDataRequestType) As <System.Xml.Serialization.XmlElementAttribute("updateDorsarioDataResponse", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> updateDorsarioDataResponseType
        ' Follows the same flow as getVehicleData under the updateDorsarioData method string. The
        ' request's lastUpdate element is left out entirely while lastUpdateSpecified is False.
        Dim results() As Object = Me.Invoke("updateDorsarioData", New Object() {updateDorsarioDataRequest})
        ' Index 0 is the updateDorsarioDataResponse element. Its fileList array stays Nothing when
        ' the reply contains no fileList elements.
        Return CType(results(0),updateDorsarioDataResponseType)
    End Function
    
    '''<remarks/>
    Public Function BeginupdateDorsarioData(ByVal updateDorsarioDataRequest As updateDorsarioDataRequestType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' This starts the call. The IAsyncResult must be passed to EndupdateDorsarioData to obtain
        ' the outcome.
        Return Me.BeginInvoke("updateDorsarioData", New Object() {updateDorsarioDataRequest}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndupdateDorsarioData(ByVal asyncResult As System.IAsyncResult) As updateDorsarioDataResponseType
        ' Rethrows any error raised during the update call. The IAsyncResult has to come from
        ' BeginupdateDorsarioData on this proxy.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' Same cast as updateDorsarioData, applied to the first result.
        Return CType(results(0),updateDorsarioDataResponseType)
    End Function
    
    '''<remarks/>
    Public Overloads Sub updateDorsarioDataAsync(ByVal updateDorsarioDataRequest As updateDorsarioDataRequestType)
        ' Passes Nothing as userState, like the single-argument forms of the other three
        ' operations.
        Me.updateDorsarioDataAsync(updateDorsarioDataRequest, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub updateDorsarioDataAsync(ByVal updateDorsarioDataRequest As updateDorsarioDataRequestType, ByVal userState As Object)
        ' One-time binding of the completion delegate, as for the other operations; later calls
        ' skip straight to InvokeAsync.
        If (Me.updateDorsarioDataOperationCompleted Is Nothing) Then
            Me.updateDorsarioDataOperationCompleted = AddressOf Me.OnupdateDorsarioDataOperationCompleted
        End If
        ' Hands the shared delegate and the caller's userState to the base class, which posts the
        ' outcome back to the calling thread's context.
        Me.InvokeAsync("updateDorsarioData", New Object() {updateDorsarioDataRequest}, Me.updateDorsarioDataOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' This runs once per updateDorsarioDataAsync call, including failed and cancelled ones.
    ''' </summary>
    Private Sub OnupdateDorsarioDataOperationCompleted(ByVal arg As Object)
        ' The event args are skipped when no handler is attached to updateDorsarioDataCompleted.
        If (Not (Me.updateDorsarioDataCompletedEvent) Is Nothing) Then
            ' arg comes from InvokeAsync, so it carries the results, error, cancel flag and user
            ' state of this one update call.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Handlers receive this proxy as sender. The returned file list is only meaningful
            ' when Error is Nothing and Cancelled is False.
            RaiseEvent updateDorsarioDataCompleted(Me, New updateDorsarioDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://service.dorsario.example/activateApplication", RequestNamespace:="http://service.dorsario.example/", ResponseNamespace:="http://service.dorsario.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function activateApplication(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal activateApplicationRequest As activateApplicationRequestType) As <System.Xml.Serialization.XmlElementAttribute("activateApplicationResponse", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> activateApplicationResponseType
        ' Unlike the other three operations, this request type and its response type do not
        ' inherit baseRequestType or baseResponseType; the call path is otherwise the same.
        Dim results() As Object = Me.Invoke("activateApplication", New Object() {activateApplicationRequest})
        ' Index 0 is the activateApplicationResponse element with its responseStatus, datCustomer
        ' and clientInstallationData parts.
        Return CType(results(0),activateApplicationResponseType)
    End Function
    
    '''<remarks/>
    Public Function BeginactivateApplication(ByVal activateApplicationRequest As activateApplicationRequestType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Starts activateApplication without blocking. The outcome is only available by passing
        ' the returned IAsyncResult to EndactivateApplication.
        Return Me.BeginInvoke("activateApplication", New Object() {activateApplicationRequest}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndactivateApplication(ByVal asyncResult As System.IAsyncResult) As activateApplicationResponseType
        ' Waits for completion if needed and rethrows any error from the activation call.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' Same cast as the blocking activateApplication.
        Return CType(results(0),activateApplicationResponseType)
    End Function
    
    '''<remarks/>
    Public Overloads Sub activateApplicationAsync(ByVal activateApplicationRequest As activateApplicationRequestType)
        ' Forwards Nothing as userState, so the event cannot tell this call apart from other
        ' pending ones.
        Me.activateApplicationAsync(activateApplicationRequest, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub activateApplicationAsync(ByVal activateApplicationRequest As activateApplicationRequestType, ByVal userState As Object)
        ' Binds the completion delegate on first use only; every later activateApplicationAsync
        ' call shares it.
        If (Me.activateApplicationOperationCompleted Is Nothing) Then
            Me.activateApplicationOperationCompleted = AddressOf Me.OnactivateApplicationOperationCompleted
        End If
        ' Returns immediately; the result is delivered later through activateApplicationCompleted
        ' on the caller's context.
        Me.InvokeAsync("activateApplication", New Object() {activateApplicationRequest}, Me.activateApplicationOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Runs once per finished activateApplicationAsync call, whether it succeeded, failed or was
    ''' cancelled.
    ''' </summary>
    Private Sub OnactivateApplicationOperationCompleted(ByVal arg As Object)
        ' Without a subscriber the event args are never built and the activation result is
        ' discarded.
        If (Not (Me.activateApplicationCompletedEvent) Is Nothing) Then
            ' The cast relies on InvokeAsync always handing over an InvokeCompletedEventArgs.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Error and Cancelled must be checked by handlers before they use the activation
            ' result.
            RaiseEvent activateApplicationCompleted(Me, New activateApplicationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://service.dorsario.example/downloadDorsarioData", RequestNamespace:="http://service.dorsario.example/", ResponseNamespace:="http://service.dorsario.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function downloadDorsarioData(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal downloadDorsarioDataRequest As downloadDorsarioDataRequestType) As <System.Xml.Serialization.XmlElementAttribute("downloadDorsarioDataResponse", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> downloadDorsarioDataResponseType
        ' The reply's fileContent arrives as base64 text and is decoded into a byte array, so the
        ' whole file is held in memory before this call returns.
        Dim results() As Object = Me.Invoke("downloadDorsarioData", New Object() {downloadDorsarioDataRequest})
        ' Index 0 is the downloadDorsarioDataResponse element holding the status and the decoded
        ' bytes.
        Return CType(results(0),downloadDorsarioDataResponseType)
    End Function
    
    '''<remarks/>
    Public Function BegindownloadDorsarioData(ByVal downloadDorsarioDataRequest As downloadDorsarioDataRequestType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' This starts the download request without blocking. The IAsyncResult must be passed
        ' to EnddownloadDorsarioData.
        Return Me.BeginInvoke("downloadDorsarioData", New Object() {downloadDorsarioDataRequest}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EnddownloadDorsarioData(ByVal asyncResult As System.IAsyncResult) As downloadDorsarioDataResponseType
        ' Rethrows any error from the download; it expects the IAsyncResult returned by
        ' BegindownloadDorsarioData.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' Same cast as the blocking downloadDorsarioData.
        Return CType(results(0),downloadDorsarioDataResponseType)
    End Function
    
    '''<remarks/>
    Public Overloads Sub downloadDorsarioDataAsync(ByVal downloadDorsarioDataRequest As downloadDorsarioDataRequestType)
        ' Forwards Nothing as userState, matching the other single-argument Async forms.
        Me.downloadDorsarioDataAsync(downloadDorsarioDataRequest, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub downloadDorsarioDataAsync(ByVal downloadDorsarioDataRequest As downloadDorsarioDataRequestType, ByVal userState As Object)
        ' Binds the delegate once; all later downloadDorsarioDataAsync calls reuse it.
        If (Me.downloadDorsarioDataOperationCompleted Is Nothing) Then
            Me.downloadDorsarioDataOperationCompleted = AddressOf Me.OndownloadDorsarioDataOperationCompleted
        End If
        ' Starts the download and returns at once; the bytes reach the caller only through
        ' downloadDorsarioDataCompleted.
        Me.InvokeAsync("downloadDorsarioData", New Object() {downloadDorsarioDataRequest}, Me.downloadDorsarioDataOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' This runs once per downloadDorsarioDataAsync call, including failed and cancelled ones.
    ''' </summary>
    Private Sub OndownloadDorsarioDataOperationCompleted(ByVal arg As Object)
        ' The event args are skipped when no handler is attached to downloadDorsarioDataCompleted.
        If (Not (Me.downloadDorsarioDataCompletedEvent) Is Nothing) Then
            ' arg always comes from InvokeAsync for this operation, which is what the cast depends
            ' on.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The file is fully buffered before this event is raised, and handlers should read it
            ' only when Error is Nothing and Cancelled is False.
            RaiseEvent downloadDorsarioDataCompleted(Me, New downloadDorsarioDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        ' The base CancelAsync is protected, and this Shadows redeclaration makes it public. It
        ' cancels the pending Async call started with the same userState object, whose Completed
        ' event still fires, with Cancelled set. Calls started through the single-argument
        ' overloads were given Nothing as state.
        MyBase.CancelAsync(userState)
    End Sub
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class getVehicleDataRequestType
    Inherits baseRequestType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public clientData As registeredClientDataType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public vehicleKey As vehicleKeyType
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class registeredClientDataType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public datCustomerNumber As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public clientNumber As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public clientIdentificationKey As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public userData As userDataType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public clientIsoLangCode As String
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class userDataType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public logonId As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public ipAddress As String
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class activateApplicationResponseType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public responseStatus As responseStatusType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public datCustomer As datCustomerType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public clientInstallationData As clientInstallationDataType
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class responseStatusType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public status As statusType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("statusDetail", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
    Public statusDetail() As statusType
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class statusType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public severityCode As Short
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public severityCodeSpecified As Boolean
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public severityText As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public messageCode As Integer
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public messageCodeSpecified As Boolean
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTextAttribute()>  _
    Public Value As String
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class datCustomerType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public datCustomerNumber As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
     System.ComponentModel.DefaultValueAttribute("")>  _
    Public externalCustomerNumber As String = ""
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
     System.ComponentModel.DefaultValueAttribute("")>  _
    Public salutation As String = ""
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
     System.ComponentModel.DefaultValueAttribute("")>  _
    Public name_1 As String = ""
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
     System.ComponentModel.DefaultValueAttribute("")>  _
    Public name_2 As String = ""
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
     System.ComponentModel.DefaultValueAttribute("")>  _
    Public name_3 As String = ""
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
     System.ComponentModel.DefaultValueAttribute("")>  _
    Public streetName As String = ""
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
     System.ComponentModel.DefaultValueAttribute("")>  _
    Public streetNumber As String = ""
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
     System.ComponentModel.DefaultValueAttribute("")>  _
    Public postalCode As String = ""
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
     System.ComponentModel.DefaultValueAttribute("")>  _
    Public city As String = ""
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
     System.ComponentModel.DefaultValueAttribute("")>  _
    Public country As String = ""
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
     System.ComponentModel.DefaultValueAttribute("")>  _
    Public phoneNumber As String = ""
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
     System.ComponentModel.DefaultValueAttribute("")>  _
    Public email As String = ""
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
     System.ComponentModel.DefaultValueAttribute("")>  _
    Public fax As String = ""
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
    Public lastUpdate As Date
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public lastUpdateSpecified As Boolean
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public serverDateTime As Date
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public serverDateTimeSpecified As Boolean
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
    Public validFrom As Date
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public validFromSpecified As Boolean
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
    Public validUntil As Date
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public validUntilSpecified As Boolean
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("clientInstallation", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
    Public clientInstallation() As clientInstallationDataType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("rdbright", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
    Public rdbright() As customerRightType
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class clientInstallationDataType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public clientNumber As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
    Public validFrom As Date
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
    Public validUntil As Date
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public validUntilSpecified As Boolean
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class vehicleAndRescueSheetDataType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public fza As keyValueType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public hst As keyValueType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public ht As keyValueType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
     System.Xml.Serialization.XmlArrayItemAttribute("ut", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public utList() As keyValueType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public motorAv As keyValueType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public karosserieAv As keyValueType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public sonstigeAv1 As keyValueType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public sonstigeAv2 As keyValueType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public rescueSheetID As String
End Class

''' <summary>
''' An XML base type with no fields. getVehicleDataRequestType, updateDorsarioDataRequestType and
''' downloadDorsarioDataRequestType derive from it; activateApplicationRequestType does not.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class baseRequestType
    
End Class

''' <summary>
''' An empty base for updateDorsarioDataResponseType and downloadDorsarioDataResponseType. The
''' getVehicleData and activateApplication responses stand alone.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class baseResponseType
    
End Class

''' <summary>
''' vehicleData and vinData are repeated elements written directly into the response without a
''' wrapper, and each stays Nothing when the reply has none. On each statusType inside
''' responseStatus, severityCode and messageCode are only meaningful when the reader set their
''' Specified flag.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class getVehicleDataResponseType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public responseStatus As responseStatusType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("vehicleData", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public vehicleData() As vehicleDataType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("vinData", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public vinData() As vinDataType
End Class

''' <summary>
''' fuelCategory and the two dates have no Specified flag, so an absent element reads as the type's
''' default value. DataType date keeps only the day part of each date. The field kbaKeyType shares
''' its name with its type, and endtDate is spelled as its element.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class vehicleDataType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public fuelCategory As Integer
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public fuelName As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public fuelType As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
    Public startDate As Date
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
    Public endtDate As Date
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public kbaKeyType As kbaKeyType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public vin As String
End Class

''' <summary>
''' vehicleColour is a repeated string element without a wrapper, so a vehicle may report several or
''' none; datECode is a single element.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class vinDataType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public datECode As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("vehicleColour", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public vehicleColour() As String
End Class

''' <summary>
''' Used in two places, as kbaKeyType in vehicleDataType replies and as hsnTsn in vehicleKeyType
''' requests, so a change to these element names affects both directions.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class kbaKeyType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public hsn As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public tsn As String
End Class

''' <summary>
''' Carried as the licence element of vehicleKeyType; each string field is omitted from the XML when
''' it is Nothing.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class licenceType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public countryCode As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public licenceNumber As String
End Class

''' <summary>
''' Wraps one vin string, so vehicleKeyType sends it as a vin element nested inside another vin
''' element.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class vinType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public vin As String
End Class

''' <summary>
''' Object fields left Nothing are not written. startDate and endDate have no Specified flag, so
''' both always go out as date-only values, using the default Date value when unset.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class vehicleKeyType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public licence As licenceType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public hsnTsn As kbaKeyType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public vin As vinType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
    Public startDate As Date
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
    Public endDate As Date
End Class

''' <summary>
''' Element type of the repeated rdbright list in datCustomerType. rightid and both date-only fields
''' have no Specified flag, so they are always serialized.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class customerRightType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public rightid As Integer
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
    Public validfrom As Date
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
    Public validuntil As Date
End Class

''' <summary>
''' A key and value string pair, used for each single field of vehicleAndRescueSheetDataType and for
''' the ut items inside its utList wrapper.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class keyValueType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public key As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public value As String
End Class

''' <summary>
''' Sent directly as the activateApplication request element. It shares datCustomerNumber,
''' clientIsoLangCode, clientIdentificationKey and userData with registeredClientDataType, adds
''' clientActivationKey and has no clientNumber.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class activateApplicationRequestType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public clientActivationKey As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public datCustomerNumber As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public clientIsoLangCode As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public clientIdentificationKey As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public userData As userDataType
End Class

''' <summary>
''' Without lastUpdateSpecified the server lists every file (full update); with it, only the
''' files changed since lastUpdate (delta update).
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class updateDorsarioDataRequestType
    Inherits baseRequestType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public clientData As registeredClientDataType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public lastUpdate As Date
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public lastUpdateSpecified As Boolean
End Class

''' <summary>
''' fileList holds one basicFileListType per listed file, repeated directly in the response. It is
''' Nothing when no fileList element is present, so callers need to check for Nothing before
''' looping.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class updateDorsarioDataResponseType
    Inherits baseResponseType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public responseStatus As responseStatusType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("fileList", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public fileList() As basicFileListType
End Class

''' <summary>
''' One file the client has to fetch: fileType is "database", "pdf" or "image", md5 the
''' lower-case hex MD5 of the content.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class basicFileListType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public fileType As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public fileName As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public fileSize As Long
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public md5 As String
End Class

''' <summary>
''' fileType and fileName use the same names as in basicFileListType, so values from an entry in an
''' update reply's fileList can be copied straight into this request.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class downloadDorsarioDataRequestType
    Inherits baseRequestType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public clientData As registeredClientDataType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public fileType As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public fileName As String
End Class

''' <summary>
''' fileContent is declared base64Binary, so the serializer turns the text into raw bytes on read,
''' and a reply without the element leaves the field Nothing.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class downloadDorsarioDataResponseType
    Inherits baseResponseType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public responseStatus As responseStatusType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary")>  _
    Public fileContent() As Byte
End Class
