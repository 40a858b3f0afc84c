Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' Client for the office's SOAP web service. Each service operation appears in four forms: a
''' blocking call, a Begin/End pair, an event-based Async call, and a private completion
''' handler. The binding name and namespace in the attribute must match the service description,
''' or the server will not recognise the messages. DebuggerStepThrough makes the debugger step
''' over these members unless a breakpoint is set inside one of them. DesignerCategory("code")
''' makes the IDE open the file as code rather than as a designer surface.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.3038"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="ndWsMelaSoap", [Namespace]:="http://tempuri.org/")>  _
Public Class ndWsMela
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' There is one completion delegate per operation. It stays Nothing until the first Async
    ''' call of that kind creates it, and later calls reuse it.
    ''' </summary>
    Private ndGetVersionOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' This field and the eleven delegate fields after it follow the same rule. Each is written
    ''' only by its own Async method and read only there, when it is handed to InvokeAsync.
    ''' </summary>
    Private ndGetFilesHashOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ndGetFileOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ndGetLstAziendeOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ndLockLstAziendeOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ndGetCreateTableScriptOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ndGetCreateViewsScriptOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ndGetTableDataOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ndNewIdOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ndStartUploadOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ndSendTableDataOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ndFinishUploadOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ndGetTableUsersOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' Only Url is set here. Timeouts, credentials and other transport settings keep the base class
    ''' defaults until a caller changes them on the instance.
    ''' </summary>
    Public Sub New()
        ' A Visual Basic constructor must call MyBase.New first, so the base protocol is ready
        ' before Url is assigned.
        MyBase.New
        ' This is only the default endpoint. Url is read when each call starts, so a caller
        ' may assign another address after construction and before invoking.
        Me.Url = "http://service.example:82/offline.asmx"
    End Sub
    
    ''' <summary>
    ''' Each of these thirteen events is raised only from its matching On...OperationCompleted
    ''' handler, so only calls started through an Async method reach them. The blocking and
    ''' Begin/End forms never raise any of them.
    ''' </summary>
    Public Event ndGetVersionCompleted As ndGetVersionCompletedEventHandler
    
    Public Event ndGetFilesHashCompleted As ndGetFilesHashCompletedEventHandler
    
    Public Event ndGetFileCompleted As ndGetFileCompletedEventHandler
    
    Public Event ndGetLstAziendeCompleted As ndGetLstAziendeCompletedEventHandler
    
    Public Event ndLockLstAziendeCompleted As ndLockLstAziendeCompletedEventHandler
    
    Public Event ndGetCreateTableScriptCompleted As ndGetCreateTableScriptCompletedEventHandler
    
    Public Event ndGetCreateViewsScriptCompleted As ndGetCreateViewsScriptCompletedEventHandler
    
    ''' <summary>
    ''' Like the other DataTable events, this one delivers a table rebuilt from the reply, so
    ''' handlers receive a fresh object rather than one they passed in.
    ''' </summary>
    Public Event ndGetTableDataCompleted As ndGetTableDataCompletedEventHandler
    
    Public Event ndNewIdCompleted As ndNewIdCompletedEventHandler
    
    ''' <summary>
    ''' The upload events complete independently. If a caller needs the Integer from ndStartUpload
    ''' before sending data, the next call should be started from this event's handler rather than
    ''' alongside it.
    ''' </summary>
    Public Event ndStartUploadCompleted As ndStartUploadCompletedEventHandler
    
    Public Event ndSendTableDataCompleted As ndSendTableDataCompletedEventHandler
    
    Public Event ndFinishUploadCompleted As ndFinishUploadCompletedEventHandler
    
    Public Event ndGetTableUsersCompleted As ndGetTableUsersCompletedEventHandler
    
    ''' <summary>
    ''' The action URI and the request and response namespaces must stay identical to the
    ''' service's. With Literal use and Wrapped style, each parameter travels as a child element
    ''' named after the Visual Basic parameter, so renaming par changes the wire format.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ndGetVersion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ndGetVersion(<System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal par() As Byte) As String
        ' Invoke looks up this method's metadata by the name string, so the string must equal
        ' the method's own name. The array holds the arguments in signature order. A server
        ' fault is thrown here as a SoapException, and a network failure as a WebException.
        Dim results() As Object = Me.Invoke("ndGetVersion", New Object() {par})
        ' results(0) holds the single return value. If it is Nothing, CType to String also
        ' gives Nothing, so callers must allow for that.
        Return CType(results(0),String)
    End Function
    
    ''' <summary>
    ''' callback runs on a worker thread and does not go through the captured synchronization
    ''' context. Unlike the Async form, it must marshal to the UI thread itself before touching
    ''' controls.
    ''' </summary>
    Public Function BeginndGetVersion(ByVal par() As Byte, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' The name string and argument order follow the same rule as the blocking call. The
        ' request runs in the background, and callback fires when it ends.
        Return Me.BeginInvoke("ndGetVersion", New Object() {par}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' If this is called before the callback has fired, it blocks until the reply arrives or the
    ''' request fails.
    ''' </summary>
    Public Function EndndGetVersion(ByVal asyncResult As System.IAsyncResult) As String
        ' asyncResult must come from BeginndGetVersion on this same proxy. Errors from the
        ' call are thrown here, not in Begin.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' The cast follows the same Nothing rule as the blocking form.
        Return CType(results(0),String)
    End Function
    
    ''' <summary>
    ''' Passing Nothing leaves e.UserState empty in the handler, so several concurrent calls made
    ''' through this overload cannot be told apart there.
    ''' </summary>
    Public Overloads Sub ndGetVersionAsync(ByVal par() As Byte)
        Me.ndGetVersionAsync(par, Nothing)
    End Sub
    
    Public Overloads Sub ndGetVersionAsync(ByVal par() As Byte, ByVal userState As Object)
        ' The delegate is created once and reused, so repeated calls do not allocate a new one
        ' each time.
        If (Me.ndGetVersionOperationCompleted Is Nothing) Then
            Me.ndGetVersionOperationCompleted = AddressOf Me.OnndGetVersionOperationCompleted
        End If
        ' InvokeAsync captures the current synchronization context. When started from a
        ' Windows Forms UI thread, the Completed event is raised back on that thread, so
        ' handlers may touch controls. A non-Nothing userState that a pending call on this
        ' proxy still holds is rejected, so concurrent calls need distinct states.
        Me.InvokeAsync("ndGetVersion", New Object() {par}, Me.ndGetVersionOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' This runs once per completed Async call, after the base class has posted it through the
    ''' captured context. It turns the generic outcome into the typed event for this operation.
    ''' </summary>
    Private Sub OnndGetVersionOperationCompleted(ByVal arg As Object)
        ' ndGetVersionCompletedEvent is the field Visual Basic keeps behind the event. It is
        ' Nothing when no handler is attached, and in that case the outcome, including any
        ' error, is discarded without notice.
        If (Not (Me.ndGetVersionCompletedEvent) Is Nothing) Then
            ' The base class passes InvokeCompletedEventArgs as arg, and the cast relies on that.
            ' Results, Error, Cancelled and UserState are passed on unchanged to the typed
            ' arguments.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Errors and cancellation arrive inside the event arguments rather than being
            ' thrown. Handlers must check Error and Cancelled before reading the result.
            RaiseEvent ndGetVersionCompleted(Me, New ndGetVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Both the parameter and the return value carry DataType base64Binary, so bytes travel as
    ''' base64 text in each direction. For example, 3 bytes become 4 characters, and 10 bytes become
    ''' 16 characters because the last partial group is padded.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ndGetFilesHash", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ndGetFilesHash(<System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal par() As Byte) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
        ' The reply's single element is decoded from base64 back into bytes before it reaches
        ' results(0).
        Dim results() As Object = Me.Invoke("ndGetFilesHash", New Object() {par})
        ' A Nothing reply stays Nothing through the cast rather than becoming an empty array, so
        ' callers should test for Nothing before reading Length.
        Return CType(results(0),Byte())
    End Function
    
    ''' <summary>
    ''' The arguments match the blocking call, followed by the callback and the asyncState that
    ''' comes back on the IAsyncResult.
    ''' </summary>
    Public Function BeginndGetFilesHash(ByVal par() As Byte, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("ndGetFilesHash", New Object() {par}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' This returns the decoded hash bytes, or rethrows the error that the request produced.
    ''' </summary>
    Public Function EndndGetFilesHash(ByVal asyncResult As System.IAsyncResult) As Byte()
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Byte())
    End Function
    
    ''' <summary>
    ''' This overload has no userState and forwards to the full form with Nothing.
    ''' </summary>
    Public Overloads Sub ndGetFilesHashAsync(ByVal par() As Byte)
        Me.ndGetFilesHashAsync(par, Nothing)
    End Sub
    
    ''' <summary>
    ''' The completion delegate is bound on first use and the request is then queued. Its outcome
    ''' reaches the caller only through ndGetFilesHashCompleted.
    ''' </summary>
    Public Overloads Sub ndGetFilesHashAsync(ByVal par() As Byte, ByVal userState As Object)
        If (Me.ndGetFilesHashOperationCompleted Is Nothing) Then
            Me.ndGetFilesHashOperationCompleted = AddressOf Me.OnndGetFilesHashOperationCompleted
        End If
        Me.InvokeAsync("ndGetFilesHash", New Object() {par}, Me.ndGetFilesHashOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' When no handler is attached to ndGetFilesHashCompleted, the hash bytes and any error are
    ''' dropped here.
    ''' </summary>
    Private Sub OnndGetFilesHashOperationCompleted(ByVal arg As Object)
        If (Not (Me.ndGetFilesHashCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Results holds one element, the decoded byte array, which the Result property later
            ' casts back.
            RaiseEvent ndGetFilesHashCompleted(Me, New ndGetFilesHashCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' nomefile has no DataType override, so it travels as ordinary string text, while par and the
    ''' returned bytes use base64.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ndGetFile", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ndGetFile(ByVal nomefile As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal par() As Byte) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
        ' The argument order must stay nomefile then par, matching the signature. nomefile
        ' travels as a plain string element.
        Dim results() As Object = Me.Invoke("ndGetFile", New Object() {nomefile, par})
        ' The whole file arrives in memory at once. Its base64 reply is about four characters for
        ' every three bytes, so 3 MB of file content is about 4 MB of text on the wire.
        Return CType(results(0),Byte())
    End Function
    
    ''' <summary>
    ''' nomefile and par come first. callback and asyncState follow, and BeginInvoke keeps those
    ''' apart from the request arguments.
    ''' </summary>
    Public Function BeginndGetFile(ByVal nomefile As String, ByVal par() As Byte, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("ndGetFile", New Object() {nomefile, par}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' This gives the same byte array the blocking ndGetFile would return, or throws its error.
    ''' </summary>
    Public Function EndndGetFile(ByVal asyncResult As System.IAsyncResult) As Byte()
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Byte())
    End Function
    
    Public Overloads Sub ndGetFileAsync(ByVal nomefile As String, ByVal par() As Byte)
        Me.ndGetFileAsync(nomefile, par, Nothing)
    End Sub
    
    ''' <summary>
    ''' Both request arguments go into the array in signature order before the delegate is handed
    ''' over.
    ''' </summary>
    Public Overloads Sub ndGetFileAsync(ByVal nomefile As String, ByVal par() As Byte, ByVal userState As Object)
        If (Me.ndGetFileOperationCompleted Is Nothing) Then
            Me.ndGetFileOperationCompleted = AddressOf Me.OnndGetFileOperationCompleted
        End If
        Me.InvokeAsync("ndGetFile", New Object() {nomefile, par}, Me.ndGetFileOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' The file bytes reach the caller only if a handler is attached to ndGetFileCompleted.
    ''' </summary>
    Private Sub OnndGetFileOperationCompleted(ByVal arg As Object)
        If (Not (Me.ndGetFileCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ndGetFileCompleted(Me, New ndGetFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' id_users is a Long, so it is written as a 64-bit integer element. A value beyond Integer
    ''' range, such as 3000000000, still travels intact.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ndGetLstAziende", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ndGetLstAziende(ByVal id_users As Long) As System.Data.DataTable
        ' The single argument is boxed into the array, and the serializer reads its Long type from
        ' the method signature.
        Dim results() As Object = Me.Invoke("ndGetLstAziende", New Object() {id_users})
        ' The DataTable is rebuilt from the XML of the reply, schema included, and is a new
        ' object on each call.
        Return CType(results(0),System.Data.DataTable)
    End Function
    
    ''' <summary>
    ''' The table becomes available only when EndndGetLstAziende is called with the IAsyncResult
    ''' returned here.
    ''' </summary>
    Public Function BeginndGetLstAziende(ByVal id_users As Long, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("ndGetLstAziende", New Object() {id_users}, callback, asyncState)
    End Function
    
    Public Function EndndGetLstAziende(ByVal asyncResult As System.IAsyncResult) As System.Data.DataTable
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' A Nothing reply gives a Nothing table. No empty table is created in its place.
        Return CType(results(0),System.Data.DataTable)
    End Function
    
    Public Overloads Sub ndGetLstAziendeAsync(ByVal id_users As Long)
        Me.ndGetLstAziendeAsync(id_users, Nothing)
    End Sub
    
    ''' <summary>
    ''' The id_users value is captured into the argument array at the moment of the call, so
    ''' changing the caller's variable afterwards does not affect the request.
    ''' </summary>
    Public Overloads Sub ndGetLstAziendeAsync(ByVal id_users As Long, ByVal userState As Object)
        If (Me.ndGetLstAziendeOperationCompleted Is Nothing) Then
            Me.ndGetLstAziendeOperationCompleted = AddressOf Me.OnndGetLstAziendeOperationCompleted
        End If
        Me.InvokeAsync("ndGetLstAziende", New Object() {id_users}, Me.ndGetLstAziendeOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' A handler on ndGetLstAziendeCompleted reads the table through e.Result, which throws if the
    ''' call failed or was cancelled.
    ''' </summary>
    Private Sub OnndGetLstAziendeOperationCompleted(ByVal arg As Object)
        If (Not (Me.ndGetLstAziendeCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ndGetLstAziendeCompleted(Me, New ndGetLstAziendeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' lstIdAziende is a Long array with no element attribute, so it is written as one lstIdAziende
    ''' element holding one child per item. For example, three ids produce three child elements, in
    ''' array order.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ndLockLstAziende", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ndLockLstAziende(ByVal id_users As Long, ByVal pcDownload As String, ByVal lstIdAziende() As Long) As String
        ' The three arguments are packed in signature order. id_users and lstIdAziende share the
        ' Long type, so swapping them would compile but would fail against the signature's element
        ' types.
        Dim results() As Object = Me.Invoke("ndLockLstAziende", New Object() {id_users, pcDownload, lstIdAziende})
        ' The returned String is passed through unchanged. Its content is defined by the
        ' service alone.
        Return CType(results(0),String)
    End Function
    
    ''' <summary>
    ''' As in the blocking form, the argument order is id_users, pcDownload, lstIdAziende.
    ''' </summary>
    Public Function BeginndLockLstAziende(ByVal id_users As Long, ByVal pcDownload As String, ByVal lstIdAziende() As Long, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("ndLockLstAziende", New Object() {id_users, pcDownload, lstIdAziende}, callback, asyncState)
    End Function
    
    Public Function EndndLockLstAziende(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    ''' <summary>
    ''' This overload forwards with a Nothing userState, so the call cannot be told apart in the
    ''' handler from other calls made through it.
    ''' </summary>
    Public Overloads Sub ndLockLstAziendeAsync(ByVal id_users As Long, ByVal pcDownload As String, ByVal lstIdAziende() As Long)
        Me.ndLockLstAziendeAsync(id_users, pcDownload, lstIdAziende, Nothing)
    End Sub
    
    ''' <summary>
    ''' The array reference in lstIdAziende is placed in the argument array as given. Changing its
    ''' items before the request is serialized could change what is sent.
    ''' </summary>
    Public Overloads Sub ndLockLstAziendeAsync(ByVal id_users As Long, ByVal pcDownload As String, ByVal lstIdAziende() As Long, ByVal userState As Object)
        If (Me.ndLockLstAziendeOperationCompleted Is Nothing) Then
            Me.ndLockLstAziendeOperationCompleted = AddressOf Me.OnndLockLstAziendeOperationCompleted
        End If
        Me.InvokeAsync("ndLockLstAziende", New Object() {id_users, pcDownload, lstIdAziende}, Me.ndLockLstAziendeOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' The lock reply string reaches the caller only through ndLockLstAziendeCompleted, and only if
    ''' a handler is attached.
    ''' </summary>
    Private Sub OnndLockLstAziendeOperationCompleted(ByVal arg As Object)
        If (Not (Me.ndLockLstAziendeCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ndLockLstAziendeCompleted(Me, New ndLockLstAziendeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' tableName is sent as a plain string. In the String() reply, each item comes back as its own
    ''' element and keeps the order the service sent.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ndGetCreateTableScript", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ndGetCreateTableScript(ByVal tableName As String) As String()
        ' The reply is a String array. A Nothing result passes through CType as Nothing rather
        ' than as an empty array.
        Dim results() As Object = Me.Invoke("ndGetCreateTableScript", New Object() {tableName})
        Return CType(results(0),String())
    End Function
    
    ''' <summary>
    ''' The only request argument is tableName. callback and asyncState are not sent to the service.
    ''' </summary>
    Public Function BeginndGetCreateTableScript(ByVal tableName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("ndGetCreateTableScript", New Object() {tableName}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' This rethrows the request's error here, or returns the array, which may be Nothing.
    ''' </summary>
    Public Function EndndGetCreateTableScript(ByVal asyncResult As System.IAsyncResult) As String()
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String())
    End Function
    
    Public Overloads Sub ndGetCreateTableScriptAsync(ByVal tableName As String)
        Me.ndGetCreateTableScriptAsync(tableName, Nothing)
    End Sub
    
    ''' <summary>
    ''' The delegate is reused across calls, so several pending calls share one handler and are told
    ''' apart only by userState.
    ''' </summary>
    Public Overloads Sub ndGetCreateTableScriptAsync(ByVal tableName As String, ByVal userState As Object)
        If (Me.ndGetCreateTableScriptOperationCompleted Is Nothing) Then
            Me.ndGetCreateTableScriptOperationCompleted = AddressOf Me.OnndGetCreateTableScriptOperationCompleted
        End If
        Me.InvokeAsync("ndGetCreateTableScript", New Object() {tableName}, Me.ndGetCreateTableScriptOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' With no handler attached, the returned script array is discarded.
    ''' </summary>
    Private Sub OnndGetCreateTableScriptOperationCompleted(ByVal arg As Object)
        If (Not (Me.ndGetCreateTableScriptCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ndGetCreateTableScriptCompleted(Me, New ndGetCreateTableScriptCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' The operation takes no request parameters, so the wrapper element goes out with no children.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ndGetCreateViewsScript", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ndGetCreateViewsScript() As String()
        ' New Object(-1) {} is an empty array, because an upper bound of -1 gives zero
        ' elements. This matches an operation that takes no parameters.
        Dim results() As Object = Me.Invoke("ndGetCreateViewsScript", New Object(-1) {})
        ' The same Nothing rule as ndGetCreateTableScript applies, so a missing reply gives
        ' Nothing rather than an empty array.
        Return CType(results(0),String())
    End Function
    
    ''' <summary>
    ''' This form takes only callback and asyncState, because the operation has no arguments.
    ''' </summary>
    Public Function BeginndGetCreateViewsScript(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("ndGetCreateViewsScript", New Object(-1) {}, callback, asyncState)
    End Function
    
    Public Function EndndGetCreateViewsScript(ByVal asyncResult As System.IAsyncResult) As String()
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String())
    End Function
    
    ''' <summary>
    ''' The parameterless overload passes Nothing as the userState.
    ''' </summary>
    Public Overloads Sub ndGetCreateViewsScriptAsync()
        Me.ndGetCreateViewsScriptAsync(Nothing)
    End Sub
    
    ''' <summary>
    ''' Only userState is supplied here, and it is not part of the request.
    ''' </summary>
    Public Overloads Sub ndGetCreateViewsScriptAsync(ByVal userState As Object)
        If (Me.ndGetCreateViewsScriptOperationCompleted Is Nothing) Then
            Me.ndGetCreateViewsScriptOperationCompleted = AddressOf Me.OnndGetCreateViewsScriptOperationCompleted
        End If
        Me.InvokeAsync("ndGetCreateViewsScript", New Object(-1) {}, Me.ndGetCreateViewsScriptOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' The typed event carries the script array in Results, to be read through e.Result.
    ''' </summary>
    Private Sub OnndGetCreateViewsScriptOperationCompleted(ByVal arg As Object)
        If (Not (Me.ndGetCreateViewsScriptCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ndGetCreateViewsScriptCompleted(Me, New ndGetCreateViewsScriptCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' query is sent as the text of its element. The serializer escapes characters such as &lt; and
    ''' &amp;, so the service receives the string unchanged.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ndGetTableData", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ndGetTableData(ByVal tableName As String, ByVal query As String) As System.Data.DataTable
        ' tableName and query are sent as two separate string elements, in this order.
        Dim results() As Object = Me.Invoke("ndGetTableData", New Object() {tableName, query})
        ' The rows come back in a new DataTable that carries its own schema. The table is not tied
        ' to any DataSet on this side.
        Return CType(results(0),System.Data.DataTable)
    End Function
    
    ''' <summary>
    ''' As in the blocking form, tableName comes before query. Swapping the two would compile, since
    ''' both are strings, but would send each value under the other's element.
    ''' </summary>
    Public Function BeginndGetTableData(ByVal tableName As String, ByVal query As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("ndGetTableData", New Object() {tableName, query}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' This throws the request's error here, or returns the table, which may be Nothing.
    ''' </summary>
    Public Function EndndGetTableData(ByVal asyncResult As System.IAsyncResult) As System.Data.DataTable
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),System.Data.DataTable)
    End Function
    
    Public Overloads Sub ndGetTableDataAsync(ByVal tableName As String, ByVal query As String)
        Me.ndGetTableDataAsync(tableName, query, Nothing)
    End Sub
    
    ''' <summary>
    ''' Both strings are placed into the argument array in signature order.
    ''' </summary>
    Public Overloads Sub ndGetTableDataAsync(ByVal tableName As String, ByVal query As String, ByVal userState As Object)
        If (Me.ndGetTableDataOperationCompleted Is Nothing) Then
            Me.ndGetTableDataOperationCompleted = AddressOf Me.OnndGetTableDataOperationCompleted
        End If
        Me.InvokeAsync("ndGetTableData", New Object() {tableName, query}, Me.ndGetTableDataOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' The table reaches the caller only through ndGetTableDataCompleted.
    ''' </summary>
    Private Sub OnndGetTableDataOperationCompleted(ByVal arg As Object)
        If (Not (Me.ndGetTableDataCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ndGetTableDataCompleted(Me, New ndGetTableDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Both range and the reply are 64-bit integer elements. How range affects the returned value
    ''' is decided by the service alone.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ndNewId", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ndNewId(ByVal range As Long) As Long
        ' range is a 64-bit value on the wire.
        Dim results() As Object = Me.Invoke("ndNewId", New Object() {range})
        ' If results(0) were Nothing, CType to Long would give 0 rather than throw. A 0 from
        ' this call therefore cannot be told apart from a missing value.
        Return CType(results(0),Long)
    End Function
    
    ''' <summary>
    ''' Only range is sent. callback and asyncState stay on this side.
    ''' </summary>
    Public Function BeginndNewId(ByVal range As Long, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("ndNewId", New Object() {range}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' The same 0-for-missing rule as the blocking form applies here.
    ''' </summary>
    Public Function EndndNewId(ByVal asyncResult As System.IAsyncResult) As Long
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Long)
    End Function
    
    Public Overloads Sub ndNewIdAsync(ByVal range As Long)
        Me.ndNewIdAsync(range, Nothing)
    End Sub
    
    ''' <summary>
    ''' The range value is boxed into the argument array when the call is queued.
    ''' </summary>
    Public Overloads Sub ndNewIdAsync(ByVal range As Long, ByVal userState As Object)
        If (Me.ndNewIdOperationCompleted Is Nothing) Then
            Me.ndNewIdOperationCompleted = AddressOf Me.OnndNewIdOperationCompleted
        End If
        Me.InvokeAsync("ndNewId", New Object() {range}, Me.ndNewIdOperationCompleted, userState)
    End Sub
    
    Private Sub OnndNewIdOperationCompleted(ByVal arg As Object)
        If (Not (Me.ndNewIdCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' e.Result later casts Results(0) to Long, with the same 0-for-Nothing outcome.
            RaiseEvent ndNewIdCompleted(Me, New ndNewIdCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' The reply is a 32-bit integer element. The same value is what ndSendTableData and
    ''' ndFinishUpload take as uploadCod.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ndStartUpload", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ndStartUpload() As Integer
        ' This operation has no parameters, hence the empty argument array.
        Dim results() As Object = Me.Invoke("ndStartUpload", New Object(-1) {})
        ' CType of Nothing to Integer gives 0, so a missing value reads as an upload code of 0.
        Return CType(results(0),Integer)
    End Function
    
    ''' <summary>
    ''' There are no request arguments, only callback and asyncState.
    ''' </summary>
    Public Function BeginndStartUpload(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("ndStartUpload", New Object(-1) {}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' This throws the request's error here, or returns the Integer code, which is 0 when the reply
    ''' has no value.
    ''' </summary>
    Public Function EndndStartUpload(ByVal asyncResult As System.IAsyncResult) As Integer
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Integer)
    End Function
    
    Public Overloads Sub ndStartUploadAsync()
        Me.ndStartUploadAsync(Nothing)
    End Sub
    
    ''' <summary>
    ''' The empty argument array matches the parameterless operation.
    ''' </summary>
    Public Overloads Sub ndStartUploadAsync(ByVal userState As Object)
        If (Me.ndStartUploadOperationCompleted Is Nothing) Then
            Me.ndStartUploadOperationCompleted = AddressOf Me.OnndStartUploadOperationCompleted
        End If
        Me.InvokeAsync("ndStartUpload", New Object(-1) {}, Me.ndStartUploadOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Handlers must read the code from e.Result before starting the data calls that need it.
    ''' </summary>
    Private Sub OnndStartUploadOperationCompleted(ByVal arg As Object)
        If (Not (Me.ndStartUploadCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ndStartUploadCompleted(Me, New ndStartUploadCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' dt is written as its schema followed by its rows. DataTable serialization needs a TableName,
    ''' so a table without a name makes the call fail before anything is sent.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ndSendTableData", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ndSendTableData(ByVal uploadCod As Integer, ByVal dbName As String, ByVal tableName As String, ByVal dt As System.Data.DataTable) As Boolean
        ' The order is uploadCod, dbName, tableName, dt, as in the signature. The same order
        ' is repeated in the Begin and Async forms.
        Dim results() As Object = Me.Invoke("ndSendTableData", New Object() {uploadCod, dbName, tableName, dt})
        ' A missing value becomes False through CType, which looks the same as a False answer
        ' from the service.
        Return CType(results(0),Boolean)
    End Function
    
    ''' <summary>
    ''' Four request arguments are followed by callback and asyncState. The data table travels
    ''' inside the same single request.
    ''' </summary>
    Public Function BeginndSendTableData(ByVal uploadCod As Integer, ByVal dbName As String, ByVal tableName As String, ByVal dt As System.Data.DataTable, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("ndSendTableData", New Object() {uploadCod, dbName, tableName, dt}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' False here may mean a False answer or a missing value, as in the blocking form.
    ''' </summary>
    Public Function EndndSendTableData(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function
    
    Public Overloads Sub ndSendTableDataAsync(ByVal uploadCod As Integer, ByVal dbName As String, ByVal tableName As String, ByVal dt As System.Data.DataTable)
        Me.ndSendTableDataAsync(uploadCod, dbName, tableName, dt, Nothing)
    End Sub
    
    ''' <summary>
    ''' The DataTable reference is placed in the argument array as given. Rows changed before
    ''' serialization happens could alter what is sent.
    ''' </summary>
    Public Overloads Sub ndSendTableDataAsync(ByVal uploadCod As Integer, ByVal dbName As String, ByVal tableName As String, ByVal dt As System.Data.DataTable, ByVal userState As Object)
        If (Me.ndSendTableDataOperationCompleted Is Nothing) Then
            Me.ndSendTableDataOperationCompleted = AddressOf Me.OnndSendTableDataOperationCompleted
        End If
        Me.InvokeAsync("ndSendTableData", New Object() {uploadCod, dbName, tableName, dt}, Me.ndSendTableDataOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' The Boolean outcome reaches the caller only when a handler is attached to
    ''' ndSendTableDataCompleted.
    ''' </summary>
    Private Sub OnndSendTableDataOperationCompleted(ByVal arg As Object)
        If (Not (Me.ndSendTableDataCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ndSendTableDataCompleted(Me, New ndSendTableDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ndFinishUpload", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ndFinishUpload(ByVal uploadCod As Integer) As Boolean
        ' uploadCod ties this call to the session opened by ndStartUpload and filled by
        ' ndSendTableData.
        Dim results() As Object = Me.Invoke("ndFinishUpload", New Object() {uploadCod})
        ' As with ndSendTableData, False here may mean either a False answer or a missing
        ' value.
        Return CType(results(0),Boolean)
    End Function
    
    ''' <summary>
    ''' Only uploadCod is sent. callback and asyncState remain local.
    ''' </summary>
    Public Function BeginndFinishUpload(ByVal uploadCod As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("ndFinishUpload", New Object() {uploadCod}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' This throws the request's error here, or returns the Boolean, which is False when the reply
    ''' has no value.
    ''' </summary>
    Public Function EndndFinishUpload(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function
    
    Public Overloads Sub ndFinishUploadAsync(ByVal uploadCod As Integer)
        Me.ndFinishUploadAsync(uploadCod, Nothing)
    End Sub
    
    ''' <summary>
    ''' The upload code is boxed into the argument array when the call is queued.
    ''' </summary>
    Public Overloads Sub ndFinishUploadAsync(ByVal uploadCod As Integer, ByVal userState As Object)
        If (Me.ndFinishUploadOperationCompleted Is Nothing) Then
            Me.ndFinishUploadOperationCompleted = AddressOf Me.OnndFinishUploadOperationCompleted
        End If
        Me.InvokeAsync("ndFinishUpload", New Object() {uploadCod}, Me.ndFinishUploadOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' e.Result later applies the same False-for-Nothing cast.
    ''' </summary>
    Private Sub OnndFinishUploadOperationCompleted(ByVal arg As Object)
        If (Not (Me.ndFinishUploadCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ndFinishUploadCompleted(Me, New ndFinishUploadCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' The request has no arguments, and the reply carries a whole table.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ndGetTableUsers", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ndGetTableUsers() As System.Data.DataTable
        ' The user table comes back as a DataTable built from the reply, schema included.
        Dim results() As Object = Me.Invoke("ndGetTableUsers", New Object(-1) {})
        ' A missing reply gives Nothing rather than an empty table.
        Return CType(results(0),System.Data.DataTable)
    End Function
    
    ''' <summary>
    ''' There are no request arguments, only callback and asyncState.
    ''' </summary>
    Public Function BeginndGetTableUsers(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("ndGetTableUsers", New Object(-1) {}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' This throws the request's error here, or returns the table, which may be Nothing.
    ''' </summary>
    Public Function EndndGetTableUsers(ByVal asyncResult As System.IAsyncResult) As System.Data.DataTable
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),System.Data.DataTable)
    End Function
    
    Public Overloads Sub ndGetTableUsersAsync()
        Me.ndGetTableUsersAsync(Nothing)
    End Sub
    
    ''' <summary>
    ''' The empty argument array matches the parameterless operation.
    ''' </summary>
    Public Overloads Sub ndGetTableUsersAsync(ByVal userState As Object)
        If (Me.ndGetTableUsersOperationCompleted Is Nothing) Then
            Me.ndGetTableUsersOperationCompleted = AddressOf Me.OnndGetTableUsersOperationCompleted
        End If
        Me.InvokeAsync("ndGetTableUsers", New Object(-1) {}, Me.ndGetTableUsersOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' The user table reaches the caller only through ndGetTableUsersCompleted.
    ''' </summary>
    Private Sub OnndGetTableUsersOperationCompleted(ByVal arg As Object)
        If (Not (Me.ndGetTableUsersCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ndGetTableUsersCompleted(Me, New ndGetTableUsersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' CancelAsync is Protected in the base class, and Shadows redeclares it Public so callers
    ''' can cancel. It affects only the pending Async call started with the same userState,
    ''' whose Completed event then reports Cancelled. Blocking calls and Begin/End calls are not
    ''' cancelled by it.
    ''' </summary>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        ' The base implementation looks up the pending Async call by userState and stops its
        ' request.
        MyBase.CancelAsync(userState)
    End Sub
End Class

''' <summary>
''' The handler signature for ndGetVersionCompleted. sender is the proxy instance that ran the call,
''' since the raising code passes Me.
''' </summary>
Public Delegate Sub ndGetVersionCompletedEventHandler(ByVal sender As Object, ByVal e As ndGetVersionCompletedEventArgs)

''' <summary>
''' Carries a finished ndGetVersion call to handlers. Error, Cancelled and UserState come from the
''' base class, and the reply comes through Result.
''' </summary>
Public Class ndGetVersionCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' This holds the Results array from the base class's outcome. Only element 0 is ever read.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Friend limits creation to this assembly, so outside callers receive these arguments only
    ''' from the proxy.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        ' The array is kept as received and is read only when Result is accessed.
        Me.results = results
    End Sub
    
    ''' <summary>
    ''' The reply is read through this property, and only after the error and cancellation check.
    ''' </summary>
    Public ReadOnly Property Result() As String
        Get
            ' If Error is set, this throws a TargetInvocationException whose InnerException is the
            ' original error. If the call was cancelled, it throws an InvalidOperationException.
            ' Either way, results is never touched.
            Me.RaiseExceptionIfNecessary
            ' The cast gives Nothing when the reply had no value.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' The handler signature for ndGetFilesHashCompleted. sender is the proxy that ran the call.
''' </summary>
Public Delegate Sub ndGetFilesHashCompletedEventHandler(ByVal sender As Object, ByVal e As ndGetFilesHashCompletedEventArgs)

''' <summary>
''' Carries a finished ndGetFilesHash call. The hash bytes sit in the single results element.
''' </summary>
Public Class ndGetFilesHashCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    ''' <summary>
    ''' The decoded bytes are returned as is, or Nothing, not an empty array, when the reply had no
    ''' value.
    ''' </summary>
    Public ReadOnly Property Result() As Byte()
        Get
            ' A failed or cancelled call throws here instead of returning bytes.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

''' <summary>
''' The handler signature for ndGetFileCompleted.
''' </summary>
Public Delegate Sub ndGetFileCompletedEventHandler(ByVal sender As Object, ByVal e As ndGetFileCompletedEventArgs)

''' <summary>
''' Carries a finished ndGetFile call with the downloaded bytes.
''' </summary>
Public Class ndGetFileCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    ''' <summary>
    ''' The property throws for a failed or cancelled download before the bytes are read.
    ''' </summary>
    Public ReadOnly Property Result() As Byte()
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

''' <summary>
''' The handler signature for ndGetLstAziendeCompleted.
''' </summary>
Public Delegate Sub ndGetLstAziendeCompletedEventHandler(ByVal sender As Object, ByVal e As ndGetLstAziendeCompletedEventArgs)

''' <summary>
''' Carries a finished ndGetLstAziende call. The table is reached through Result.
''' </summary>
Public Class ndGetLstAziendeCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As System.Data.DataTable
        Get
            Me.RaiseExceptionIfNecessary
            ' A DataTable cast from Nothing stays Nothing, so handlers should test it before
            ' reading Rows.
            Return CType(Me.results(0),System.Data.DataTable)
        End Get
    End Property
End Class

''' <summary>
''' The handler signature for ndLockLstAziendeCompleted.
''' </summary>
Public Delegate Sub ndLockLstAziendeCompletedEventHandler(ByVal sender As Object, ByVal e As ndLockLstAziendeCompletedEventArgs)

''' <summary>
''' Carries a finished ndLockLstAziende call with the service's reply string.
''' </summary>
Public Class ndLockLstAziendeCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    ''' <summary>
    ''' The string is returned unchanged after the error and cancellation check.
    ''' </summary>
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' The handler signature for ndGetCreateTableScriptCompleted.
''' </summary>
Public Delegate Sub ndGetCreateTableScriptCompletedEventHandler(ByVal sender As Object, ByVal e As ndGetCreateTableScriptCompletedEventArgs)

''' <summary>
''' Carries a finished ndGetCreateTableScript call with its String array.
''' </summary>
Public Class ndGetCreateTableScriptCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String()
        Get
            Me.RaiseExceptionIfNecessary
            ' A missing reply gives Nothing rather than an empty array.
            Return CType(Me.results(0),String())
        End Get
    End Property
End Class

''' <summary>
''' The handler signature for ndGetCreateViewsScriptCompleted.
''' </summary>
Public Delegate Sub ndGetCreateViewsScriptCompletedEventHandler(ByVal sender As Object, ByVal e As ndGetCreateViewsScriptCompletedEventArgs)

''' <summary>
''' Carries a finished ndGetCreateViewsScript call. Its Result has the same shape as the table
''' script's.
''' </summary>
Public Class ndGetCreateViewsScriptCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    ''' <summary>
    ''' The String array is returned after the check, and may be Nothing.
    ''' </summary>
    Public ReadOnly Property Result() As String()
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String())
        End Get
    End Property
End Class

''' <summary>
''' The handler signature for ndGetTableDataCompleted.
''' </summary>
Public Delegate Sub ndGetTableDataCompletedEventHandler(ByVal sender As Object, ByVal e As ndGetTableDataCompletedEventArgs)

''' <summary>
''' Carries a finished ndGetTableData call with the rebuilt table.
''' </summary>
Public Class ndGetTableDataCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    ''' <summary>
    ''' The table is returned after the check, and may be Nothing.
    ''' </summary>
    Public ReadOnly Property Result() As System.Data.DataTable
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),System.Data.DataTable)
        End Get
    End Property
End Class

''' <summary>
''' The handler signature for ndNewIdCompleted.
''' </summary>
Public Delegate Sub ndNewIdCompletedEventHandler(ByVal sender As Object, ByVal e As ndNewIdCompletedEventArgs)

''' <summary>
''' Carries a finished ndNewId call with its 64-bit value.
''' </summary>
Public Class ndNewIdCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Long
        Get
            Me.RaiseExceptionIfNecessary
            ' CType of Nothing to Long gives 0, so a handler cannot tell a missing reply from a 0
            ' reply.
            Return CType(Me.results(0),Long)
        End Get
    End Property
End Class

''' <summary>
''' The handler signature for ndStartUploadCompleted.
''' </summary>
Public Delegate Sub ndStartUploadCompletedEventHandler(ByVal sender As Object, ByVal e As ndStartUploadCompletedEventArgs)

''' <summary>
''' Carries a finished ndStartUpload call with the Integer code used by the later upload calls.
''' </summary>
Public Class ndStartUploadCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            ' A missing reply becomes 0 here, the same as in the blocking form.
            Return CType(Me.results(0),Integer)
        End Get
    End Property
End Class

''' <summary>
''' The handler signature for ndSendTableDataCompleted.
''' </summary>
Public Delegate Sub ndSendTableDataCompletedEventHandler(ByVal sender As Object, ByVal e As ndSendTableDataCompletedEventArgs)

''' <summary>
''' Carries a finished ndSendTableData call with its Boolean reply.
''' </summary>
Public Class ndSendTableDataCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' CType of Nothing to Boolean gives False, so a missing reply looks like a False
            ' answer.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

''' <summary>
''' The handler signature for ndFinishUploadCompleted.
''' </summary>
Public Delegate Sub ndFinishUploadCompletedEventHandler(ByVal sender As Object, ByVal e As ndFinishUploadCompletedEventArgs)

''' <summary>
''' Carries a finished ndFinishUpload call with its Boolean reply.
''' </summary>
Public Class ndFinishUploadCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    ''' <summary>
    ''' The same False-for-Nothing rule applies, after the error and cancellation check.
    ''' </summary>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

''' <summary>
''' The handler signature for ndGetTableUsersCompleted.
''' </summary>
Public Delegate Sub ndGetTableUsersCompletedEventHandler(ByVal sender As Object, ByVal e As ndGetTableUsersCompletedEventArgs)

''' <summary>
''' Carries a finished ndGetTableUsers call with the user table.
''' </summary>
Public Class ndGetTableUsersCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As System.Data.DataTable
        Get
            Me.RaiseExceptionIfNecessary
            ' The table is returned as rebuilt from the reply, or Nothing when the reply had no
            ' value.
            Return CType(Me.results(0),System.Data.DataTable)
        End Get
    End Property
End Class
