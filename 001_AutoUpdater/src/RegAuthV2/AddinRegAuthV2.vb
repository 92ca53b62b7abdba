' Wraps a SOAP web service for registration, license authorization, update logging and update-note
' lookup behind typed Visual Basic methods. Every operation appears three ways: a blocking method
' that sends its arguments through Invoke and casts the reply slots, an Async overload without
' userState that forwards Nothing, and an Async overload that queues the call through InvokeAsync
' with a lazily cached callback. That callback is a private handler which wraps the base class's
' completion data in an operation-specific event-args object, and raises the matching Completed
' event only when a handler is attached. The constructor reads the endpoint from application
' settings. The shadowed Url and UseDefaultCredentials properties share one flag: default
' credentials switched on for a high-port localhost address are dropped again when the address
' moves elsewhere, unless a caller has set them explicitly.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace RegAuthV2
    
    ''' <summary>
    ''' The binding name and namespace here define the SOAP binding that every SoapDocumentMethod
    ''' below belongs to, and each method repeats the same namespace for request and response, so
    ''' moving the service to another namespace means changing all of them together.
    ''' DesignerCategory "code" keeps the designer from opening the class as a component surface,
    ''' and DebuggerStepThrough makes the debugger step over these wrappers instead of into them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3190.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AddinRegAuthV2Soap", [Namespace]:="http://authws.prideto.net/")>  _
    Public Class AddinRegAuthV2
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each SendOrPostCallback field caches the delegate handed to InvokeAsync for one
        ''' operation. It stays Nothing until that operation's first async call and is then reused
        ''' for every later call, so starting many requests does not build a new delegate each time.
        ''' No two operations share a field.
        ''' </summary>
        Private RegUpdateInfoV3OperationCompleted As System.Threading.SendOrPostCallback
        
        Private RegUpdateInfoV2OperationCompleted As System.Threading.SendOrPostCallback
        
        Private RegUpdateInfoNoInfoV2OperationCompleted As System.Threading.SendOrPostCallback
        
        Private RegUpdateInfoNoInfoV3OperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetUpdateLogV2OperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetUpdateLogV3OperationCompleted As System.Threading.SendOrPostCallback
        
        Private RegAuthOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RegAuthV3OperationCompleted As System.Threading.SendOrPostCallback
        
        Private RegQueryOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUserInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetServiceDateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeleteUserLicenseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetActivatedRecordOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUpdateNoteRecordOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUpdateStateOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether a caller has chosen the credential mode. False means the constructor
        ''' itself switched default credentials on for a local endpoint and the Url setter may
        ''' switch them off again. True means the Url setter leaves UseDefaultCredentials alone for
        ''' the life of the instance.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' The setting is assigned through the shadowed Url setter below, not through
            ' MyBase.Url. The flag is still False at this point, so the setter's credential rule
            ' runs once against whatever the base held before.
            Me.Url = My.MySettings.Default.dalbenor_RegAuth2_AddinRegAuthV2
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Assigning through the shadowed property also sets
                ' useDefaultCredentialsSetExplicitly to True, so the next line must come after it
                ' to put the flag back to False. Swapping the two lines would leave the flag True
                ' and stop the Url setter from ever switching default credentials off.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows hides the base property, so assignments made through a reference of this type
        ''' also apply the credential rule. Code that holds the object typed as
        ''' SoapHttpClientProtocol reaches the base property directly and skips the rule.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes to MyBase instead of the shadowed property so the flag stays
                    ' False. Moving back to a local address later does not switch default
                    ' credentials on again, because only the constructor does that.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new address is stored only after the check, because the check has to read
                ' the old address from MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadowed so that any caller assignment, True or False, marks the choice as explicit.
        ''' After that the Url setter never touches credentials.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each Completed event fires for a finished async call of its own operation. It carries
        ''' the result array, error, cancellation flag and userState, wrapped in that operation's
        ''' event-args type. Handlers run through the synchronization context that was current when
        ''' the Async method was called, for example the UI thread of a Windows Forms caller.
        ''' </summary>
        Public Event RegUpdateInfoV3Completed As RegUpdateInfoV3CompletedEventHandler
        
        Public Event RegUpdateInfoV2Completed As RegUpdateInfoV2CompletedEventHandler
        
        Public Event RegUpdateInfoNoInfoV2Completed As RegUpdateInfoNoInfoV2CompletedEventHandler
        
        Public Event RegUpdateInfoNoInfoV3Completed As RegUpdateInfoNoInfoV3CompletedEventHandler
        
        Public Event SetUpdateLogV2Completed As SetUpdateLogV2CompletedEventHandler
        
        Public Event SetUpdateLogV3Completed As SetUpdateLogV3CompletedEventHandler
        
        Public Event RegAuthCompleted As RegAuthCompletedEventHandler
        
        Public Event RegAuthV3Completed As RegAuthV3CompletedEventHandler
        
        Public Event RegQueryCompleted As RegQueryCompletedEventHandler
        
        Public Event GetUserInfoCompleted As GetUserInfoCompletedEventHandler
        
        Public Event GetServiceDateCompleted As GetServiceDateCompletedEventHandler
        
        Public Event DeleteUserLicenseCompleted As DeleteUserLicenseCompletedEventHandler
        
        Public Event GetActivatedRecordCompleted As GetActivatedRecordCompletedEventHandler
        
        Public Event GetUpdateNoteRecordCompleted As GetUpdateNoteRecordCompletedEventHandler
        
        Public Event GetUpdateStateCompleted As GetUpdateStateCompletedEventHandler
        
        ''' <summary>
        ''' Document/literal wrapped style: the arguments travel as child elements of a wrapper
        ''' element named after the operation, and the parameter names become the element names.
        ''' Renaming a parameter here therefore changes the message the server receives. The first
        ''' attribute argument is the SOAPAction header value.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://authws.prideto.net/RegUpdateInfoV3", RequestNamespace:="http://authws.prideto.net/", ResponseNamespace:="http://authws.prideto.net/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegUpdateInfoV3(ByVal regName As String, ByVal regKey As String, ByVal regFirstName As String, ByVal regLastName As String, ByVal regProvince As String, ByVal regCity As String, ByVal regTel As String, ByVal regEmail As String, ByVal MachineNumber As String, ByVal ComputerName As String, ByVal ThisVer As String) As String
            ' Invoke looks up this method's metadata by the string name, so the string must match
            ' the .NET method name exactly. The object array must list the arguments in
            ' declaration order. The call blocks until the reply arrives and throws a
            ' SoapException for a SOAP fault or a WebException for a transport failure.
            Dim results() As Object = Me.Invoke("RegUpdateInfoV3", New Object() {regName, regKey, regFirstName, regLastName, regProvince, regCity, regTel, regEmail, MachineNumber, ComputerName, ThisVer})
            ' results(0) holds the operation's return value, cast directly to String without a
            ' check; if the reply carries no value, the cast yields Nothing.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This overload passes Nothing as userState, so calls started with it cannot be told apart
        ''' in the Completed event or singled out by CancelAsync.
        ''' </summary>
        Public Overloads Sub RegUpdateInfoV3Async(ByVal regName As String, ByVal regKey As String, ByVal regFirstName As String, ByVal regLastName As String, ByVal regProvince As String, ByVal regCity As String, ByVal regTel As String, ByVal regEmail As String, ByVal MachineNumber As String, ByVal ComputerName As String, ByVal ThisVer As String)
            Me.RegUpdateInfoV3Async(regName, regKey, regFirstName, regLastName, regProvince, regCity, regTel, regEmail, MachineNumber, ComputerName, ThisVer, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once while the request runs in the background. On completion the base class
        ''' posts to the cached callback, which turns the outcome into RegUpdateInfoV3Completed.
        ''' userState comes back unchanged in the event args and is the key that CancelAsync
        ''' matches.
        ''' </summary>
        Public Overloads Sub RegUpdateInfoV3Async(ByVal regName As String, ByVal regKey As String, ByVal regFirstName As String, ByVal regLastName As String, ByVal regProvince As String, ByVal regCity As String, ByVal regTel As String, ByVal regEmail As String, ByVal MachineNumber As String, ByVal ComputerName As String, ByVal ThisVer As String, ByVal userState As Object)
            If (Me.RegUpdateInfoV3OperationCompleted Is Nothing) Then
                Me.RegUpdateInfoV3OperationCompleted = AddressOf Me.OnRegUpdateInfoV3OperationCompleted
            End If
            Me.InvokeAsync("RegUpdateInfoV3", New Object() {regName, regKey, regFirstName, regLastName, regProvince, regCity, regTel, regEmail, MachineNumber, ComputerName, ThisVer}, Me.RegUpdateInfoV3OperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the base class's InvokeCompletedEventArgs typed as Object. When no handler is
        ''' subscribed, the outcome, including any error, is dropped without notice.
        ''' </summary>
        Private Sub OnRegUpdateInfoV3OperationCompleted(ByVal arg As Object)
            ' RegUpdateInfoV3CompletedEvent is the hidden delegate field Visual Basic creates for
            ' the event. Testing it avoids building event args when nobody listens.
            If (Not (Me.RegUpdateInfoV3CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event args are built even when Error is set or Cancelled is True, so
                ' handlers need to check those before trusting the results.
                RaiseEvent RegUpdateInfoV3Completed(Me, New RegUpdateInfoV3CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the same eight contact fields and machine number as RegUpdateInfoV3, but without
        ''' ComputerName and ThisVer. The two are separate operations with separate callbacks and
        ''' events, so a RegUpdateInfoV3Completed handler never sees V2 results.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://authws.prideto.net/RegUpdateInfoV2", RequestNamespace:="http://authws.prideto.net/", ResponseNamespace:="http://authws.prideto.net/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegUpdateInfoV2(ByVal regName As String, ByVal regKey As String, ByVal regFirstName As String, ByVal regLastName As String, ByVal regProvince As String, ByVal regCity As String, ByVal regTel As String, ByVal regEmail As String, ByVal MachineNumber As String) As String
            ' Nine items, one per parameter and in the same order. Adding or removing a parameter
            ' means changing the signature, this array and both Async overloads together.
            Dim results() As Object = Me.Invoke("RegUpdateInfoV2", New Object() {regName, regKey, regFirstName, regLastName, regProvince, regCity, regTel, regEmail, MachineNumber})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub RegUpdateInfoV2Async(ByVal regName As String, ByVal regKey As String, ByVal regFirstName As String, ByVal regLastName As String, ByVal regProvince As String, ByVal regCity As String, ByVal regTel As String, ByVal regEmail As String, ByVal MachineNumber As String)
            Me.RegUpdateInfoV2Async(regName, regKey, regFirstName, regLastName, regProvince, regCity, regTel, regEmail, MachineNumber, Nothing)
        End Sub
        
        Public Overloads Sub RegUpdateInfoV2Async(ByVal regName As String, ByVal regKey As String, ByVal regFirstName As String, ByVal regLastName As String, ByVal regProvince As String, ByVal regCity As String, ByVal regTel As String, ByVal regEmail As String, ByVal MachineNumber As String, ByVal userState As Object)
            If (Me.RegUpdateInfoV2OperationCompleted Is Nothing) Then
                Me.RegUpdateInfoV2OperationCompleted = AddressOf Me.OnRegUpdateInfoV2OperationCompleted
            End If
            ' Uses its own cached callback and event, so a V2 call and a V3 call can be pending at
            ' the same time without their completions being confused.
            Me.InvokeAsync("RegUpdateInfoV2", New Object() {regName, regKey, regFirstName, regLastName, regProvince, regCity, regTel, regEmail, MachineNumber}, Me.RegUpdateInfoV2OperationCompleted, userState)
        End Sub
        
        Private Sub OnRegUpdateInfoV2OperationCompleted(ByVal arg As Object)
            If (Not (Me.RegUpdateInfoV2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegUpdateInfoV2Completed(Me, New RegUpdateInfoV2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends only name, key and machine number, with no contact fields; the reply is a single
        ''' string read from results(0).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://authws.prideto.net/RegUpdateInfoNoInfoV2", RequestNamespace:="http://authws.prideto.net/", ResponseNamespace:="http://authws.prideto.net/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegUpdateInfoNoInfoV2(ByVal regName As String, ByVal regKey As String, ByVal MachineNumber As String) As String
            Dim results() As Object = Me.Invoke("RegUpdateInfoNoInfoV2", New Object() {regName, regKey, MachineNumber})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub RegUpdateInfoNoInfoV2Async(ByVal regName As String, ByVal regKey As String, ByVal MachineNumber As String)
            Me.RegUpdateInfoNoInfoV2Async(regName, regKey, MachineNumber, Nothing)
        End Sub
        
        Public Overloads Sub RegUpdateInfoNoInfoV2Async(ByVal regName As String, ByVal regKey As String, ByVal MachineNumber As String, ByVal userState As Object)
            If (Me.RegUpdateInfoNoInfoV2OperationCompleted Is Nothing) Then
                Me.RegUpdateInfoNoInfoV2OperationCompleted = AddressOf Me.OnRegUpdateInfoNoInfoV2OperationCompleted
            End If
            Me.InvokeAsync("RegUpdateInfoNoInfoV2", New Object() {regName, regKey, MachineNumber}, Me.RegUpdateInfoNoInfoV2OperationCompleted, userState)
        End Sub
        
        Private Sub OnRegUpdateInfoNoInfoV2OperationCompleted(ByVal arg As Object)
            If (Not (Me.RegUpdateInfoNoInfoV2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegUpdateInfoNoInfoV2Completed(Me, New RegUpdateInfoNoInfoV2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Extends RegUpdateInfoNoInfoV2 with ComputerName and ThisVer, appended after
        ''' MachineNumber in that order, matching the tail of RegUpdateInfoV3.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://authws.prideto.net/RegUpdateInfoNoInfoV3", RequestNamespace:="http://authws.prideto.net/", ResponseNamespace:="http://authws.prideto.net/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegUpdateInfoNoInfoV3(ByVal regName As String, ByVal regKey As String, ByVal MachineNumber As String, ByVal ComputerName As String, ByVal ThisVer As String) As String
            Dim results() As Object = Me.Invoke("RegUpdateInfoNoInfoV3", New Object() {regName, regKey, MachineNumber, ComputerName, ThisVer})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub RegUpdateInfoNoInfoV3Async(ByVal regName As String, ByVal regKey As String, ByVal MachineNumber As String, ByVal ComputerName As String, ByVal ThisVer As String)
            Me.RegUpdateInfoNoInfoV3Async(regName, regKey, MachineNumber, ComputerName, ThisVer, Nothing)
        End Sub
        
        Public Overloads Sub RegUpdateInfoNoInfoV3Async(ByVal regName As String, ByVal regKey As String, ByVal MachineNumber As String, ByVal ComputerName As String, ByVal ThisVer As String, ByVal userState As Object)
            If (Me.RegUpdateInfoNoInfoV3OperationCompleted Is Nothing) Then
                Me.RegUpdateInfoNoInfoV3OperationCompleted = AddressOf Me.OnRegUpdateInfoNoInfoV3OperationCompleted
            End If
            Me.InvokeAsync("RegUpdateInfoNoInfoV3", New Object() {regName, regKey, MachineNumber, ComputerName, ThisVer}, Me.RegUpdateInfoNoInfoV3OperationCompleted, userState)
        End Sub
        
        Private Sub OnRegUpdateInfoNoInfoV3OperationCompleted(ByVal arg As Object)
            If (Not (Me.RegUpdateInfoNoInfoV3CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegUpdateInfoNoInfoV3Completed(Me, New RegUpdateInfoNoInfoV3CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns the Boolean from the reply. CType unboxes results(0) explicitly, so the result
        ''' does not depend on the Option Strict Off setting at the top.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://authws.prideto.net/SetUpdateLogV2", RequestNamespace:="http://authws.prideto.net/", ResponseNamespace:="http://authws.prideto.net/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetUpdateLogV2(ByVal regName As String, ByVal regKey As String, ByVal MachineNumber As String, ByVal UpdateVersion As String, ByVal ThisVersion As String) As Boolean
            Dim results() As Object = Me.Invoke("SetUpdateLogV2", New Object() {regName, regKey, MachineNumber, UpdateVersion, ThisVersion})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub SetUpdateLogV2Async(ByVal regName As String, ByVal regKey As String, ByVal MachineNumber As String, ByVal UpdateVersion As String, ByVal ThisVersion As String)
            Me.SetUpdateLogV2Async(regName, regKey, MachineNumber, UpdateVersion, ThisVersion, Nothing)
        End Sub
        
        Public Overloads Sub SetUpdateLogV2Async(ByVal regName As String, ByVal regKey As String, ByVal MachineNumber As String, ByVal UpdateVersion As String, ByVal ThisVersion As String, ByVal userState As Object)
            If (Me.SetUpdateLogV2OperationCompleted Is Nothing) Then
                Me.SetUpdateLogV2OperationCompleted = AddressOf Me.OnSetUpdateLogV2OperationCompleted
            End If
            Me.InvokeAsync("SetUpdateLogV2", New Object() {regName, regKey, MachineNumber, UpdateVersion, ThisVersion}, Me.SetUpdateLogV2OperationCompleted, userState)
        End Sub
        
        Private Sub OnSetUpdateLogV2OperationCompleted(ByVal arg As Object)
            If (Not (Me.SetUpdateLogV2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SetUpdateLogV2Completed(Me, New SetUpdateLogV2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike the registration operations, ComputerName comes last here, after both version
        ''' arguments. Callers moving from SetUpdateLogV2 therefore add one argument at the end
        ''' rather than in the middle.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://authws.prideto.net/SetUpdateLogV3", RequestNamespace:="http://authws.prideto.net/", ResponseNamespace:="http://authws.prideto.net/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetUpdateLogV3(ByVal regName As String, ByVal regKey As String, ByVal MachineNumber As String, ByVal UpdateVersion As String, ByVal ThisVersion As String, ByVal ComputerName As String) As Boolean
            Dim results() As Object = Me.Invoke("SetUpdateLogV3", New Object() {regName, regKey, MachineNumber, UpdateVersion, ThisVersion, ComputerName})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub SetUpdateLogV3Async(ByVal regName As String, ByVal regKey As String, ByVal MachineNumber As String, ByVal UpdateVersion As String, ByVal ThisVersion As String, ByVal ComputerName As String)
            Me.SetUpdateLogV3Async(regName, regKey, MachineNumber, UpdateVersion, ThisVersion, ComputerName, Nothing)
        End Sub
        
        Public Overloads Sub SetUpdateLogV3Async(ByVal regName As String, ByVal regKey As String, ByVal MachineNumber As String, ByVal UpdateVersion As String, ByVal ThisVersion As String, ByVal ComputerName As String, ByVal userState As Object)
            If (Me.SetUpdateLogV3OperationCompleted Is Nothing) Then
                Me.SetUpdateLogV3OperationCompleted = AddressOf Me.OnSetUpdateLogV3OperationCompleted
            End If
            Me.InvokeAsync("SetUpdateLogV3", New Object() {regName, regKey, MachineNumber, UpdateVersion, ThisVersion, ComputerName}, Me.SetUpdateLogV3OperationCompleted, userState)
        End Sub
        
        Private Sub OnSetUpdateLogV3OperationCompleted(ByVal arg As Object)
            If (Not (Me.SetUpdateLogV3CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SetUpdateLogV3Completed(Me, New SetUpdateLogV3CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' RtnString is ByRef: its current value is sent with the request, and the server's value
        ''' replaces it. Invoke returns the function result first, then the ByRef values in
        ''' declaration order, and in-only parameters are not echoed. Example: a reply giving {1,
        ''' "text"} sets RtnString to "text" and returns 1.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://authws.prideto.net/RegAuth", RequestNamespace:="http://authws.prideto.net/", ResponseNamespace:="http://authws.prideto.net/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegAuth(ByVal regName As String, ByVal regKey As String, ByVal MachineNumber As String, ByRef RtnString As String) As Integer
            Dim results() As Object = Me.Invoke("RegAuth", New Object() {regName, regKey, MachineNumber, RtnString})
            ' Overwrites the caller's variable with whatever the reply holds, even Nothing, so any
            ' value the caller passed in is lost after the call.
            RtnString = CType(results(1),String)
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Here RtnString is ByVal: it is sent as input, but the caller's variable is never
        ''' updated. The server's string reaches the caller only through the results in the
        ''' RegAuthCompleted event args.
        ''' </summary>
        Public Overloads Sub RegAuthAsync(ByVal regName As String, ByVal regKey As String, ByVal MachineNumber As String, ByVal RtnString As String)
            Me.RegAuthAsync(regName, regKey, MachineNumber, RtnString, Nothing)
        End Sub
        
        Public Overloads Sub RegAuthAsync(ByVal regName As String, ByVal regKey As String, ByVal MachineNumber As String, ByVal RtnString As String, ByVal userState As Object)
            If (Me.RegAuthOperationCompleted Is Nothing) Then
                Me.RegAuthOperationCompleted = AddressOf Me.OnRegAuthOperationCompleted
            End If
            Me.InvokeAsync("RegAuth", New Object() {regName, regKey, MachineNumber, RtnString}, Me.RegAuthOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegAuthOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegAuthCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegAuthCompleted(Me, New RegAuthCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same layout as RegAuth with ComputerName inserted before RtnString. The returned string
        ''' is still results(1), because the results array holds only the return value and the ByRef
        ''' values, so {code, RtnString} no matter how many in-only arguments precede them.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://authws.prideto.net/RegAuthV3", RequestNamespace:="http://authws.prideto.net/", ResponseNamespace:="http://authws.prideto.net/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegAuthV3(ByVal regName As String, ByVal regKey As String, ByVal MachineNumber As String, ByVal ComputerName As String, ByRef RtnString As String) As Integer
            Dim results() As Object = Me.Invoke("RegAuthV3", New Object() {regName, regKey, MachineNumber, ComputerName, RtnString})
            RtnString = CType(results(1),String)
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub RegAuthV3Async(ByVal regName As String, ByVal regKey As String, ByVal MachineNumber As String, ByVal ComputerName As String, ByVal RtnString As String)
            Me.RegAuthV3Async(regName, regKey, MachineNumber, ComputerName, RtnString, Nothing)
        End Sub
        
        Public Overloads Sub RegAuthV3Async(ByVal regName As String, ByVal regKey As String, ByVal MachineNumber As String, ByVal ComputerName As String, ByVal RtnString As String, ByVal userState As Object)
            If (Me.RegAuthV3OperationCompleted Is Nothing) Then
                Me.RegAuthV3OperationCompleted = AddressOf Me.OnRegAuthV3OperationCompleted
            End If
            Me.InvokeAsync("RegAuthV3", New Object() {regName, regKey, MachineNumber, ComputerName, RtnString}, Me.RegAuthV3OperationCompleted, userState)
        End Sub
        
        Private Sub OnRegAuthV3OperationCompleted(ByVal arg As Object)
            If (Not (Me.RegAuthV3CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegAuthV3Completed(Me, New RegAuthV3CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes only the key and returns the integer from results(0). No other argument or ByRef
        ''' value is involved, so the results array has a single slot.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://authws.prideto.net/RegQuery", RequestNamespace:="http://authws.prideto.net/", ResponseNamespace:="http://authws.prideto.net/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegQuery(ByVal regKey As String) As Integer
            Dim results() As Object = Me.Invoke("RegQuery", New Object() {regKey})
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub RegQueryAsync(ByVal regKey As String)
            Me.RegQueryAsync(regKey, Nothing)
        End Sub
        
        Public Overloads Sub RegQueryAsync(ByVal regKey As String, ByVal userState As Object)
            If (Me.RegQueryOperationCompleted Is Nothing) Then
                Me.RegQueryOperationCompleted = AddressOf Me.OnRegQueryOperationCompleted
            End If
            Me.InvokeAsync("RegQuery", New Object() {regKey}, Me.RegQueryOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegQueryOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegQueryCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegQueryCompleted(Me, New RegQueryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The reply element is deserialized into a UserRegInfo object and cast from results(0); if
        ''' the reply holds no element, the caller gets Nothing rather than an empty object.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://authws.prideto.net/GetUserInfo", RequestNamespace:="http://authws.prideto.net/", ResponseNamespace:="http://authws.prideto.net/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUserInfo(ByVal regName As String, ByVal regKey As String) As UserRegInfo
            Dim results() As Object = Me.Invoke("GetUserInfo", New Object() {regName, regKey})
            Return CType(results(0),UserRegInfo)
        End Function
        
        Public Overloads Sub GetUserInfoAsync(ByVal regName As String, ByVal regKey As String)
            Me.GetUserInfoAsync(regName, regKey, Nothing)
        End Sub
        
        Public Overloads Sub GetUserInfoAsync(ByVal regName As String, ByVal regKey As String, ByVal userState As Object)
            If (Me.GetUserInfoOperationCompleted Is Nothing) Then
                Me.GetUserInfoOperationCompleted = AddressOf Me.OnGetUserInfoOperationCompleted
            End If
            Me.InvokeAsync("GetUserInfo", New Object() {regName, regKey}, Me.GetUserInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetUserInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUserInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUserInfoCompleted(Me, New GetUserInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Has no parameters. New Object(-1) {} is a zero-length array, because Visual Basic array
        ''' bounds name the upper index and -1 leaves no elements.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://authws.prideto.net/GetServiceDate", RequestNamespace:="http://authws.prideto.net/", ResponseNamespace:="http://authws.prideto.net/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetServiceDate() As Date
            Dim results() As Object = Me.Invoke("GetServiceDate", New Object(-1) {})
            Return CType(results(0),Date)
        End Function
        
        ''' <summary>
        ''' Both GetServiceDateAsync overloads send the same empty argument array; the only
        ''' difference is whether a userState is attached.
        ''' </summary>
        Public Overloads Sub GetServiceDateAsync()
            Me.GetServiceDateAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetServiceDateAsync(ByVal userState As Object)
            If (Me.GetServiceDateOperationCompleted Is Nothing) Then
                Me.GetServiceDateOperationCompleted = AddressOf Me.OnGetServiceDateOperationCompleted
            End If
            Me.InvokeAsync("GetServiceDate", New Object(-1) {}, Me.GetServiceDateOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetServiceDateOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetServiceDateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetServiceDateCompleted(Me, New GetServiceDateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the key and mackey, in that order, and returns the Boolean from the reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://authws.prideto.net/DeleteUserLicense", RequestNamespace:="http://authws.prideto.net/", ResponseNamespace:="http://authws.prideto.net/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteUserLicense(ByVal regKey As String, ByVal mackey As String) As Boolean
            Dim results() As Object = Me.Invoke("DeleteUserLicense", New Object() {regKey, mackey})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub DeleteUserLicenseAsync(ByVal regKey As String, ByVal mackey As String)
            Me.DeleteUserLicenseAsync(regKey, mackey, Nothing)
        End Sub
        
        Public Overloads Sub DeleteUserLicenseAsync(ByVal regKey As String, ByVal mackey As String, ByVal userState As Object)
            If (Me.DeleteUserLicenseOperationCompleted Is Nothing) Then
                Me.DeleteUserLicenseOperationCompleted = AddressOf Me.OnDeleteUserLicenseOperationCompleted
            End If
            Me.InvokeAsync("DeleteUserLicense", New Object() {regKey, mackey}, Me.DeleteUserLicenseOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteUserLicenseOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteUserLicenseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteUserLicenseCompleted(Me, New DeleteUserLicenseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The reply is cast straight to an ActivatedRecord array. An absent array arrives as
        ''' Nothing, not as an empty array, so callers should check for Nothing before looping.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://authws.prideto.net/GetActivatedRecord", RequestNamespace:="http://authws.prideto.net/", ResponseNamespace:="http://authws.prideto.net/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetActivatedRecord(ByVal regKey As String) As ActivatedRecord()
            Dim results() As Object = Me.Invoke("GetActivatedRecord", New Object() {regKey})
            Return CType(results(0),ActivatedRecord())
        End Function
        
        Public Overloads Sub GetActivatedRecordAsync(ByVal regKey As String)
            Me.GetActivatedRecordAsync(regKey, Nothing)
        End Sub
        
        Public Overloads Sub GetActivatedRecordAsync(ByVal regKey As String, ByVal userState As Object)
            If (Me.GetActivatedRecordOperationCompleted Is Nothing) Then
                Me.GetActivatedRecordOperationCompleted = AddressOf Me.OnGetActivatedRecordOperationCompleted
            End If
            Me.InvokeAsync("GetActivatedRecord", New Object() {regKey}, Me.GetActivatedRecordOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetActivatedRecordOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetActivatedRecordCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetActivatedRecordCompleted(Me, New GetActivatedRecordCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' UpdateFlag is an Integer boxed into the Object array, and XmlSerializer writes it as a
        ''' numeric element. The reply is an array of UpdateNoteItem, which may be Nothing just as
        ''' with GetActivatedRecord.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://authws.prideto.net/GetUpdateNoteRecord", RequestNamespace:="http://authws.prideto.net/", ResponseNamespace:="http://authws.prideto.net/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUpdateNoteRecord(ByVal MacKey As String, ByVal UpdateFlag As Integer, ByVal UpdateVer As String) As UpdateNoteItem()
            Dim results() As Object = Me.Invoke("GetUpdateNoteRecord", New Object() {MacKey, UpdateFlag, UpdateVer})
            Return CType(results(0),UpdateNoteItem())
        End Function
        
        Public Overloads Sub GetUpdateNoteRecordAsync(ByVal MacKey As String, ByVal UpdateFlag As Integer, ByVal UpdateVer As String)
            Me.GetUpdateNoteRecordAsync(MacKey, UpdateFlag, UpdateVer, Nothing)
        End Sub
        
        Public Overloads Sub GetUpdateNoteRecordAsync(ByVal MacKey As String, ByVal UpdateFlag As Integer, ByVal UpdateVer As String, ByVal userState As Object)
            If (Me.GetUpdateNoteRecordOperationCompleted Is Nothing) Then
                Me.GetUpdateNoteRecordOperationCompleted = AddressOf Me.OnGetUpdateNoteRecordOperationCompleted
            End If
            Me.InvokeAsync("GetUpdateNoteRecord", New Object() {MacKey, UpdateFlag, UpdateVer}, Me.GetUpdateNoteRecordOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetUpdateNoteRecordOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUpdateNoteRecordCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUpdateNoteRecordCompleted(Me, New GetUpdateNoteRecordCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same three arguments as GetUpdateNoteRecord but returns a single
        ''' UpdateNoteItem instead of an array. The two keep separate callbacks and events.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://authws.prideto.net/GetUpdateState", RequestNamespace:="http://authws.prideto.net/", ResponseNamespace:="http://authws.prideto.net/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUpdateState(ByVal MacKey As String, ByVal UpdateFlag As Integer, ByVal UpdateVer As String) As UpdateNoteItem
            Dim results() As Object = Me.Invoke("GetUpdateState", New Object() {MacKey, UpdateFlag, UpdateVer})
            Return CType(results(0),UpdateNoteItem)
        End Function
        
        Public Overloads Sub GetUpdateStateAsync(ByVal MacKey As String, ByVal UpdateFlag As Integer, ByVal UpdateVer As String)
            Me.GetUpdateStateAsync(MacKey, UpdateFlag, UpdateVer, Nothing)
        End Sub
        
        Public Overloads Sub GetUpdateStateAsync(ByVal MacKey As String, ByVal UpdateFlag As Integer, ByVal UpdateVer As String, ByVal userState As Object)
            If (Me.GetUpdateStateOperationCompleted Is Nothing) Then
                Me.GetUpdateStateOperationCompleted = AddressOf Me.OnGetUpdateStateOperationCompleted
            End If
            Me.InvokeAsync("GetUpdateState", New Object() {MacKey, UpdateFlag, UpdateVer}, Me.GetUpdateStateOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetUpdateStateOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUpdateStateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUpdateStateCompleted(Me, New GetUpdateStateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base method and forwards unchanged. The base class aborts the pending
        ''' request started with that userState object, and the matching Completed handler, if any,
        ''' then sees Cancelled set. Calls started with the overloads that pass Nothing cannot be
        ''' singled out this way.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' New System.Uri throws UriFormatException for a relative or malformed address, so a
            ' bad endpoint fails here, inside the constructor or the Url setter, before any
            ' request is sent.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Without an explicit port, Uri.Port is the scheme default, 80 for http and 443 for
            ' https. Both are below 1024, so only localhost addresses with an explicit high port
            ' count as local.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
