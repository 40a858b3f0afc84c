Option Strict On
Option Explicit On



''' <summary>
''' Message-contract wrapper: the SOAP body is the single Body member below, not this class
''' itself.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public Class ndGetFilesHashRequest
    
    ''' <summary>
    ''' Because the contract is unwrapped, this member's Name and Namespace set the outer SOAP
    ''' body element, which the service reads as the operation name. Renaming either breaks the
    ''' match with the service, even if the class name stays the same.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Name:="ndGetFilesHash", Namespace:="http://tempuri.org/", Order:=0)>  _
    Public Body As update.ndWebServiceUpdate.ndGetFilesHashRequestBody
    
    ''' <summary>
    ''' Leaves Body as Nothing. A caller that starts here must assign an ndGetFilesHashRequestBody
    ''' before passing the request to ndGetFilesHash, as the client's convenience overload does.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Stores the given body reference without copying it. Changes made to that body object before
    ''' the call is sent still reach the message.
    ''' </summary>
    Public Sub New(ByVal Body As update.ndWebServiceUpdate.ndGetFilesHashRequestBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class

''' <summary>
''' The data contract namespace must match the service's namespace for the members to be read. A
''' different namespace causes the service to ignore the members rather than reject them.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
Public Class ndGetFilesHashRequestBody
    
    ''' <summary>
    ''' Order sets the sequence of child elements on the wire: software first, then par.
    ''' Reordering or renumbering these members changes the XML the service receives.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
    Public software As String
    
    ''' <summary>
    ''' With EmitDefaultValue false, a par of Nothing is left out of the message entirely. An
    ''' empty array is still sent, as an empty element.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
    Public par() As Byte
    
    ''' <summary>
    ''' Both members stay Nothing and EmitDefaultValue is false, so a body built this way serializes
    ''' as an empty ndGetFilesHash element with neither software nor par inside.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Both values are stored as given. par is the caller's own array, so changing its bytes after
    ''' construction but before sending changes what goes over the wire.
    ''' </summary>
    Public Sub New(ByVal software As String, ByVal par() As Byte)
        MyBase.New
        Me.software = software
        Me.par = par
    End Sub
End Class

''' <summary>
''' Reply wrapper for ndGetFilesHash. It is unwrapped like its request, so the reply's single body
''' element maps onto Body.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public Class ndGetFilesHashResponse
    
    ''' <summary>
    ''' The reply's outer body element must carry this name and namespace for its content to be read
    ''' into Body. The name ends in Response, which keeps it distinct from the request's element.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Name:="ndGetFilesHashResponse", Namespace:="http://tempuri.org/", Order:=0)>  _
    Public Body As update.ndWebServiceUpdate.ndGetFilesHashResponseBody
    
    ''' <summary>
    ''' Leaves Body as Nothing, so code reading Body from an instance made this way must check for
    ''' Nothing first.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Wraps an existing response body and keeps the reference rather than a copy.
    ''' </summary>
    Public Sub New(ByVal Body As update.ndWebServiceUpdate.ndGetFilesHashResponseBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class

''' <summary>
''' Holds the byte array that the convenience overload ndGetFilesHash hands back to its caller
''' unchanged.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
Public Class ndGetFilesHashResponseBody
    
    ''' <summary>
    ''' If the service leaves this element out, the field stays Nothing. Callers of
    ''' ndGetFilesHash must therefore handle a Nothing result as well as an empty array.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
    Public ndGetFilesHashResult() As Byte
    
    ''' <summary>
    ''' ndGetFilesHashResult starts as Nothing, which is also what a caller sees when the reply
    ''' omits the element.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Stores the result array as given, without copying it.
    ''' </summary>
    Public Sub New(ByVal ndGetFilesHashResult() As Byte)
        MyBase.New
        Me.ndGetFilesHashResult = ndGetFilesHashResult
    End Sub
End Class

''' <summary>
''' Request wrapper for downloading a single named file of a software product.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public Class ndGetFileRequest
    
    ''' <summary>
    ''' The outer element is named ndGetFile. The service tells this operation apart from
    ''' ndGetFilesHash by this name and by the Action header, not by the wrapper class.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Name:="ndGetFile", Namespace:="http://tempuri.org/", Order:=0)>  _
    Public Body As update.ndWebServiceUpdate.ndGetFileRequestBody
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal Body As update.ndWebServiceUpdate.ndGetFileRequestBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class

''' <summary>
''' Request body for ndGetFile. Unlike the other request bodies in this file, it carries nomefile in
''' addition to software and par.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
Public Class ndGetFileRequestBody
    
    ''' <summary>
    ''' The order is software, nomefile, par, numbered 0 to 2. Inserting a member means
    ''' renumbering the rest, and the service must expect the same sequence.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
    Public software As String
    
    ''' <summary>
    ''' Because EmitDefaultValue is false, a nomefile of Nothing is left out of the message. An
    ''' empty string is not a default value, so it is still sent as an empty element.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
    Public nomefile As String
    
    ''' <summary>
    ''' Order 2 puts par last, after nomefile. For example, with software "a", nomefile Nothing and
    ''' a two-byte par, only software and then par are sent.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
    Public par() As Byte
    
    ''' <summary>
    ''' Both strings and par start as Nothing, so nothing is emitted for any of them until they are
    ''' set.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' The parameter order matches the wire order: software, nomefile, par. Both strings have the
    ''' same type, so swapping them at a call site still compiles but sends each value in the wrong
    ''' element.
    ''' </summary>
    Public Sub New(ByVal software As String, ByVal nomefile As String, ByVal par() As Byte)
        MyBase.New
        Me.software = software
        Me.nomefile = nomefile
        Me.par = par
    End Sub
End Class

''' <summary>
''' Reply wrapper for ndGetFile. Its Body carries the requested file's bytes.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public Class ndGetFileResponse
    
    ''' <summary>
    ''' This is the outer element name the ndGetFile reply must use for Body to be filled.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Name:="ndGetFileResponse", Namespace:="http://tempuri.org/", Order:=0)>  _
    Public Body As update.ndWebServiceUpdate.ndGetFileResponseBody
    
    ''' <summary>
    ''' Body stays Nothing until it is assigned.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Keeps the given body reference rather than a copy.
    ''' </summary>
    Public Sub New(ByVal Body As update.ndWebServiceUpdate.ndGetFileResponseBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class

''' <summary>
''' Body of the ndGetFile reply, holding one byte array.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
Public Class ndGetFileResponseBody
    
    ''' <summary>
    ''' Holds the file's bytes. The value is Nothing when the reply leaves the element out, and an
    ''' empty array when the element is present but empty, so check for Nothing before reading
    ''' Length.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
    Public ndGetFileResult() As Byte
    
    ''' <summary>
    ''' ndGetFileResult starts as Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Stores the byte array as given.
    ''' </summary>
    Public Sub New(ByVal ndGetFileResult() As Byte)
        MyBase.New
        Me.ndGetFileResult = ndGetFileResult
    End Sub
End Class

''' <summary>
''' Request wrapper for ndGetLicenza. It has the same shape as the other software-and-par requests
''' and differs only in its body element name and body type.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public Class ndGetLicenzaRequest
    
    ''' <summary>
    ''' The element name ndGetLicenza, together with the Action on the interface method, selects the
    ''' operation on the service.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Name:="ndGetLicenza", Namespace:="http://tempuri.org/", Order:=0)>  _
    Public Body As update.ndWebServiceUpdate.ndGetLicenzaRequestBody
    
    ''' <summary>
    ''' Body starts as Nothing and must be assigned before the request is sent.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Keeps the passed body by reference.
    ''' </summary>
    Public Sub New(ByVal Body As update.ndWebServiceUpdate.ndGetLicenzaRequestBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class

''' <summary>
''' Body for ndGetLicenza, with the same two members in the same order as ndGetFilesHashRequestBody.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
Public Class ndGetLicenzaRequestBody
    
    ''' <summary>
    ''' software goes first, at Order 0, and is omitted when Nothing.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
    Public software As String
    
    ''' <summary>
    ''' par goes second, at Order 1. Nothing omits it, and an empty array sends an empty element.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
    Public par() As Byte
    
    ''' <summary>
    ''' Both members start as Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Assigns both members directly, with no checks on either value.
    ''' </summary>
    Public Sub New(ByVal software As String, ByVal par() As Byte)
        MyBase.New
        Me.software = software
        Me.par = par
    End Sub
End Class

''' <summary>
''' Reply wrapper for ndGetLicenza, with a byte-array body.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public Class ndGetLicenzaResponse
    
    ''' <summary>
    ''' This is the element name the ndGetLicenza reply must use.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Name:="ndGetLicenzaResponse", Namespace:="http://tempuri.org/", Order:=0)>  _
    Public Body As update.ndWebServiceUpdate.ndGetLicenzaResponseBody
    
    ''' <summary>
    ''' Body is Nothing until it is set.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Wraps the given body without copying it.
    ''' </summary>
    Public Sub New(ByVal Body As update.ndWebServiceUpdate.ndGetLicenzaResponseBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class

''' <summary>
''' Body of the ndGetLicenza reply, holding one byte array.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
Public Class ndGetLicenzaResponseBody
    
    ''' <summary>
    ''' The convenience ndGetLicenza overload passes these result bytes back unchanged. They are
    ''' Nothing when the element is absent.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
    Public ndGetLicenzaResult() As Byte
    
    ''' <summary>
    ''' Result starts as Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Stores the array reference as given.
    ''' </summary>
    Public Sub New(ByVal ndGetLicenzaResult() As Byte)
        MyBase.New
        Me.ndGetLicenzaResult = ndGetLicenzaResult
    End Sub
End Class

''' <summary>
''' Request wrapper for ndGetVersion. It sends the same two values as the byte-array requests but
''' gets an Integer back.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public Class ndGetVersionRequest
    
    ''' <summary>
    ''' The element name ndGetVersion; it must match what the service expects for this operation.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Name:="ndGetVersion", Namespace:="http://tempuri.org/", Order:=0)>  _
    Public Body As update.ndWebServiceUpdate.ndGetVersionRequestBody
    
    ''' <summary>
    ''' Body starts as Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Keeps the given body reference.
    ''' </summary>
    Public Sub New(ByVal Body As update.ndWebServiceUpdate.ndGetVersionRequestBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class

''' <summary>
''' Body for ndGetVersion, with software at Order 0 and par at Order 1.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
Public Class ndGetVersionRequestBody
    
    ''' <summary>
    ''' Omitted from the message when Nothing.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
    Public software As String
    
    ''' <summary>
    ''' Omitted when Nothing; an empty array is still sent.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
    Public par() As Byte
    
    ''' <summary>
    ''' Both members start as Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Assigns software and par as given.
    ''' </summary>
    Public Sub New(ByVal software As String, ByVal par() As Byte)
        MyBase.New
        Me.software = software
        Me.par = par
    End Sub
End Class

''' <summary>
''' Reply wrapper for ndGetVersion. Unlike the byte-array replies, its body carries an Integer.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public Class ndGetVersionResponse
    
    ''' <summary>
    ''' This is the element name the ndGetVersion reply must use.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Name:="ndGetVersionResponse", Namespace:="http://tempuri.org/", Order:=0)>  _
    Public Body As update.ndWebServiceUpdate.ndGetVersionResponseBody
    
    ''' <summary>
    ''' Body is Nothing until it is set.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Wraps the given body.
    ''' </summary>
    Public Sub New(ByVal Body As update.ndWebServiceUpdate.ndGetVersionResponseBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class

''' <summary>
''' The result is an Integer, so it has no Nothing state. An absent element and a real 0 both end up
''' as 0.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
Public Class ndGetVersionResponseBody
    
    ''' <summary>
    ''' EmitDefaultValue is left at its default here, so a value of 0 is still written when
    ''' serialized, unlike the byte-array results. IsRequired also stays false, so a reply without
    ''' this element is accepted.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
    Public ndGetVersionResult As Integer
    
    ''' <summary>
    ''' ndGetVersionResult starts at 0, the Integer default.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Stores the version number as given.
    ''' </summary>
    Public Sub New(ByVal ndGetVersionResult As Integer)
        MyBase.New
        Me.ndGetVersionResult = ndGetVersionResult
    End Sub
End Class

''' <summary>
''' Request wrapper for ndSetNewVersion. It sends the same two values as ndGetVersion, but under a
''' different element name and Action.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public Class ndSetNewVersionRequest
    
    ''' <summary>
    ''' The element name ndSetNewVersion. This name and the Action are the only things that separate
    ''' it on the wire from ndGetVersion.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Name:="ndSetNewVersion", Namespace:="http://tempuri.org/", Order:=0)>  _
    Public Body As update.ndWebServiceUpdate.ndSetNewVersionRequestBody
    
    ''' <summary>
    ''' Body starts as Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Keeps the given body reference.
    ''' </summary>
    Public Sub New(ByVal Body As update.ndWebServiceUpdate.ndSetNewVersionRequestBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class

''' <summary>
''' Body for ndSetNewVersion, laid out like ndGetVersionRequestBody.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
Public Class ndSetNewVersionRequestBody
    
    ''' <summary>
    ''' Omitted when Nothing.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
    Public software As String
    
    ''' <summary>
    ''' Omitted when Nothing; an empty array is sent as an empty element.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
    Public par() As Byte
    
    ''' <summary>
    ''' Both members start as Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Assigns both values directly.
    ''' </summary>
    Public Sub New(ByVal software As String, ByVal par() As Byte)
        MyBase.New
        Me.software = software
        Me.par = par
    End Sub
End Class

''' <summary>
''' Reply wrapper for ndSetNewVersion.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public Class ndSetNewVersionResponse
    
    ''' <summary>
    ''' This is the element name the ndSetNewVersion reply must use.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Name:="ndSetNewVersionResponse", Namespace:="http://tempuri.org/", Order:=0)>  _
    Public Body As update.ndWebServiceUpdate.ndSetNewVersionResponseBody
    
    ''' <summary>
    ''' Body is Nothing until it is set.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Wraps the given body.
    ''' </summary>
    Public Sub New(ByVal Body As update.ndWebServiceUpdate.ndSetNewVersionResponseBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class

''' <summary>
''' Reply body for ndSetNewVersion, which again carries an Integer result.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
Public Class ndSetNewVersionResponseBody
    
    ''' <summary>
    ''' Serialized the same way as ndGetVersionResult: a 0 is written when sending, and 0 is assumed
    ''' when the element is missing on receipt.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
    Public ndSetNewVersionResult As Integer
    
    ''' <summary>
    ''' Starts at 0.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Stores the Integer as given.
    ''' </summary>
    Public Sub New(ByVal ndSetNewVersionResult As Integer)
        MyBase.New
        Me.ndSetNewVersionResult = ndSetNewVersionResult
    End Sub
End Class

''' <summary>
''' Request wrapper for ndGetUpdateHash.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public Class ndGetUpdateHashRequest
    
    ''' <summary>
    ''' The element name ndGetUpdateHash, which the service matches to this operation.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Name:="ndGetUpdateHash", Namespace:="http://tempuri.org/", Order:=0)>  _
    Public Body As update.ndWebServiceUpdate.ndGetUpdateHashRequestBody
    
    ''' <summary>
    ''' Body starts as Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Keeps the given body reference.
    ''' </summary>
    Public Sub New(ByVal Body As update.ndWebServiceUpdate.ndGetUpdateHashRequestBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class

''' <summary>
''' Body for ndGetUpdateHash, with software followed by par.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
Public Class ndGetUpdateHashRequestBody
    
    ''' <summary>
    ''' Order 0; omitted when Nothing.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
    Public software As String
    
    ''' <summary>
    ''' Order 1; omitted when Nothing.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
    Public par() As Byte
    
    ''' <summary>
    ''' Both members start as Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Assigns both values as given.
    ''' </summary>
    Public Sub New(ByVal software As String, ByVal par() As Byte)
        MyBase.New
        Me.software = software
        Me.par = par
    End Sub
End Class

''' <summary>
''' Reply wrapper for ndGetUpdateHash.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public Class ndGetUpdateHashResponse
    
    ''' <summary>
    ''' This is the element name the ndGetUpdateHash reply must use.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Name:="ndGetUpdateHashResponse", Namespace:="http://tempuri.org/", Order:=0)>  _
    Public Body As update.ndWebServiceUpdate.ndGetUpdateHashResponseBody
    
    ''' <summary>
    ''' Body is Nothing until it is set.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Wraps the given body.
    ''' </summary>
    Public Sub New(ByVal Body As update.ndWebServiceUpdate.ndGetUpdateHashResponseBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class

''' <summary>
''' Reply body for ndGetUpdateHash, holding one byte array.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
Public Class ndGetUpdateHashResponseBody
    
    ''' <summary>
    ''' The convenience ndGetUpdateHash overload returns this array as is. Its length is not checked
    ''' anywhere in this class, so any size, including zero, passes through.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
    Public ndGetUpdateHashResult() As Byte
    
    ''' <summary>
    ''' Result starts as Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Stores the array reference.
    ''' </summary>
    Public Sub New(ByVal ndGetUpdateHashResult() As Byte)
        MyBase.New
        Me.ndGetUpdateHashResult = ndGetUpdateHashResult
    End Sub
End Class

''' <summary>
''' Request wrapper for ndGetUpdateFile. Unlike ndGetFile, it names no file and sends only software
''' and par.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public Class ndGetUpdateFileRequest
    
    ''' <summary>
    ''' The element name ndGetUpdateFile; it must match the service.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Name:="ndGetUpdateFile", Namespace:="http://tempuri.org/", Order:=0)>  _
    Public Body As update.ndWebServiceUpdate.ndGetUpdateFileRequestBody
    
    ''' <summary>
    ''' Body starts as Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Keeps the given body reference.
    ''' </summary>
    Public Sub New(ByVal Body As update.ndWebServiceUpdate.ndGetUpdateFileRequestBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class

''' <summary>
''' Body for ndGetUpdateFile, with the same members and order as the other two-value request bodies.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
Public Class ndGetUpdateFileRequestBody
    
    ''' <summary>
    ''' Order 0; omitted when Nothing.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
    Public software As String
    
    ''' <summary>
    ''' Order 1; omitted when Nothing.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
    Public par() As Byte
    
    ''' <summary>
    ''' Both members start as Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Assigns both values as given.
    ''' </summary>
    Public Sub New(ByVal software As String, ByVal par() As Byte)
        MyBase.New
        Me.software = software
        Me.par = par
    End Sub
End Class

''' <summary>
''' Reply wrapper for ndGetUpdateFile.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public Class ndGetUpdateFileResponse
    
    ''' <summary>
    ''' This is the element name the ndGetUpdateFile reply must use.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Name:="ndGetUpdateFileResponse", Namespace:="http://tempuri.org/", Order:=0)>  _
    Public Body As update.ndWebServiceUpdate.ndGetUpdateFileResponseBody
    
    ''' <summary>
    ''' Body is Nothing until it is set.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Wraps the given body.
    ''' </summary>
    Public Sub New(ByVal Body As update.ndWebServiceUpdate.ndGetUpdateFileResponseBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class

''' <summary>
''' Reply body for ndGetUpdateFile.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
Public Class ndGetUpdateFileResponseBody
    
    ''' <summary>
    ''' The whole reply content comes in this one array, so the binding's maximum received message
    ''' size caps how large it can be.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
    Public ndGetUpdateFileResult() As Byte
    
    ''' <summary>
    ''' Result starts as Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Stores the array reference.
    ''' </summary>
    Public Sub New(ByVal ndGetUpdateFileResult() As Byte)
        MyBase.New
        Me.ndGetUpdateFileResult = ndGetUpdateFileResult
    End Sub
End Class

''' <summary>
''' ConfigurationName is the value that an endpoint's contract setting in the application
''' configuration must name, so that the client constructors which read configuration can find their
''' endpoint.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.ServiceModel.ServiceContractAttribute(ConfigurationName:="ndWebServiceUpdate.ndWebServiceUpdateSoap")>  _
Public Interface ndWebServiceUpdateSoap
    
    ''' <summary>
    ''' The Action string is the SOAPAction header and must match the service exactly.
    ''' ReplyAction "*" accepts a reply with any action. This call uses no message contract, so
    ''' it sends no parameters and returns the Boolean directly.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ndConnetti", ReplyAction:="*")>  _
    Function ndConnetti() As Boolean
    
    ''' <summary>
    ''' ndGetLicenza takes and returns message-contract wrappers. Its body element names therefore
    ''' come from ndGetLicenzaRequest and ndGetLicenzaResponse, not from this method's name.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ndGetLicenza", ReplyAction:="*")>  _
    Function ndGetLicenza(ByVal request As update.ndWebServiceUpdate.ndGetLicenzaRequest) As update.ndWebServiceUpdate.ndGetLicenzaResponse
    
    ''' <summary>
    ''' The Integer reply comes back inside ndGetVersionResponse.Body rather than as the method's
    ''' direct return value.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ndGetVersion", ReplyAction:="*")>  _
    Function ndGetVersion(ByVal request As update.ndWebServiceUpdate.ndGetVersionRequest) As update.ndWebServiceUpdate.ndGetVersionResponse
    
    ''' <summary>
    ''' Has the same request shape as ndGetVersion. Only the Action and the element names set the
    ''' two apart.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ndSetNewVersion", ReplyAction:="*")>  _
    Function ndSetNewVersion(ByVal request As update.ndWebServiceUpdate.ndSetNewVersionRequest) As update.ndWebServiceUpdate.ndSetNewVersionResponse
    
    ''' <summary>
    ''' The hash bytes come back in ndGetUpdateHashResponse.Body.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ndGetUpdateHash", ReplyAction:="*")>  _
    Function ndGetUpdateHash(ByVal request As update.ndWebServiceUpdate.ndGetUpdateHashRequest) As update.ndWebServiceUpdate.ndGetUpdateHashResponse
    
    ''' <summary>
    ''' The update content comes back in ndGetUpdateFileResponse.Body as one byte array.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ndGetUpdateFile", ReplyAction:="*")>  _
    Function ndGetUpdateFile(ByVal request As update.ndWebServiceUpdate.ndGetUpdateFileRequest) As update.ndWebServiceUpdate.ndGetUpdateFileResponse
    
    ''' <summary>
    ''' Sends software and par and returns a byte array, the same as ndGetUpdateHash, but under its
    ''' own Action.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ndGetFilesHash", ReplyAction:="*")>  _
    Function ndGetFilesHash(ByVal request As update.ndWebServiceUpdate.ndGetFilesHashRequest) As update.ndWebServiceUpdate.ndGetFilesHashResponse
    
    ''' <summary>
    ''' ndGetFile is the only operation here whose request carries three values.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ndGetFile", ReplyAction:="*")>  _
    Function ndGetFile(ByVal request As update.ndWebServiceUpdate.ndGetFileRequest) As update.ndWebServiceUpdate.ndGetFileResponse
End Interface

''' <summary>
''' Implements each wrapped operation in two layers. The interface method hands its wrapper to the
''' channel, and a public overload with plain parameters builds that wrapper and unpacks the reply.
''' ndConnetti has a single method.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")>  _
Public Class ndWebServiceUpdateSoapClient
    Inherits System.ServiceModel.ClientBase(Of update.ndWebServiceUpdate.ndWebServiceUpdateSoap)
    Implements update.ndWebServiceUpdate.ndWebServiceUpdateSoap
    
    ''' <summary>
    ''' This constructor reads the endpoint for this contract from configuration. It throws if
    ''' there is none, or if more than one is defined, so callers then need the overload that
    ''' takes an endpoint name.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Picks the endpoint by its name in configuration. Use this overload when the configuration
    ''' defines several endpoints for this contract.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String)
        MyBase.New(endpointConfigurationName)
    End Sub
    
    ''' <summary>
    ''' Takes the binding and settings from the named endpoint but replaces its address with the
    ''' given string, which must parse as an absolute URI.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Works like the previous overload, but takes an EndpointAddress object instead of a string.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' This constructor uses only the given binding and address and does not read
    ''' configuration.
    ''' </summary>
    Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(binding, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' ndConnetti has no wrapper types, so this single method is both the interface implementation
    ''' and the method callers use. It sends only the Action.
    ''' </summary>
    Public Function ndConnetti() As Boolean Implements update.ndWebServiceUpdate.ndWebServiceUpdateSoap.ndConnetti
        ' Every call goes through the shared ClientBase channel, which opens on first use. A
        ' fault or communication failure surfaces here as an exception, and a faulted client
        ' cannot be reused, so a new instance must be created.
        Return MyBase.Channel.ndConnetti
    End Function
    
    ''' <summary>
    ''' EditorBrowsable Advanced hides this message-contract overload from IntelliSense. The
    ''' simpler overload below is the one meant for ordinary use.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Function ndGetLicenza(ByVal request As update.ndWebServiceUpdate.ndGetLicenzaRequest) As update.ndWebServiceUpdate.ndGetLicenzaResponse Implements update.ndWebServiceUpdate.ndWebServiceUpdateSoap.ndGetLicenza
        ' Passes the wrapper to the channel unchanged and returns the channel's reply wrapper as
        ' is.
        Return MyBase.Channel.ndGetLicenza(request)
    End Function
    
    ''' <summary>
    ''' Example: ndGetLicenza("abc", Nothing) builds a body with software "abc" and no par element,
    ''' sends it, and returns the reply's byte array, which may be Nothing.
    ''' </summary>
    Public Function ndGetLicenza(ByVal software As String, ByVal par() As Byte) As Byte()
        ' The request is built in two steps because its parameterless constructor leaves Body as
        ' Nothing.
        Dim inValue As update.ndWebServiceUpdate.ndGetLicenzaRequest = New update.ndWebServiceUpdate.ndGetLicenzaRequest
        ' Body must exist before its fields are set. Without this line, the next assignment would
        ' raise a NullReferenceException.
        inValue.Body = New update.ndWebServiceUpdate.ndGetLicenzaRequestBody
        inValue.Body.software = software
        inValue.Body.par = par
        ' The cast routes the call through the interface implementation, so it reaches the
        ' overload that takes a message contract rather than this convenience overload.
        Dim retVal As update.ndWebServiceUpdate.ndGetLicenzaResponse = CType(Me,update.ndWebServiceUpdate.ndWebServiceUpdateSoap).ndGetLicenza(inValue)
        ' The result is whatever the response body carried. It may be Nothing if the service
        ' sent no result element.
        Return retVal.Body.ndGetLicenzaResult
    End Function
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Function ndGetVersion(ByVal request As update.ndWebServiceUpdate.ndGetVersionRequest) As update.ndWebServiceUpdate.ndGetVersionResponse Implements update.ndWebServiceUpdate.ndWebServiceUpdateSoap.ndGetVersion
        ' Forwards the wrapper to the channel.
        Return MyBase.Channel.ndGetVersion(request)
    End Function
    
    ''' <summary>
    ''' Wraps software and par, sends them through the interface method, and returns the Integer
    ''' from the reply body.
    ''' </summary>
    Public Function ndGetVersion(ByVal software As String, ByVal par() As Byte) As Integer
        ' A fresh request and body are built on every call, so no values carry over from an
        ' earlier call.
        Dim inValue As update.ndWebServiceUpdate.ndGetVersionRequest = New update.ndWebServiceUpdate.ndGetVersionRequest
        inValue.Body = New update.ndWebServiceUpdate.ndGetVersionRequestBody
        inValue.Body.software = software
        inValue.Body.par = par
        ' The version travels as an Integer. If the result element is absent, the field keeps
        ' its default, so a missing version reads as 0.
        Dim retVal As update.ndWebServiceUpdate.ndGetVersionResponse = CType(Me,update.ndWebServiceUpdate.ndWebServiceUpdateSoap).ndGetVersion(inValue)
        Return retVal.Body.ndGetVersionResult
    End Function
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Function ndSetNewVersion(ByVal request As update.ndWebServiceUpdate.ndSetNewVersionRequest) As update.ndWebServiceUpdate.ndSetNewVersionResponse Implements update.ndWebServiceUpdate.ndWebServiceUpdateSoap.ndSetNewVersion
        ' Forwards the wrapper to the channel.
        Return MyBase.Channel.ndSetNewVersion(request)
    End Function
    
    ''' <summary>
    ''' Sends software and par through ndSetNewVersion and returns the Integer the service replies
    ''' with. Its signature matches ndGetVersion, so only the method name chooses the operation.
    ''' </summary>
    Public Function ndSetNewVersion(ByVal software As String, ByVal par() As Byte) As Integer
        Dim inValue As update.ndWebServiceUpdate.ndSetNewVersionRequest = New update.ndWebServiceUpdate.ndSetNewVersionRequest
        inValue.Body = New update.ndWebServiceUpdate.ndSetNewVersionRequestBody
        inValue.Body.software = software
        inValue.Body.par = par
        ' As with ndGetVersion, a missing result reads as 0 and cannot be told apart from a
        ' real 0.
        Dim retVal As update.ndWebServiceUpdate.ndSetNewVersionResponse = CType(Me,update.ndWebServiceUpdate.ndWebServiceUpdateSoap).ndSetNewVersion(inValue)
        Return retVal.Body.ndSetNewVersionResult
    End Function
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Function ndGetUpdateHash(ByVal request As update.ndWebServiceUpdate.ndGetUpdateHashRequest) As update.ndWebServiceUpdate.ndGetUpdateHashResponse Implements update.ndWebServiceUpdate.ndWebServiceUpdateSoap.ndGetUpdateHash
        ' Forwards the wrapper to the channel.
        Return MyBase.Channel.ndGetUpdateHash(request)
    End Function
    
    ''' <summary>
    ''' Follows the same build, send and unpack steps as ndGetLicenza, using the ndGetUpdateHash
    ''' wrappers.
    ''' </summary>
    Public Function ndGetUpdateHash(ByVal software As String, ByVal par() As Byte) As Byte()
        Dim inValue As update.ndWebServiceUpdate.ndGetUpdateHashRequest = New update.ndWebServiceUpdate.ndGetUpdateHashRequest
        inValue.Body = New update.ndWebServiceUpdate.ndGetUpdateHashRequestBody
        inValue.Body.software = software
        inValue.Body.par = par
        ' The call is synchronous and returns only once the reply has been read or an exception
        ' has been raised.
        Dim retVal As update.ndWebServiceUpdate.ndGetUpdateHashResponse = CType(Me,update.ndWebServiceUpdate.ndWebServiceUpdateSoap).ndGetUpdateHash(inValue)
        ' Reads the byte array straight out of Body without copying it.
        Return retVal.Body.ndGetUpdateHashResult
    End Function
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Function ndGetUpdateFile(ByVal request As update.ndWebServiceUpdate.ndGetUpdateFileRequest) As update.ndWebServiceUpdate.ndGetUpdateFileResponse Implements update.ndWebServiceUpdate.ndWebServiceUpdateSoap.ndGetUpdateFile
        ' Forwards the wrapper to the channel.
        Return MyBase.Channel.ndGetUpdateFile(request)
    End Function
    
    ''' <summary>
    ''' Returns the whole ndGetUpdateFile reply content in one array, which may be Nothing if the
    ''' element is absent.
    ''' </summary>
    Public Function ndGetUpdateFile(ByVal software As String, ByVal par() As Byte) As Byte()
        Dim inValue As update.ndWebServiceUpdate.ndGetUpdateFileRequest = New update.ndWebServiceUpdate.ndGetUpdateFileRequest
        inValue.Body = New update.ndWebServiceUpdate.ndGetUpdateFileRequestBody
        inValue.Body.software = software
        inValue.Body.par = par
        ' Goes through the interface implementation so that the message-contract layer handles
        ' serialization.
        Dim retVal As update.ndWebServiceUpdate.ndGetUpdateFileResponse = CType(Me,update.ndWebServiceUpdate.ndWebServiceUpdateSoap).ndGetUpdateFile(inValue)
        ' The array reaches the caller without any length or content check.
        Return retVal.Body.ndGetUpdateFileResult
    End Function
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Function ndGetFilesHash(ByVal request As update.ndWebServiceUpdate.ndGetFilesHashRequest) As update.ndWebServiceUpdate.ndGetFilesHashResponse Implements update.ndWebServiceUpdate.ndWebServiceUpdateSoap.ndGetFilesHash
        ' Forwards the wrapper to the channel.
        Return MyBase.Channel.ndGetFilesHash(request)
    End Function
    
    ''' <summary>
    ''' Builds the ndGetFilesHash request from software and par and returns the hash bytes from the
    ''' reply.
    ''' </summary>
    Public Function ndGetFilesHash(ByVal software As String, ByVal par() As Byte) As Byte()
        Dim inValue As update.ndWebServiceUpdate.ndGetFilesHashRequest = New update.ndWebServiceUpdate.ndGetFilesHashRequest
        inValue.Body = New update.ndWebServiceUpdate.ndGetFilesHashRequestBody
        inValue.Body.software = software
        inValue.Body.par = par
        ' Blocks until the reply arrives.
        Dim retVal As update.ndWebServiceUpdate.ndGetFilesHashResponse = CType(Me,update.ndWebServiceUpdate.ndWebServiceUpdateSoap).ndGetFilesHash(inValue)
        ' Returns whatever the body carried, which may be Nothing or an empty array.
        Return retVal.Body.ndGetFilesHashResult
    End Function
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Function ndGetFile(ByVal request As update.ndWebServiceUpdate.ndGetFileRequest) As update.ndWebServiceUpdate.ndGetFileResponse Implements update.ndWebServiceUpdate.ndWebServiceUpdateSoap.ndGetFile
        ' Forwards the wrapper to the channel.
        Return MyBase.Channel.ndGetFile(request)
    End Function
    
    ''' <summary>
    ''' nomefile is sent between software and par, following the member order of
    ''' ndGetFileRequestBody.
    ''' </summary>
    Public Function ndGetFile(ByVal software As String, ByVal nomefile As String, ByVal par() As Byte) As Byte()
        ' Each call builds a fresh request and body, so nothing from earlier calls is kept on this
        ' client except its channel.
        Dim inValue As update.ndWebServiceUpdate.ndGetFileRequest = New update.ndWebServiceUpdate.ndGetFileRequest
        inValue.Body = New update.ndWebServiceUpdate.ndGetFileRequestBody
        inValue.Body.software = software
        ' The assignment order here does not affect the wire order, which comes only from the
        ' Order values on ndGetFileRequestBody.
        inValue.Body.nomefile = nomefile
        inValue.Body.par = par
        ' The whole file arrives in a single byte array in one response. Its size is therefore
        ' limited by the binding's message size quotas.
        Dim retVal As update.ndWebServiceUpdate.ndGetFileResponse = CType(Me,update.ndWebServiceUpdate.ndWebServiceUpdateSoap).ndGetFile(inValue)
        Return retVal.Body.ndGetFileResult
    End Function
End Class
